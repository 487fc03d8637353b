Partial Class FacilityAssets
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Pf_Close = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Pf_Meisai = New System.Windows.Forms.Button()
        Me.Lbl_利用者 = New System.Windows.Forms.Label()
        Me.Cmb_DispScaling = New System.Windows.Forms.ComboBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.フロア図面ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.削除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.詳細入力ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.完全削除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.接続機器ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.補充処理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.廃棄処理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.Pf_Search = New System.Windows.Forms.Button()
        Me.Pf_ProcStart = New System.Windows.Forms.Button()
        Me.Panel_Operation = New System.Windows.Forms.Panel()
        Me.Pf_ReleaseR = New System.Windows.Forms.Button()
        Me.DevTreeView = New System.Windows.Forms.TreeView()
        Me.Pf_ChoiceR = New System.Windows.Forms.Button()
        Me.Pf_ReleaseL = New System.Windows.Forms.Button()
        Me.Pf_ChoiceL = New System.Windows.Forms.Button()
        Me.MeisaiTreeView = New System.Windows.Forms.TreeView()
        Me.Check_AND = New System.Windows.Forms.RadioButton()
        Me.Check_OR = New System.Windows.Forms.RadioButton()
        Me.Cmb_DeviceChange = New System.Windows.Forms.ComboBox()
        Me.Panel_Total = New System.Windows.Forms.Panel()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
        Me.TabControl_T = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TotalGridView = New System.Windows.Forms.DataGridView()
        Me.Panel_Meisai = New System.Windows.Forms.Panel()
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.MeisaiGridView = New System.Windows.Forms.DataGridView()
        Me.Pf_Cnt = New System.Windows.Forms.Button()
        Me.Pf_DevConfig = New System.Windows.Forms.Button()
        Me.Pf_Replenish = New System.Windows.Forms.Button()
        Me.Pf_Scrap = New System.Windows.Forms.Button()
        Me.Pf_Stok = New System.Windows.Forms.Button()
        Me.Pf_ReDisp = New System.Windows.Forms.Button()
        Me.ToolTipBtn = New System.Windows.Forms.ToolTip(Me.components)
        Me.Check_Syukei = New System.Windows.Forms.RadioButton()
        Me.Check_Syousai = New System.Windows.Forms.RadioButton()
        Me.Panel_Print = New System.Windows.Forms.Panel()
        Me.PrintGridView = New System.Windows.Forms.DataGridView()
        Me.Cmb_PrintDeviceChange = New System.Windows.Forms.ComboBox()
        Me.Pf_PanelClose = New System.Windows.Forms.Button()
        Me.Pf_Print = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.Panel_Operation.SuspendLayout()
        Me.Panel_Total.SuspendLayout()
        Me.TabControl_T.SuspendLayout()
        CType(Me.TotalGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Meisai.SuspendLayout()
        Me.TabControl.SuspendLayout()
        CType(Me.MeisaiGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Print.SuspendLayout()
        CType(Me.PrintGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Pf_Close
        '
        Me.Pf_Close.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Close.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Close.ForeColor = System.Drawing.Color.Black
        Me.Pf_Close.Location = New System.Drawing.Point(1146, 7)
        Me.Pf_Close.Name = "Pf_Close"
        Me.Pf_Close.Size = New System.Drawing.Size(38, 35)
        Me.Pf_Close.TabIndex = 794
        Me.Pf_Close.Text = "×"
        Me.Pf_Close.UseVisualStyleBackColor = False
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox1.Location = New System.Drawing.Point(680, 13)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(45, 19)
        Me.TextBox1.TabIndex = 1000
        Me.TextBox1.Visible = False
        '
        'Pf_Meisai
        '
        Me.Pf_Meisai.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Meisai.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Meisai.ForeColor = System.Drawing.Color.Black
        Me.Pf_Meisai.Location = New System.Drawing.Point(1054, 7)
        Me.Pf_Meisai.Name = "Pf_Meisai"
        Me.Pf_Meisai.Size = New System.Drawing.Size(75, 38)
        Me.Pf_Meisai.TabIndex = 1015
        Me.Pf_Meisai.Text = "詳細出力"
        Me.Pf_Meisai.UseVisualStyleBackColor = False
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
        Me.Cmb_DispScaling.Location = New System.Drawing.Point(221, 5)
        Me.Cmb_DispScaling.Name = "Cmb_DispScaling"
        Me.Cmb_DispScaling.Size = New System.Drawing.Size(80, 25)
        Me.Cmb_DispScaling.TabIndex = 1018
        Me.Cmb_DispScaling.Text = "100%"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1, Me.フロア図面ToolStripMenuItem, Me.ToolStripSeparator2, Me.削除ToolStripMenuItem, Me.ToolStripSeparator3, Me.詳細入力ToolStripMenuItem, Me.ToolStripSeparator4, Me.ToolStripSeparator5, Me.完全削除ToolStripMenuItem, Me.接続機器ToolStripMenuItem, Me.補充処理ToolStripMenuItem, Me.廃棄処理ToolStripMenuItem, Me.ToolStripSeparator6})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(125, 194)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(121, 6)
        '
        'フロア図面ToolStripMenuItem
        '
        Me.フロア図面ToolStripMenuItem.Name = "フロア図面ToolStripMenuItem"
        Me.フロア図面ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.フロア図面ToolStripMenuItem.Text = "フロア図面"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(121, 6)
        Me.ToolStripSeparator2.Visible = False
        '
        '削除ToolStripMenuItem
        '
        Me.削除ToolStripMenuItem.Enabled = False
        Me.削除ToolStripMenuItem.Name = "削除ToolStripMenuItem"
        Me.削除ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.削除ToolStripMenuItem.Text = "削除"
        Me.削除ToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(121, 6)
        '
        '詳細入力ToolStripMenuItem
        '
        Me.詳細入力ToolStripMenuItem.Name = "詳細入力ToolStripMenuItem"
        Me.詳細入力ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.詳細入力ToolStripMenuItem.Text = "詳細入力"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(121, 6)
        Me.ToolStripSeparator4.Visible = False
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(121, 6)
        '
        '完全削除ToolStripMenuItem
        '
        Me.完全削除ToolStripMenuItem.Enabled = False
        Me.完全削除ToolStripMenuItem.Name = "完全削除ToolStripMenuItem"
        Me.完全削除ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.完全削除ToolStripMenuItem.Text = "完全削除"
        Me.完全削除ToolStripMenuItem.Visible = False
        '
        '接続機器ToolStripMenuItem
        '
        Me.接続機器ToolStripMenuItem.Name = "接続機器ToolStripMenuItem"
        Me.接続機器ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.接続機器ToolStripMenuItem.Text = "接続機器"
        '
        '補充処理ToolStripMenuItem
        '
        Me.補充処理ToolStripMenuItem.Name = "補充処理ToolStripMenuItem"
        Me.補充処理ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.補充処理ToolStripMenuItem.Text = "補充処理"
        '
        '廃棄処理ToolStripMenuItem
        '
        Me.廃棄処理ToolStripMenuItem.Name = "廃棄処理ToolStripMenuItem"
        Me.廃棄処理ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.廃棄処理ToolStripMenuItem.Text = "廃棄処理"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(121, 6)
        '
        'Pf_Search
        '
        Me.Pf_Search.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Search.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Search.ForeColor = System.Drawing.Color.Black
        Me.Pf_Search.Location = New System.Drawing.Point(794, 6)
        Me.Pf_Search.Name = "Pf_Search"
        Me.Pf_Search.Size = New System.Drawing.Size(55, 38)
        Me.Pf_Search.TabIndex = 1026
        Me.Pf_Search.Text = "　検索　条件"
        Me.Pf_Search.UseVisualStyleBackColor = False
        '
        'Pf_ProcStart
        '
        Me.Pf_ProcStart.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_ProcStart.Location = New System.Drawing.Point(142, 4)
        Me.Pf_ProcStart.Name = "Pf_ProcStart"
        Me.Pf_ProcStart.Size = New System.Drawing.Size(42, 34)
        Me.Pf_ProcStart.TabIndex = 1049
        Me.Pf_ProcStart.Text = "検索実行"
        Me.Pf_ProcStart.UseVisualStyleBackColor = True
        '
        'Panel_Operation
        '
        Me.Panel_Operation.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel_Operation.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_Operation.Controls.Add(Me.Pf_ProcStart)
        Me.Panel_Operation.Controls.Add(Me.Pf_ReleaseR)
        Me.Panel_Operation.Controls.Add(Me.DevTreeView)
        Me.Panel_Operation.Controls.Add(Me.Pf_ChoiceR)
        Me.Panel_Operation.Controls.Add(Me.Pf_ReleaseL)
        Me.Panel_Operation.Controls.Add(Me.Pf_ChoiceL)
        Me.Panel_Operation.Controls.Add(Me.MeisaiTreeView)
        Me.Panel_Operation.Controls.Add(Me.Check_AND)
        Me.Panel_Operation.Controls.Add(Me.Check_OR)
        Me.Panel_Operation.Location = New System.Drawing.Point(4, 4)
        Me.Panel_Operation.Name = "Panel_Operation"
        Me.Panel_Operation.Size = New System.Drawing.Size(191, 700)
        Me.Panel_Operation.TabIndex = 1051
        '
        'Pf_ReleaseR
        '
        Me.Pf_ReleaseR.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_ReleaseR.Location = New System.Drawing.Point(73, 39)
        Me.Pf_ReleaseR.Name = "Pf_ReleaseR"
        Me.Pf_ReleaseR.Size = New System.Drawing.Size(62, 30)
        Me.Pf_ReleaseR.TabIndex = 1040
        Me.Pf_ReleaseR.Text = "全解除"
        Me.Pf_ReleaseR.UseVisualStyleBackColor = True
        '
        'DevTreeView
        '
        Me.DevTreeView.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DevTreeView.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DevTreeView.Location = New System.Drawing.Point(4, 142)
        Me.DevTreeView.Name = "DevTreeView"
        Me.DevTreeView.Size = New System.Drawing.Size(180, 264)
        Me.DevTreeView.TabIndex = 1036
        '
        'Pf_ChoiceR
        '
        Me.Pf_ChoiceR.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_ChoiceR.Location = New System.Drawing.Point(8, 39)
        Me.Pf_ChoiceR.Name = "Pf_ChoiceR"
        Me.Pf_ChoiceR.Size = New System.Drawing.Size(62, 30)
        Me.Pf_ChoiceR.TabIndex = 1039
        Me.Pf_ChoiceR.Text = "全選択"
        Me.Pf_ChoiceR.UseVisualStyleBackColor = True
        '
        'Pf_ReleaseL
        '
        Me.Pf_ReleaseL.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_ReleaseL.Location = New System.Drawing.Point(76, 376)
        Me.Pf_ReleaseL.Name = "Pf_ReleaseL"
        Me.Pf_ReleaseL.Size = New System.Drawing.Size(62, 30)
        Me.Pf_ReleaseL.TabIndex = 1038
        Me.Pf_ReleaseL.Text = "全解除"
        Me.Pf_ReleaseL.UseVisualStyleBackColor = True
        '
        'Pf_ChoiceL
        '
        Me.Pf_ChoiceL.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_ChoiceL.Location = New System.Drawing.Point(6, 376)
        Me.Pf_ChoiceL.Name = "Pf_ChoiceL"
        Me.Pf_ChoiceL.Size = New System.Drawing.Size(62, 30)
        Me.Pf_ChoiceL.TabIndex = 1037
        Me.Pf_ChoiceL.Text = "全選択"
        Me.Pf_ChoiceL.UseVisualStyleBackColor = True
        '
        'MeisaiTreeView
        '
        Me.MeisaiTreeView.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.MeisaiTreeView.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MeisaiTreeView.Location = New System.Drawing.Point(4, 412)
        Me.MeisaiTreeView.Name = "MeisaiTreeView"
        Me.MeisaiTreeView.Size = New System.Drawing.Size(180, 285)
        Me.MeisaiTreeView.TabIndex = 1035
        '
        'Check_AND
        '
        Me.Check_AND.AutoSize = True
        Me.Check_AND.Location = New System.Drawing.Point(128, 340)
        Me.Check_AND.Name = "Check_AND"
        Me.Check_AND.Size = New System.Drawing.Size(47, 16)
        Me.Check_AND.TabIndex = 1025
        Me.Check_AND.TabStop = True
        Me.Check_AND.Text = "AND"
        Me.Check_AND.UseVisualStyleBackColor = True
        Me.Check_AND.Visible = False
        '
        'Check_OR
        '
        Me.Check_OR.AutoSize = True
        Me.Check_OR.Location = New System.Drawing.Point(128, 356)
        Me.Check_OR.Name = "Check_OR"
        Me.Check_OR.Size = New System.Drawing.Size(39, 16)
        Me.Check_OR.TabIndex = 1024
        Me.Check_OR.TabStop = True
        Me.Check_OR.Text = "OR"
        Me.Check_OR.UseVisualStyleBackColor = True
        Me.Check_OR.Visible = False
        '
        'Cmb_DeviceChange
        '
        Me.Cmb_DeviceChange.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_DeviceChange.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_DeviceChange.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_DeviceChange.FormattingEnabled = True
        Me.Cmb_DeviceChange.Location = New System.Drawing.Point(320, 7)
        Me.Cmb_DeviceChange.Name = "Cmb_DeviceChange"
        Me.Cmb_DeviceChange.Size = New System.Drawing.Size(104, 25)
        Me.Cmb_DeviceChange.TabIndex = 1049
        Me.Cmb_DeviceChange.Text = "ｱｲｺﾝ切替1"
        '
        'Panel_Total
        '
        Me.Panel_Total.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Panel_Total.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_Total.Controls.Add(Me.HScrollBar1)
        Me.Panel_Total.Controls.Add(Me.TabControl_T)
        Me.Panel_Total.Controls.Add(Me.TotalGridView)
        Me.Panel_Total.Location = New System.Drawing.Point(221, 301)
        Me.Panel_Total.Name = "Panel_Total"
        Me.Panel_Total.Size = New System.Drawing.Size(715, 186)
        Me.Panel_Total.TabIndex = 1052
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Location = New System.Drawing.Point(545, 133)
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(80, 17)
        Me.HScrollBar1.TabIndex = 1006
        '
        'TabControl_T
        '
        Me.TabControl_T.Controls.Add(Me.TabPage3)
        Me.TabControl_T.Controls.Add(Me.TabPage4)
        Me.TabControl_T.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabControl_T.Location = New System.Drawing.Point(3, 3)
        Me.TabControl_T.Name = "TabControl_T"
        Me.TabControl_T.SelectedIndex = 0
        Me.TabControl_T.Size = New System.Drawing.Size(480, 28)
        Me.TabControl_T.TabIndex = 1005
        '
        'TabPage3
        '
        Me.TabPage3.Location = New System.Drawing.Point(4, 29)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(472, 0)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Location = New System.Drawing.Point(4, 29)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(472, 0)
        Me.TabPage4.TabIndex = 1
        Me.TabPage4.Text = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TotalGridView
        '
        Me.TotalGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TotalGridView.GridColor = System.Drawing.SystemColors.ControlLight
        Me.TotalGridView.Location = New System.Drawing.Point(35, 33)
        Me.TotalGridView.Margin = New System.Windows.Forms.Padding(4)
        Me.TotalGridView.Name = "TotalGridView"
        Me.TotalGridView.ReadOnly = True
        Me.TotalGridView.RowTemplate.Height = 21
        Me.TotalGridView.Size = New System.Drawing.Size(571, 99)
        Me.TotalGridView.TabIndex = 1002
        Me.TotalGridView.TabStop = False
        '
        'Panel_Meisai
        '
        Me.Panel_Meisai.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel_Meisai.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_Meisai.Controls.Add(Me.TabControl)
        Me.Panel_Meisai.Controls.Add(Me.MeisaiGridView)
        Me.Panel_Meisai.Location = New System.Drawing.Point(221, 109)
        Me.Panel_Meisai.Name = "Panel_Meisai"
        Me.Panel_Meisai.Size = New System.Drawing.Size(715, 186)
        Me.Panel_Meisai.TabIndex = 1053
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.TabPage1)
        Me.TabControl.Controls.Add(Me.TabPage2)
        Me.TabControl.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabControl.Location = New System.Drawing.Point(3, 3)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(480, 28)
        Me.TabControl.TabIndex = 1004
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 29)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(472, 0)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 29)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(472, 0)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'MeisaiGridView
        '
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.White
        Me.MeisaiGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        Me.MeisaiGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MeisaiGridView.Location = New System.Drawing.Point(24, 38)
        Me.MeisaiGridView.Margin = New System.Windows.Forms.Padding(4)
        Me.MeisaiGridView.Name = "MeisaiGridView"
        Me.MeisaiGridView.ReadOnly = True
        Me.MeisaiGridView.RowTemplate.Height = 21
        Me.MeisaiGridView.Size = New System.Drawing.Size(641, 160)
        Me.MeisaiGridView.TabIndex = 1002
        Me.MeisaiGridView.TabStop = False
        '
        'Pf_Cnt
        '
        Me.Pf_Cnt.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Cnt.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Cnt.ForeColor = System.Drawing.Color.Black
        Me.Pf_Cnt.Location = New System.Drawing.Point(973, 7)
        Me.Pf_Cnt.Name = "Pf_Cnt"
        Me.Pf_Cnt.Size = New System.Drawing.Size(75, 38)
        Me.Pf_Cnt.TabIndex = 1054
        Me.Pf_Cnt.Text = "集計出力"
        Me.Pf_Cnt.UseVisualStyleBackColor = False
        '
        'Pf_DevConfig
        '
        Me.Pf_DevConfig.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_DevConfig.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_DevConfig.ForeColor = System.Drawing.Color.Black
        Me.Pf_DevConfig.Location = New System.Drawing.Point(441, 23)
        Me.Pf_DevConfig.Name = "Pf_DevConfig"
        Me.Pf_DevConfig.Size = New System.Drawing.Size(75, 38)
        Me.Pf_DevConfig.TabIndex = 1055
        Me.Pf_DevConfig.Text = "接続機器"
        Me.Pf_DevConfig.UseVisualStyleBackColor = False
        '
        'Pf_Replenish
        '
        Me.Pf_Replenish.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Replenish.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Replenish.ForeColor = System.Drawing.Color.Black
        Me.Pf_Replenish.Location = New System.Drawing.Point(522, 23)
        Me.Pf_Replenish.Name = "Pf_Replenish"
        Me.Pf_Replenish.Size = New System.Drawing.Size(75, 38)
        Me.Pf_Replenish.TabIndex = 1056
        Me.Pf_Replenish.Text = "補充処理"
        Me.Pf_Replenish.UseVisualStyleBackColor = False
        '
        'Pf_Scrap
        '
        Me.Pf_Scrap.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Scrap.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Scrap.ForeColor = System.Drawing.Color.Black
        Me.Pf_Scrap.Location = New System.Drawing.Point(603, 23)
        Me.Pf_Scrap.Name = "Pf_Scrap"
        Me.Pf_Scrap.Size = New System.Drawing.Size(75, 38)
        Me.Pf_Scrap.TabIndex = 1057
        Me.Pf_Scrap.Text = "廃棄処理"
        Me.Pf_Scrap.UseVisualStyleBackColor = False
        '
        'Pf_Stok
        '
        Me.Pf_Stok.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Stok.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Stok.ForeColor = System.Drawing.Color.Black
        Me.Pf_Stok.Location = New System.Drawing.Point(684, 23)
        Me.Pf_Stok.Name = "Pf_Stok"
        Me.Pf_Stok.Size = New System.Drawing.Size(75, 38)
        Me.Pf_Stok.TabIndex = 1058
        Me.Pf_Stok.Text = "棚卸処理"
        Me.Pf_Stok.UseVisualStyleBackColor = False
        Me.Pf_Stok.Visible = False
        '
        'Pf_ReDisp
        '
        Me.Pf_ReDisp.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_ReDisp.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_ReDisp.ForeColor = System.Drawing.Color.Black
        Me.Pf_ReDisp.Location = New System.Drawing.Point(892, 9)
        Me.Pf_ReDisp.Name = "Pf_ReDisp"
        Me.Pf_ReDisp.Size = New System.Drawing.Size(75, 38)
        Me.Pf_ReDisp.TabIndex = 1059
        Me.Pf_ReDisp.Text = "再表示"
        Me.Pf_ReDisp.UseVisualStyleBackColor = False
        '
        'Check_Syukei
        '
        Me.Check_Syukei.AutoSize = True
        Me.Check_Syukei.Location = New System.Drawing.Point(351, 49)
        Me.Check_Syukei.Name = "Check_Syukei"
        Me.Check_Syukei.Size = New System.Drawing.Size(71, 16)
        Me.Check_Syukei.TabIndex = 1062
        Me.Check_Syukei.TabStop = True
        Me.Check_Syukei.Text = "集計表示"
        Me.Check_Syukei.UseVisualStyleBackColor = True
        '
        'Check_Syousai
        '
        Me.Check_Syousai.AutoSize = True
        Me.Check_Syousai.Location = New System.Drawing.Point(265, 45)
        Me.Check_Syousai.Name = "Check_Syousai"
        Me.Check_Syousai.Size = New System.Drawing.Size(71, 16)
        Me.Check_Syousai.TabIndex = 1061
        Me.Check_Syousai.TabStop = True
        Me.Check_Syousai.Text = "詳細表示"
        Me.Check_Syousai.UseVisualStyleBackColor = True
        '
        'Panel_Print
        '
        Me.Panel_Print.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel_Print.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_Print.Controls.Add(Me.PrintGridView)
        Me.Panel_Print.Controls.Add(Me.Cmb_PrintDeviceChange)
        Me.Panel_Print.Controls.Add(Me.Pf_PanelClose)
        Me.Panel_Print.Controls.Add(Me.Pf_Print)
        Me.Panel_Print.Location = New System.Drawing.Point(892, 53)
        Me.Panel_Print.Name = "Panel_Print"
        Me.Panel_Print.Size = New System.Drawing.Size(292, 700)
        Me.Panel_Print.TabIndex = 1063
        '
        'PrintGridView
        '
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.White
        Me.PrintGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle6
        Me.PrintGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrintGridView.Location = New System.Drawing.Point(6, 44)
        Me.PrintGridView.Margin = New System.Windows.Forms.Padding(4)
        Me.PrintGridView.Name = "PrintGridView"
        Me.PrintGridView.ReadOnly = True
        Me.PrintGridView.RowTemplate.Height = 21
        Me.PrintGridView.Size = New System.Drawing.Size(177, 160)
        Me.PrintGridView.TabIndex = 1051
        Me.PrintGridView.TabStop = False
        '
        'Cmb_PrintDeviceChange
        '
        Me.Cmb_PrintDeviceChange.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_PrintDeviceChange.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_PrintDeviceChange.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_PrintDeviceChange.FormattingEnabled = True
        Me.Cmb_PrintDeviceChange.Location = New System.Drawing.Point(6, 3)
        Me.Cmb_PrintDeviceChange.Name = "Cmb_PrintDeviceChange"
        Me.Cmb_PrintDeviceChange.Size = New System.Drawing.Size(104, 25)
        Me.Cmb_PrintDeviceChange.TabIndex = 1050
        Me.Cmb_PrintDeviceChange.Text = "ｱｲｺﾝ切替1"
        '
        'Pf_PanelClose
        '
        Me.Pf_PanelClose.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_PanelClose.Location = New System.Drawing.Point(254, 3)
        Me.Pf_PanelClose.Name = "Pf_PanelClose"
        Me.Pf_PanelClose.Size = New System.Drawing.Size(30, 30)
        Me.Pf_PanelClose.TabIndex = 1041
        Me.Pf_PanelClose.Text = "×"
        Me.Pf_PanelClose.UseVisualStyleBackColor = True
        '
        'Pf_Print
        '
        Me.Pf_Print.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Print.Location = New System.Drawing.Point(206, 3)
        Me.Pf_Print.Name = "Pf_Print"
        Me.Pf_Print.Size = New System.Drawing.Size(42, 34)
        Me.Pf_Print.TabIndex = 1040
        Me.Pf_Print.Text = "出力"
        Me.Pf_Print.UseVisualStyleBackColor = True
        '
        'FacilityAssets
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1196, 749)
        Me.Controls.Add(Me.Panel_Print)
        Me.Controls.Add(Me.Check_Syukei)
        Me.Controls.Add(Me.Check_Syousai)
        Me.Controls.Add(Me.Pf_ReDisp)
        Me.Controls.Add(Me.Pf_Stok)
        Me.Controls.Add(Me.Pf_Scrap)
        Me.Controls.Add(Me.Pf_Replenish)
        Me.Controls.Add(Me.Pf_DevConfig)
        Me.Controls.Add(Me.Pf_Cnt)
        Me.Controls.Add(Me.Cmb_DeviceChange)
        Me.Controls.Add(Me.Panel_Meisai)
        Me.Controls.Add(Me.Panel_Total)
        Me.Controls.Add(Me.Panel_Operation)
        Me.Controls.Add(Me.Pf_Close)
        Me.Controls.Add(Me.Pf_Search)
        Me.Controls.Add(Me.Cmb_DispScaling)
        Me.Controls.Add(Me.Lbl_利用者)
        Me.Controls.Add(Me.Pf_Meisai)
        Me.Controls.Add(Me.TextBox1)
        Me.Name = "FacilityAssets"
        Me.Text = "Form1"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Panel_Operation.ResumeLayout(False)
        Me.Panel_Operation.PerformLayout()
        Me.Panel_Total.ResumeLayout(False)
        Me.TabControl_T.ResumeLayout(False)
        CType(Me.TotalGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Meisai.ResumeLayout(False)
        Me.TabControl.ResumeLayout(False)
        CType(Me.MeisaiGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Print.ResumeLayout(False)
        CType(Me.PrintGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
