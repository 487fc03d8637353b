Imports DevClassLib

Partial Public Class MeRentReturn
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Load puts this code in TxtDevice and looks it up. After that, TxtDevice.Text is what gets
    ''' saved.
    ''' </summary>
    Private R_ArrangeCode As String

    ''' <summary>貸出・返却登録を開く（MeReplenish と同じ引数）</summary>
    Public Sub New(Optional ByVal procName As String = "MeRentReturn", Optional ByVal arrangeCode As String = "", Optional ByVal optMode As String = "", Optional ByVal optData As String = "")
        InitializeComponent()
        R_ProcName = procName
        R_ArrangeCode = arrangeCode
        R_OptMode = optMode
        R_OptData = optData
    End Sub

    ''' <summary>利用者、部署とルームの一覧、貸出日（今日）と返却日（未定）の2か月のカレンダーを出す</summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim cCom As New ClassCommon
        cCom.All_load(Me, TextBox1)
        ' The default position below the menu is used only when both Top and Left are -1 after
        ' All_load. Any other position is kept as it is.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = cMenu.Top + cMenu.Height - 40
            Me.Left = 2
        End If
        Me.Text = "貸出・返却"
        ' The screen starts in Rent / New mode. Disp_DeviceInfo at the end of Load switches it to
        ' Return / Edit if the device is currently lent.
        ProcMode = "Rent"
        LblProcMode.Text = "貸出"
        SaveMode = "New"
        LblSaveMode.Text = "新規"
        TxtUser.Text = cDevArrange.UserCode
        LblUser.Text = cDevArrange.UserName
        TxtDevice.Text = R_ArrangeCode

        Dim cDep As New ClassDepart
        Dim wDeparts As New List(Of DepartMaster_Type)
        cDep.DepartSelect(10)
        ' Depart_Cnt is treated as the last index, so the loop is inclusive. Departments with a
        ' blank yobi1 are skipped in both lists at once, which keeps CmbDepart's item index equal
        ' to the DepartMaster index that the room filter and Pf_OK rely on.
        For i As Integer = 0 To cDep.Depart_Cnt
            With cDep.Back_Depart(i)
                If .M10_yobi1.Trim <> "" Then
                    ' The fields are read through cDep.Back_Depart(i) here, because inside With {
                    ' } the leading dot refers to the new DepartMaster_Type, not to the With
                    ' block's record.
                    wDeparts.Add(New DepartMaster_Type With {.DepartCode = cDep.Back_Depart(i).M10_DepartCode.Trim, .DepartName = cDep.Back_Depart(i).M10_DepartName.Trim, .RidgeCode = cDep.Back_Depart(i).M10_yobi1.Trim})
                    CmbDepart.Items.Add(.M10_DepartCode.Trim & " " & .M10_DepartName.Trim)
                End If
            End With
        Next
        DepartMaster = wDeparts.ToArray
        Dim cRoom As New ClassRoom
        ' Rooms are read once with an empty department code and filtered in memory later, so
        ' picking a department does not query the database.
        cRoom.KeyD_Room.M02_DepartCode = ""
        cRoom.RoomSelect(10, cRoom.KeyD_Room)
        ' As with departments, Room_Cnt is the last index, so Room_Cnt + 1 entries are built.
        RoomMaster = Enumerable.Range(0, cRoom.Room_Cnt + 1).Select(Function(i) New RoomMaster_Type With {
            .DepartCode = cRoom.Back_Room(i).M02_DepartCode.Trim, .RoomCode = cRoom.Back_Room(i).M02_RoomCode.Trim, .RoomName = cRoom.Back_Room(i).M02_RoomName.Trim}).ToArray

        ' This gives hourly choices from 08:00 to 20:00, 13 entries in each list.
        For h As Integer = 8 To 20
            LstTime1.Items.Add(h.ToString("00") & ":00")
            LstTime2.Items.Add(h.ToString("00") & ":00")
        Next
        InputDate1 = Now.Date
        CalendarSelectedDate = InputDate1
        CalendarStartDate1 = New Date(InputDate1.Year, InputDate1.Month, 1)
        TxtDate1.Text = InputDate1.ToString("yy/MM/dd (ddd)")
        TxtDate2.Text = "未定"
        ' The first CalendarBoxCount boxes make up the left month and the rest the right month,
        ' matching Take and Skip in Calendar_Disp.
        PicCalendar = Calendar_Boxes(Me, 1, CalendarBoxCount * 2)
        For Each wPic As PictureBox In PicCalendar
            ' The click handlers are attached only here in Load, so each box has exactly one.
            AddHandler wPic.Click, AddressOf Pic_Click
        Next
        Call Calendar_Disp(0)
        ' This must run after DepartMaster, RoomMaster and CmbDepart are filled, because a lent
        ' device is shown by selecting its department and room from them.
        Call Disp_DeviceInfo(R_ArrangeCode)
    End Sub

    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        Dim cCom As New ClassCommon
        cCom.All_UNload(Me, "Close")
        Me.Close()
    End Sub

    ''' <summary>部署を選ぶとその部署のルームを出す</summary>
    Private Sub CmbDepart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbDepart.SelectedIndexChanged
        CmbRoom.Items.Clear()
        LblDepart.Text = CmbDepart.Text
        ' The room list is cleared before the check, so clearing the department also empties the
        ' rooms.
        If CmbDepart.SelectedIndex < 0 Then Return
        For Each wRoom As RoomMaster_Type In RoomMaster
            ' The room filter uses the selected index directly as the DepartMaster index, which
            ' depends on the aligned lists built in Load.
            If wRoom.DepartCode = DepartMaster(CmbDepart.SelectedIndex).DepartCode Then CmbRoom.Items.Add(wRoom.RoomCode & " " & wRoom.RoomName)
        Next
    End Sub

    ''' <summary>
    ''' 端末を読み、貸出中（yobi51 = 部署|ルーム|利用者|貸出日 時刻|返却日 時刻）なら返却に、そうでなければ貸出にする
    ''' </summary>
    Private Sub Disp_DeviceInfo(ByVal arrangeCode As String)
        Dim wRec As ClassDevArrange.Type_DevArrange = Nothing, wDepart As String = "", wRoom As String = ""
        LblDevice.Text = "" : LblDeviceDetail.Text = "" : LblAssetNo.Text = ""
        ' The mode is reset on every lookup, so an unknown code or a device that is not lent falls
        ' back to Rent / New.
        ProcMode = "Rent" : SaveMode = "New"
        If arrangeCode <> "" AndAlso Me_DeviceInfo(arrangeCode, wRec, wDepart, wRoom) Then
            LblDevice.Text = wRec.M01_DeviceCode & " " & wRec.M01_DeviceName
            LblDeviceDetail.Text = wRec.M01_yobi(15) & " " & wRec.M01_yobi(17)
            LblAssetNo.Text = wRec.M01_Assetno
            ' Adding "||||" before Split guarantees at least five parts, so indexes 0 to 4 always
            ' exist. A device that is not lent gives wRent(0) = "" and stays in Rent mode;
            ' "D01|R02|u01" gives "" for both dates.
            Dim wRent() As String = (If(wRec.M01_yobi(51), "") & "||||").Split("|"c)
            If wRent(0) <> "" Then
                ProcMode = "Return" : SaveMode = "Edit"
                ' FindIndex returns -1 when the stored department is not in DepartMaster, which
                ' clears the selection. Setting the index refills CmbRoom, so the room must be
                ' chosen after this line.
                CmbDepart.SelectedIndex = Array.FindIndex(DepartMaster, Function(d) d.DepartCode = wRent(0))
                ' The trailing space limits the prefix match to the whole room code, so "R1 " does
                ' not match "R10 …". A code that is not found gives -1.
                CmbRoom.SelectedIndex = CmbRoom.FindString(wRent(1) & " ")
                TxtUser.Text = wRent(2)
                ' The handler is called directly to refresh LblUser. Passing Nothing works because
                ' the handler never uses e.
                Call TxtUser_Validating(TxtUser, Nothing)
                ' The stored texts, times included, go back into the text boxes unchanged.
                ' InputDate1 and InputDate2 are left untouched.
                TxtDate1.Text = wRent(3)
                TxtDate2.Text = wRent(4)
            End If
        End If
        LblProcMode.Text = If(ProcMode = "Return", "返却", "貸出")
        LblSaveMode.Text = If(SaveMode = "Edit", "変更", "新規")
    End Sub

    Private Sub Txt_GotFocus(sender As Object, e As EventArgs) Handles TxtUser.GotFocus, TxtDevice.GotFocus, TxtDate1.GotFocus, TxtDate2.GotFocus, LstTime1.GotFocus, LstTime2.GotFocus, CmbDepart.GotFocus, CmbRoom.GotFocus
        ' 日付・時刻の欄に入ると、カレンダーはその日（1 貸出日、2 返却日）を選ぶ
        If sender Is TxtDate1 OrElse sender Is LstTime1 Then InputDateSwitch = 1
        If sender Is TxtDate2 OrElse sender Is LstTime2 Then InputDateSwitch = 2
        If TypeOf sender Is TextBox Then CType(sender, TextBox).SelectAll()
    End Sub

    ''' <summary>Enter で次の入力へ</summary>
    Private Sub Txt_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtUser.KeyDown, TxtDevice.KeyDown, CmbDepart.KeyDown, CmbRoom.KeyDown
        ' The arguments mean: move forward, tab stops only, nested controls included, and wrap
        ' around at the end.
        If e.KeyCode = Keys.Enter Then Me.SelectNextControl(CType(sender, Control), True, True, True, True)
    End Sub

    Private Sub TxtUser_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TxtUser.Validating
        ' Only the logged-in user's code gets a name. Any other code leaves the label blank.
        LblUser.Text = If(TxtUser.Text.Trim = cDevArrange.UserCode, cDevArrange.UserName, "")
    End Sub

    Private Sub TxtDevice_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TxtDevice.Validating
        ' Leaving the device box re-reads the device, which can switch between Rent and Return and
        ' overwrite the department, room, user and dates.
        Call Disp_DeviceInfo(TxtDevice.Text.Trim)
    End Sub

    ''' <summary>打ち込んだコードの部署・ルームを選ぶ</summary>
    Private Sub Cmb_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles CmbDepart.Validating, CmbRoom.Validating
        Dim wCmb As ComboBox = CType(sender, ComboBox)
        ' A typed code selects the first item whose text starts with it. If nothing matches, the
        ' index stays -1.
        If wCmb.SelectedIndex < 0 AndAlso wCmb.Text.Trim <> "" Then wCmb.SelectedIndex = wCmb.FindString(wCmb.Text.Trim)
    End Sub

    Private Sub CmbRoom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbRoom.SelectedIndexChanged
        LblRoom.Text = CmbRoom.Text
    End Sub

    ''' <summary>カレンダーの日（Pic1～74 の Tag）を貸出日か返却日（InputDateSwitch）にする</summary>
    Private Sub Pic_Click(sender As Object, e As EventArgs)
        ' Boxes outside the month have Tag Nothing (set by Calendar_Draw), so clicks on them do
        ' nothing.
        If CType(sender, PictureBox).Tag Is Nothing Then Return
        CalendarSelectedDate = CDate(CType(sender, PictureBox).Tag)
        ' Any switch value other than 2, including the initial one, sets the rent date.
        If InputDateSwitch = 2 Then
            InputDate2 = CalendarSelectedDate
            TxtDate2.Text = InputDate2.ToString("yy/MM/dd (ddd)")
        Else
            InputDate1 = CalendarSelectedDate
            TxtDate1.Text = InputDate1.ToString("yy/MM/dd (ddd)")
        End If
        ' Passing 0 redraws the same two months, only moving the highlight to the clicked day.
        Call Calendar_Disp(0)
    End Sub

    Private Sub Calendar_Disp(ByVal months As Integer)
        CalendarStartDate1 = CalendarStartDate1.AddMonths(months)
        ' The right calendar is always the month after the left one. For example, showing April
        ' and pressing Next gives May and June.
        CalendarStartDate2 = CalendarStartDate1.AddMonths(1)
        Calendar_Draw(PicCalendar.Take(CalendarBoxCount).ToArray, CalendarStartDate1, CalendarSelectedDate, LblYear1, LblMonth1, LblMonth1_E)
        Calendar_Draw(PicCalendar.Skip(CalendarBoxCount).ToArray, CalendarStartDate2, CalendarSelectedDate, LblYear2, LblMonth2, LblMonth2_E)
    End Sub

    Private Sub BtnMonth_Click(sender As Object, e As EventArgs) Handles BtnMonthPrev.Click, BtnMonthNext.Click
        Call Calendar_Disp(If(sender Is BtnMonthPrev, -1, 1))
    End Sub

    Private Sub BtnUndecided_Click(sender As Object, e As EventArgs) Handles BtnUndecided.Click
        ' Date is a value type, so Nothing becomes Date.MinValue; the text box shows "未定".
        InputDate2 = Nothing
        TxtDate2.Text = "未定"
    End Sub

    ''' <summary>貸出は貸出先と日時を端末の yobi51 に書き、返却は消す</summary>
    Private Sub Pf_OK_Click(sender As Object, e As EventArgs) Handles Pf_OK.Click
        ' LblDevice is non-empty only after a successful device lookup. A department is required
        ' only when lending, since a return clears yobi51.
        If TxtUser.Text.Trim = "" OrElse LblDevice.Text = "" OrElse (ProcMode = "Rent" AndAlso CmbDepart.SelectedIndex < 0) Then
            MessageBox.Show("利用者、機器コード、部署を入力してください", "入力データ確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        Dim wRent As String = ""
        ' The fields go in the same order that Disp_DeviceInfo splits them. Split(... & " ")(0)
        ' keeps the room code before the first space ("R02 会議室" gives "R02", and no room gives
        ' ""). Trim drops the trailing space when no time is chosen.
        If ProcMode = "Rent" Then wRent = Join({DepartMaster(CmbDepart.SelectedIndex).DepartCode, Split(CmbRoom.Text & " ")(0), TxtUser.Text.Trim,
                                                (TxtDate1.Text & " " & LstTime1.Text).Trim, (TxtDate2.Text & " " & LstTime2.Text).Trim}, "|")
        ' When returning, wRent is "", so the loan is cleared. The window closes only if
        ' Update_Device returns True.
        If Update_Device(TxtDevice.Text.Trim, "yobi51", wRent) Then Close()
    End Sub

End Class
