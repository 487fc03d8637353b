Partial Class DevArrange
    Inherits System.Windows.Forms.Form

    Friend WithEvents Pf_Close As System.Windows.Forms.Button
    Friend WithEvents Pf_IconDel As System.Windows.Forms.Button
    Friend WithEvents Pf_roomDel As System.Windows.Forms.Button
    Friend WithEvents Pf_IconLock As System.Windows.Forms.Button
    Friend WithEvents Cmb_Dep As System.Windows.Forms.ComboBox
    Friend WithEvents Pf_DiagramSel As System.Windows.Forms.Button
    Friend WithEvents Pf_DiagramDel As System.Windows.Forms.Button
    Friend WithEvents Panel_Base As System.Windows.Forms.Panel
    Friend WithEvents PictureBox_Base As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Pf_Excel As System.Windows.Forms.Button
    Friend WithEvents Pf_Print As System.Windows.Forms.Button
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents IconDelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox_Remarks As System.Windows.Forms.PictureBox
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Pf_RemarksSearch As System.Windows.Forms.Button
    Friend WithEvents Pf_List As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Dep_GridView As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Pf_DepSearch As System.Windows.Forms.Button
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents DevInfoInputToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Pf_NextDep As System.Windows.Forms.Button
    Friend WithEvents Pf_FrontDep As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Lock解除 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ルーム保守ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Pf_JpegOutput As System.Windows.Forms.Button
    Friend WithEvents 部署保守 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 行クリア As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel_Count As System.Windows.Forms.Panel
    Friend WithEvents Pf_DiagramSplit As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PictureBox_Split As System.Windows.Forms.PictureBox
    Friend WithEvents Pf_DiagramAdd As System.Windows.Forms.Button

End Class
