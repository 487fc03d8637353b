Partial Class MeReplenish
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Pf_OK = New System.Windows.Forms.Button()
        Me.Pf_Close = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtUser = New System.Windows.Forms.TextBox()
        Me.LblUser = New System.Windows.Forms.Label()
        Me.LblDepart = New System.Windows.Forms.Label()
        Me.LblRoom = New System.Windows.Forms.Label()
        Me.LblDevice = New System.Windows.Forms.Label()
        Me.TxtDevice = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LblDeviceDetail = New System.Windows.Forms.Label()
        Me.LblAssetNo = New System.Windows.Forms.Label()
        Me.TxtDate = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.BtnMonthPrev = New System.Windows.Forms.Button()
        Me.BtnMonthNext = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PnlCalendar1 = New System.Windows.Forms.Panel()
        Me.LblMonth1_E = New System.Windows.Forms.Label()
        Me.LblMonth1 = New System.Windows.Forms.Label()
        Me.LblYear1 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Pic1 = New System.Windows.Forms.PictureBox()
        Me.Pic2 = New System.Windows.Forms.PictureBox()
        Me.Pic3 = New System.Windows.Forms.PictureBox()
        Me.Pic4 = New System.Windows.Forms.PictureBox()
        Me.Pic5 = New System.Windows.Forms.PictureBox()
        Me.Pic6 = New System.Windows.Forms.PictureBox()
        Me.Pic37 = New System.Windows.Forms.PictureBox()
        Me.Pic7 = New System.Windows.Forms.PictureBox()
        Me.Pic36 = New System.Windows.Forms.PictureBox()
        Me.Pic8 = New System.Windows.Forms.PictureBox()
        Me.Pic35 = New System.Windows.Forms.PictureBox()
        Me.Pic9 = New System.Windows.Forms.PictureBox()
        Me.Pic34 = New System.Windows.Forms.PictureBox()
        Me.Pic10 = New System.Windows.Forms.PictureBox()
        Me.Pic33 = New System.Windows.Forms.PictureBox()
        Me.Pic11 = New System.Windows.Forms.PictureBox()
        Me.Pic32 = New System.Windows.Forms.PictureBox()
        Me.Pic12 = New System.Windows.Forms.PictureBox()
        Me.Pic31 = New System.Windows.Forms.PictureBox()
        Me.Pic13 = New System.Windows.Forms.PictureBox()
        Me.Pic30 = New System.Windows.Forms.PictureBox()
        Me.Pic14 = New System.Windows.Forms.PictureBox()
        Me.Pic29 = New System.Windows.Forms.PictureBox()
        Me.Pic15 = New System.Windows.Forms.PictureBox()
        Me.Pic28 = New System.Windows.Forms.PictureBox()
        Me.Pic16 = New System.Windows.Forms.PictureBox()
        Me.Pic27 = New System.Windows.Forms.PictureBox()
        Me.Pic17 = New System.Windows.Forms.PictureBox()
        Me.Pic26 = New System.Windows.Forms.PictureBox()
        Me.Pic18 = New System.Windows.Forms.PictureBox()
        Me.Pic25 = New System.Windows.Forms.PictureBox()
        Me.Pic19 = New System.Windows.Forms.PictureBox()
        Me.Pic24 = New System.Windows.Forms.PictureBox()
        Me.Pic20 = New System.Windows.Forms.PictureBox()
        Me.Pic23 = New System.Windows.Forms.PictureBox()
        Me.Pic21 = New System.Windows.Forms.PictureBox()
        Me.Pic22 = New System.Windows.Forms.PictureBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GridMain = New System.Windows.Forms.DataGridView()
        Me.PnlGridFooter = New System.Windows.Forms.Panel()
        Me.LblTotalPrice = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtComment = New System.Windows.Forms.TextBox()
        Me.LblGridFooter = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.GridMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextTimeMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TxtTime1 = New System.Windows.Forms.TextBox()
        Me.TxtTime2 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnTime1 = New System.Windows.Forms.Button()
        Me.BtnTime2 = New System.Windows.Forms.Button()
        Me.PnlCalendar1.SuspendLayout()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic37, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic36, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic35, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic34, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic33, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic31, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic30, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic29, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic28, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic27, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic26, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic25, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic19, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic24, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic23, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic21, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic22, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlGridFooter.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextTimeMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'Pf_OK
        '
        Me.Pf_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Pf_OK.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_OK.Location = New System.Drawing.Point(1023, 1)
        Me.Pf_OK.Name = "Pf_OK"
        Me.Pf_OK.Size = New System.Drawing.Size(62, 34)
        Me.Pf_OK.TabIndex = 101
        Me.Pf_OK.Text = "保存"
        Me.Pf_OK.UseVisualStyleBackColor = True
        '
        'Pf_Close
        '
        Me.Pf_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Pf_Close.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Close.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Close.ForeColor = System.Drawing.Color.Black
        Me.Pf_Close.Location = New System.Drawing.Point(1095, 0)
        Me.Pf_Close.Name = "Pf_Close"
        Me.Pf_Close.Size = New System.Drawing.Size(38, 35)
        Me.Pf_Close.TabIndex = 102
        Me.Pf_Close.Text = "×"
        Me.Pf_Close.UseVisualStyleBackColor = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(591, 1)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(45, 19)
        Me.TextBox1.TabIndex = 1002
        Me.TextBox1.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.LightYellow
        Me.Label1.Font = New System.Drawing.Font("Meiryo UI", 11.25!)
        Me.Label1.Location = New System.Drawing.Point(11, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(94, 23)
        Me.Label1.TabIndex = 1003
        Me.Label1.Text = "補充者"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtUser
        '
        Me.TxtUser.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtUser.Location = New System.Drawing.Point(108, 24)
        Me.TxtUser.Name = "TxtUser"
        Me.TxtUser.Size = New System.Drawing.Size(91, 23)
        Me.TxtUser.TabIndex = 1
        '
        'LblUser
        '
        Me.LblUser.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.LblUser.Font = New System.Drawing.Font("Meiryo UI", 11.25!)
        Me.LblUser.Location = New System.Drawing.Point(205, 24)
        Me.LblUser.Name = "LblUser"
        Me.LblUser.Size = New System.Drawing.Size(180, 23)
        Me.LblUser.TabIndex = 1005
        Me.LblUser.Text = "ＮＮＮＮＮＮＮＮＮＮＮＮＮＮ"
        Me.LblUser.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblDepart
        '
        Me.LblDepart.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.LblDepart.Font = New System.Drawing.Font("Meiryo UI", 11.25!)
        Me.LblDepart.Location = New System.Drawing.Point(688, 82)
        Me.LblDepart.Name = "LblDepart"
        Me.LblDepart.Size = New System.Drawing.Size(272, 23)
        Me.LblDepart.TabIndex = 1008
        Me.LblDepart.Text = "ＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮ"
        Me.LblDepart.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblRoom
        '
        Me.LblRoom.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.LblRoom.Font = New System.Drawing.Font("Meiryo UI", 11.25!)
        Me.LblRoom.Location = New System.Drawing.Point(688, 109)
        Me.LblRoom.Name = "LblRoom"
        Me.LblRoom.Size = New System.Drawing.Size(272, 23)
        Me.LblRoom.TabIndex = 1011
        Me.LblRoom.Text = "ＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮ"
        Me.LblRoom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblDevice
        '
        Me.LblDevice.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.LblDevice.Font = New System.Drawing.Font("Meiryo UI", 11.25!)
        Me.LblDevice.Location = New System.Drawing.Point(283, 82)
        Me.LblDevice.Name = "LblDevice"
        Me.LblDevice.Size = New System.Drawing.Size(272, 23)
        Me.LblDevice.TabIndex = 1014
        Me.LblDevice.Text = "ＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮ"
        Me.LblDevice.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtDevice
        '
        Me.TxtDevice.Font = New System.Drawing.Font("MS UI Gothic", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtDevice.Location = New System.Drawing.Point(108, 82)
        Me.TxtDevice.Name = "TxtDevice"
        Me.TxtDevice.Size = New System.Drawing.Size(157, 34)
        Me.TxtDevice.TabIndex = 4
        Me.TxtDevice.Text = "12345678"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.LightYellow
        Me.Label5.Font = New System.Drawing.Font("Meiryo UI", 11.25!)
        Me.Label5.Location = New System.Drawing.Point(11, 81)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(94, 35)
        Me.Label5.TabIndex = 1012
        Me.Label5.Text = "機器コード"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblDeviceDetail
        '
        Me.LblDeviceDetail.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.LblDeviceDetail.Font = New System.Drawing.Font("Meiryo UI", 11.25!)
        Me.LblDeviceDetail.Location = New System.Drawing.Point(283, 109)
        Me.LblDeviceDetail.Name = "LblDeviceDetail"
        Me.LblDeviceDetail.Size = New System.Drawing.Size(272, 23)
        Me.LblDeviceDetail.TabIndex = 1015
        Me.LblDeviceDetail.Text = "ＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮＮ"
        Me.LblDeviceDetail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblAssetNo
        '
        Me.LblAssetNo.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.LblAssetNo.Font = New System.Drawing.Font("Meiryo UI", 11.25!)
        Me.LblAssetNo.Location = New System.Drawing.Point(565, 82)
        Me.LblAssetNo.Name = "LblAssetNo"
        Me.LblAssetNo.Size = New System.Drawing.Size(113, 23)
        Me.LblAssetNo.TabIndex = 1017
        Me.LblAssetNo.Text = "XXXXXXXXXX"
        Me.LblAssetNo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtDate
        '
        Me.TxtDate.BackColor = System.Drawing.Color.White
        Me.TxtDate.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtDate.Location = New System.Drawing.Point(108, 147)
        Me.TxtDate.Name = "TxtDate"
        Me.TxtDate.ReadOnly = True
        Me.TxtDate.Size = New System.Drawing.Size(116, 23)
        Me.TxtDate.TabIndex = 21
        Me.TxtDate.Text = "22/11/09 (水)"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.LightYellow
        Me.Label9.Font = New System.Drawing.Font("Meiryo UI", 11.25!)
        Me.Label9.Location = New System.Drawing.Point(11, 147)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(94, 23)
        Me.Label9.TabIndex = 1021
        Me.Label9.Text = "補充日付"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnMonthPrev
        '
        Me.BtnMonthPrev.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnMonthPrev.Location = New System.Drawing.Point(165, 0)
        Me.BtnMonthPrev.Name = "BtnMonthPrev"
        Me.BtnMonthPrev.Size = New System.Drawing.Size(59, 23)
        Me.BtnMonthPrev.TabIndex = 31
        Me.BtnMonthPrev.Text = "〈 前月"
        Me.BtnMonthPrev.UseVisualStyleBackColor = True
        '
        'BtnMonthNext
        '
        Me.BtnMonthNext.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnMonthNext.Location = New System.Drawing.Point(223, 0)
        Me.BtnMonthNext.Name = "BtnMonthNext"
        Me.BtnMonthNext.Size = New System.Drawing.Size(59, 23)
        Me.BtnMonthNext.TabIndex = 32
        Me.BtnMonthNext.Text = "次月 〉"
        Me.BtnMonthNext.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.Location = New System.Drawing.Point(283, 59)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(144, 19)
        Me.Label15.TabIndex = 1041
        Me.Label15.Text = "機器名称／詳細名称"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(565, 59)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 19)
        Me.Label6.TabIndex = 1044
        Me.Label6.Text = "資産番号"
        '
        'PnlCalendar1
        '
        Me.PnlCalendar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.PnlCalendar1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlCalendar1.Controls.Add(Me.LblMonth1_E)
        Me.PnlCalendar1.Controls.Add(Me.LblMonth1)
        Me.PnlCalendar1.Controls.Add(Me.LblYear1)
        Me.PnlCalendar1.Controls.Add(Me.Label10)
        Me.PnlCalendar1.Controls.Add(Me.Label11)
        Me.PnlCalendar1.Controls.Add(Me.Label12)
        Me.PnlCalendar1.Controls.Add(Me.Label14)
        Me.PnlCalendar1.Controls.Add(Me.Label17)
        Me.PnlCalendar1.Controls.Add(Me.Label18)
        Me.PnlCalendar1.Controls.Add(Me.Label19)
        Me.PnlCalendar1.Controls.Add(Me.Pic1)
        Me.PnlCalendar1.Controls.Add(Me.Pic2)
        Me.PnlCalendar1.Controls.Add(Me.Pic3)
        Me.PnlCalendar1.Controls.Add(Me.Pic4)
        Me.PnlCalendar1.Controls.Add(Me.BtnMonthNext)
        Me.PnlCalendar1.Controls.Add(Me.Pic5)
        Me.PnlCalendar1.Controls.Add(Me.BtnMonthPrev)
        Me.PnlCalendar1.Controls.Add(Me.Pic6)
        Me.PnlCalendar1.Controls.Add(Me.Pic37)
        Me.PnlCalendar1.Controls.Add(Me.Pic7)
        Me.PnlCalendar1.Controls.Add(Me.Pic36)
        Me.PnlCalendar1.Controls.Add(Me.Pic8)
        Me.PnlCalendar1.Controls.Add(Me.Pic35)
        Me.PnlCalendar1.Controls.Add(Me.Pic9)
        Me.PnlCalendar1.Controls.Add(Me.Pic34)
        Me.PnlCalendar1.Controls.Add(Me.Pic10)
        Me.PnlCalendar1.Controls.Add(Me.Pic33)
        Me.PnlCalendar1.Controls.Add(Me.Pic11)
        Me.PnlCalendar1.Controls.Add(Me.Pic32)
        Me.PnlCalendar1.Controls.Add(Me.Pic12)
        Me.PnlCalendar1.Controls.Add(Me.Pic31)
        Me.PnlCalendar1.Controls.Add(Me.Pic13)
        Me.PnlCalendar1.Controls.Add(Me.Pic30)
        Me.PnlCalendar1.Controls.Add(Me.Pic14)
        Me.PnlCalendar1.Controls.Add(Me.Pic29)
        Me.PnlCalendar1.Controls.Add(Me.Pic15)
        Me.PnlCalendar1.Controls.Add(Me.Pic28)
        Me.PnlCalendar1.Controls.Add(Me.Pic16)
        Me.PnlCalendar1.Controls.Add(Me.Pic27)
        Me.PnlCalendar1.Controls.Add(Me.Pic17)
        Me.PnlCalendar1.Controls.Add(Me.Pic26)
        Me.PnlCalendar1.Controls.Add(Me.Pic18)
        Me.PnlCalendar1.Controls.Add(Me.Pic25)
        Me.PnlCalendar1.Controls.Add(Me.Pic19)
        Me.PnlCalendar1.Controls.Add(Me.Pic24)
        Me.PnlCalendar1.Controls.Add(Me.Pic20)
        Me.PnlCalendar1.Controls.Add(Me.Pic23)
        Me.PnlCalendar1.Controls.Add(Me.Pic21)
        Me.PnlCalendar1.Controls.Add(Me.Pic22)
        Me.PnlCalendar1.Location = New System.Drawing.Point(15, 185)
        Me.PnlCalendar1.Name = "PnlCalendar1"
        Me.PnlCalendar1.Size = New System.Drawing.Size(292, 238)
        Me.PnlCalendar1.TabIndex = 1045
        '
        'LblMonth1_E
        '
        Me.LblMonth1_E.Font = New System.Drawing.Font("Times New Roman", 18.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMonth1_E.ForeColor = System.Drawing.Color.Gray
        Me.LblMonth1_E.Location = New System.Drawing.Point(111, 206)
        Me.LblMonth1_E.Name = "LblMonth1_E"
        Me.LblMonth1_E.Size = New System.Drawing.Size(171, 26)
        Me.LblMonth1_E.TabIndex = 51
        Me.LblMonth1_E.Text = "March"
        Me.LblMonth1_E.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblMonth1
        '
        Me.LblMonth1.Font = New System.Drawing.Font("游ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblMonth1.Location = New System.Drawing.Point(82, 2)
        Me.LblMonth1.Name = "LblMonth1"
        Me.LblMonth1.Size = New System.Drawing.Size(53, 19)
        Me.LblMonth1.TabIndex = 50
        Me.LblMonth1.Text = "99 月"
        Me.LblMonth1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblYear1
        '
        Me.LblYear1.Font = New System.Drawing.Font("游ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblYear1.Location = New System.Drawing.Point(5, 2)
        Me.LblYear1.Name = "LblYear1"
        Me.LblYear1.Size = New System.Drawing.Size(71, 19)
        Me.LblYear1.TabIndex = 49
        Me.LblYear1.Text = "9999 年"
        Me.LblYear1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label10.Font = New System.Drawing.Font("游ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Blue
        Me.Label10.Location = New System.Drawing.Point(244, 23)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(41, 18)
        Me.Label10.TabIndex = 48
        Me.Label10.Text = "土"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label11.Font = New System.Drawing.Font("游ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(204, 23)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(41, 18)
        Me.Label11.TabIndex = 47
        Me.Label11.Text = "金"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label12.Font = New System.Drawing.Font("游ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(164, 23)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(41, 18)
        Me.Label12.TabIndex = 46
        Me.Label12.Text = "木"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label14.Font = New System.Drawing.Font("游ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.Location = New System.Drawing.Point(124, 23)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(41, 18)
        Me.Label14.TabIndex = 45
        Me.Label14.Text = "水"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Label17.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label17.Font = New System.Drawing.Font("游ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label17.Location = New System.Drawing.Point(84, 23)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(41, 18)
        Me.Label17.TabIndex = 44
        Me.Label17.Text = "火"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Label18.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label18.Font = New System.Drawing.Font("游ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label18.Location = New System.Drawing.Point(44, 23)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(41, 18)
        Me.Label18.TabIndex = 43
        Me.Label18.Text = "月"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.Label19.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label19.Font = New System.Drawing.Font("游ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Red
        Me.Label19.Location = New System.Drawing.Point(4, 23)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(41, 18)
        Me.Label19.TabIndex = 42
        Me.Label19.Text = "日"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Pic1
        '
        Me.Pic1.BackColor = System.Drawing.Color.LightYellow
        Me.Pic1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic1.Location = New System.Drawing.Point(4, 40)
        Me.Pic1.Name = "Pic1"
        Me.Pic1.Size = New System.Drawing.Size(41, 33)
        Me.Pic1.TabIndex = 0
        Me.Pic1.TabStop = False
        '
        'Pic2
        '
        Me.Pic2.BackColor = System.Drawing.Color.LightYellow
        Me.Pic2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic2.Location = New System.Drawing.Point(44, 40)
        Me.Pic2.Name = "Pic2"
        Me.Pic2.Size = New System.Drawing.Size(41, 33)
        Me.Pic2.TabIndex = 1
        Me.Pic2.TabStop = False
        '
        'Pic3
        '
        Me.Pic3.BackColor = System.Drawing.Color.LightYellow
        Me.Pic3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic3.Location = New System.Drawing.Point(84, 40)
        Me.Pic3.Name = "Pic3"
        Me.Pic3.Size = New System.Drawing.Size(41, 33)
        Me.Pic3.TabIndex = 2
        Me.Pic3.TabStop = False
        '
        'Pic4
        '
        Me.Pic4.BackColor = System.Drawing.Color.LightYellow
        Me.Pic4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic4.Location = New System.Drawing.Point(124, 40)
        Me.Pic4.Name = "Pic4"
        Me.Pic4.Size = New System.Drawing.Size(41, 33)
        Me.Pic4.TabIndex = 3
        Me.Pic4.TabStop = False
        '
        'Pic5
        '
        Me.Pic5.BackColor = System.Drawing.Color.LightYellow
        Me.Pic5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic5.Location = New System.Drawing.Point(164, 40)
        Me.Pic5.Name = "Pic5"
        Me.Pic5.Size = New System.Drawing.Size(41, 33)
        Me.Pic5.TabIndex = 4
        Me.Pic5.TabStop = False
        '
        'Pic6
        '
        Me.Pic6.BackColor = System.Drawing.Color.LightYellow
        Me.Pic6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic6.Location = New System.Drawing.Point(204, 40)
        Me.Pic6.Name = "Pic6"
        Me.Pic6.Size = New System.Drawing.Size(41, 33)
        Me.Pic6.TabIndex = 5
        Me.Pic6.TabStop = False
        '
        'Pic37
        '
        Me.Pic37.BackColor = System.Drawing.Color.LightYellow
        Me.Pic37.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic37.Location = New System.Drawing.Point(44, 200)
        Me.Pic37.Name = "Pic37"
        Me.Pic37.Size = New System.Drawing.Size(41, 33)
        Me.Pic37.TabIndex = 36
        Me.Pic37.TabStop = False
        '
        'Pic7
        '
        Me.Pic7.BackColor = System.Drawing.Color.LightYellow
        Me.Pic7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic7.Location = New System.Drawing.Point(244, 40)
        Me.Pic7.Name = "Pic7"
        Me.Pic7.Size = New System.Drawing.Size(41, 33)
        Me.Pic7.TabIndex = 6
        Me.Pic7.TabStop = False
        '
        'Pic36
        '
        Me.Pic36.BackColor = System.Drawing.Color.LightYellow
        Me.Pic36.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic36.Location = New System.Drawing.Point(4, 200)
        Me.Pic36.Name = "Pic36"
        Me.Pic36.Size = New System.Drawing.Size(41, 33)
        Me.Pic36.TabIndex = 35
        Me.Pic36.TabStop = False
        '
        'Pic8
        '
        Me.Pic8.BackColor = System.Drawing.Color.LightYellow
        Me.Pic8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic8.Location = New System.Drawing.Point(4, 72)
        Me.Pic8.Name = "Pic8"
        Me.Pic8.Size = New System.Drawing.Size(41, 33)
        Me.Pic8.TabIndex = 7
        Me.Pic8.TabStop = False
        '
        'Pic35
        '
        Me.Pic35.BackColor = System.Drawing.Color.LightYellow
        Me.Pic35.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic35.Location = New System.Drawing.Point(244, 168)
        Me.Pic35.Name = "Pic35"
        Me.Pic35.Size = New System.Drawing.Size(41, 33)
        Me.Pic35.TabIndex = 34
        Me.Pic35.TabStop = False
        '
        'Pic9
        '
        Me.Pic9.BackColor = System.Drawing.Color.LightYellow
        Me.Pic9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic9.Location = New System.Drawing.Point(44, 72)
        Me.Pic9.Name = "Pic9"
        Me.Pic9.Size = New System.Drawing.Size(41, 33)
        Me.Pic9.TabIndex = 8
        Me.Pic9.TabStop = False
        '
        'Pic34
        '
        Me.Pic34.BackColor = System.Drawing.Color.LightYellow
        Me.Pic34.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic34.Location = New System.Drawing.Point(204, 168)
        Me.Pic34.Name = "Pic34"
        Me.Pic34.Size = New System.Drawing.Size(41, 33)
        Me.Pic34.TabIndex = 33
        Me.Pic34.TabStop = False
        '
        'Pic10
        '
        Me.Pic10.BackColor = System.Drawing.Color.LightYellow
        Me.Pic10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic10.Location = New System.Drawing.Point(84, 72)
        Me.Pic10.Name = "Pic10"
        Me.Pic10.Size = New System.Drawing.Size(41, 33)
        Me.Pic10.TabIndex = 9
        Me.Pic10.TabStop = False
        '
        'Pic33
        '
        Me.Pic33.BackColor = System.Drawing.Color.LightYellow
        Me.Pic33.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic33.Location = New System.Drawing.Point(164, 168)
        Me.Pic33.Name = "Pic33"
        Me.Pic33.Size = New System.Drawing.Size(41, 33)
        Me.Pic33.TabIndex = 32
        Me.Pic33.TabStop = False
        '
        'Pic11
        '
        Me.Pic11.BackColor = System.Drawing.Color.LightYellow
        Me.Pic11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic11.Location = New System.Drawing.Point(124, 72)
        Me.Pic11.Name = "Pic11"
        Me.Pic11.Size = New System.Drawing.Size(41, 33)
        Me.Pic11.TabIndex = 10
        Me.Pic11.TabStop = False
        '
        'Pic32
        '
        Me.Pic32.BackColor = System.Drawing.Color.LightYellow
        Me.Pic32.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic32.Location = New System.Drawing.Point(124, 168)
        Me.Pic32.Name = "Pic32"
        Me.Pic32.Size = New System.Drawing.Size(41, 33)
        Me.Pic32.TabIndex = 31
        Me.Pic32.TabStop = False
        '
        'Pic12
        '
        Me.Pic12.BackColor = System.Drawing.Color.LightYellow
        Me.Pic12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic12.Location = New System.Drawing.Point(164, 72)
        Me.Pic12.Name = "Pic12"
        Me.Pic12.Size = New System.Drawing.Size(41, 33)
        Me.Pic12.TabIndex = 11
        Me.Pic12.TabStop = False
        '
        'Pic31
        '
        Me.Pic31.BackColor = System.Drawing.Color.LightYellow
        Me.Pic31.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic31.Location = New System.Drawing.Point(84, 168)
        Me.Pic31.Name = "Pic31"
        Me.Pic31.Size = New System.Drawing.Size(41, 33)
        Me.Pic31.TabIndex = 30
        Me.Pic31.TabStop = False
        '
        'Pic13
        '
        Me.Pic13.BackColor = System.Drawing.Color.LightYellow
        Me.Pic13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic13.Location = New System.Drawing.Point(204, 72)
        Me.Pic13.Name = "Pic13"
        Me.Pic13.Size = New System.Drawing.Size(41, 33)
        Me.Pic13.TabIndex = 12
        Me.Pic13.TabStop = False
        '
        'Pic30
        '
        Me.Pic30.BackColor = System.Drawing.Color.LightYellow
        Me.Pic30.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic30.Location = New System.Drawing.Point(44, 168)
        Me.Pic30.Name = "Pic30"
        Me.Pic30.Size = New System.Drawing.Size(41, 33)
        Me.Pic30.TabIndex = 29
        Me.Pic30.TabStop = False
        '
        'Pic14
        '
        Me.Pic14.BackColor = System.Drawing.Color.LightYellow
        Me.Pic14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic14.Location = New System.Drawing.Point(244, 72)
        Me.Pic14.Name = "Pic14"
        Me.Pic14.Size = New System.Drawing.Size(41, 33)
        Me.Pic14.TabIndex = 13
        Me.Pic14.TabStop = False
        '
        'Pic29
        '
        Me.Pic29.BackColor = System.Drawing.Color.LightYellow
        Me.Pic29.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic29.Location = New System.Drawing.Point(4, 168)
        Me.Pic29.Name = "Pic29"
        Me.Pic29.Size = New System.Drawing.Size(41, 33)
        Me.Pic29.TabIndex = 28
        Me.Pic29.TabStop = False
        '
        'Pic15
        '
        Me.Pic15.BackColor = System.Drawing.Color.LightYellow
        Me.Pic15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic15.Location = New System.Drawing.Point(4, 104)
        Me.Pic15.Name = "Pic15"
        Me.Pic15.Size = New System.Drawing.Size(41, 33)
        Me.Pic15.TabIndex = 14
        Me.Pic15.TabStop = False
        '
        'Pic28
        '
        Me.Pic28.BackColor = System.Drawing.Color.LightYellow
        Me.Pic28.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic28.Location = New System.Drawing.Point(244, 136)
        Me.Pic28.Name = "Pic28"
        Me.Pic28.Size = New System.Drawing.Size(41, 33)
        Me.Pic28.TabIndex = 27
        Me.Pic28.TabStop = False
        '
        'Pic16
        '
        Me.Pic16.BackColor = System.Drawing.Color.LightYellow
        Me.Pic16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic16.Location = New System.Drawing.Point(44, 104)
        Me.Pic16.Name = "Pic16"
        Me.Pic16.Size = New System.Drawing.Size(41, 33)
        Me.Pic16.TabIndex = 15
        Me.Pic16.TabStop = False
        '
        'Pic27
        '
        Me.Pic27.BackColor = System.Drawing.Color.LightYellow
        Me.Pic27.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic27.Location = New System.Drawing.Point(204, 136)
        Me.Pic27.Name = "Pic27"
        Me.Pic27.Size = New System.Drawing.Size(41, 33)
        Me.Pic27.TabIndex = 26
        Me.Pic27.TabStop = False
        '
        'Pic17
        '
        Me.Pic17.BackColor = System.Drawing.Color.LightYellow
        Me.Pic17.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic17.Location = New System.Drawing.Point(84, 104)
        Me.Pic17.Name = "Pic17"
        Me.Pic17.Size = New System.Drawing.Size(41, 33)
        Me.Pic17.TabIndex = 16
        Me.Pic17.TabStop = False
        '
        'Pic26
        '
        Me.Pic26.BackColor = System.Drawing.Color.LightYellow
        Me.Pic26.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic26.Location = New System.Drawing.Point(164, 136)
        Me.Pic26.Name = "Pic26"
        Me.Pic26.Size = New System.Drawing.Size(41, 33)
        Me.Pic26.TabIndex = 25
        Me.Pic26.TabStop = False
        '
        'Pic18
        '
        Me.Pic18.BackColor = System.Drawing.Color.LightYellow
        Me.Pic18.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic18.Location = New System.Drawing.Point(124, 104)
        Me.Pic18.Name = "Pic18"
        Me.Pic18.Size = New System.Drawing.Size(41, 33)
        Me.Pic18.TabIndex = 17
        Me.Pic18.TabStop = False
        '
        'Pic25
        '
        Me.Pic25.BackColor = System.Drawing.Color.LightYellow
        Me.Pic25.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic25.Location = New System.Drawing.Point(124, 136)
        Me.Pic25.Name = "Pic25"
        Me.Pic25.Size = New System.Drawing.Size(41, 33)
        Me.Pic25.TabIndex = 24
        Me.Pic25.TabStop = False
        '
        'Pic19
        '
        Me.Pic19.BackColor = System.Drawing.Color.LightYellow
        Me.Pic19.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic19.Location = New System.Drawing.Point(164, 104)
        Me.Pic19.Name = "Pic19"
        Me.Pic19.Size = New System.Drawing.Size(41, 33)
        Me.Pic19.TabIndex = 18
        Me.Pic19.TabStop = False
        '
        'Pic24
        '
        Me.Pic24.BackColor = System.Drawing.Color.LightYellow
        Me.Pic24.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic24.Location = New System.Drawing.Point(84, 136)
        Me.Pic24.Name = "Pic24"
        Me.Pic24.Size = New System.Drawing.Size(41, 33)
        Me.Pic24.TabIndex = 23
        Me.Pic24.TabStop = False
        '
        'Pic20
        '
        Me.Pic20.BackColor = System.Drawing.Color.LightYellow
        Me.Pic20.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic20.Location = New System.Drawing.Point(204, 104)
        Me.Pic20.Name = "Pic20"
        Me.Pic20.Size = New System.Drawing.Size(41, 33)
        Me.Pic20.TabIndex = 19
        Me.Pic20.TabStop = False
        '
        'Pic23
        '
        Me.Pic23.BackColor = System.Drawing.Color.LightYellow
        Me.Pic23.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic23.Location = New System.Drawing.Point(44, 136)
        Me.Pic23.Name = "Pic23"
        Me.Pic23.Size = New System.Drawing.Size(41, 33)
        Me.Pic23.TabIndex = 22
        Me.Pic23.TabStop = False
        '
        'Pic21
        '
        Me.Pic21.BackColor = System.Drawing.Color.LightYellow
        Me.Pic21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic21.Location = New System.Drawing.Point(244, 104)
        Me.Pic21.Name = "Pic21"
        Me.Pic21.Size = New System.Drawing.Size(41, 33)
        Me.Pic21.TabIndex = 20
        Me.Pic21.TabStop = False
        '
        'Pic22
        '
        Me.Pic22.BackColor = System.Drawing.Color.LightYellow
        Me.Pic22.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic22.Location = New System.Drawing.Point(4, 136)
        Me.Pic22.Name = "Pic22"
        Me.Pic22.Size = New System.Drawing.Size(41, 33)
        Me.Pic22.TabIndex = 21
        Me.Pic22.TabStop = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(688, 59)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(144, 19)
        Me.Label7.TabIndex = 1046
        Me.Label7.Text = "利用部署／使用部屋"
        '
        'GridMain
        '
        Me.GridMain.AllowUserToAddRows = False
        Me.GridMain.AllowUserToDeleteRows = False
        Me.GridMain.AllowUserToResizeRows = False
        Me.GridMain.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridMain.Location = New System.Drawing.Point(321, 185)
        Me.GridMain.MultiSelect = False
        Me.GridMain.Name = "GridMain"
        Me.GridMain.RowHeadersVisible = False
        Me.GridMain.RowHeadersWidth = 51
        Me.GridMain.RowTemplate.Height = 25
        Me.GridMain.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.GridMain.Size = New System.Drawing.Size(802, 374)
        Me.GridMain.TabIndex = 51
        '
        'PnlGridFooter
        '
        Me.PnlGridFooter.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.PnlGridFooter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlGridFooter.Controls.Add(Me.LblTotalPrice)
        Me.PnlGridFooter.Controls.Add(Me.Label3)
        Me.PnlGridFooter.Controls.Add(Me.TxtComment)
        Me.PnlGridFooter.Controls.Add(Me.LblGridFooter)
        Me.PnlGridFooter.Location = New System.Drawing.Point(321, 559)
        Me.PnlGridFooter.Name = "PnlGridFooter"
        Me.PnlGridFooter.Size = New System.Drawing.Size(802, 63)
        Me.PnlGridFooter.TabIndex = 52
        '
        'LblTotalPrice
        '
        Me.LblTotalPrice.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LblTotalPrice.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblTotalPrice.Font = New System.Drawing.Font("Meiryo UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblTotalPrice.Location = New System.Drawing.Point(627, 23)
        Me.LblTotalPrice.Name = "LblTotalPrice"
        Me.LblTotalPrice.Size = New System.Drawing.Size(142, 27)
        Me.LblTotalPrice.TabIndex = 1040
        Me.LblTotalPrice.Text = "1,000,000"
        Me.LblTotalPrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Label3.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(627, 1)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 20)
        Me.Label3.TabIndex = 1039
        Me.Label3.Text = "合計金額"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtComment
        '
        Me.TxtComment.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtComment.Location = New System.Drawing.Point(71, 3)
        Me.TxtComment.Multiline = True
        Me.TxtComment.Name = "TxtComment"
        Me.TxtComment.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxtComment.Size = New System.Drawing.Size(512, 55)
        Me.TxtComment.TabIndex = 53
        Me.TxtComment.Text = "コメント" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "コメント" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "コメント"
        '
        'LblGridFooter
        '
        Me.LblGridFooter.AutoSize = True
        Me.LblGridFooter.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LblGridFooter.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblGridFooter.Location = New System.Drawing.Point(3, 1)
        Me.LblGridFooter.Name = "LblGridFooter"
        Me.LblGridFooter.Size = New System.Drawing.Size(54, 20)
        Me.LblGridFooter.TabIndex = 1036
        Me.LblGridFooter.Text = "コメント"
        Me.LblGridFooter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem9, Me.ToolStripMenuItem3})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip4"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(125, 54)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem1.Text = "拡大表示"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(121, 6)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem3.Text = "画像クリア"
        '
        'GridMenu
        '
        Me.GridMenu.Name = "GridMenu"
        Me.GridMenu.Size = New System.Drawing.Size(61, 4)
        '
        'ContextTimeMenu
        '
        Me.ContextTimeMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextTimeMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripSeparator1, Me.ToolStripMenuItem4})
        Me.ContextTimeMenu.Name = "ContextMenuStrip4"
        Me.ContextTimeMenu.Size = New System.Drawing.Size(123, 54)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem2.Text = "現在時刻"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(119, 6)
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripMenuItem4.Text = "クリア"
        '
        'TxtTime1
        '
        Me.TxtTime1.BackColor = System.Drawing.Color.White
        Me.TxtTime1.Font = New System.Drawing.Font("Meiryo UI", 12.0!)
        Me.TxtTime1.Location = New System.Drawing.Point(287, 145)
        Me.TxtTime1.Name = "TxtTime1"
        Me.TxtTime1.ReadOnly = True
        Me.TxtTime1.Size = New System.Drawing.Size(65, 28)
        Me.TxtTime1.TabIndex = 22
        Me.TxtTime1.Text = "99:99"
        Me.TxtTime1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TxtTime2
        '
        Me.TxtTime2.BackColor = System.Drawing.Color.White
        Me.TxtTime2.Font = New System.Drawing.Font("Meiryo UI", 12.0!)
        Me.TxtTime2.Location = New System.Drawing.Point(412, 145)
        Me.TxtTime2.Name = "TxtTime2"
        Me.TxtTime2.ReadOnly = True
        Me.TxtTime2.Size = New System.Drawing.Size(65, 28)
        Me.TxtTime2.TabIndex = 24
        Me.TxtTime2.Text = "99:99"
        Me.TxtTime2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(382, 149)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 19)
        Me.Label2.TabIndex = 1054
        Me.Label2.Text = "～"
        '
        'BtnTime1
        '
        Me.BtnTime1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnTime1.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnTime1.Location = New System.Drawing.Point(352, 144)
        Me.BtnTime1.Name = "BtnTime1"
        Me.BtnTime1.Size = New System.Drawing.Size(29, 30)
        Me.BtnTime1.TabIndex = 23
        Me.BtnTime1.Text = "▼"
        Me.BtnTime1.UseVisualStyleBackColor = True
        '
        'BtnTime2
        '
        Me.BtnTime2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnTime2.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnTime2.Location = New System.Drawing.Point(477, 144)
        Me.BtnTime2.Name = "BtnTime2"
        Me.BtnTime2.Size = New System.Drawing.Size(29, 30)
        Me.BtnTime2.TabIndex = 25
        Me.BtnTime2.Text = "▼"
        Me.BtnTime2.UseVisualStyleBackColor = True
        '
        'MeReplenish
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1136, 640)
        Me.ControlBox = False
        Me.Controls.Add(Me.BtnTime2)
        Me.Controls.Add(Me.BtnTime1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtTime2)
        Me.Controls.Add(Me.TxtTime1)
        Me.Controls.Add(Me.PnlGridFooter)
        Me.Controls.Add(Me.GridMain)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.PnlCalendar1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.TxtDate)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.LblAssetNo)
        Me.Controls.Add(Me.LblDeviceDetail)
        Me.Controls.Add(Me.LblDevice)
        Me.Controls.Add(Me.TxtDevice)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.LblRoom)
        Me.Controls.Add(Me.LblDepart)
        Me.Controls.Add(Me.LblUser)
        Me.Controls.Add(Me.TxtUser)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Pf_Close)
        Me.Controls.Add(Me.Pf_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "MeReplenish"
        Me.Text = "MeReplenish"
        Me.PnlCalendar1.ResumeLayout(False)
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic37, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic36, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic35, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic34, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic33, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic31, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic30, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic29, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic28, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic27, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic26, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic25, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic19, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlGridFooter.ResumeLayout(False)
        Me.PnlGridFooter.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextTimeMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
