Partial Class DevArrangeFloorPreview
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel_button = New System.Windows.Forms.Panel()
        Me.Cmb_DeviceChange = New System.Windows.Forms.ComboBox()
        Me.PF_Filter = New System.Windows.Forms.Button()
        Me.Check_Smallicon1 = New System.Windows.Forms.CheckBox()
        Me.Pf_Close = New System.Windows.Forms.Button()
        Me.Pf_Floor = New System.Windows.Forms.Button()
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
        Me.Pf_RemarksSearch = New System.Windows.Forms.Button()
        Me.Cmb_RemarksDisp = New System.Windows.Forms.ComboBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Panel_button4 = New System.Windows.Forms.Panel()
        Me.Pf_Print = New System.Windows.Forms.Button()
        Me.Pf_JpegOutput = New System.Windows.Forms.Button()
        Me.ContextMenuStrip3 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip4 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.画像を保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureBox_Remarks = New System.Windows.Forms.PictureBox()
        Me.Pf_Remarks3 = New System.Windows.Forms.Button()
        Me.Pf_Remarks2 = New System.Windows.Forms.Button()
        Me.Pf_Remarks1 = New System.Windows.Forms.Button()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Pf_RemarksClose = New System.Windows.Forms.Button()
        Me.ContextMenuStrip5 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShapeHandleU = New System.Windows.Forms.Label()
        Me.ShapeHandleD = New System.Windows.Forms.Label()
        Me.ShapeHandleL = New System.Windows.Forms.Label()
        Me.ShapeHandleR = New System.Windows.Forms.Label()
        Me.ShapeFrameU = New System.Windows.Forms.Label()
        Me.ShapeFrameD = New System.Windows.Forms.Label()
        Me.ShapeFrameL = New System.Windows.Forms.Label()
        Me.ShapeFrameR = New System.Windows.Forms.Label()
        Me.ShapeMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Pf_Shape = New System.Windows.Forms.Button()
        Me.ShapeCenter = New System.Windows.Forms.Label()
        Me.PF_EditMode = New System.Windows.Forms.Button()
        Me.Cmb_DispScaling = New System.Windows.Forms.ComboBox()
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
        CType(Me.PictureBox_Remarks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_button
        '
        Me.Panel_button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_button.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel_button.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_button.Controls.Add(Me.Cmb_DeviceChange)
        Me.Panel_button.Controls.Add(Me.PF_Filter)
        Me.Panel_button.Controls.Add(Me.Check_Smallicon1)
        Me.Panel_button.Controls.Add(Me.Pf_Close)
        Me.Panel_button.Controls.Add(Me.Pf_Floor)
        Me.Panel_button.Location = New System.Drawing.Point(1072, 2)
        Me.Panel_button.Name = "Panel_button"
        Me.Panel_button.Size = New System.Drawing.Size(297, 32)
        Me.Panel_button.TabIndex = 790
        '
        'Cmb_DeviceChange
        '
        Me.Cmb_DeviceChange.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_DeviceChange.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_DeviceChange.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_DeviceChange.FormattingEnabled = True
        Me.Cmb_DeviceChange.Location = New System.Drawing.Point(121, 3)
        Me.Cmb_DeviceChange.Name = "Cmb_DeviceChange"
        Me.Cmb_DeviceChange.Size = New System.Drawing.Size(90, 23)
        Me.Cmb_DeviceChange.TabIndex = 1003
        Me.Cmb_DeviceChange.Text = "ｱｲｺﾝ切替1"
        '
        'PF_Filter
        '
        Me.PF_Filter.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.PF_Filter.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PF_Filter.ForeColor = System.Drawing.Color.Black
        Me.PF_Filter.Location = New System.Drawing.Point(217, 2)
        Me.PF_Filter.Name = "PF_Filter"
        Me.PF_Filter.Size = New System.Drawing.Size(43, 25)
        Me.PF_Filter.TabIndex = 1002
        Me.PF_Filter.Text = "絞込"
        Me.PF_Filter.UseVisualStyleBackColor = False
        '
        'Check_Smallicon1
        '
        Me.Check_Smallicon1.AutoSize = True
        Me.Check_Smallicon1.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Check_Smallicon1.Location = New System.Drawing.Point(3, 6)
        Me.Check_Smallicon1.Name = "Check_Smallicon1"
        Me.Check_Smallicon1.Size = New System.Drawing.Size(114, 18)
        Me.Check_Smallicon1.TabIndex = 1001
        Me.Check_Smallicon1.Text = "スモールアイコン表示"
        Me.ToolTip1.SetToolTip(Me.Check_Smallicon1, "チェックで自部署に配置された他の種類のアイコンを表示します。")
        Me.Check_Smallicon1.UseVisualStyleBackColor = True
        '
        'Pf_Close
        '
        Me.Pf_Close.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Close.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Close.ForeColor = System.Drawing.Color.Black
        Me.Pf_Close.Location = New System.Drawing.Point(266, 2)
        Me.Pf_Close.Name = "Pf_Close"
        Me.Pf_Close.Size = New System.Drawing.Size(25, 25)
        Me.Pf_Close.TabIndex = 999
        Me.Pf_Close.Text = "×"
        Me.Pf_Close.UseVisualStyleBackColor = False
        '
        'Pf_Floor
        '
        Me.Pf_Floor.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Floor.Enabled = False
        Me.Pf_Floor.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Floor.ForeColor = System.Drawing.Color.Black
        Me.Pf_Floor.Location = New System.Drawing.Point(3, 2)
        Me.Pf_Floor.Name = "Pf_Floor"
        Me.Pf_Floor.Size = New System.Drawing.Size(43, 25)
        Me.Pf_Floor.TabIndex = 303
        Me.Pf_Floor.Text = "フロア"
        Me.Pf_Floor.UseVisualStyleBackColor = False
        Me.Pf_Floor.Visible = False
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
        Me.Panel_button2.Location = New System.Drawing.Point(678, 2)
        Me.Panel_button2.Name = "Panel_button2"
        Me.Panel_button2.Size = New System.Drawing.Size(238, 32)
        Me.Panel_button2.TabIndex = 1037
        '
        'Cmb_MATRIX33
        '
        Me.Cmb_MATRIX33.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_MATRIX33.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_MATRIX33.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_MATRIX33.FormattingEnabled = True
        Me.Cmb_MATRIX33.Items.AddRange(New Object() {"0.0", "0.1", "0.2", "0.3", "0.4", "0.5", "0.6", "0.7", "0.8", "0.9", "1.0"})
        Me.Cmb_MATRIX33.Location = New System.Drawing.Point(107, 2)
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
        Me.Pf_SetBack.Location = New System.Drawing.Point(160, 2)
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
        Me.Pf_MatrixOnly.Location = New System.Drawing.Point(57, 2)
        Me.Pf_MatrixOnly.Name = "Pf_MatrixOnly"
        Me.Pf_MatrixOnly.Size = New System.Drawing.Size(50, 25)
        Me.Pf_MatrixOnly.TabIndex = 202
        Me.Pf_MatrixOnly.Text = "透過率"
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
        Me.Pf_Color.Size = New System.Drawing.Size(50, 25)
        Me.Pf_Color.TabIndex = 201
        Me.Pf_Color.Text = "図面色"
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
        Me.Check_Depart.Size = New System.Drawing.Size(81, 18)
        Me.Check_Depart.TabIndex = 101
        Me.Check_Depart.Text = "部署非表示"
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
        Me.Cmb_DevCode.Location = New System.Drawing.Point(91, 2)
        Me.Cmb_DevCode.Name = "Cmb_DevCode"
        Me.Cmb_DevCode.Size = New System.Drawing.Size(80, 25)
        Me.Cmb_DevCode.TabIndex = 1068
        Me.Cmb_DevCode.Text = "端末CD"
        Me.ToolTip1.SetToolTip(Me.Cmb_DevCode, "アイコンの上部に表示する項目を指定します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "端末CD、資産番号4桁、連続番号、空白の選択ができます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "※連続番号はS" &
                "hift+MouseMoveでアイコンを囲い設定できます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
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
        Me.Panel_button3.Controls.Add(Me.Pf_RemarksSearch)
        Me.Panel_button3.Controls.Add(Me.Cmb_RemarksDisp)
        Me.Panel_button3.Controls.Add(Me.Cmb_DevCode)
        Me.Panel_button3.Controls.Add(Me.Check_Depart)
        Me.Panel_button3.Location = New System.Drawing.Point(362, 2)
        Me.Panel_button3.Name = "Panel_button3"
        Me.Panel_button3.Size = New System.Drawing.Size(314, 32)
        Me.Panel_button3.TabIndex = 1038
        '
        'Pf_RemarksSearch
        '
        Me.Pf_RemarksSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_RemarksSearch.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_RemarksSearch.ForeColor = System.Drawing.Color.Black
        Me.Pf_RemarksSearch.Location = New System.Drawing.Point(177, 2)
        Me.Pf_RemarksSearch.Name = "Pf_RemarksSearch"
        Me.Pf_RemarksSearch.Size = New System.Drawing.Size(51, 25)
        Me.Pf_RemarksSearch.TabIndex = 1069
        Me.Pf_RemarksSearch.Text = "コメント"
        Me.Pf_RemarksSearch.UseVisualStyleBackColor = False
        '
        'Cmb_RemarksDisp
        '
        Me.Cmb_RemarksDisp.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_RemarksDisp.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_RemarksDisp.FormattingEnabled = True
        Me.Cmb_RemarksDisp.Location = New System.Drawing.Point(228, 2)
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
        'Panel_button4
        '
        Me.Panel_button4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_button4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel_button4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_button4.Controls.Add(Me.Pf_Print)
        Me.Panel_button4.Controls.Add(Me.Pf_JpegOutput)
        Me.Panel_button4.Location = New System.Drawing.Point(918, 2)
        Me.Panel_button4.Name = "Panel_button4"
        Me.Panel_button4.Size = New System.Drawing.Size(152, 32)
        Me.Panel_button4.TabIndex = 1064
        '
        'Pf_Print
        '
        Me.Pf_Print.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Print.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Print.ForeColor = System.Drawing.Color.Black
        Me.Pf_Print.Location = New System.Drawing.Point(9, 2)
        Me.Pf_Print.Name = "Pf_Print"
        Me.Pf_Print.Size = New System.Drawing.Size(60, 25)
        Me.Pf_Print.TabIndex = 1002
        Me.Pf_Print.Text = "印刷"
        Me.Pf_Print.UseVisualStyleBackColor = False
        '
        'Pf_JpegOutput
        '
        Me.Pf_JpegOutput.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_JpegOutput.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_JpegOutput.ForeColor = System.Drawing.Color.Black
        Me.Pf_JpegOutput.Location = New System.Drawing.Point(80, 2)
        Me.Pf_JpegOutput.Name = "Pf_JpegOutput"
        Me.Pf_JpegOutput.Size = New System.Drawing.Size(60, 25)
        Me.Pf_JpegOutput.TabIndex = 1003
        Me.Pf_JpegOutput.Text = "出力"
        Me.Pf_JpegOutput.UseVisualStyleBackColor = False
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
        'PictureBox_Remarks
        '
        Me.PictureBox_Remarks.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PictureBox_Remarks.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox_Remarks.Location = New System.Drawing.Point(902, 161)
        Me.PictureBox_Remarks.Name = "PictureBox_Remarks"
        Me.PictureBox_Remarks.Size = New System.Drawing.Size(100, 50)
        Me.PictureBox_Remarks.TabIndex = 1065
        Me.PictureBox_Remarks.TabStop = False
        '
        'Pf_Remarks3
        '
        Me.Pf_Remarks3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Remarks3.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Remarks3.ForeColor = System.Drawing.Color.Black
        Me.Pf_Remarks3.Location = New System.Drawing.Point(974, 128)
        Me.Pf_Remarks3.Name = "Pf_Remarks3"
        Me.Pf_Remarks3.Size = New System.Drawing.Size(40, 30)
        Me.Pf_Remarks3.TabIndex = 1069
        Me.Pf_Remarks3.Text = "otherｺﾒﾝﾄ"
        Me.Pf_Remarks3.UseVisualStyleBackColor = False
        '
        'Pf_Remarks2
        '
        Me.Pf_Remarks2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Remarks2.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Remarks2.ForeColor = System.Drawing.Color.Black
        Me.Pf_Remarks2.Location = New System.Drawing.Point(938, 128)
        Me.Pf_Remarks2.Name = "Pf_Remarks2"
        Me.Pf_Remarks2.Size = New System.Drawing.Size(40, 30)
        Me.Pf_Remarks2.TabIndex = 1068
        Me.Pf_Remarks2.Text = "Soft ｺﾒﾝﾄ"
        Me.Pf_Remarks2.UseVisualStyleBackColor = False
        '
        'Pf_Remarks1
        '
        Me.Pf_Remarks1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Remarks1.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Remarks1.ForeColor = System.Drawing.Color.Black
        Me.Pf_Remarks1.Location = New System.Drawing.Point(902, 128)
        Me.Pf_Remarks1.Name = "Pf_Remarks1"
        Me.Pf_Remarks1.Size = New System.Drawing.Size(40, 30)
        Me.Pf_Remarks1.TabIndex = 1067
        Me.Pf_Remarks1.Text = "Hard ｺﾒﾝﾄ"
        Me.Pf_Remarks1.UseVisualStyleBackColor = False
        '
        'TextBox5
        '
        Me.TextBox5.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox5.Location = New System.Drawing.Point(1008, 184)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(56, 27)
        Me.TextBox5.TabIndex = 1070
        Me.TextBox5.Text = "Text5"
        '
        'Pf_RemarksClose
        '
        Me.Pf_RemarksClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_RemarksClose.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_RemarksClose.ForeColor = System.Drawing.Color.Black
        Me.Pf_RemarksClose.Location = New System.Drawing.Point(1020, 128)
        Me.Pf_RemarksClose.Name = "Pf_RemarksClose"
        Me.Pf_RemarksClose.Size = New System.Drawing.Size(25, 25)
        Me.Pf_RemarksClose.TabIndex = 1071
        Me.Pf_RemarksClose.Text = "－"
        Me.Pf_RemarksClose.UseVisualStyleBackColor = False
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
        'ShapeHandleU
        '
        Me.ShapeHandleU.BackColor = System.Drawing.Color.Gold
        Me.ShapeHandleU.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ShapeHandleU.Cursor = System.Windows.Forms.Cursors.SizeNS
        Me.ShapeHandleU.Location = New System.Drawing.Point(123, 89)
        Me.ShapeHandleU.Name = "ShapeHandleU"
        Me.ShapeHandleU.Size = New System.Drawing.Size(10, 10)
        Me.ShapeHandleU.TabIndex = 1072
        Me.ShapeHandleU.Visible = False
        '
        'ShapeHandleD
        '
        Me.ShapeHandleD.BackColor = System.Drawing.Color.Gold
        Me.ShapeHandleD.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ShapeHandleD.Cursor = System.Windows.Forms.Cursors.SizeNS
        Me.ShapeHandleD.Location = New System.Drawing.Point(124, 190)
        Me.ShapeHandleD.Name = "ShapeHandleD"
        Me.ShapeHandleD.Size = New System.Drawing.Size(10, 10)
        Me.ShapeHandleD.TabIndex = 1073
        Me.ShapeHandleD.Visible = False
        '
        'ShapeHandleL
        '
        Me.ShapeHandleL.BackColor = System.Drawing.Color.Gold
        Me.ShapeHandleL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ShapeHandleL.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.ShapeHandleL.Location = New System.Drawing.Point(75, 139)
        Me.ShapeHandleL.Name = "ShapeHandleL"
        Me.ShapeHandleL.Size = New System.Drawing.Size(10, 10)
        Me.ShapeHandleL.TabIndex = 1074
        Me.ShapeHandleL.Visible = False
        '
        'ShapeHandleR
        '
        Me.ShapeHandleR.BackColor = System.Drawing.Color.Gold
        Me.ShapeHandleR.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ShapeHandleR.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.ShapeHandleR.Location = New System.Drawing.Point(173, 139)
        Me.ShapeHandleR.Name = "ShapeHandleR"
        Me.ShapeHandleR.Size = New System.Drawing.Size(10, 10)
        Me.ShapeHandleR.TabIndex = 1075
        Me.ShapeHandleR.Visible = False
        '
        'ShapeFrameU
        '
        Me.ShapeFrameU.BackColor = System.Drawing.Color.Silver
        Me.ShapeFrameU.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ShapeFrameU.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShapeFrameU.Location = New System.Drawing.Point(80, 94)
        Me.ShapeFrameU.Name = "ShapeFrameU"
        Me.ShapeFrameU.Size = New System.Drawing.Size(100, 2)
        Me.ShapeFrameU.TabIndex = 1076
        Me.ShapeFrameU.Visible = False
        '
        'ShapeFrameD
        '
        Me.ShapeFrameD.BackColor = System.Drawing.Color.Silver
        Me.ShapeFrameD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ShapeFrameD.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShapeFrameD.Location = New System.Drawing.Point(80, 193)
        Me.ShapeFrameD.Name = "ShapeFrameD"
        Me.ShapeFrameD.Size = New System.Drawing.Size(100, 2)
        Me.ShapeFrameD.TabIndex = 1077
        Me.ShapeFrameD.Visible = False
        '
        'ShapeFrameL
        '
        Me.ShapeFrameL.BackColor = System.Drawing.Color.Silver
        Me.ShapeFrameL.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ShapeFrameL.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShapeFrameL.Location = New System.Drawing.Point(80, 94)
        Me.ShapeFrameL.Name = "ShapeFrameL"
        Me.ShapeFrameL.Size = New System.Drawing.Size(2, 100)
        Me.ShapeFrameL.TabIndex = 1078
        Me.ShapeFrameL.Visible = False
        '
        'ShapeFrameR
        '
        Me.ShapeFrameR.BackColor = System.Drawing.Color.Silver
        Me.ShapeFrameR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ShapeFrameR.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShapeFrameR.Location = New System.Drawing.Point(177, 95)
        Me.ShapeFrameR.Name = "ShapeFrameR"
        Me.ShapeFrameR.Size = New System.Drawing.Size(2, 100)
        Me.ShapeFrameR.TabIndex = 1079
        Me.ShapeFrameR.Visible = False
        '
        'ShapeMenu
        '
        Me.ShapeMenu.Name = "ShapeMenu"
        Me.ShapeMenu.Size = New System.Drawing.Size(61, 4)
        '
        'Pf_Shape
        '
        Me.Pf_Shape.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Pf_Shape.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Shape.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Shape.ForeColor = System.Drawing.Color.Black
        Me.Pf_Shape.Location = New System.Drawing.Point(290, 3)
        Me.Pf_Shape.Name = "Pf_Shape"
        Me.Pf_Shape.Size = New System.Drawing.Size(69, 29)
        Me.Pf_Shape.TabIndex = 1080
        Me.Pf_Shape.Text = "図形配置"
        Me.Pf_Shape.UseVisualStyleBackColor = False
        '
        'ShapeCenter
        '
        Me.ShapeCenter.BackColor = System.Drawing.Color.Pink
        Me.ShapeCenter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ShapeCenter.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.ShapeCenter.Location = New System.Drawing.Point(102, 115)
        Me.ShapeCenter.Name = "ShapeCenter"
        Me.ShapeCenter.Size = New System.Drawing.Size(10, 10)
        Me.ShapeCenter.TabIndex = 1081
        Me.ShapeCenter.Visible = False
        '
        'PF_EditMode
        '
        Me.PF_EditMode.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.PF_EditMode.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PF_EditMode.ForeColor = System.Drawing.Color.Black
        Me.PF_EditMode.Location = New System.Drawing.Point(81, 3)
        Me.PF_EditMode.Name = "PF_EditMode"
        Me.PF_EditMode.Size = New System.Drawing.Size(74, 29)
        Me.PF_EditMode.TabIndex = 1085
        Me.PF_EditMode.Text = "編集モード"
        Me.PF_EditMode.UseVisualStyleBackColor = False
        '
        'Cmb_DispScaling
        '
        Me.Cmb_DispScaling.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_DispScaling.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_DispScaling.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_DispScaling.FormattingEnabled = True
        Me.Cmb_DispScaling.Location = New System.Drawing.Point(5, 5)
        Me.Cmb_DispScaling.Name = "Cmb_DispScaling"
        Me.Cmb_DispScaling.Size = New System.Drawing.Size(72, 25)
        Me.Cmb_DispScaling.TabIndex = 1084
        Me.Cmb_DispScaling.Text = "100%"
        '
        'DevArrangeFloorPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1369, 853)
        Me.Controls.Add(Me.PF_EditMode)
        Me.Controls.Add(Me.Cmb_DispScaling)
        Me.Controls.Add(Me.ShapeCenter)
        Me.Controls.Add(Me.Pf_Shape)
        Me.Controls.Add(Me.ShapeHandleD)
        Me.Controls.Add(Me.ShapeHandleL)
        Me.Controls.Add(Me.ShapeHandleU)
        Me.Controls.Add(Me.ShapeHandleR)
        Me.Controls.Add(Me.ShapeFrameR)
        Me.Controls.Add(Me.ShapeFrameL)
        Me.Controls.Add(Me.ShapeFrameD)
        Me.Controls.Add(Me.ShapeFrameU)
        Me.Controls.Add(Me.Panel_button)
        Me.Controls.Add(Me.Pf_RemarksClose)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.Pf_Remarks3)
        Me.Controls.Add(Me.Pf_Remarks2)
        Me.Controls.Add(Me.Pf_Remarks1)
        Me.Controls.Add(Me.PictureBox_Remarks)
        Me.Controls.Add(Me.Panel_button4)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Panel_button3)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Panel_button2)
        Me.Controls.Add(Me.Label_Diagram)
        Me.Controls.Add(Me.Panel_Base2)
        Me.Controls.Add(Me.PictureBox_Split)
        Me.Controls.Add(Me.PictureBox_Base)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "DevArrangeFloorPreview"
        Me.Text = "1"
        Me.Panel_button.ResumeLayout(False)
        Me.Panel_button.PerformLayout()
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
        CType(Me.PictureBox_Remarks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip5.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
