<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigInput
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
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Lbl_利用者 = New System.Windows.Forms.Label()
        Me.Cmb_DispScaling = New System.Windows.Forms.ComboBox()
        Me.MeisaiGridView = New System.Windows.Forms.DataGridView()
        Me.Pf_ReDisp = New System.Windows.Forms.Button()
        Me.Lbl_設定名 = New System.Windows.Forms.Label()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MeisaiGridView, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToOrderColumns = True
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1})
        Me.DataGridView1.Location = New System.Drawing.Point(12, 50)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowTemplate.Height = 21
        Me.DataGridView1.Size = New System.Drawing.Size(147, 204)
        Me.DataGridView1.TabIndex = 1013
        Me.DataGridView1.Visible = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "ファイル名"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'Lbl_利用者
        '
        Me.Lbl_利用者.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Lbl_利用者.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_利用者.Location = New System.Drawing.Point(516, 6)
        Me.Lbl_利用者.Name = "Lbl_利用者"
        Me.Lbl_利用者.Size = New System.Drawing.Size(123, 21)
        Me.Lbl_利用者.TabIndex = 1017
        Me.Lbl_利用者.Text = "外来　利用者"
        Me.Lbl_利用者.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lbl_利用者.Visible = False
        '
        'Cmb_DispScaling
        '
        Me.Cmb_DispScaling.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_DispScaling.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_DispScaling.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_DispScaling.FormattingEnabled = True
        Me.Cmb_DispScaling.Location = New System.Drawing.Point(12, 13)
        Me.Cmb_DispScaling.Name = "Cmb_DispScaling"
        Me.Cmb_DispScaling.Size = New System.Drawing.Size(80, 25)
        Me.Cmb_DispScaling.TabIndex = 1018
        Me.Cmb_DispScaling.Text = "100%"
        '
        'MeisaiGridView
        '
        Me.MeisaiGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MeisaiGridView.Location = New System.Drawing.Point(12, 64)
        Me.MeisaiGridView.Margin = New System.Windows.Forms.Padding(4)
        Me.MeisaiGridView.Name = "MeisaiGridView"
        Me.MeisaiGridView.RowTemplate.Height = 21
        Me.MeisaiGridView.Size = New System.Drawing.Size(1131, 292)
        Me.MeisaiGridView.TabIndex = 1019
        Me.MeisaiGridView.TabStop = False
        '
        'Pf_ReDisp
        '
        Me.Pf_ReDisp.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_ReDisp.Location = New System.Drawing.Point(751, 6)
        Me.Pf_ReDisp.Margin = New System.Windows.Forms.Padding(2)
        Me.Pf_ReDisp.Name = "Pf_ReDisp"
        Me.Pf_ReDisp.Size = New System.Drawing.Size(55, 38)
        Me.Pf_ReDisp.TabIndex = 1059
        Me.Pf_ReDisp.Text = "再表示"
        Me.Pf_ReDisp.UseVisualStyleBackColor = True
        '
        'Lbl_設定名
        '
        Me.Lbl_設定名.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Lbl_設定名.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_設定名.Location = New System.Drawing.Point(107, 11)
        Me.Lbl_設定名.Name = "Lbl_設定名"
        Me.Lbl_設定名.Size = New System.Drawing.Size(308, 21)
        Me.Lbl_設定名.TabIndex = 1060
        Me.Lbl_設定名.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ConfigInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1196, 749)
        Me.Controls.Add(Me.Lbl_設定名)
        Me.Controls.Add(Me.Pf_ReDisp)
        Me.Controls.Add(Me.MeisaiGridView)
        Me.Controls.Add(Me.Cmb_DispScaling)
        Me.Controls.Add(Me.Lbl_利用者)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Pf_Close)
        Me.Name = "ConfigInput"
        Me.Text = "Form1"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MeisaiGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Pf_Close As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Lbl_利用者 As System.Windows.Forms.Label
    Friend WithEvents Cmb_DispScaling As System.Windows.Forms.ComboBox
    Friend WithEvents MeisaiGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Pf_ReDisp As Button
    Friend WithEvents Lbl_設定名 As Label
End Class
