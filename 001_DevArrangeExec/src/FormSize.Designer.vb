<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSize
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Pf_Set = New System.Windows.Forms.Button()
        Me.Pf_Close = New System.Windows.Forms.Button()
        Me.TxtHeight = New System.Windows.Forms.TextBox()
        Me.TxtWidth = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel = New System.Windows.Forms.Button()
        Me.Base = New System.Windows.Forms.Button()
        Me.Check_Wide = New System.Windows.Forms.RadioButton()
        Me.Check_Squer = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(132, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 17)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "図面高さ"
        '
        'Pf_Set
        '
        Me.Pf_Set.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Set.Location = New System.Drawing.Point(658, 2)
        Me.Pf_Set.Name = "Pf_Set"
        Me.Pf_Set.Size = New System.Drawing.Size(56, 30)
        Me.Pf_Set.TabIndex = 6
        Me.Pf_Set.Text = "設定"
        Me.Pf_Set.UseVisualStyleBackColor = True
        '
        'Pf_Close
        '
        Me.Pf_Close.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Close.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Close.ForeColor = System.Drawing.Color.Black
        Me.Pf_Close.Location = New System.Drawing.Point(720, 2)
        Me.Pf_Close.Name = "Pf_Close"
        Me.Pf_Close.Size = New System.Drawing.Size(30, 30)
        Me.Pf_Close.TabIndex = 375
        Me.Pf_Close.Text = "×"
        Me.Pf_Close.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Pf_Close.UseVisualStyleBackColor = False
        '
        'TxtHeight
        '
        Me.TxtHeight.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtHeight.Location = New System.Drawing.Point(193, 28)
        Me.TxtHeight.MaxLength = 4
        Me.TxtHeight.Name = "TxtHeight"
        Me.TxtHeight.Size = New System.Drawing.Size(50, 24)
        Me.TxtHeight.TabIndex = 1026
        Me.TxtHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtWidth
        '
        Me.TxtWidth.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtWidth.Location = New System.Drawing.Point(318, 28)
        Me.TxtWidth.MaxLength = 4
        Me.TxtWidth.Name = "TxtWidth"
        Me.TxtWidth.Size = New System.Drawing.Size(50, 24)
        Me.TxtWidth.TabIndex = 1028
        Me.TxtWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(266, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 17)
        Me.Label2.TabIndex = 1027
        Me.Label2.Text = "図面幅"
        '
        'Panel
        '
        Me.Panel.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel.Enabled = False
        Me.Panel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.Panel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Panel.Location = New System.Drawing.Point(4, 74)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(851, 411)
        Me.Panel.TabIndex = 1030
        Me.Panel.UseVisualStyleBackColor = False
        '
        'Base
        '
        Me.Base.BackColor = System.Drawing.Color.White
        Me.Base.Enabled = False
        Me.Base.FlatAppearance.BorderColor = System.Drawing.Color.Blue
        Me.Base.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Base.Location = New System.Drawing.Point(7, 77)
        Me.Base.Name = "Base"
        Me.Base.Size = New System.Drawing.Size(763, 344)
        Me.Base.TabIndex = 1031
        Me.Base.UseVisualStyleBackColor = False
        '
        'Check_Wide
        '
        Me.Check_Wide.AutoSize = True
        Me.Check_Wide.Location = New System.Drawing.Point(34, 33)
        Me.Check_Wide.Name = "Check_Wide"
        Me.Check_Wide.Size = New System.Drawing.Size(74, 16)
        Me.Check_Wide.TabIndex = 1033
        Me.Check_Wide.TabStop = True
        Me.Check_Wide.Text = "ワイド画面"
        Me.Check_Wide.UseVisualStyleBackColor = True
        '
        'Check_Squer
        '
        Me.Check_Squer.AutoSize = True
        Me.Check_Squer.Location = New System.Drawing.Point(34, 8)
        Me.Check_Squer.Name = "Check_Squer"
        Me.Check_Squer.Size = New System.Drawing.Size(82, 16)
        Me.Check_Squer.TabIndex = 1032
        Me.Check_Squer.TabStop = True
        Me.Check_Squer.Text = "スクエア画面"
        Me.Check_Squer.UseVisualStyleBackColor = True
        '
        'FormSize
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(919, 1005)
        Me.Controls.Add(Me.Check_Wide)
        Me.Controls.Add(Me.Check_Squer)
        Me.Controls.Add(Me.Base)
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.TxtWidth)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtHeight)
        Me.Controls.Add(Me.Pf_Close)
        Me.Controls.Add(Me.Pf_Set)
        Me.Controls.Add(Me.Label1)
        Me.Name = "FormSize"
        Me.Text = "画面サイズ変更"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents Pf_Set As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Pf_Close As Button
    Friend WithEvents TxtHeight As TextBox
    Friend WithEvents TxtWidth As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Panel As Button
    Friend WithEvents Base As Button
    Friend WithEvents Check_Wide As RadioButton
    Friend WithEvents Check_Squer As RadioButton
End Class
