''' <summary>
''' Lets the user choose the drawing area's height and width, previews the choice by resizing the
''' form and its two nested panels, and saves the values to the "Diagram" configuration record. On
''' load, DataIn reads the stored sizes into the fields. Frm_InitialConfig then derives every size
''' and position from BaseHeight and BaseWidth. The text boxes, the two preset checkboxes and the
''' resize handler change those two fields and call Frm_InitialConfig again. Both text boxes must
''' pass CheckText before Pf_Set_Click writes the record through ConfigUpdate_Open and then
''' ConfigUpdate, and it finally closes the form through Pf_Close_Click, which calls All_UNload and
''' clears MainProc.cFormSize.
''' </summary>
Public Class FormSize

    '****************************************************************************************************************
    '機能       : 初期処理
    '-------------------------------------------------------------
    '機能説明   :
    '-------------------------------------------------------------
    '備考       :
    '****************************************************************************************************************
#Region "共通変数"
    Private HiKg As String
    Private HiKan As String
    Private cnn As ADODB.Connection
    ''' <summary>
    ''' Passed first to ConfigUpdate_Open and then to ConfigUpdate in Pf_Set_Click, so both calls
    ''' work on the same recordset object.
    ''' </summary>
    Private lobjConfig As New ADODB.Recordset
    ''' <summary>
    ''' Handed to All_load and All_UNload; Me_Load sets it to "100" before either call.
    ''' </summary>
    Private r_scale As String = "100" '補正値(解像度による)
    ''' <summary>
    ''' Read once when the form instance is created, from the primary screen's working area;
    ''' CheckText uses both values as upper bounds, so a later change of screen or resolution is not
    ''' seen.
    ''' </summary>
    Private Sagyou_heigth As Integer = Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
    Private Sagyou_width As Integer = Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width
    Private Form_Height As Int32 '作業領域の高さ
    Private Form_Width As Int32  '作業領域の幅
    Private Set_UserCode As String
    Private wConfig_Cnt As Short
    Private FormHeight As Integer   'フォームの高さ
    Private FormWidth As Integer    'フォームの幅
    Private PanelHeight As Integer  '図面高さ
    Private PanelWidth As Integer   '図面幅
    Private PanelBackColor As Color = Color.Cyan  '図面背景色
    Private PanelLineColor As Color = Color.Gray  '図面枠色
    Private PanelBorderSize As Integer = 1        '図面枠の太さ
    Private BaseHeight As Integer   '図面高さ
    Private BaseWidth As Integer    '図面幅
    Private BaseBackColor As Color = Color.White  '図面背景色
    Private BaseLineColor As Color = Color.Blue   '図面枠色
    Private BaseBorderSize As Integer = 1   '図面枠の太さ
    ''' <summary>
    ''' The form is always BaseHeight + 181 high and BaseWidth + 126 wide, and CheckText adds the
    ''' same amounts, so an accepted size keeps the whole form inside the working area.
    ''' </summary>
    Private Const FHeight As Integer = 181  'フォームの最低高さ
    ''' <summary>
    ''' Panel is 6 px larger than Base in each direction, and Base sits 3 px inside it (BLeft,
    ''' BTop), leaving a 3 px frame on every side.
    ''' </summary>
    Private Const PHeight As Integer = 6    '図面の高さ調節値
    Private Const BHeight As Integer = 6    '図面の高さ調節値
    Private Const FWidth As Integer = 126   'フォームの最低幅
    Private Const PWidth As Integer = 6     '図面の幅調節値
    Private Const FLeft As Integer = 2      'フォームの左端位置
    Private Const PLeft As Integer = 2      '図面の左端位置
    Private Const BLeft As Integer = 3      '図面の左端位置
    Private Const FTop As Integer = 40      'フォームの上端位置
    Private Const PTop As Integer = 20      '図面の上端位置
    Private Const BTop As Integer = 3       '図面の上端位置
    ''' <summary>
    ''' Lower bounds enforced only by CheckText; both preset sizes (754 x 1034 and 830 x 1540) are
    ''' above them.
    ''' </summary>
    Private Const BMinHeight As Integer = 700 '図面の最低高さ
    Private Const BMinWidth As Integer = 1000 '図面の最低幅

#End Region

    ''' <summary>
    ''' The user code is kept in Set_UserCode and written to the record as the updater when the size
    ''' is saved.
    ''' </summary>
    Public Sub New(ParaUser As String)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Set_UserCode = ParaUser '申し送り処理

    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor   'カーソルを砂時計にする
        Me.Visible = False     '見えなくする

        '***** 変更後（Menuの中に、配置した場合） ****
        Me.ControlBox = False  'コントロールボックスを表示しない
        Me.MaximizeBox = False 'MAXボタン無効

        Me.Text = "端末配置－画面サイズ変更"

        '***** 解像度補正値をFalseに（F9から呼ばれた場合は、補正なし） ****
        r_scale = "100"

        '*** 画面サイズ調整 ***
        Dim wk_DevClassLib As New DevClassLib.ClassCommon
        ' The common load step runs before the positioning below, so the positions and sizes set
        ' afterwards are the ones that remain.
        wk_DevClassLib.All_load(Me, TxtHeight, "", r_scale, "", "", 0, 0, 0, 0, 0, 0, "")
        wk_DevClassLib = Nothing

        '*** フォームの初期位置を設定 ***
        If (Me.Top = -1) And (Me.Left = -1) Then
            ' Only when the form is still at -1,-1: it overlaps the bottom of the menu form by
            ' FTop (40) px at left 2; Panel then gets left 2 + 2 = 4 and Base left 4 + 3 = 7, with
            ' Base 3 px below Panel's top.
            Me.Top = MainProc.cMenu.Top + MainProc.cMenu.Height - FTop
            Me.Left = FLeft
            Panel.Top = TxtHeight.Top + TxtHeight.Height + PTop
            Panel.Left = Me.Left + PLeft
            Base.Top = Panel.Top + BTop
            Base.Left = Panel.Left + BLeft
        End If

        'デフォルト設定の値を読込
        DataIn()
        ' wConfig_Cnt is still -1 when DataIn found no Diagram record; the form closes and drops
        ' MainProc's reference before any sizing is done.
        If wConfig_Cnt < 0 Then
            MsgBox("設定データ(Diagram)がありません。処理を終了します。", MsgBoxStyle.OkOnly, "設定データエラー")
            Me.Close()
            MainProc.cFormSize = Nothing
            Exit Sub
        End If

        '背景色を設定
        Panel.BackColor = PanelBackColor
        ' Colours and border widths come only from the field initialisers; DataIn does not load
        ' them.
        Panel.FlatAppearance.BorderColor = PanelLineColor
        Panel.FlatAppearance.BorderSize = PanelBorderSize

        '背景色を設定
        Base.BackColor = BaseBackColor
        Base.FlatAppearance.BorderColor = BaseLineColor
        Base.FlatAppearance.BorderSize = BaseBorderSize

        '初期表示処理
        Frm_InitialConfig()

        Me.Visible = True                         '表示
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default  'カーソルを元に戻す

    End Sub

    '****************************************************************************************************************
    '機能       : 初期処理
    '-------------------------------------------------------------
    '機能説明   :
    '-------------------------------------------------------------
    '備考       :
    '****************************************************************************************************************
    Private Sub Frm_InitialConfig()

        ' Example: BaseHeight 754 and BaseWidth 1034 give a 935 x 1160 form, a 760 x 1040 Panel
        ' and a 754 x 1034 Base; FormHeight and FormWidth keep the sizes the form actually took,
        ' for saving.
        Me.Height = BaseHeight + FHeight    'Me.Tagからコピーすると、縮小スケールがかかる
        Me.Width = BaseWidth + FWidth     'Me.Tagからコピーすると、縮小スケールがかかる
        FormHeight = Me.Height
        FormWidth = Me.Width

        '閉じるボタンと設定ボタンを配置
        Pf_Close.Top = 1
        ' The close button is right-aligned, reusing PTop (20) as its right margin, and the set
        ' button sits 10 px to its left on the same top.
        Pf_Close.Left = Me.Width - Pf_Close.Width - PTop
        Pf_Set.Top = Pf_Close.Top
        Pf_Set.Left = Pf_Close.Left - Pf_Set.Width - 10
        '図面高さ、幅をTextBoxにセット
        TxtHeight.Text = BaseHeight
        TxtWidth.Text = BaseWidth
        '図面の高さ、幅を設定
        Panel.Height = BaseHeight + PHeight
        Panel.Width = BaseWidth + PWidth
        ' Kept so Pf_Set_Click saves Panel sizes as Base + 6.
        PanelHeight = Panel.Height
        PanelWidth = Panel.Width
        '芯の高さ、幅を設定
        Base.Height = BaseHeight
        Base.Width = BaseWidth

    End Sub
    '****************************************************************************************************************
    '機能       : 
    '-------------------------------------------------------------
    '機能説明   :
    '-------------------------------------------------------------
    '備考       :
    '****************************************************************************************************************
    Private Sub Me_ResizeEnd(sender As Object, e As System.EventArgs) Handles Me.ResizeEnd

        ' Sizes are rebuilt from BaseHeight and BaseWidth, so a size the user drags to is replaced
        ' by the stored one; the size changes only through the text boxes or presets.
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor   'カーソルを砂時計にする

        '初期表示処理
        Frm_InitialConfig()

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default   'カーソルを元に戻す
    End Sub
    '****************************************************************************************************************
    '機能       : 
    '-------------------------------------------------------------
    '機能説明   :
    '-------------------------------------------------------------
    '備考       :
    '****************************************************************************************************************
    Private Sub TxtHeight_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtHeight.KeyDown
        ' Enter applies the height only when CheckText reports no error; on error CheckText has
        ' already shown its message and the focus stays in the box.
        Select Case e.KeyCode
            Case Keys.Enter
                If Not CheckText("TxtHeight") Then
                    BaseHeight = CInt(TxtHeight.Text)
                    Frm_InitialConfig()
                    TxtWidth.Focus()
                End If
        End Select
    End Sub
    '****************************************************************************************************************
    '機能       : 
    '-------------------------------------------------------------
    '機能説明   :
    '-------------------------------------------------------------
    '備考       :
    '****************************************************************************************************************
    Private Sub TxtWidth_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtWidth.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                ' Same rule as the height box; after a valid width the focus moves on to the set
                ' button.
                If Not CheckText("TxtWidth") Then
                    BaseWidth = CInt(TxtWidth.Text)
                    Frm_InitialConfig()
                    Pf_Set.Focus()
                End If
        End Select
    End Sub
    '****************************************************************************************************************
    '機能       : 
    '-------------------------------------------------------------
    '機能説明   :
    '-------------------------------------------------------------
    '備考       :
    '****************************************************************************************************************
    Private Sub Pf_Set_Click(sender As Object, e As EventArgs) Handles Pf_Set.Click

        '形式チェック
        If CheckText("TxtHeight") = True Then Exit Sub
        ' Both boxes are checked again because text can be changed without pressing Enter;
        ' CheckText returns True on error, and either error stops the save with nothing written.
        If CheckText("TxtWidth") = True Then Exit Sub
        BaseHeight = CInt(TxtHeight.Text)
        BaseWidth = CInt(TxtWidth.Text)
        Frm_InitialConfig()

        '作業領域情報を設定
        Data_Config = wConfig(0)
        ' Only the first record read by DataIn is updated; ConfigUpdate_Open must return "OK" for
        ' its M90_line before any field is changed.
        Dim wDevClassLib As New DevClassLib.ClassConfig '共通クラスの設定
        '作業領域情報を更新
        If wDevClassLib.ConfigUpdate_Open(Data_Config.M90_line, lobjConfig) = "OK" Then
            ' Sizes are stored as strings; PanelHeight goes into both yobi1 and yobi5, and DataIn
            ' reads back yobi1 to yobi4, yobi7 and yobi8.
            Data_Config.M90_yobi1 = PanelHeight.ToString '図面高さ
            Data_Config.M90_yobi2 = PanelWidth.ToString '図面幅
            Data_Config.M90_yobi3 = BaseHeight.ToString '芯高さ
            Data_Config.M90_yobi4 = BaseWidth.ToString  '芯幅
            Data_Config.M90_yobi5 = PanelHeight.ToString    '作業領域高さ
            Data_Config.M90_yobi7 = FormHeight.ToString    'フォーム高さ
            Data_Config.M90_yobi8 = FormWidth.ToString    'フォーム幅
            ' Local time in "yyyy/MM/dd HH:mm:ss" form and this machine's host name record when
            ' and where the change was made.
            Data_Config.M90_updatedate = Format(Now, "yyyy/MM/dd HH:mm:ss")   '更新日付
            Data_Config.M90_updateid = Set_UserCode             '更新者
            Data_Config.M90_updateterminal = System.Net.Dns.GetHostName()     '更新端末

            wDevClassLib.ConfigUpdate(Data_Config, lobjConfig)   'M90の更新
        Else
            ' On this path nothing is written, the form stays open, and the maintenance flag below
            ' is not set.
            MsgBox("設定データの更新に失敗しました。", MsgBoxStyle.OkOnly, "設定データエラー")
            wDevClassLib = Nothing
            Exit Sub
        End If
        wDevClassLib = Nothing '共通クラスの設定

        ' This tells the maintenance screen that settings changed.
        MainProc.cMaintenance.Update_sw = "On"

        ' Saving ends through the close button's handler, so both ways out share the same cleanup.
        Pf_Close.PerformClick()

    End Sub
    '****************************************************************************************************************
    '機能       : 
    '-------------------------------------------------------------
    '機能説明   :
    '-------------------------------------------------------------
    '備考       :
    '****************************************************************************************************************
    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        Dim wDevClassLib As New DevClassLib.ClassCommon
        ' Gets the same r_scale value that was given to All_load.
        wDevClassLib.All_UNload(Me, r_scale, "", "", 0, 0, 0, 0, 0, 0, "")
        wDevClassLib = Nothing
        Me.Close()
        MyBase.Dispose()
        ' Drops MainProc's reference to this form, as Me_Load also does on its failure path.
        MainProc.cFormSize = Nothing

    End Sub
    '****************************************************************************************************************
    '機能       : 
    '-------------------------------------------------------------
    '機能説明   :
    '-------------------------------------------------------------
    '備考       :
    '****************************************************************************************************************
    Private Sub DataIn()
        Dim wDevClassLib As New DevClassLib.ClassConfig
        ' -1 means "no record" and stays so when ConfigSelect returns "NG".
        wConfig_Cnt = -1

        'クリア
        Erase wConfig

        wDevClassLib.KeyD_Config.M90_configname = "Diagram"       '申し送り情報を設定
        If wDevClassLib.ConfigSelect(14, wDevClassLib.KeyD_Config, "") <> "NG" Then
            wConfig_Cnt = wDevClassLib.GetConfig_Cnt
            ' GetConfig_Cnt is used as the highest index, so ReDim makes Cnt + 1 elements; a count
            ' of 0 gives one record.
            ReDim wConfig(wConfig_Cnt)
            For i = 0 To wConfig_Cnt
                wConfig(i) = wDevClassLib.Get_Back_Config(i)
            Next
        End If
        If wConfig_Cnt >= 0 Then
            ' Only wConfig(0) is used; the string fields are converted to Integer implicitly, so a
            ' non-numeric stored value raises an exception here.
            FormHeight = wConfig(0).M90_yobi7   'フォームの高さ
            FormWidth = wConfig(0).M90_yobi8   'フォームの幅
            PanelHeight = wConfig(0).M90_yobi1   '図面高さ
            PanelWidth = wConfig(0).M90_yobi2   '図面幅
            BaseHeight = wConfig(0).M90_yobi3   '図面高さ
            BaseWidth = wConfig(0).M90_yobi4   '図面幅
        End If
        wDevClassLib = Nothing
    End Sub
    '****************************************************************************************************************
    '機能       : 
    '-------------------------------------------------------------
    '機能説明   :
    '-------------------------------------------------------------
    '備考       :
    '****************************************************************************************************************
    Private Function CheckText(TextBoxName As String) As Boolean
        ' Returns True when the entry is rejected, so callers test Not CheckText; an unknown box
        ' name returns False.
        Dim Warning As Boolean = False
        Select Case TextBoxName
            Case "TxtHeight"
                If IsNumeric(TxtHeight.Text) Then
                    ' Example: with a 1040 px high working area, the accepted heights are 700 to
                    ' 859; a decimal such as 754.5 passes here, and the caller's CInt then rounds
                    ' it to 754.
                    If Val(TxtHeight.Text) < BMinHeight Then
                        MessageBox.Show(BMinHeight & "以上の数字で入力してください。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Warning = True
                    ElseIf Val(TxtHeight.Text) + FHeight > Sagyou_heigth Then
                        MessageBox.Show("ディスプレイの作業領域の高さ（" & Sagyou_heigth - FHeight & "）を超えています。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Warning = True
                    End If
                Else
                    MessageBox.Show("図面高さは数字で入力してください。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Warning = True
                End If
            Case "TxtWidth"
                If IsNumeric(TxtWidth.Text) Then
                    ' Example: with a 1920 px wide working area, the accepted widths are 1000 to
                    ' 1794.
                    If Val(TxtWidth.Text) < BMinWidth Then
                        MessageBox.Show(BMinWidth & "以上の数字で入力してください。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Warning = True
                    ElseIf Val(TxtWidth.Text) + FWidth > Sagyou_width Then
                        MessageBox.Show("ディスプレイの作業領域の幅（" & Sagyou_width - FWidth & "）を超えています。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Warning = True
                    End If
                Else
                    MessageBox.Show("図面幅は数字で入力してください。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Warning = True
                End If
        End Select
        Return Warning
    End Function

    Private Sub Check_Squer_CheckedChanged(sender As Object, e As EventArgs) Handles Check_Squer.CheckedChanged

        ' The preset size goes straight into BaseHeight and BaseWidth, without CheckText, and the
        ' handler runs on every change of the checked state.
        TxtHeight.Text = 754
        BaseHeight = CInt(TxtHeight.Text)
        TxtWidth.Text = 1034
        BaseWidth = CInt(TxtWidth.Text)
        Frm_InitialConfig()

    End Sub

    Private Sub Check_Wide_CheckedChanged(sender As Object, e As EventArgs) Handles Check_Wide.CheckedChanged

        ' The wide preset gives a 1011 x 1666 form through Frm_InitialConfig.
        TxtHeight.Text = 830
        BaseHeight = CInt(TxtHeight.Text)
        TxtWidth.Text = 1540
        BaseWidth = CInt(TxtWidth.Text)
        Frm_InitialConfig()

    End Sub
End Class
