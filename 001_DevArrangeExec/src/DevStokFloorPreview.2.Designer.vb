Partial Class DevStokFloorPreview
    Inherits System.Windows.Forms.Form

    Friend WithEvents Panel_button As System.Windows.Forms.Panel
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PictureBox_Split As System.Windows.Forms.PictureBox
    Friend WithEvents Panel_Base2 As System.Windows.Forms.Panel
    Friend WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents Label_Diagram As System.Windows.Forms.Label
    Friend WithEvents Cmb_MATRIX00 As System.Windows.Forms.ComboBox
    Friend WithEvents Cmb_MATRIX22 As System.Windows.Forms.ComboBox
    Friend WithEvents Cmb_MATRIX11 As System.Windows.Forms.ComboBox
    Friend WithEvents Panel_button2 As System.Windows.Forms.Panel
    Friend WithEvents Cmb_MATRIX33 As System.Windows.Forms.ComboBox
    Friend WithEvents Pf_SetBack As System.Windows.Forms.Button
    Friend WithEvents Pf_MatrixOnly As System.Windows.Forms.Button
    Friend WithEvents Pf_Color As System.Windows.Forms.Button
    Friend WithEvents Panel_button3 As System.Windows.Forms.Panel
    Friend WithEvents Check_Depart As System.Windows.Forms.CheckBox
    Friend WithEvents Cmb_RemarksDisp As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip4 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 画像を保存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents ContextMenuStrip5 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PF_Filter As System.Windows.Forms.Button
    Friend WithEvents Pf_RemarksSearch As System.Windows.Forms.Button
    Friend WithEvents Cmb_DevCode As System.Windows.Forms.ComboBox

    Friend WithEvents ShapeHandleU As System.Windows.Forms.Label
    Friend WithEvents ShapeHandleD As System.Windows.Forms.Label
    Friend WithEvents ShapeHandleL As System.Windows.Forms.Label
    Friend WithEvents ShapeHandleR As System.Windows.Forms.Label
    Friend WithEvents ShapeFrameU As System.Windows.Forms.Label
    Friend WithEvents ShapeFrameD As System.Windows.Forms.Label
    Friend WithEvents ShapeFrameL As System.Windows.Forms.Label
    Friend WithEvents ShapeFrameR As System.Windows.Forms.Label
    Friend WithEvents ShapeMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ShapeCenter As System.Windows.Forms.Label
    Friend WithEvents Cmb_DispScaling As System.Windows.Forms.ComboBox
    Friend WithEvents PnlScanInput As System.Windows.Forms.Panel
End Class
