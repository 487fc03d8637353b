<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DiagramDialogPreview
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
        Me.components = New System.ComponentModel.Container()
        Me.BtnDir = New System.Windows.Forms.Button()
        Me.TxtDir = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.LblFilePath = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.flpDialogList = New System.Windows.Forms.FlowLayoutPanel()
        Me.flpDetailList = New System.Windows.Forms.FlowLayoutPanel()
        Me.Panel_button = New System.Windows.Forms.Panel()
        Me.Pf_Print = New System.Windows.Forms.Button()
        Me.Pf_JpegOutput = New System.Windows.Forms.Button()
        Me.Pf_Close = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.PnlMsg = New System.Windows.Forms.Panel()
        Me.LblMsg = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.Panel_button.SuspendLayout()
        Me.PnlMsg.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnDir
        '
        Me.BtnDir.Location = New System.Drawing.Point(8, 114)
        Me.BtnDir.Name = "BtnDir"
        Me.BtnDir.Size = New System.Drawing.Size(50, 37)
        Me.BtnDir.TabIndex = 2
        Me.BtnDir.Text = "フォルダ選択"
        Me.BtnDir.UseVisualStyleBackColor = True
        Me.BtnDir.Visible = False
        '
        'TxtDir
        '
        Me.TxtDir.Enabled = False
        Me.TxtDir.Location = New System.Drawing.Point(116, 115)
        Me.TxtDir.Name = "TxtDir"
        Me.TxtDir.Size = New System.Drawing.Size(493, 19)
        Me.TxtDir.TabIndex = 4
        Me.TxtDir.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(71, 117)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "フォルダ"
        Me.Label1.Visible = False
        '
        'BtnOK
        '
        Me.BtnOK.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnOK.Location = New System.Drawing.Point(662, 117)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(47, 29)
        Me.BtnOK.TabIndex = 6
        Me.BtnOK.Text = "確定"
        Me.BtnOK.UseVisualStyleBackColor = True
        Me.BtnOK.Visible = False
        '
        'LblFilePath
        '
        Me.LblFilePath.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblFilePath.Location = New System.Drawing.Point(116, 138)
        Me.LblFilePath.Name = "LblFilePath"
        Me.LblFilePath.Size = New System.Drawing.Size(493, 19)
        Me.LblFilePath.TabIndex = 8
        Me.LblFilePath.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(66, 136)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 25)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "選択したファイル"
        Me.Label2.Visible = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(125, 54)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem1.Text = "フロア図面"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(121, 6)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem3.Text = "部署図面"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(161, 54)
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem4.Text = "端末配置"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(157, 6)
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem6.Text = "フロア図面（仮）"
        '
        'flpDialogList
        '
        Me.flpDialogList.AutoScroll = True
        Me.flpDialogList.BackColor = System.Drawing.SystemColors.Control
        Me.flpDialogList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.flpDialogList.Location = New System.Drawing.Point(11, 42)
        Me.flpDialogList.Name = "flpDialogList"
        Me.flpDialogList.Size = New System.Drawing.Size(793, 230)
        Me.flpDialogList.TabIndex = 1048
        '
        'flpDetailList
        '
        Me.flpDetailList.AutoScroll = True
        Me.flpDetailList.BackColor = System.Drawing.SystemColors.Control
        Me.flpDetailList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.flpDetailList.Location = New System.Drawing.Point(12, 278)
        Me.flpDetailList.Name = "flpDetailList"
        Me.flpDetailList.Size = New System.Drawing.Size(793, 232)
        Me.flpDetailList.TabIndex = 1049
        '
        'Panel_button
        '
        Me.Panel_button.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel_button.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_button.Controls.Add(Me.Pf_Print)
        Me.Panel_button.Controls.Add(Me.Pf_JpegOutput)
        Me.Panel_button.Controls.Add(Me.Pf_Close)
        Me.Panel_button.Location = New System.Drawing.Point(663, 1)
        Me.Panel_button.Name = "Panel_button"
        Me.Panel_button.Size = New System.Drawing.Size(142, 37)
        Me.Panel_button.TabIndex = 1050
        '
        'Pf_Print
        '
        Me.Pf_Print.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Print.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Print.ForeColor = System.Drawing.Color.Black
        Me.Pf_Print.Location = New System.Drawing.Point(4, 2)
        Me.Pf_Print.Name = "Pf_Print"
        Me.Pf_Print.Size = New System.Drawing.Size(47, 29)
        Me.Pf_Print.TabIndex = 1032
        Me.Pf_Print.Text = "印刷"
        Me.Pf_Print.UseVisualStyleBackColor = False
        '
        'Pf_JpegOutput
        '
        Me.Pf_JpegOutput.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_JpegOutput.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_JpegOutput.ForeColor = System.Drawing.Color.Black
        Me.Pf_JpegOutput.Location = New System.Drawing.Point(53, 2)
        Me.Pf_JpegOutput.Name = "Pf_JpegOutput"
        Me.Pf_JpegOutput.Size = New System.Drawing.Size(47, 29)
        Me.Pf_JpegOutput.TabIndex = 1033
        Me.Pf_JpegOutput.Text = "出力"
        Me.Pf_JpegOutput.UseVisualStyleBackColor = False
        '
        'Pf_Close
        '
        Me.Pf_Close.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Close.Font = New System.Drawing.Font("Meiryo UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Close.ForeColor = System.Drawing.Color.Black
        Me.Pf_Close.Location = New System.Drawing.Point(106, 1)
        Me.Pf_Close.Name = "Pf_Close"
        Me.Pf_Close.Size = New System.Drawing.Size(31, 31)
        Me.Pf_Close.TabIndex = 12
        Me.Pf_Close.Text = "×"
        Me.Pf_Close.UseVisualStyleBackColor = False
        '
        'PnlMsg
        '
        Me.PnlMsg.BackColor = System.Drawing.Color.LightCoral
        Me.PnlMsg.Controls.Add(Me.LblMsg)
        Me.PnlMsg.Location = New System.Drawing.Point(117, 12)
        Me.PnlMsg.Name = "PnlMsg"
        Me.PnlMsg.Size = New System.Drawing.Size(527, 158)
        Me.PnlMsg.TabIndex = 1052
        Me.PnlMsg.Visible = False
        '
        'LblMsg
        '
        Me.LblMsg.BackColor = System.Drawing.Color.MistyRose
        Me.LblMsg.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblMsg.Location = New System.Drawing.Point(5, 5)
        Me.LblMsg.Name = "LblMsg"
        Me.LblMsg.Size = New System.Drawing.Size(516, 147)
        Me.LblMsg.TabIndex = 0
        Me.LblMsg.Text = "画面作成中です。しばらくお待ちください。"
        Me.LblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DiagramDialogPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(860, 574)
        Me.Controls.Add(Me.PnlMsg)
        Me.Controls.Add(Me.Panel_button)
        Me.Controls.Add(Me.flpDetailList)
        Me.Controls.Add(Me.flpDialogList)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LblFilePath)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TxtDir)
        Me.Controls.Add(Me.BtnDir)
        Me.Name = "DiagramDialogPreview"
        Me.Text = "画像選択"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.Panel_button.ResumeLayout(False)
        Me.PnlMsg.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnDir As System.Windows.Forms.Button
    Friend WithEvents TxtDir As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents LblFilePath As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents flpDialogList As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents flpDetailList As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel_button As System.Windows.Forms.Panel
    Friend WithEvents Pf_Print As System.Windows.Forms.Button
    Friend WithEvents Pf_JpegOutput As System.Windows.Forms.Button
    Friend WithEvents Pf_Close As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PnlMsg As System.Windows.Forms.Panel
    Friend WithEvents LblMsg As System.Windows.Forms.Label
End Class
