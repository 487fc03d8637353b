' Sets up the device-arrangement form when it loads. It restores saved layout and display settings
' from a pipe-delimited remarks string, checks the usage period and the system clock against the
' DepartInfo row of M90_Config, and then builds the dynamic label and picture-box arrays that the
' drag and click handlers use. Settings arrive through Select_Config into Diagram_config and
' DepartInfo_config. Each write to M90_Config goes through cClassDB as a connect, execute,
' disconnect sequence. A failed expiry or clock check ends the whole application with End, so no
' later step runs.
Imports System.IO
Imports DevClassLib

Partial Public Class DevArrange
    Inherits System.Windows.Forms.Form

#Region " 変数定義 "
#End Region

#Region " ActiveX API関数定義 "
#End Region

#Region " Private定数定義 "
#End Region

#Region " Private変数定義 "
#End Region

#Region " 外部プロシージャー宣言（DLL関数） "
#End Region

#Region " フォーム終了 "
#End Region

#Region " フォーム処理 "
    ''' <summary>
    ''' フォームロード時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' These helper objects are local to the load routine; every lookup below goes through them
        ' rather than through shared instances.
        Dim cClass As New ClassCommon
        Dim cClassDepart As New ClassDepart
        Dim cClassName As New ClassName
        Dim cClassConfig As New ClassConfig
        Dim cClassDB As New ClassDB

        ' The wait cursor is put back only at the end of the routine. The End paths below leave
        ' the process before that happens.
        Cursor.Current = Cursors.WaitCursor

        R_資料先Path = cClass.Get_Default("資料先Path")
        '--- Config (デフォルト設定マスターから各項目のコントロール位置・サイズを一括取得して、
        Select_Config("Diagram", "")
        ' The form is kept hidden and stripped of its control box while All_load repositions and
        ' resizes every control, and it is only shown again, if at all, near the end.
        Me.Visible = False              'フォームのVisibleをFalse
        Me.ControlBox = False
        Me.MaximizeBox = False
        '-----------------------------------------------

        '全てのコントロールの表示位置・大きさの設定、キーの設定
        Dim wRemarks As String = ""
        ' All_load fills wRemarks with the saved settings string that is split and read by index
        ' just below.
        Call cClass.All_load(Me, TextBox1, "", 1, "", "", R_PanelHeight, R_PanelWidth, R_BaseHeight, R_BaseWidth,
                                R_RemarksHeight, R_RemarksWidth, wRemarks)

        ' Both coordinates at -1 are treated as no saved position. The form is then placed against
        ' the bottom of MainProc.cMenu, overlapping it by 40 pixels, at left 2.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = MainProc.cMenu.Top + MainProc.cMenu.Height - 40
            Me.Left = 2
        End If

        ' Values sit at odd indices (1, 3, 5 …), which implies alternating name|value pairs. For
        ' example, "a|X|b|2" gives wArray(1) = "X" and wArray(3) = "2".
        Dim wArray() As String =
            Split(wRemarks, "|")

        ' A remarks string that is too short throws on the first missing index. Fields assigned
        ' before that point keep the values just read, and only the fields reset in the Catch get
        ' defaults.
        Try
            R_DeviceChange = wArray(1)
            R_linkdivision1 = Val(wArray(3))
            TabControl_SelIdx = Val(wArray(5))
            Panel_button.Left = Val(wArray(7))
            Panel_button.Top = Val(wArray(9))
            R_cmb_DevCode_SelIdx = Val(wArray(11))
            R_Check_Smallicon1 = wArray(13)
            R_Check_Smallicon2 = wArray(15)
        Catch ex As Exception
            ' The -100 position marks "no saved button position" and is checked again after
            ' Frm_Btnconfig, which then places Panel_button beside TextBox2.
            Panel_button.Left = -100
            Panel_button.Top = -100
            ' An index of -1 makes the DevCode combo take its text from Diagram_config instead of
            ' a saved index, further down.
            R_cmb_DevCode_SelIdx = -1
            R_Check_Smallicon1 = "True"
            R_Check_Smallicon2 = "True"
        End Try

        ' The four scale values are read separately so that a missing tail falls back without
        ' disturbing the fields above. Index 18 is not read here; the second value comes from
        ' Split_Su.
        Try
            R_MATRIX00 = wArray(17)
            R_MATRIX11 = wArray(Split_Su)
            R_MATRIX22 = wArray(19)
            R_MATRIX33 = wArray(20)
        Catch ex As Exception
            ' For each scale value, the matching Diagram_config spare column (yobi34 to yobi37) is
            ' used, and "1.0" is used when that column is blank.
            If Trim(Diagram_config(0).M90_yobi34) = "" Then
                R_MATRIX00 = "1.0"
            Else
                R_MATRIX00 = Diagram_config(0).M90_yobi34
            End If

            If Trim(Diagram_config(0).M90_yobi35) = "" Then
                R_MATRIX11 = "1.0"
            Else
                R_MATRIX11 = Diagram_config(0).M90_yobi35
            End If

            If Trim(Diagram_config(0).M90_yobi36) = "" Then
                R_MATRIX22 = "1.0"
            Else
                R_MATRIX22 = Diagram_config(0).M90_yobi36
            End If

            If Trim(Diagram_config(0).M90_yobi37) = "" Then
                R_MATRIX33 = "1.0"
            Else
                R_MATRIX33 = Diagram_config(0).M90_yobi37
            End If
        End Try


        ' The size is recorded after All_load has applied the configured layout, not the designer
        ' size.
        R_MeHeight = Me.Height
        R_MeWidth = Me.Width

        Dim wFont As New Font("Meiryo UI", 9, FontStyle.Regular)

        '使用期限
        Dim wDate As Date =
            File.GetLastWriteTime(Reflection.Assembly.GetExecutingAssembly.Location)

        wDate.ToString("yyyy/MM/dd")

        ' This refreshes DepartInfo_config, whose first row holds the facility name (yobi1),
        ' expiry date (yobi4), last processing time (yobi5) and first-use stamp (yobi6).
        Select_Config("DepartInfo", "")
        wDate = Now
        ' Dates are kept as "yyyy/MM/dd" text, so the ordinal string comparisons below order them
        ' the same way as the dates themselves.
        Dim wTodayDate As String = wDate.ToString("yyyy/MM/dd")

        Dim wSystemDate As Date = Format(Now, "yyyy/MM/dd HH:mm:ss")               '処理日時
        Dim wDepartinfoDate As String =
              DepartInfo_config(0).M90_yobi4                                       '使用期限
        ' A blank last-processing time is treated as "now", so the clock check further down cannot
        ' fail on first use.
        If Trim(DepartInfo_config(0).M90_yobi5) = "" Then
            DepartInfo_config(0).M90_yobi5 = wSystemDate
        End If
        Dim wChkDate As Date =
            DepartInfo_config(0).M90_yobi5                                         '処理日時
        ' One hour is subtracted, so a stored time up to an hour ahead of the current clock still
        ' passes the later clock check.
        wChkDate = wChkDate.AddHours(-1)
        Dim wUseMonth As String = ""
        Dim wWorkName As String = ""
        Dim wWorkKikan As String = ""

        'P33 = wConnecPassword4 A(3:1) 施設名
        'P38 = wConnecPassword8 A(4:1) 施設名
        Dim P33 As String =
            Trim(Mid(cClass.Get_Key("ConnecPassword4"), 3, 1))
        ' Single characters are read from two key values. Only when both match the expected
        ' letters is a third key character read into wWorkKikan, which enables the extension
        ' paths.
        Dim P38 As String =
        Trim(Mid(cClass.Get_Key("ConnecPassword8"), 4, 1))
        If P33 = "P" And P38 = "H" Then
            wWorkKikan = Trim(Mid(cClass.Get_Key("ConnecPassword2"), 4, 1))
        End If
        ' The year comes from the key character's code plus 1956, padded to four digits. The month
        ' and day come from characters 5 to 10 of the current expiry. For example, code 68 with
        ' expiry "2023/12/31" gives "2024" & "/12/31" = "2024/12/31".
        If wWorkKikan <> "" Then
            '使用期間
            wUseMonth = cClass.Cobol_Format(Asc(wWorkKikan) + 1956, "9999") & Mid(wDepartinfoDate, 5, 6)
            '施設名
            wWorkName = cClass.Get_Key("施設名")
        End If

        ' This is a first run on the trial placeholder name: yobi1 is 架空の施設 and yobi6 has never
        ' been stamped. Stamping yobi6 here means this branch runs only once.
        If DepartInfo_config(0).M90_yobi1 = "架空の施設" AndAlso Trim(DepartInfo_config(0).M90_yobi6) = "" Then
            wDate = Now
            Dim wTodayDate1 As Date = wDate.ToString("yyyy/MM/dd")
            Dim wNextMonth As String = wTodayDate1.AddMonths(1)
            ' The first seven characters (year and month) of the next-month date get that month's
            ' day count appended. For example, today 2024/01/15 gives next month 2024/02/15, 29
            ' days, and so "2024/02/29".
            Dim wWorkDD As String = DateTime.DaysInMonth(Val(Mid(wNextMonth, 1, 4)), Val(Mid(wNextMonth, 6, 2)))
            wNextMonth = Mid(wNextMonth, 1, 7) & "/" & wWorkDD  '月末：DD     
            Call cClassDB.DB_Connect(cnn, HiKg, HiKan)
            lstrSQL = "UPDATE M90_Config SET "
            lstrSQL &= "  yobi4      = '" & wNextMonth & "'"       '使用期限
            lstrSQL &= ", yobi6      = '" & wTodayDate & "'"       '処理日時
            lstrSQL &= " Where Configname = '" & "DepartInfo" & "'"
            lstrSQL &= " And   Number     = 0"
            cnn.Execute(lstrSQL)
            Call cClassDB.DB_Disconnect(cnn)
            ' Only the local copy of the expiry is updated. DepartInfo_config still holds the old
            ' value, and the comparison below uses wDepartinfoDate.
            wDepartinfoDate = wNextMonth
            MsgBox("今回初めての使用ですので、使用期限を(" & wNextMonth & ")にしました。")
        End If

        ' Expired databases split into two cases. Trial ones (placeholder name) also take the
        ' facility name from the key when extended. Other databases only get a new expiry. Every
        ' sub-branch ends the program.
        If wDepartinfoDate < wTodayDate Then
            If DepartInfo_config(0).M90_yobi1 = "架空の施設" Then
                ' Extension needs a key character, and the year-derived wUseMonth must be later
                ' than today. Otherwise the user is told to buy a key and the program exits.
                If wWorkKikan <> "" And wUseMonth > wTodayDate Then
                    'DBバージョンアップ中
                    MsgBox("このデータベース(試用版)は、使用期限(" & wDepartinfoDate & ")が過ぎていますが、" & vbCrLf &
                           "使用期限を延ばすための正式版の「鍵」がありましたので、" & vbCrLf &
                           "使用期限を(" & wUseMonth & ")にして、施設名も'" & wWorkName & "'にします。")
                    Call cClassDB.DB_Connect(cnn, HiKg, HiKan)
                    lstrSQL = "UPDATE M90_Config SET "
                    ' Single quotes in the facility name are doubled so the name stays inside its
                    ' SQL string literal.
                    lstrSQL &= "  yobi1      = '" & Replace(wWorkName, "'", "''") & "'"   '施設名
                    lstrSQL &= ", yobi4      = '" & wUseMonth & "'"   '使用期限
                    lstrSQL &= ", yobi6      = '" & wTodayDate & "'"  '処理日時
                    lstrSQL &= " Where Configname = '" & "DepartInfo" & "'"
                    lstrSQL &= " And   Number     = 0"
                    cnn.Execute(lstrSQL)
                    Call cClassDB.DB_Disconnect(cnn)
                    MsgBox("使用期限を(" & wUseMonth & ")にして、施設名も'" & wWorkName & "'にしました。" & vbCrLf &
                           "一度、処理を終了しますので、再度、「完璧な’はいち君。」を起動してください。")
                    End
                Else
                    MsgBox("このデータベース(試用版)は、使用期限（" & wDepartinfoDate & "）が過ぎています。" & vbCrLf &
                           "今後、使用期限を延ばすための正式版の「鍵」を購入して下さい。" & vbCrLf &
                           "正式版の「鍵」は、ホームページより購入依頼して下さい。" & vbCrLf &
                           "なお、MDBの最新版は、" &
                          vbCrLf &
                          "<https://product.example/download/download2/> にあります。")
                    End
                End If
            Else
                ' This is the same key test as the trial case, but the update keeps the existing
                ' facility name and changes only yobi4 and yobi6.
                If wWorkKikan <> "" And wUseMonth > wTodayDate Then
                    'DBバージョンアップ中
                    MsgBox("使用期限(" & wDepartinfoDate & ")が過ぎていますが、" & vbCrLf &
                           "使用期限を延ばすための「鍵」がありましたので、" & vbCrLf &
                           "使用期限を(" & wUseMonth & ")に延ばします。")
                    Call cClassDB.DB_Connect(cnn, HiKg, HiKan)
                    lstrSQL = "UPDATE M90_Config SET "
                    lstrSQL &= "  yobi4      = '" & wUseMonth & "'"   '使用期限
                    lstrSQL &= ", yobi6      = '" & wTodayDate & "'"  '処理日時
                    lstrSQL &= " Where Configname = '" & "DepartInfo" & "'"
                    lstrSQL &= " And   Number     = 0"
                    cnn.Execute(lstrSQL)
                    Call cClassDB.DB_Disconnect(cnn)
                    MsgBox("使用期限を(" & wUseMonth & ")にしました。" & vbCrLf &
                           "一度、処理を終了しますので、再度、「完璧な’はいち君。」を起動してください。")
                    End
                Else
                    MsgBox("このデータベースは、使用期限(" & wDepartinfoDate & ")が過ぎています。" & vbCrLf &
                           "今後、データベースの使用期限を延ばすための「鍵」を購入して下さい。" & vbCrLf &
                           "「鍵」は、ホームページより購入依頼して下さい。")
                    End
                End If
            End If
        End If

        '処理日時の設定
        If wChkDate > wSystemDate Then
            '処理日時が過去なのでここで終了
            MsgBox("処理日時が過去になっています。正式な日時を設定して下さい。")
            End
        End If
        ' The current time is saved as the new last-processing time only after the clock check has
        ' passed. Swapping the order would compare the clock against itself.
        Call cClassDB.DB_Connect(cnn, HiKg, HiKan)
        lstrSQL = "UPDATE M90_Config SET "
        lstrSQL &= " yobi5      = '" & wSystemDate & "'"              '処理日時
        lstrSQL &= " Where Configname = '" & "DepartInfo" & "'"
        lstrSQL &= " And   Number     = 0"
        cnn.Execute(lstrSQL)
        Call cClassDB.DB_Disconnect(cnn)

        ' Four saved device-change positions, slots 1 to 4, are cleared on every load. Slot 0 is
        ' left untouched.
        For i = 1 To 4
            R_DeviceChangePos(i) = ""
        Next

        '端末アイコン名の設定
        cClassConfig.KeyD_Config.M90_configname = "DevIcon"
        ' The array is recreated with one element and filled from the first DevIcon config row. If
        ' ConfigSelect returns "NG", that element stays Nothing.
        ReDim Icon_config_bass(0)                                           '0 Base
        If cClassConfig.ConfigSelect(19, cClassConfig.KeyD_Config, "") <> "NG" Then
            Icon_config_bass(0) =
                cClassConfig.Get_Back_Config(0)
        End If

        ' The icon controls are built first, and only then switched to the device mode restored
        ' from the remarks string.
        Call iconControls_Set()
        Call iconControls_Change(R_DeviceChange)
        '************************デバイスアイコン関連*****************************
        'Smallアイコンの設定 Me.TpPanel1
        For i = 0 To Label_Small_Count
            ' Each small icon gets a foreground label that sizes to its text and a fixed-size
            ' background label with the same index.
            Label_Small_DevArrange(i) = New Label
            Label_Small_DevArrange(i).Name = "Label_Small_DevArrange" & Trim(i)
            Label_Small_DevArrange(i).AutoSize = True
            Label_Small_DevArrangeBack(i) = New Label
            Label_Small_DevArrangeBack(i).Name = "Label_Small_DevArrangeBack" & Trim(i)
            Label_Small_DevArrangeBack(i).AutoSize = False
        Next

        For i = 0 To Label_Small_Count
            Label_Small_DevArrangeOther(i) = New Label
            Label_Small_DevArrangeOther(i).Name = "Label_Small_DevArrangeOther" & Trim(i)
            Label_Small_DevArrangeOther(i).AutoSize = True
            Label_Small_DevArrangeOtherBack(i) = New Label
            Label_Small_DevArrangeOtherBack(i).Name = "Label_Small_DevArrangeOtherBack" & Trim(i)
            Label_Small_DevArrangeOtherBack(i).AutoSize = False
        Next

        'PicBox_BaseSquareの設定
        For i = 0 To 3
            ' Four base squares share one set of mouse handlers and are told apart by sender.
            ' Their colour comes from Diagram_config yobi28 as a colour name.
            PicBox_BaseSquare(i) = New System.Windows.Forms.PictureBox
            PicBox_BaseSquare(i).Name = "PicBox_BaseSquare" & Trim(i)
            PicBox_BaseSquare(i).BackColor = Color.FromName(Diagram_config(0).M90_yobi28)
            AddHandler PicBox_BaseSquare(i).MouseDown, AddressOf PicBox_BaseSquare_MouseDown
            AddHandler PicBox_BaseSquare(i).MouseMove, AddressOf PicBox_BaseSquare_MouseMove
            AddHandler PicBox_BaseSquare(i).MouseUp, AddressOf PicBox_BaseSquare_MouseUp
            PicBox_BaseSquare(i).Visible = False
        Next
        Me.Controls.AddRange(PicBox_BaseSquare)

        'PicBox_SplitBaseSquareの設定
        For i = 0 To 3
            PicBox_SplitBaseSquare(i) = New System.Windows.Forms.PictureBox
            PicBox_SplitBaseSquare(i).Name = "PicBox_SplitBaseSquare" & Trim(i)
            PicBox_SplitBaseSquare(i).BackColor = Color.FromName(Diagram_config(0).M90_yobi30)
            AddHandler PicBox_SplitBaseSquare(i).MouseDoubleClick, AddressOf PicBox_SplitBaseSquare_MouseDoubleClick
            AddHandler PicBox_SplitBaseSquare(i).MouseDown, AddressOf PicBox_SplitBaseSquare_MouseDown
            AddHandler PicBox_SplitBaseSquare(i).MouseMove, AddressOf PicBox_SplitBaseSquare_MouseMove
            AddHandler PicBox_SplitBaseSquare(i).MouseUp, AddressOf PicBox_SplitBaseSquare_MouseUp
            PicBox_SplitBaseSquare(i).Visible = False
        Next
        Me.Controls.AddRange(PicBox_SplitBaseSquare)
        ' The split square starts at (2, 2). Its width and height come from Diagram_config yobi4
        ' and yobi3, and CInt throws if either is blank or non-numeric.
        R_SplitBaseSquareLeft = 2 : R_SplitBaseSquareTop = 2
        R_SplitBaseSquareWidth = CInt(Diagram_config(0).M90_yobi4)
        R_SplitBaseSquareHeight = CInt(Diagram_config(0).M90_yobi3)

        '部屋の設定、最大、100個
        For i = 0 To 99
            ' One hundred room labels are created hidden and shown as rooms are laid out. The code
            ' caps rooms at 100.
            Label_Room(i) = New System.Windows.Forms.Label
            Label_Room(i).Name = "Label_Room" & Trim(i)
            Label_Room(i).BackColor = Color.LightGray
            Label_Room(i).ForeColor = Color.Blue
            AddHandler Label_Room(i).MouseDown, AddressOf Label_Room_MouseDown
            AddHandler Label_Room(i).MouseMove, AddressOf Label_Room_MouseMove
            AddHandler Label_Room(i).MouseUp, AddressOf Label_Room_MouseUp
            Label_Room(i).Visible = False
        Next
        Me.Controls.AddRange(Label_Room)

        'めやす枠の設定
        For i = 0 To FrameCount
            PictureBox_Frame(i) = New System.Windows.Forms.PictureBox
            PictureBox_Frame(i).Name = "PictureBox_Frame" & Trim(i)
            PictureBox_Frame(i).BackColor = Color.Red
            AddHandler PictureBox_Frame(i).MouseDown, AddressOf PictureBox_Frame_MouseDown
            AddHandler PictureBox_Frame(i).MouseMove, AddressOf PictureBox_Frame_MouseMove
            AddHandler PictureBox_Frame(i).MouseUp, AddressOf PictureBox_Frame_MouseUp
            PictureBox_Frame(i).Visible = False
        Next
        Me.Controls.AddRange(PictureBox_Frame)

        '円の設定
        For i = 0 To 360
            ' There are 361 dots, indices 0 to 360. Each is a 2x2 box parked off-screen at (-100,
            ' -100) but left visible, so drawing a circle only means moving the dots.
            PictureBox_Circle(i) = New System.Windows.Forms.PictureBox
            PictureBox_Circle(i).Name = "PictureBox_Circle" & Trim(i)
            PictureBox_Circle(i).BackColor = Color.DarkCyan
            PictureBox_Circle(i).Location = New Point(-100, -100)
            PictureBox_Circle(i).Height = 2
            PictureBox_Circle(i).Width = 2
            PictureBox_Circle(i).Visible = True
        Next
        Me.Controls.AddRange(PictureBox_Circle)

        '出先の文字設定
        For i = 0 To 2
            ' The three depart-remark labels are tab stops, unlike the other generated controls.
            Label_DepartRemarks(i) = New Label
            Label_DepartRemarks(i).Name = "Label_DepartRemarks" & Trim(i)
            Label_DepartRemarks(i).TabStop = True
            AddHandler Label_DepartRemarks(i).MouseDown, AddressOf Label_DepartRemarks_MouseDown
            AddHandler Label_DepartRemarks(i).MouseMove, AddressOf Label_DepartRemarks_MouseMove
            AddHandler Label_DepartRemarks(i).MouseUp, AddressOf Label_DepartRemarks_MouseUp
        Next
        Me.Controls.AddRange(Label_DepartRemarks)

        '文字（捜索ON）
        For i = 0 To 99
            ' The hundred search-remark labels share one Meiryo UI 9pt font instance and keep a
            ' fixed size.
            Label_SearchRemarks(i) = New Label
            Label_SearchRemarks(i).Name = "Label_SearchRemarks" & Trim(i)
            Label_SearchRemarks(i).Font = wFont
            Label_SearchRemarks(i).AutoSize = False
            AddHandler Label_SearchRemarks(i).MouseDown, AddressOf Label_SearchRemarks_MouseDown
            AddHandler Label_SearchRemarks(i).MouseMove, AddressOf Label_SearchRemarks_MouseMove
            AddHandler Label_SearchRemarks(i).MouseUp, AddressOf Label_SearchRemarks_MouseUp
        Next
        Me.Controls.AddRange(Label_SearchRemarks)

        '端末subの設定、最大、10個まで
        For i = 0 To 9
            ' Ten hidden sub-device labels of fixed size (200x16), all routed to one click
            ' handler.
            Label_DeviceSub(i) = New System.Windows.Forms.Label
            Label_DeviceSub(i).Name = "Label_DeviceSub" & Trim(i)
            Label_DeviceSub(i).Font = wFont
            Label_DeviceSub(i).Height = 16
            Label_DeviceSub(i).Width = 200
            Label_DeviceSub(i).BorderStyle = BorderStyle.FixedSingle
            Label_DeviceSub(i).Visible = False
            AddHandler Label_DeviceSub(i).Click, AddressOf Label_DeviceSub_Click
        Next
        Me.Controls.AddRange(Label_DeviceSub)
        '************************デバイスアイコン関連*****************************

        '************************階層関連*****************************
        '階数の設定
        cClassName.KeyD_Name.M09_namecode = "00"
        ' The building count is the link value of the first K05 name row under code "00". It is
        ' set before Set_TabCont builds the tabs.
        cClassName.KeyD_Name.M09_namedivision = "K05"
        cClassName.NameSelect(13)
        R_BuildingSuu = cClassName.Back_Name(0).M09_linkdivision1

        Call Set_TabCont()

        Dim i1 As Integer = TabControl.SelectedIndex
        '出先設定処理
        Set_DepartCode = TabControl.TabPages(i1).Tag & "  "

        Call cClassDepart.Cmb_DepartSet(Cmb_Dep, Dep_GridView, R_DepartCode, Set_DepartCode, "")
        '************************階層関連*****************************

        Call Button_Load()

        Call Frm_initialConfig("On", "Off", 1D)

        Call Frm_Btnconfig("Load", "")

        ' Frm_Btnconfig has run, so the button panel's position can now be taken from TextBox2
        ' when no saved position was restored.
        If Panel_button.Left = -100 Or Panel_button.Top = -100 Then
            Panel_button.Left = TextBox2.Left + TextBox2.Width + 2
            Panel_button.Top = TextBox2.Top
        End If
        Panel_button.Visible = False

        '出先住所の設定
        cClassName.KeyD_Name.M09_namedivision = "K04"
        cClassName.KeyD_Name.M09_linkdivision1 = "0"
        ' The three address lines are filled only when the K04 lookup with link value "0" returns
        ' "OK". Otherwise they keep their designer text.
        If cClassName.NameSelect(14) = "OK" Then
            Me.Pf_Remarks1.Text = cClassName.Back_Name(0).M09_yobi1
            Me.Pf_Remarks2.Text = cClassName.Back_Name(0).M09_yobi2
            Me.Pf_Remarks3.Text = cClassName.Back_Name(0).M09_yobi3
        End If

        ' Val turns blank or non-numeric settings into 0, and any zero product falls back to 50.
        ' For example, "10" and "5" give 50, while "" and "5" give 0 and then 50.
        R_iconCommenMoji = Val(Diagram_config(0).M90_yobi11) * Val(Diagram_config(0).M90_yobi12)
        If R_iconCommenMoji = 0 Then R_iconCommenMoji = 50


        Call DepartTree_Disp()

        'ズーム設定時の%設定
        Cmb_DispScaling.Items.Clear()
        Cmb_DispScaling.Items.Add("80%")
        Cmb_DispScaling.Items.Add("90%")
        Cmb_DispScaling.Items.Add("100%")
        Cmb_DispScaling.Items.Add("200%")
        Cmb_DispScaling.Items.Add("300%")
        Cmb_DispScaling.Items.Add("400%")
        Cmb_DispScaling.Items.Add("500%")

        'DevCode設定時の設定
        Cmb_DevCode.Items.Clear()
        Cmb_DevCode.Items.Add("端末CD")
        Cmb_DevCode.Items.Add("資産番号")
        Cmb_DevCode.Items.Add("連続番号")
        Cmb_DevCode.Items.Add("空白")

        ' A saved index from the remarks string takes priority. Without one, the text comes from
        ' Diagram_config yobi22, and "空白" is used when that is blank.
        If R_cmb_DevCode_SelIdx = -1 Then
            If Trim(Diagram_config(0).M90_yobi22) <> "" Then
                Me.Cmb_DevCode.Text = Trim(Diagram_config(0).M90_yobi22)
            Else
                Me.Cmb_DevCode.Text = "空白"
            End If
        Else
            Me.Cmb_DevCode.SelectedIndex = R_cmb_DevCode_SelIdx
        End If

        Me.Panel_Output.BringToFront()
        Me.Cmb_RemarksDisp.SelectedIndex = 1

        ' A blank StartSw means a normal start: the form stays hidden, out of the taskbar and
        ' without a tray icon. Any other value shows it.
        If Trim(StartSw) = "" Then              '通常起動
            Application.DoEvents()
            Me.ShowInTaskbar = False '任意
            Me.Hide()
            Me.NotifyIcon1.Visible = False
        Else
            Me.Visible = True                   'フォームのVisibleをTrue
        End If

        ' The title shows the facility name from the DepartInfo_config row in memory, not the name
        ' an extension might have written.
        Me.Text = "端末配置" & "（" & DepartInfo_config(0).M90_yobi1 & "）"
        Me.Refresh()
        Me.KeyPreview = True '任意
        Me.Dep_GridView.Select()

        ' FLoad_sw is set to "Off" only after every control and setting above is in place.
        FLoad_sw = "Off"

        Cursor.Current = Cursors.Default    'カーソルを元に戻す

        cClass = Nothing
        cClassDepart = Nothing
        cClassName = Nothing
        cClassConfig = Nothing
    End Sub
#End Region

End Class
