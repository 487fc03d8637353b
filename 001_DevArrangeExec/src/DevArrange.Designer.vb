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

    ' 上段・2段目はボタンとコンボ、3段目はフロアのタブ、図面(PictureBox_Base)は (6,76) から。
    ' 入力用テキストは Top=-100、確認用ラベルは Top=-500 に置いて隠す（コードがこの位置で判定する）。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Pf_Close = New Button : Pf_IconDel = New Button : Pf_roomDel = New Button : Pf_IconLock = New Button
        Pf_DiagramSel = New Button : Pf_DiagramDel = New Button : Pf_Excel = New Button : Pf_Print = New Button
        Pf_RemarksSearch = New Button : Pf_List = New Button : Pf_DepSearch = New Button : Pf_NextDep = New Button
        Pf_FrontDep = New Button : Pf_JpegOutput = New Button : Pf_DiagramSplit = New Button : Pf_DiagramAdd = New Button
        Pf_RFIDConnect = New Button : Pf_RFIDRead = New Button : Pf_Remarks1 = New Button : Pf_Remarks2 = New Button
        Pf_Remarks3 = New Button : Pf_Clipboard = New Button : Pf_BuilJpegOutput = New Button : Pf_BuilPrint = New Button
        Pf_Repayment = New Button : Pf_Lending = New Button : Pf_Input = New Button : Pf_DeviceChange = New Button
        Pf_Undo = New Button : Pf_Ok = New Button : Pf_Cancel = New Button : Pf_MatrixOnly = New Button
        Pf_Color = New Button : Pf_SetBack = New Button : Pf_DevPlotExcelOutput = New Button
        Cmb_Dep = New ComboBox : Cmb_DispScaling = New ComboBox : Cmb_RemarksDisp = New ComboBox : Cmb_DevCode = New ComboBox
        Cmb_MATRIX00 = New ComboBox : Cmb_MATRIX11 = New ComboBox : Cmb_MATRIX22 = New ComboBox : Cmb_MATRIX33 = New ComboBox
        Panel_Base = New Panel : Panel_Count = New Panel : Panel_Base2 = New Panel : Panel_DispScaling = New Panel
        Panel_Output = New Panel : Panel_process = New Panel : Panel_process2 = New Panel : Panel_button = New Panel : Panel1 = New Panel
        PictureBox_Base = New PictureBox : PictureBox_Remarks = New PictureBox : PictureBox_Split = New PictureBox
        TextBox1 = New TextBox : TextBox2 = New TextBox : TextBox3 = New TextBox : TextBox4 = New TextBox
        TextBox5 = New TextBox : TextBox6 = New TextBox : TextBox7 = New TextBox : TextBox8 = New TextBox
        Label1 = New Label : Label2 = New Label : Label3 = New Label : Label4 = New Label : Label5 = New Label : Label6 = New Label
        Lbl_Situation = New Label : Lbl_RFIDNumber = New Label : groupBox_information = New GroupBox
        Check_Smallicon1 = New CheckBox : Check_Smallicon2 = New CheckBox
        Dep_GridView = New DataGridView : Column1 = New DataGridViewTextBoxColumn : Column2 = New DataGridViewTextBoxColumn
        TabControl = New TabControl : TabPage1 = New TabPage : TabPage2 = New TabPage : DepartTreeView = New TreeView
        ToolTip1 = New ToolTip(components) : ToolTip2 = New ToolTip(components) : ToolTipBtn = New ToolTip(components)
        PrintDocument1 = New System.Drawing.Printing.PrintDocument : PrintPreviewDialog1 = New PrintPreviewDialog
        SaveFileDialog1 = New SaveFileDialog : OpenFileDialog1 = New OpenFileDialog
        NotifyIcon1 = New NotifyIcon(components)
        ContextMenuStrip1 = New ContextMenuStrip(components) : ContextMenuStrip2 = New ContextMenuStrip(components)
        ContextMenuStrip3 = New ContextMenuStrip(components) : ContextMenuStrip4 = New ContextMenuStrip(components)
        ContextMenuStrip5 = New ContextMenuStrip(components) : ContextMenuStrip6 = New ContextMenuStrip(components)
        ContextMenuStrip7 = New ContextMenuStrip(components) : ContextMenuStrip8 = New ContextMenuStrip(components)

        ' メニュー項目（Text は ItemClicked の Select Case が読む）
        Dim Mi = Function(t As String) New ToolStripMenuItem(t)
        ToolStripMenuItem7 = Mi("コメント入力") : DevInfoInputToolStripMenuItem = Mi("詳細入力") : CopyToolStripMenuItem = Mi("複写")
        フロア図面ToolStripMenuItem = Mi("フロア図面") : 移動ToolStripMenuItem = Mi("移動") : IconDelToolStripMenuItem = Mi("削除")
        印刷ToolStripMenuItem = Mi("ラベル印刷") : 完全削除ToolStripMenuItem = Mi("完全削除")
        ルーム保守ToolStripMenuItem = Mi("ルーム変更") : ルーム複写ToolStripMenuItem = Mi("ルーム複写")
        ルーム削除ToolStripMenuItem = Mi("ルーム削除") : ルームアイコン削除ToolStripMenuItem = Mi("ルーム・アイコン削除")
        部署保守 = Mi("部署変更") : Lock解除 = Mi("Lock解除") : ReadOnly解除 = Mi("ReadOnly解除") : 行クリア = Mi("行クリア")
        コメントクリアToolStripMenuItem = Mi("部署コメント変更") : コメントクリアToolStripMenuItem1 = Mi("部署コメント削除")
        ToolStripMenuItem8 = Mi("アイコンコメント変更") : ToolStripMenuItem11 = Mi("アイコンコメント削除")
        左揃えToolStripMenuItem = Mi("左揃え") : 上揃えToolStripMenuItem = Mi("上揃え") : 左右整列ToolStripMenuItem = Mi("左右整列")
        上下整列ToolStripMenuItem = Mi("上下整列") : 連番設定ToolStripMenuItem = Mi("連番設定") : 連番初期化ToolStripMenuItem = Mi("連番初期化")
        Menu_Open = Mi("開く") : Menu_Close = Mi("閉じる") : Menu_End = Mi("終了")
        色設定ToolStripMenuItem = Mi("図面色設定") : 透過率設定ToolStripMenuItem = Mi("透過率設定")
        ToolStripMenuItem23 = Mi("設定を戻す") : ToolStripMenuItem21 = Mi("設定マスタ登録")
        ToolStripSeparator1 = New ToolStripSeparator : ToolStripSeparator2 = New ToolStripSeparator : ToolStripSeparator3 = New ToolStripSeparator
        ToolStripSeparator4 = New ToolStripSeparator : ToolStripSeparator5 = New ToolStripSeparator : ToolStripSeparator6 = New ToolStripSeparator
        ToolStripSeparator7 = New ToolStripSeparator : ToolStripSeparator8 = New ToolStripSeparator : ToolStripSeparator9 = New ToolStripSeparator
        ToolStripSeparator10 = New ToolStripSeparator : ToolStripSeparator11 = New ToolStripSeparator
        ToolStripMenuItem9 = New ToolStripSeparator : ToolStripMenuItem10 = New ToolStripSeparator : ToolStripMenuItem12 = New ToolStripSeparator
        ToolStripMenuItem17 = New ToolStripSeparator : ToolStripMenuItem18 = New ToolStripSeparator : ToolStripMenuItem19 = New ToolStripSeparator
        ToolStripMenuItem22 = New ToolStripSeparator : ToolStripMenuItem24 = New ToolStripSeparator
        ContextMenuStrip1.Items.AddRange({ToolStripMenuItem7, DevInfoInputToolStripMenuItem, New ToolStripMenuItem("微調整"), CopyToolStripMenuItem,
                                          フロア図面ToolStripMenuItem, 移動ToolStripMenuItem, ToolStripSeparator2, IconDelToolStripMenuItem,
                                          印刷ToolStripMenuItem, ToolStripSeparator3, 完全削除ToolStripMenuItem})
        ContextMenuStrip2.Items.AddRange({ルーム保守ToolStripMenuItem, ルーム複写ToolStripMenuItem, ToolStripSeparator4,
                                          ルーム削除ToolStripMenuItem, ルームアイコン削除ToolStripMenuItem})
        ContextMenuStrip3.Items.AddRange({部署保守, ToolStripSeparator5, Lock解除, ReadOnly解除, ToolStripSeparator6, 行クリア})
        ContextMenuStrip4.Items.AddRange({コメントクリアToolStripMenuItem, ToolStripSeparator7, コメントクリアToolStripMenuItem1})
        ContextMenuStrip5.Items.AddRange({ToolStripMenuItem8, ToolStripMenuItem9, ToolStripMenuItem11})
        ContextMenuStrip6.Items.AddRange({左揃えToolStripMenuItem, 上揃えToolStripMenuItem, ToolStripMenuItem10, 左右整列ToolStripMenuItem,
                                          上下整列ToolStripMenuItem, ToolStripMenuItem12, 連番設定ToolStripMenuItem, 連番初期化ToolStripMenuItem})
        ContextMenuStrip7.Items.AddRange({Menu_Open, Menu_Close, ToolStripSeparator1, Menu_End})
        ContextMenuStrip8.Items.AddRange({色設定ToolStripMenuItem, 透過率設定ToolStripMenuItem, ToolStripMenuItem22, ToolStripMenuItem23,
                                          ToolStripMenuItem24, ToolStripMenuItem21})
        NotifyIcon1.ContextMenuStrip = ContextMenuStrip7
        NotifyIcon1.Text = "端末配置"
        NotifyIcon1.Icon = SystemIcons.Application : NotifyIcon1.Visible = True

        ' 上段のボタン、2段目の部署選択・表示切替
        Dim Place = Sub(c As Control, t As String, x As Integer, y As Integer, w As Integer, h As Integer)
                        c.Text = t : c.SetBounds(x, y, w, h)
                    End Sub
        Dim wX As Integer = 2
        For Each wBtn In {Pf_DeviceChange, Pf_Undo, Pf_DiagramSel, Pf_DiagramDel, Pf_DiagramSplit, Pf_DiagramAdd, Pf_JpegOutput, Pf_Print,
                          Pf_Excel, Pf_Input, Pf_List, Pf_RemarksSearch, Pf_DevPlotExcelOutput, Pf_IconDel, Pf_roomDel, Pf_IconLock}
            wBtn.SetBounds(wX, 2, 66, 24) : wX += 68
        Next
        Pf_DeviceChange.Text = "配置1" : Pf_Undo.Text = "元に戻す" : Pf_DiagramSel.Text = "図面選択" : Pf_DiagramDel.Text = "図面削除"
        Pf_DiagramSplit.Text = "図面切出" : Pf_DiagramAdd.Text = "図面登録" : Pf_JpegOutput.Text = "画像出力" : Pf_Print.Text = "印刷"
        Pf_Excel.Text = "一覧表" : Pf_Input.Text = "入力表" : Pf_List.Text = "一覧" : Pf_RemarksSearch.Text = "コメント"
        Pf_DevPlotExcelOutput.Text = "配置図出力" : Pf_IconDel.Text = "アイコン削除" : Pf_roomDel.Text = "ルーム削除" : Pf_IconLock.Text = "ロック"
        Place(Cmb_Dep, "", 2, 28, 200, 24) : Cmb_Dep.DropDownStyle = ComboBoxStyle.DropDownList
        Place(Pf_FrontDep, "前部署", 204, 28, 60, 24) : Place(Pf_NextDep, "次部署", 266, 28, 60, 24) : Place(Pf_DepSearch, "部署検索", 328, 28, 66, 24)
        Place(Panel_DispScaling, "", 396, 28, 72, 24) : Place(Cmb_DispScaling, "100%", 0, 0, 70, 24) : Panel_DispScaling.Controls.Add(Cmb_DispScaling)
        Place(Cmb_DevCode, "", 470, 28, 90, 24) : Cmb_DevCode.DropDownStyle = ComboBoxStyle.DropDownList
        Place(Cmb_RemarksDisp, "", 562, 28, 90, 24) : Cmb_RemarksDisp.DropDownStyle = ComboBoxStyle.DropDownList
        Cmb_RemarksDisp.Items.AddRange({"表示なし", "コメント１", "コメント２", "コメント３"})
        Place(Panel1, "", 654, 28, 150, 24)
        Place(Check_Smallicon1, "自部署", 0, 0, 70, 24) : Place(Check_Smallicon2, "他部署", 72, 0, 70, 24)
        Panel1.Controls.AddRange({Check_Smallicon1, Check_Smallicon2})
        Place(Panel_Output, "", 806, 28, 230, 24)
        Place(Pf_BuilJpegOutput, "棟画像出力", 0, 0, 76, 24) : Place(Pf_BuilPrint, "棟印刷", 76, 0, 76, 24) : Place(Pf_Clipboard, "コピー", 152, 0, 76, 24)
        Panel_Output.Controls.AddRange({Pf_BuilJpegOutput, Pf_BuilPrint, Pf_Clipboard})
        Place(Label1, "", 1040, 28, 200, 24)

        ' 3段目：フロアのタブ、部署コメントの入力、閉じる
        Place(TabControl, "", 2, 52, 600, 22) : TabControl.TabPages.AddRange({TabPage1, TabPage2})
        Place(TextBox2, "", 606, 52, 300, 20)
        Place(Pf_Close, "×", 1040, 50, 40, 24)

        ' 図面と、その右のアイコン一覧・RFID・貸出返却
        Place(Panel_Base, "", 5, 73, 802, 606) : Panel_Base.BorderStyle = BorderStyle.FixedSingle
        Place(PictureBox_Base, "", 6, 76, 800, 600)
        Place(Panel_Count, "", 810, 110, 270, 363) : Panel_Count.BorderStyle = BorderStyle.FixedSingle
        Place(Panel_process, "", 810, 476, 270, 110)
        Place(Pf_RFIDConnect, "RFID接続", 2, 2, 80, 24) : Place(Pf_RFIDRead, "RFID読取", 84, 2, 80, 24)
        Place(groupBox_information, "読取情報", 2, 28, 264, 78)
        Place(Lbl_Situation, "", 6, 18, 250, 24) : Place(Lbl_RFIDNumber, "", 6, 44, 250, 24)
        groupBox_information.Controls.AddRange({Lbl_Situation, Lbl_RFIDNumber})
        Panel_process.Controls.AddRange({Pf_RFIDConnect, Pf_RFIDRead, groupBox_information})
        Place(Panel_process2, "", 810, 590, 270, 30)
        Place(Pf_Lending, "貸出", 2, 2, 80, 24) : Place(Pf_Repayment, "返却", 84, 2, 80, 24)
        Panel_process2.Controls.AddRange({Pf_Lending, Pf_Repayment})

        ' 図面の表示設定（右クリックで ContextMenuStrip8、左ドラッグで移動）
        Place(Panel_button, "", 910, 52, 300, 56) : Panel_button.BorderStyle = BorderStyle.FixedSingle
        Place(Label2, "透過率", 2, 4, 46, 20)
        For Each wCmb In {Cmb_MATRIX00, Cmb_MATRIX11, Cmb_MATRIX22, Cmb_MATRIX33}
            wCmb.Items.AddRange({"0.0", "0.1", "0.2", "0.3", "0.4", "0.5", "0.6", "0.7", "0.8", "0.9", "1.0"})
        Next
        Place(Cmb_MATRIX00, "1.0", 50, 2, 56, 24) : Place(Cmb_MATRIX11, "1.0", 108, 2, 56, 24)
        Place(Cmb_MATRIX22, "1.0", 166, 2, 56, 24) : Place(Cmb_MATRIX33, "1.0", 224, 2, 56, 24)
        Place(Pf_Color, "図面色", 2, 28, 80, 24) : Place(Pf_MatrixOnly, "透過率", 84, 28, 80, 24) : Place(Pf_SetBack, "設定を戻す", 166, 28, 80, 24)
        Panel_button.Controls.AddRange({Label2, Cmb_MATRIX00, Cmb_MATRIX11, Cmb_MATRIX22, Cmb_MATRIX33, Pf_Color, Pf_MatrixOnly, Pf_SetBack})

        ' 隠しておく入力・確認・検索・分割表示の部品
        Place(TextBox1, "", 0, 0, 400, 50) : TextBox1.Multiline = True : TextBox1.Visible = False
        For Each wTxt In {TextBox3, TextBox4, TextBox5, TextBox6, TextBox7, TextBox8}
            wTxt.SetBounds(0, -100, 100, 20)
        Next
        Place(Label5, "", 0, -500, 120, 30) : Label5.AutoSize = True
        Place(Label6, "", 0, -500, 200, 60) : Label6.AutoSize = True : Label6.BackColor = Color.LightYellow : Label6.BorderStyle = BorderStyle.FixedSingle
        Place(Pf_Ok, "OK", 0, -500, 70, 24) : Place(Pf_Cancel, "キャンセル", 0, -500, 70, 24)
        Place(Label3, "", 2, 28, 300, 40) : Label3.Visible = False
        Place(Label4, "", 600, 640, 200, 24) : Label4.Visible = False
        Place(DepartTreeView, "", 0, 0, 202, 400) : DepartTreeView.CheckBoxes = True : DepartTreeView.Visible = False
        Place(PictureBox_Remarks, "", 808, 73, 250, 300) : PictureBox_Remarks.BackColor = Color.LightYellow : PictureBox_Remarks.Visible = False
        Place(Pf_Remarks1, "コメント１", 0, 0, 64, 24) : Place(Pf_Remarks2, "コメント２", 0, 0, 64, 24) : Place(Pf_Remarks3, "コメント３", 0, 0, 64, 24)
        Pf_Remarks1.Visible = False : Pf_Remarks2.Visible = False : Pf_Remarks3.Visible = False
        Place(Dep_GridView, "", 5, 73, 600, 300) : Dep_GridView.Columns.AddRange({Column1, Column2}) : Dep_GridView.Visible = False
        Dep_GridView.AllowUserToAddRows = False : Dep_GridView.ReadOnly = True : Dep_GridView.AllowDrop = True
        Place(Panel_Base2, "", 0, 0, 800, 600) : Panel_Base2.Visible = False
        Place(PictureBox_Split, "", 2, 2, 800, 600) : PictureBox_Split.Visible = False
        Panel_Base2.Controls.Add(PictureBox_Split)
        SaveFileDialog1.Filter = "PNG,TIF,JPEGファイル(*.png;*.tif;*.jpg;*.jpeg)|*.png;*.tif;*.jpg;*.jpeg"
        PrintPreviewDialog1.Document = PrintDocument1

        Controls.AddRange({TextBox1, TextBox3, TextBox4, TextBox5, TextBox6, TextBox7, TextBox8, Label5, Label6, Pf_Ok, Pf_Cancel,
                           Label3, Label4, DepartTreeView, Pf_Remarks1, Pf_Remarks2, Pf_Remarks3, Dep_GridView, Panel_button,
                           Pf_Close, Pf_DeviceChange, Pf_Undo, Pf_DiagramSel, Pf_DiagramDel, Pf_DiagramSplit, Pf_DiagramAdd,
                           Pf_JpegOutput, Pf_Print, Pf_Excel, Pf_Input, Pf_List, Pf_RemarksSearch, Pf_DevPlotExcelOutput, Pf_IconDel,
                           Pf_roomDel, Pf_IconLock, Cmb_Dep, Pf_FrontDep, Pf_NextDep, Pf_DepSearch, Panel_DispScaling, Cmb_DevCode,
                           Cmb_RemarksDisp, Panel1, Panel_Output, Label1, TabControl, TextBox2, PictureBox_Remarks, PictureBox_Base,
                           Panel_Base, Panel_Count, Panel_process, Panel_process2, Panel_Base2})
        Name = "DevArrange"
        Text = "端末配置"
        StartPosition = FormStartPosition.Manual
        ClientSize = New Size(1090, 690)
    End Sub

End Class
