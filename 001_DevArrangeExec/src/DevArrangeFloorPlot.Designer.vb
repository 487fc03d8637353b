Partial Class DevArrangeFloorPlot
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel_button = New System.Windows.Forms.Panel()
        Me.Pf_ListPlot = New System.Windows.Forms.Button()
        Me.PF_Filter = New System.Windows.Forms.Button()
        Me.Pf_Close = New System.Windows.Forms.Button()
        Me.Cmb_DeviceChange = New System.Windows.Forms.ComboBox()
        Me.pf_search = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Panel_button2 = New System.Windows.Forms.Panel()
        Me.Cmb_MATRIX33 = New System.Windows.Forms.ComboBox()
        Me.Pf_SetBack = New System.Windows.Forms.Button()
        Me.Pf_MatrixOnly = New System.Windows.Forms.Button()
        Me.Pf_Color = New System.Windows.Forms.Button()
        Me.Cmb_MATRIX22 = New System.Windows.Forms.ComboBox()
        Me.Cmb_MATRIX00 = New System.Windows.Forms.ComboBox()
        Me.Cmb_MATRIX11 = New System.Windows.Forms.ComboBox()
        Me.PictureBox_Base = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Check_Depart = New System.Windows.Forms.CheckBox()
        Me.Cmb_DevCode = New System.Windows.Forms.ComboBox()
        Me.PictureBox_Split = New System.Windows.Forms.PictureBox()
        Me.Panel_Base2 = New System.Windows.Forms.Panel()
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.Label_Diagram = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.コメントクリアToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator()
        Me.コメントクリアToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.移動情報の更新ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.色設定ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.透過率設定ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem24 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel_button3 = New System.Windows.Forms.Panel()
        Me.Cmb_RemarksDisp = New System.Windows.Forms.ComboBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label_GenData = New System.Windows.Forms.Label()
        Me.SelectionTreeView = New System.Windows.Forms.TreeView()
        Me.CmbLocation = New System.Windows.Forms.ComboBox()
        Me.Panel_button4 = New System.Windows.Forms.Panel()
        Me.Pf_JpegOutput = New System.Windows.Forms.Button()
        Me.Pf_Print = New System.Windows.Forms.Button()
        Me.ContextMenuStrip3 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip4 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.画像を保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip5 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip6 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.削除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel_button.SuspendLayout()
        Me.Panel_button2.SuspendLayout()
        CType(Me.PictureBox_Base, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox_Split, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.Panel_button3.SuspendLayout()
        Me.Panel_button4.SuspendLayout()
        Me.ContextMenuStrip3.SuspendLayout()
        Me.ContextMenuStrip4.SuspendLayout()
        Me.ContextMenuStrip5.SuspendLayout()
        Me.ContextMenuStrip6.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_button
        '
        Me.Panel_button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_button.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel_button.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_button.Controls.Add(Me.Pf_ListPlot)
        Me.Panel_button.Controls.Add(Me.PF_Filter)
        Me.Panel_button.Controls.Add(Me.Pf_Close)
        Me.Panel_button.Controls.Add(Me.Cmb_DeviceChange)
        Me.Panel_button.Location = New System.Drawing.Point(921, 2)
        Me.Panel_button.Name = "Panel_button"
        Me.Panel_button.Size = New System.Drawing.Size(245, 32)
        Me.Panel_button.TabIndex = 790
        '
        'Pf_ListPlot
        '
        Me.Pf_ListPlot.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_ListPlot.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_ListPlot.ForeColor = System.Drawing.Color.Black
        Me.Pf_ListPlot.Location = New System.Drawing.Point(157, 2)
        Me.Pf_ListPlot.Name = "Pf_ListPlot"
        Me.Pf_ListPlot.Size = New System.Drawing.Size(43, 25)
        Me.Pf_ListPlot.TabIndex = 404
        Me.Pf_ListPlot.Text = "取込"
        Me.Pf_ListPlot.UseVisualStyleBackColor = False
        '
        'PF_Filter
        '
        Me.PF_Filter.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.PF_Filter.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PF_Filter.ForeColor = System.Drawing.Color.Black
        Me.PF_Filter.Location = New System.Drawing.Point(108, 2)
        Me.PF_Filter.Name = "PF_Filter"
        Me.PF_Filter.Size = New System.Drawing.Size(43, 25)
        Me.PF_Filter.TabIndex = 403
        Me.PF_Filter.Text = "絞込"
        Me.PF_Filter.UseVisualStyleBackColor = False
        '
        'Pf_Close
        '
        Me.Pf_Close.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Close.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Close.ForeColor = System.Drawing.Color.Black
        Me.Pf_Close.Location = New System.Drawing.Point(212, 2)
        Me.Pf_Close.Name = "Pf_Close"
        Me.Pf_Close.Size = New System.Drawing.Size(25, 25)
        Me.Pf_Close.TabIndex = 999
        Me.Pf_Close.Text = "×"
        Me.Pf_Close.UseVisualStyleBackColor = False
        '
        'Cmb_DeviceChange
        '
        Me.Cmb_DeviceChange.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_DeviceChange.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_DeviceChange.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_DeviceChange.FormattingEnabled = True
        Me.Cmb_DeviceChange.Location = New System.Drawing.Point(6, 1)
        Me.Cmb_DeviceChange.Name = "Cmb_DeviceChange"
        Me.Cmb_DeviceChange.Size = New System.Drawing.Size(96, 25)
        Me.Cmb_DeviceChange.TabIndex = 302
        Me.Cmb_DeviceChange.Text = "ｱｲｺﾝ切替1"
        '
        'pf_search
        '
        Me.pf_search.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pf_search.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.pf_search.ForeColor = System.Drawing.Color.Black
        Me.pf_search.Location = New System.Drawing.Point(7, 2)
        Me.pf_search.Name = "pf_search"
        Me.pf_search.Size = New System.Drawing.Size(43, 25)
        Me.pf_search.TabIndex = 401
        Me.pf_search.Text = "一覧"
        Me.pf_search.UseVisualStyleBackColor = False
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TextBox1.Location = New System.Drawing.Point(393, 394)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(150, 25)
        Me.TextBox1.TabIndex = 796
        Me.TextBox1.Text = "text1678901234567892"
        Me.TextBox1.Visible = False
        '
        'Panel_button2
        '
        Me.Panel_button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel_button2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_button2.Controls.Add(Me.Cmb_MATRIX33)
        Me.Panel_button2.Controls.Add(Me.Pf_SetBack)
        Me.Panel_button2.Controls.Add(Me.Pf_MatrixOnly)
        Me.Panel_button2.Controls.Add(Me.Pf_Color)
        Me.Panel_button2.Controls.Add(Me.Cmb_MATRIX22)
        Me.Panel_button2.Controls.Add(Me.Cmb_MATRIX00)
        Me.Panel_button2.Controls.Add(Me.Cmb_MATRIX11)
        Me.Panel_button2.Location = New System.Drawing.Point(450, 137)
        Me.Panel_button2.Name = "Panel_button2"
        Me.Panel_button2.Size = New System.Drawing.Size(303, 32)
        Me.Panel_button2.TabIndex = 1037
        Me.Panel_button2.Visible = False
        '
        'Cmb_MATRIX33
        '
        Me.Cmb_MATRIX33.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_MATRIX33.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_MATRIX33.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_MATRIX33.FormattingEnabled = True
        Me.Cmb_MATRIX33.Items.AddRange(New Object() {"0.0", "0.1", "0.2", "0.3", "0.4", "0.5", "0.6", "0.7", "0.8", "0.9", "1.0"})
        Me.Cmb_MATRIX33.Location = New System.Drawing.Point(168, 2)
        Me.Cmb_MATRIX33.Name = "Cmb_MATRIX33"
        Me.Cmb_MATRIX33.Size = New System.Drawing.Size(48, 25)
        Me.Cmb_MATRIX33.TabIndex = 203
        Me.Cmb_MATRIX33.Text = "1.0"
        Me.ToolTip1.SetToolTip(Me.Cmb_MATRIX33, "[0.0～1.0]の範囲で透過率を設定します。")
        '
        'Pf_SetBack
        '
        Me.Pf_SetBack.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_SetBack.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_SetBack.ForeColor = System.Drawing.Color.Black
        Me.Pf_SetBack.Location = New System.Drawing.Point(222, 2)
        Me.Pf_SetBack.Name = "Pf_SetBack"
        Me.Pf_SetBack.Size = New System.Drawing.Size(70, 25)
        Me.Pf_SetBack.TabIndex = 204
        Me.Pf_SetBack.Text = "設定を戻す"
        Me.ToolTip1.SetToolTip(Me.Pf_SetBack, "図面の色と透過率をマスタ設定に戻します。")
        Me.Pf_SetBack.UseVisualStyleBackColor = False
        '
        'Pf_MatrixOnly
        '
        Me.Pf_MatrixOnly.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_MatrixOnly.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_MatrixOnly.ForeColor = System.Drawing.Color.Black
        Me.Pf_MatrixOnly.Location = New System.Drawing.Point(82, 2)
        Me.Pf_MatrixOnly.Name = "Pf_MatrixOnly"
        Me.Pf_MatrixOnly.Size = New System.Drawing.Size(86, 25)
        Me.Pf_MatrixOnly.TabIndex = 202
        Me.Pf_MatrixOnly.Text = "透過率設定⇒"
        Me.ToolTip1.SetToolTip(Me.Pf_MatrixOnly, "透過率を設定するコンボボタンを開きます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.Pf_MatrixOnly.UseVisualStyleBackColor = False
        '
        'Pf_Color
        '
        Me.Pf_Color.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Color.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Color.ForeColor = System.Drawing.Color.Black
        Me.Pf_Color.Location = New System.Drawing.Point(3, 2)
        Me.Pf_Color.Name = "Pf_Color"
        Me.Pf_Color.Size = New System.Drawing.Size(R_SplitTop_ScrollBarMoving, 25)
        Me.Pf_Color.TabIndex = 201
        Me.Pf_Color.Text = "図面色設定"
        Me.ToolTip1.SetToolTip(Me.Pf_Color, "図面の色を設定します。")
        Me.Pf_Color.UseVisualStyleBackColor = False
        '
        'Cmb_MATRIX22
        '
        Me.Cmb_MATRIX22.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_MATRIX22.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_MATRIX22.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_MATRIX22.FormattingEnabled = True
        Me.Cmb_MATRIX22.Items.AddRange(New Object() {"0.0", "0.1", "0.2", "0.3", "0.4", "0.5", "0.6", "0.7", "0.8", "0.9", "1.0"})
        Me.Cmb_MATRIX22.Location = New System.Drawing.Point(143, 18)
        Me.Cmb_MATRIX22.Name = "Cmb_MATRIX22"
        Me.Cmb_MATRIX22.Size = New System.Drawing.Size(55, 22)
        Me.Cmb_MATRIX22.TabIndex = 47
        Me.Cmb_MATRIX22.Text = "1.0"
        Me.ToolTip1.SetToolTip(Me.Cmb_MATRIX22, "[0.0～1.0]の範囲で青色を強調します。")
        Me.Cmb_MATRIX22.Visible = False
        '
        'Cmb_MATRIX00
        '
        Me.Cmb_MATRIX00.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_MATRIX00.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_MATRIX00.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_MATRIX00.FormattingEnabled = True
        Me.Cmb_MATRIX00.Items.AddRange(New Object() {"0.0", "0.1", "0.2", "0.3", "0.4", "0.5", "0.6", "0.7", "0.8", "0.9", "1.0"})
        Me.Cmb_MATRIX00.Location = New System.Drawing.Point(86, 18)
        Me.Cmb_MATRIX00.Name = "Cmb_MATRIX00"
        Me.Cmb_MATRIX00.Size = New System.Drawing.Size(55, 22)
        Me.Cmb_MATRIX00.TabIndex = 48
        Me.Cmb_MATRIX00.Text = "1.0"
        Me.ToolTip1.SetToolTip(Me.Cmb_MATRIX00, "[0.0～1.0]の範囲で赤色を強調します。")
        Me.Cmb_MATRIX00.Visible = False
        '
        'Cmb_MATRIX11
        '
        Me.Cmb_MATRIX11.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_MATRIX11.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_MATRIX11.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_MATRIX11.FormattingEnabled = True
        Me.Cmb_MATRIX11.Items.AddRange(New Object() {"0.0", "0.1", "0.2", "0.3", "0.4", "0.5", "0.6", "0.7", "0.8", "0.9", "1.0"})
        Me.Cmb_MATRIX11.Location = New System.Drawing.Point(198, 17)
        Me.Cmb_MATRIX11.Name = "Cmb_MATRIX11"
        Me.Cmb_MATRIX11.Size = New System.Drawing.Size(55, 22)
        Me.Cmb_MATRIX11.TabIndex = 46
        Me.Cmb_MATRIX11.Text = "1.0"
        Me.ToolTip1.SetToolTip(Me.Cmb_MATRIX11, "[0.0～1.0]の範囲で緑色を強調します。")
        Me.Cmb_MATRIX11.Visible = False
        '
        'PictureBox_Base
        '
        Me.PictureBox_Base.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PictureBox_Base.InitialImage = Nothing
        Me.PictureBox_Base.Location = New System.Drawing.Point(530, 297)
        Me.PictureBox_Base.Name = "PictureBox_Base"
        Me.PictureBox_Base.Size = New System.Drawing.Size(212, 177)
        Me.PictureBox_Base.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox_Base.TabIndex = 795
        Me.PictureBox_Base.TabStop = False
        '
        'Check_Depart
        '
        Me.Check_Depart.AutoSize = True
        Me.Check_Depart.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Check_Depart.Location = New System.Drawing.Point(5, 5)
        Me.Check_Depart.Name = "Check_Depart"
        Me.Check_Depart.Size = New System.Drawing.Size(101, 18)
        Me.Check_Depart.TabIndex = 101
        Me.Check_Depart.Text = "部署囲い非表示"
        Me.ToolTip1.SetToolTip(Me.Check_Depart, "チェックで部署の囲いを消します。")
        Me.Check_Depart.UseVisualStyleBackColor = True
        '
        'Cmb_DevCode
        '
        Me.Cmb_DevCode.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_DevCode.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_DevCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_DevCode.FormattingEnabled = True
        Me.Cmb_DevCode.Items.AddRange(New Object() {"端末CD"})
        Me.Cmb_DevCode.Location = New System.Drawing.Point(109, 2)
        Me.Cmb_DevCode.Name = "Cmb_DevCode"
        Me.Cmb_DevCode.Size = New System.Drawing.Size(80, 25)
        Me.Cmb_DevCode.TabIndex = 1069
        Me.Cmb_DevCode.Text = "端末CD"
        Me.ToolTip1.SetToolTip(Me.Cmb_DevCode, "アイコンの上部に表示する項目を指定します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "端末CD、資産番号4桁、連続番号、空白の選択ができます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "※連続番号はShift+MouseMoveでアイコンを囲い設定できます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'PictureBox_Split
        '
        Me.PictureBox_Split.BackColor = System.Drawing.Color.White
        Me.PictureBox_Split.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox_Split.InitialImage = Nothing
        Me.PictureBox_Split.Location = New System.Drawing.Point(156, 259)
        Me.PictureBox_Split.Name = "PictureBox_Split"
        Me.PictureBox_Split.Size = New System.Drawing.Size(212, 177)
        Me.PictureBox_Split.TabIndex = 1020
        Me.PictureBox_Split.TabStop = False
        '
        'Panel_Base2
        '
        Me.Panel_Base2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel_Base2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_Base2.Location = New System.Drawing.Point(435, 220)
        Me.Panel_Base2.Name = "Panel_Base2"
        Me.Panel_Base2.Size = New System.Drawing.Size(129, 130)
        Me.Panel_Base2.TabIndex = 1030
        '
        'Label_Diagram
        '
        Me.Label_Diagram.AutoSize = True
        Me.Label_Diagram.BackColor = System.Drawing.Color.Lime
        Me.Label_Diagram.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_Diagram.Location = New System.Drawing.Point(49, 48)
        Me.Label_Diagram.Name = "Label_Diagram"
        Me.Label_Diagram.Size = New System.Drawing.Size(40, 14)
        Me.Label_Diagram.TabIndex = 1031
        Me.Label_Diagram.Text = "Label1"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.コメントクリアToolStripMenuItem, Me.ToolStripMenuItem9, Me.コメントクリアToolStripMenuItem1, Me.ToolStripMenuItem2, Me.移動情報の更新ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip4"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(157, 82)
        '
        'コメントクリアToolStripMenuItem
        '
        Me.コメントクリアToolStripMenuItem.Name = "コメントクリアToolStripMenuItem"
        Me.コメントクリアToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.コメントクリアToolStripMenuItem.Text = "部署移動モード"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(153, 6)
        '
        'コメントクリアToolStripMenuItem1
        '
        Me.コメントクリアToolStripMenuItem1.Name = "コメントクリアToolStripMenuItem1"
        Me.コメントクリアToolStripMenuItem1.Size = New System.Drawing.Size(156, 22)
        Me.コメントクリアToolStripMenuItem1.Text = "移動を元に戻す"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(153, 6)
        '
        '移動情報の更新ToolStripMenuItem
        '
        Me.移動情報の更新ToolStripMenuItem.Enabled = False
        Me.移動情報の更新ToolStripMenuItem.Name = "移動情報の更新ToolStripMenuItem"
        Me.移動情報の更新ToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.移動情報の更新ToolStripMenuItem.Text = "移動情報の更新"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.色設定ToolStripMenuItem, Me.透過率設定ToolStripMenuItem, Me.ToolStripMenuItem22, Me.ToolStripMenuItem23, Me.ToolStripMenuItem24, Me.ToolStripMenuItem21})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(150, 104)
        '
        '色設定ToolStripMenuItem
        '
        Me.色設定ToolStripMenuItem.Name = "色設定ToolStripMenuItem"
        Me.色設定ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.色設定ToolStripMenuItem.Text = "図面色設定"
        '
        '透過率設定ToolStripMenuItem
        '
        Me.透過率設定ToolStripMenuItem.Name = "透過率設定ToolStripMenuItem"
        Me.透過率設定ToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.透過率設定ToolStripMenuItem.Text = "透過率設定"
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        Me.ToolStripMenuItem22.Size = New System.Drawing.Size(146, 6)
        '
        'ToolStripMenuItem23
        '
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        Me.ToolStripMenuItem23.Size = New System.Drawing.Size(149, 22)
        Me.ToolStripMenuItem23.Text = "設定を戻す"
        '
        'ToolStripMenuItem24
        '
        Me.ToolStripMenuItem24.Name = "ToolStripMenuItem24"
        Me.ToolStripMenuItem24.Size = New System.Drawing.Size(146, 6)
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Enabled = False
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Size = New System.Drawing.Size(149, 22)
        Me.ToolStripMenuItem21.Text = "設定マスタ登録"
        '
        'Panel_button3
        '
        Me.Panel_button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel_button3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_button3.Controls.Add(Me.Cmb_DevCode)
        Me.Panel_button3.Controls.Add(Me.Cmb_RemarksDisp)
        Me.Panel_button3.Controls.Add(Me.Check_Depart)
        Me.Panel_button3.Location = New System.Drawing.Point(465, 2)
        Me.Panel_button3.Name = "Panel_button3"
        Me.Panel_button3.Size = New System.Drawing.Size(288, 32)
        Me.Panel_button3.TabIndex = 1038
        '
        'Cmb_RemarksDisp
        '
        Me.Cmb_RemarksDisp.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_RemarksDisp.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_RemarksDisp.FormattingEnabled = True
        Me.Cmb_RemarksDisp.Location = New System.Drawing.Point(197, 2)
        Me.Cmb_RemarksDisp.Name = "Cmb_RemarksDisp"
        Me.Cmb_RemarksDisp.Size = New System.Drawing.Size(79, 25)
        Me.Cmb_RemarksDisp.TabIndex = 102
        Me.Cmb_RemarksDisp.Text = "コメント１"
        '
        'TextBox2
        '
        Me.TextBox2.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox2.Location = New System.Drawing.Point(393, 365)
        Me.TextBox2.MaxLength = 50
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(150, 23)
        Me.TextBox2.TabIndex = 1039
        Me.TextBox2.Text = "text2"
        Me.TextBox2.Visible = False
        '
        'Label_GenData
        '
        Me.Label_GenData.BackColor = System.Drawing.Color.Red
        Me.Label_GenData.Font = New System.Drawing.Font("游ゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label_GenData.ForeColor = System.Drawing.Color.White
        Me.Label_GenData.Location = New System.Drawing.Point(296, 88)
        Me.Label_GenData.Name = "Label_GenData"
        Me.Label_GenData.Size = New System.Drawing.Size(386, 22)
        Me.Label_GenData.TabIndex = 1040
        Me.Label_GenData.Text = "Label_GenData"
        Me.Label_GenData.Visible = False
        '
        'SelectionTreeView
        '
        Me.SelectionTreeView.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SelectionTreeView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SelectionTreeView.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SelectionTreeView.Location = New System.Drawing.Point(12, 161)
        Me.SelectionTreeView.Name = "SelectionTreeView"
        Me.SelectionTreeView.Size = New System.Drawing.Size(180, 412)
        Me.SelectionTreeView.TabIndex = 1062
        '
        'CmbLocation
        '
        Me.CmbLocation.BackColor = System.Drawing.Color.LightGray
        Me.CmbLocation.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbLocation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbLocation.FormattingEnabled = True
        Me.CmbLocation.Location = New System.Drawing.Point(12, 128)
        Me.CmbLocation.Name = "CmbLocation"
        Me.CmbLocation.Size = New System.Drawing.Size(160, 27)
        Me.CmbLocation.TabIndex = 1063
        Me.CmbLocation.Text = "CmbLocation"
        '
        'Panel_button4
        '
        Me.Panel_button4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_button4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel_button4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_button4.Controls.Add(Me.Pf_JpegOutput)
        Me.Panel_button4.Controls.Add(Me.Pf_Print)
        Me.Panel_button4.Controls.Add(Me.pf_search)
        Me.Panel_button4.Location = New System.Drawing.Point(757, 2)
        Me.Panel_button4.Name = "Panel_button4"
        Me.Panel_button4.Size = New System.Drawing.Size(160, 32)
        Me.Panel_button4.TabIndex = 1064
        '
        'Pf_JpegOutput
        '
        Me.Pf_JpegOutput.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_JpegOutput.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_JpegOutput.ForeColor = System.Drawing.Color.Black
        Me.Pf_JpegOutput.Location = New System.Drawing.Point(104, 2)
        Me.Pf_JpegOutput.Name = "Pf_JpegOutput"
        Me.Pf_JpegOutput.Size = New System.Drawing.Size(43, 25)
        Me.Pf_JpegOutput.TabIndex = 1001
        Me.Pf_JpegOutput.Text = "出力"
        Me.Pf_JpegOutput.UseVisualStyleBackColor = False
        '
        'Pf_Print
        '
        Me.Pf_Print.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Print.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Print.ForeColor = System.Drawing.Color.Black
        Me.Pf_Print.Location = New System.Drawing.Point(56, 2)
        Me.Pf_Print.Name = "Pf_Print"
        Me.Pf_Print.Size = New System.Drawing.Size(43, 25)
        Me.Pf_Print.TabIndex = 1000
        Me.Pf_Print.Text = "印刷"
        Me.Pf_Print.UseVisualStyleBackColor = False
        '
        'ContextMenuStrip3
        '
        Me.ContextMenuStrip3.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripSeparator1, Me.ToolStripMenuItem3})
        Me.ContextMenuStrip3.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip3.Size = New System.Drawing.Size(123, 54)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem1.Text = "詳細入力"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(119, 6)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem3.Text = "微調整"
        '
        'ContextMenuStrip4
        '
        Me.ContextMenuStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.画像を保存ToolStripMenuItem})
        Me.ContextMenuStrip4.Name = "ContextMenuStrip4"
        Me.ContextMenuStrip4.Size = New System.Drawing.Size(158, 26)
        '
        '画像を保存ToolStripMenuItem
        '
        Me.画像を保存ToolStripMenuItem.Name = "画像を保存ToolStripMenuItem"
        Me.画像を保存ToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.画像を保存ToolStripMenuItem.Text = "表示イメージ出力"
        '
        'ContextMenuStrip5
        '
        Me.ContextMenuStrip5.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem8, Me.ToolStripMenuItem10, Me.ToolStripMenuItem11})
        Me.ContextMenuStrip5.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip5.Size = New System.Drawing.Size(167, 54)
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(166, 22)
        Me.ToolStripMenuItem8.Text = "アイコンコメント変更"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(163, 6)
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(166, 22)
        Me.ToolStripMenuItem11.Text = "アイコンコメント削除"
        '
        'ContextMenuStrip6
        '
        Me.ContextMenuStrip6.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.削除ToolStripMenuItem})
        Me.ContextMenuStrip6.Name = "ContextMenuStrip6"
        Me.ContextMenuStrip6.Size = New System.Drawing.Size(R_DepartCount, 26)
        '
        '削除ToolStripMenuItem
        '
        Me.削除ToolStripMenuItem.Name = "削除ToolStripMenuItem"
        Me.削除ToolStripMenuItem.Size = New System.Drawing.Size(98, 22)
        Me.削除ToolStripMenuItem.Text = "削除"
        '
        'DevArrangeFloorPlot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1166, 853)
        Me.Controls.Add(Me.Panel_button4)
        Me.Controls.Add(Me.CmbLocation)
        Me.Controls.Add(Me.SelectionTreeView)
        Me.Controls.Add(Me.Label_GenData)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Panel_button3)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Panel_button2)
        Me.Controls.Add(Me.Panel_button)
        Me.Controls.Add(Me.Label_Diagram)
        Me.Controls.Add(Me.Panel_Base2)
        Me.Controls.Add(Me.PictureBox_Split)
        Me.Controls.Add(Me.PictureBox_Base)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "DevArrangeFloorPlot"
        Me.Text = "1"
        Me.Panel_button.ResumeLayout(False)
        Me.Panel_button2.ResumeLayout(False)
        CType(Me.PictureBox_Base, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox_Split, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.Panel_button3.ResumeLayout(False)
        Me.Panel_button3.PerformLayout()
        Me.Panel_button4.ResumeLayout(False)
        Me.ContextMenuStrip3.ResumeLayout(False)
        Me.ContextMenuStrip4.ResumeLayout(False)
        Me.ContextMenuStrip5.ResumeLayout(False)
        Me.ContextMenuStrip6.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
