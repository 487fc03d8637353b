<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DetailListPreview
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
        Me.Pf_Close = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.MeisaiGridView = New System.Windows.Forms.DataGridView()
        Me.Cmb_DispScaling = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.Lbl_Msg = New System.Windows.Forms.Label()
        CType(Me.MeisaiGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Pf_Close
        '
        Me.Pf_Close.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Close.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Close.ForeColor = System.Drawing.Color.Black
        Me.Pf_Close.Location = New System.Drawing.Point(925, 9)
        Me.Pf_Close.Name = "Pf_Close"
        Me.Pf_Close.Size = New System.Drawing.Size(38, 35)
        Me.Pf_Close.TabIndex = 794
        Me.Pf_Close.Text = "×"
        Me.Pf_Close.UseVisualStyleBackColor = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(680, 13)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(45, 19)
        Me.TextBox1.TabIndex = 1000
        Me.TextBox1.Visible = False
        '
        'MeisaiGridView
        '
        Me.MeisaiGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MeisaiGridView.Location = New System.Drawing.Point(2, 51)
        Me.MeisaiGridView.Margin = New System.Windows.Forms.Padding(4)
        Me.MeisaiGridView.Name = "MeisaiGridView"
        Me.MeisaiGridView.ReadOnly = True
        Me.MeisaiGridView.RowTemplate.Height = 21
        Me.MeisaiGridView.Size = New System.Drawing.Size(1131, 72)
        Me.MeisaiGridView.TabIndex = 1040
        Me.MeisaiGridView.TabStop = False
        '
        'Cmb_DispScaling
        '
        Me.Cmb_DispScaling.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_DispScaling.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_DispScaling.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_DispScaling.FormattingEnabled = True
        Me.Cmb_DispScaling.Location = New System.Drawing.Point(325, 6)
        Me.Cmb_DispScaling.Name = "Cmb_DispScaling"
        Me.Cmb_DispScaling.Size = New System.Drawing.Size(80, 25)
        Me.Cmb_DispScaling.TabIndex = 1041
        Me.Cmb_DispScaling.Text = "100%"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButton5)
        Me.GroupBox2.Controls.Add(Me.RadioButton4)
        Me.GroupBox2.Location = New System.Drawing.Point(430, 13)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(228, 31)
        Me.GroupBox2.TabIndex = 1044
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Visible = False
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.BackColor = System.Drawing.Color.Yellow
        Me.RadioButton5.Location = New System.Drawing.Point(118, 10)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(83, 16)
        Me.RadioButton5.TabIndex = 18
        Me.RadioButton5.Text = "入力可能列"
        Me.RadioButton5.UseVisualStyleBackColor = False
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.BackColor = System.Drawing.Color.LightCyan
        Me.RadioButton4.Location = New System.Drawing.Point(10, 10)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(87, 16)
        Me.RadioButton4.TabIndex = 17
        Me.RadioButton4.Text = "Excel出力列"
        Me.RadioButton4.UseVisualStyleBackColor = False
        '
        'Lbl_Msg
        '
        Me.Lbl_Msg.BackColor = System.Drawing.Color.Yellow
        Me.Lbl_Msg.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_Msg.Location = New System.Drawing.Point(136, 30)
        Me.Lbl_Msg.Name = "Lbl_Msg"
        Me.Lbl_Msg.Size = New System.Drawing.Size(153, 17)
        Me.Lbl_Msg.TabIndex = 1054
        Me.Lbl_Msg.Text = "入力可能列"
        Me.Lbl_Msg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DetailListPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1196, 136)
        Me.Controls.Add(Me.Lbl_Msg)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Cmb_DispScaling)
        Me.Controls.Add(Me.MeisaiGridView)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Pf_Close)
        Me.Name = "DetailListPreview"
        Me.Text = "Form1"
        CType(Me.MeisaiGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Pf_Close As Button
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents MeisaiGridView As DataGridView
    Friend WithEvents Cmb_DispScaling As ComboBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents Lbl_Msg As Label
End Class
