<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ColorDialog
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Pf_OK = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.Pf_Close = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label_Icon = New System.Windows.Forms.Label()
        Me.flpColorCollection1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.flpColorCollection2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Pic_Icon = New System.Windows.Forms.PictureBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Pic_Icon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 79)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 615
        Me.Label1.Text = "背景色："
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.ForeColor = System.Drawing.Color.White
        Me.TextBox1.Location = New System.Drawing.Point(529, 39)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(45, 19)
        Me.TextBox1.TabIndex = 1002
        Me.TextBox1.Visible = False
        '
        'Pf_OK
        '
        Me.Pf_OK.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_OK.Location = New System.Drawing.Point(411, 39)
        Me.Pf_OK.Name = "Pf_OK"
        Me.Pf_OK.Size = New System.Drawing.Size(47, 29)
        Me.Pf_OK.TabIndex = 1035
        Me.Pf_OK.Text = "確定"
        Me.Pf_OK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 46)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(182, 31)
        Me.GroupBox1.TabIndex = 1037
        Me.GroupBox1.TabStop = False
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(0, 10)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton1.TabIndex = 15
        Me.RadioButton1.Text = "基本色順"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(82, 10)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(59, 16)
        Me.RadioButton2.TabIndex = 12
        Me.RadioButton2.Text = "名前順"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'Pf_Close
        '
        Me.Pf_Close.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Close.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Close.ForeColor = System.Drawing.Color.Black
        Me.Pf_Close.Location = New System.Drawing.Point(463, 39)
        Me.Pf_Close.Name = "Pf_Close"
        Me.Pf_Close.Size = New System.Drawing.Size(34, 29)
        Me.Pf_Close.TabIndex = 1040
        Me.Pf_Close.Text = "×"
        Me.Pf_Close.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(5, 628)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 1042
        Me.Label2.Text = "文字色："
        '
        'Label_Icon
        '
        Me.Label_Icon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label_Icon.Location = New System.Drawing.Point(80, 0)
        Me.Label_Icon.Name = "Label_Icon"
        Me.Label_Icon.Size = New System.Drawing.Size(47, 47)
        Me.Label_Icon.TabIndex = 1045
        Me.Label_Icon.Text = vbCrLf & "　見本　" & vbCrLf & "　"
        Me.Label_Icon.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label_Icon.Visible = False
        '
        'flpColorCollection1
        '
        Me.flpColorCollection1.AutoScroll = True
        Me.flpColorCollection1.BackColor = System.Drawing.Color.White
        Me.flpColorCollection1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.flpColorCollection1.Location = New System.Drawing.Point(11, 102)
        Me.flpColorCollection1.Name = "flpColorCollection1"
        Me.flpColorCollection1.Size = New System.Drawing.Size(837, 473)
        Me.flpColorCollection1.TabIndex = 1047
        '
        'flpColorCollection2
        '
        Me.flpColorCollection2.AutoScroll = True
        Me.flpColorCollection2.BackColor = System.Drawing.Color.White
        Me.flpColorCollection2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.flpColorCollection2.Location = New System.Drawing.Point(11, 602)
        Me.flpColorCollection2.Name = "flpColorCollection2"
        Me.flpColorCollection2.Size = New System.Drawing.Size(837, 31)
        Me.flpColorCollection2.TabIndex = 1048
        '
        'Pic_Icon
        '
        Me.Pic_Icon.BackColor = System.Drawing.SystemColors.Control
        Me.Pic_Icon.Location = New System.Drawing.Point(191, 1)
        Me.Pic_Icon.Name = "Pic_Icon"
        Me.Pic_Icon.Size = New System.Drawing.Size(50, 50)
        Me.Pic_Icon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_Icon.TabIndex = 1049
        Me.Pic_Icon.TabStop = False
        '
        'ColorDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(883, 699)
        Me.Controls.Add(Me.Pic_Icon)
        Me.Controls.Add(Me.flpColorCollection2)
        Me.Controls.Add(Me.flpColorCollection1)
        Me.Controls.Add(Me.Label_Icon)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Pf_Close)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Pf_OK)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "ColorDialog"
        Me.Text = "色の設定"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.Pic_Icon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Pf_OK As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents Pf_Close As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label_Icon As Label
    Friend WithEvents flpColorCollection1 As FlowLayoutPanel
    Friend WithEvents flpColorCollection2 As FlowLayoutPanel
    Friend WithEvents Pic_Icon As PictureBox
End Class
