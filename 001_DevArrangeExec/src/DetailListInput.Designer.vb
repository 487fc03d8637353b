<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DetailListInput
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
        Me.Pf_Close = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Cmb_DispScaling = New System.Windows.Forms.ComboBox()
        Me.Pf_Preview = New System.Windows.Forms.Button()
        Me.MeisaiGridView = New System.Windows.Forms.DataGridView()
        Me.Cmb_ListName = New System.Windows.Forms.ComboBox()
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
        'Pf_Preview
        '
        Me.Pf_Preview.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Preview.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Preview.ForeColor = System.Drawing.Color.Black
        Me.Pf_Preview.Location = New System.Drawing.Point(853, 9)
        Me.Pf_Preview.Name = "Pf_Preview"
        Me.Pf_Preview.Size = New System.Drawing.Size(66, 38)
        Me.Pf_Preview.TabIndex = 1020
        Me.Pf_Preview.Text = "一覧表　プレビュー"
        Me.Pf_Preview.UseVisualStyleBackColor = False
        '
        'MeisaiGridView
        '
        Me.MeisaiGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.MeisaiGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MeisaiGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.MeisaiGridView.Location = New System.Drawing.Point(12, 54)
        Me.MeisaiGridView.Margin = New System.Windows.Forms.Padding(4)
        Me.MeisaiGridView.Name = "MeisaiGridView"
        Me.MeisaiGridView.RowTemplate.Height = 21
        Me.MeisaiGridView.Size = New System.Drawing.Size(1131, 292)
        Me.MeisaiGridView.TabIndex = 1021
        Me.MeisaiGridView.TabStop = False
        '
        'Cmb_ListName
        '
        Me.Cmb_ListName.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_ListName.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_ListName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_ListName.FormattingEnabled = True
        Me.Cmb_ListName.Location = New System.Drawing.Point(112, 13)
        Me.Cmb_ListName.Name = "Cmb_ListName"
        Me.Cmb_ListName.Size = New System.Drawing.Size(259, 25)
        Me.Cmb_ListName.TabIndex = 1022
        Me.Cmb_ListName.Text = "一覧表"
        '
        'DetailListInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1196, 749)
        Me.Controls.Add(Me.Cmb_ListName)
        Me.Controls.Add(Me.MeisaiGridView)
        Me.Controls.Add(Me.Pf_Preview)
        Me.Controls.Add(Me.Cmb_DispScaling)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Pf_Close)
        Me.Name = "DetailListInput"
        Me.Text = "Form1"
        CType(Me.MeisaiGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Pf_Close As Button
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Cmb_DispScaling As ComboBox
    Friend WithEvents Pf_Preview As Button
    Friend WithEvents MeisaiGridView As DataGridView
    Friend WithEvents Cmb_ListName As ComboBox
End Class
