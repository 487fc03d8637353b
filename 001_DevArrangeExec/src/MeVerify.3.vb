Imports DevClassLib

Partial Public Class MeVerify
    Inherits System.Windows.Forms.Form

    ''' <summary>点検登録を開く（MeReplenish と同じ引数：呼出し元、端末の配置コード、モード、データ）</summary>
    Public Sub New(Optional ByVal procName As String = "MeVerify", Optional ByVal arrangeCode As String = "", Optional ByVal optMode As String = "", Optional ByVal optData As String = "")
        InitializeComponent()
        ' These values are kept for Me_Load, which puts R_ArrangeCode into TxtDevice and shows
        ' that device.
        R_ProcName = procName
        R_ArrangeCode = arrangeCode
        R_OptMode = optMode
        R_OptData = optData
    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The size is kept before All_load and set back afterwards, so the form keeps its designed
        ' size whatever All_load does.
        Dim wWidth As Integer = Me.Width, wHeight As Integer = Me.Height
        Dim cCom As New ClassCommon
        cCom.All_load(Me, TextBox1)
        ' A position of -1, -1 means none is set, so the form opens under the menu; the 40 overlap
        ' matches the 40-pixel gap that Menu leaves below its buttons.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = cMenu.Top + cMenu.Height - 40
            Me.Left = 2
        End If
        Me.Width = wWidth
        Me.Height = wHeight
        Me.Text = "点検登録"
        ProcMode = "Verify"
        DEFAULT_BasePath = cCom.Get_Default("資料先Path")
        ' Unlike MeReplenish, this uses the whole array from Calendar_Boxes.
        PicCalendar = Calendar_Boxes(Me, 1, CalendarBoxCount)
        InputDate1 = Now.Date
        CalendarSelectedDate = InputDate1
        TxtDate.Text = InputDate1.ToString("yy/MM/dd (ddd)")
        ' CalendarStartDate1 tracks the month on screen, separately from the selected date.
        Calendar_Draw(PicCalendar, CalendarSelectedDate, CalendarSelectedDate, LblYear1, LblMonth1, LblMonth1_E)
        TxtUser.Text = cDevArrange.UserCode
        LblUser.Text = cDevArrange.UserName
        CalendarStartDate1 = InputDate1
        ' Handlers are added once per load.
        For Each wPic As PictureBox In PicCalendar
            AddHandler wPic.Click, AddressOf Pic_Click
        Next
        TxtTime.Text = "" : TxtNextDate.Text = "" : TxtComment.Text = ""
        ' 点検区分の一覧（名称マスタ K09）
        Dim cName As New ClassName
        cName.KeyD_Name.M09_namedivision = "K09"
        ' The list is filled only when the lookup returns "OK"; each name is trimmed and boxed as
        ' Object for AddRange.
        If cName.NameSelect(12) = "OK" Then CmbVerifyDiv.Items.AddRange(cName.Back_Name.Select(Function(n) CObj(Trim(n.M09_namename))).ToArray)
        TxtDevice.Text = R_ArrangeCode
        ' An empty code leaves the device labels blank.
        Call Disp_DeviceInfo(R_ArrangeCode)
        Me_Loaded = True
    End Sub

    Private Sub Me_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dim cCom As New ClassCommon
        cCom.All_UNload(Me, "Close")
    End Sub

    ''' <summary>点検箇所の画像を別の窓に大きく出す</summary>
    Private Sub ImageView()
        If PicVerifyImage.Image Is Nothing Then Return
        ' The viewer is modal, centred on this form, titled with LblVerifyTitle, and disposed by
        ' Using when it closes.
        Using wView As New Form With {.Text = LblVerifyTitle.Text, .Size = New Size(800, 600), .StartPosition = FormStartPosition.CenterParent}
            ' Zoom keeps the image's aspect ratio.
            wView.Controls.Add(New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom, .Image = PicVerifyImage.Image})
            wView.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>端末（配置コード）の部署・ルーム・名称・資産番号を出す。無ければ空</summary>
    Private Sub Disp_DeviceInfo(ByVal arrangeCode As String)
        Dim wRec As ClassDevArrange.Type_DevArrange = Nothing, wDepart As String = "", wRoom As String = ""
        ' The labels are cleared first, so an unknown code leaves them all empty.
        For Each wLabel As Label In {LblDepart, LblRoom, LblDevice, LblDeviceDetail, LblAssetNo}
            wLabel.Text = ""
        Next
        ' An empty code skips the lookup.
        If arrangeCode <> "" AndAlso Me_DeviceInfo(arrangeCode, wRec, wDepart, wRoom) Then
            LblDepart.Text = wRec.M01_DepartCode & " " & wDepart
            LblRoom.Text = wRec.M01_RoomCode & " " & wRoom
            LblDevice.Text = wRec.M01_DeviceCode & " " & wRec.M01_DeviceName
            LblDeviceDetail.Text = wRec.M01_yobi(15) & " " & wRec.M01_yobi(17)
            LblAssetNo.Text = wRec.M01_Assetno
        End If
    End Sub

    Private Sub Txt_GotFocus(sender As Object, e As EventArgs) Handles TxtUser.GotFocus, TxtDevice.GotFocus, TxtDate.GotFocus, LstTime.GotFocus
        ' LstTime shares this handler, so the type check limits SelectAll to text boxes.
        If TypeOf sender Is TextBox Then CType(sender, TextBox).SelectAll()
    End Sub

    ''' <summary>Enter で次の入力へ</summary>
    Private Sub Txt_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtUser.KeyDown, TxtDevice.KeyDown, TxtDate.KeyDown, LstTime.KeyDown
        If e.KeyCode = Keys.Enter Then Me.SelectNextControl(CType(sender, Control), True, True, True, True)
    End Sub

    Private Sub TxtUser_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TxtUser.Validating
        LblUser.Text = If(TxtUser.Text.Trim = cDevArrange.UserCode, cDevArrange.UserName, "")
    End Sub

    Private Sub TxtDevice_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TxtDevice.Validating
        ' Unlike MeReplenish, the device is looked up again on every validation, with no Tag
        ' caching.
        Call Disp_DeviceInfo(TxtDevice.Text.Trim)
    End Sub

    ''' <summary>点検時間（分）</summary>
    Private Sub LstTime_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LstTime.SelectedIndexChanged
        TxtTime.Text = Trim(LstTime.Text)
    End Sub

    ''' <summary>カレンダーの日（Pic1～37 の Tag）を点検日にする</summary>
    Private Sub Pic_Click(sender As Object, e As EventArgs)
        If CType(sender, PictureBox).Tag Is Nothing Then Return
        InputDate1 = CDate(CType(sender, PictureBox).Tag)
        CalendarSelectedDate = InputDate1
        TxtDate.Text = InputDate1.ToString("yy/MM/dd (ddd)")
        ' The displayed month stays CalendarStartDate1, so clicking a day does not move the
        ' calendar.
        Calendar_Draw(PicCalendar, CalendarStartDate1, CalendarSelectedDate, LblYear1, LblMonth1, LblMonth1_E)
    End Sub

    Private Sub BtnMonth_Click(sender As Object, e As EventArgs) Handles BtnMonthPrev.Click, BtnMonthNext.Click
        ' AddMonths carries the year, and the selected date does not change.
        CalendarStartDate1 = CalendarStartDate1.AddMonths(If(sender Is BtnMonthPrev, -1, 1))
        Calendar_Draw(PicCalendar, CalendarStartDate1, CalendarSelectedDate, LblYear1, LblMonth1, LblMonth1_E)
    End Sub

    Private Sub PicVerifyImage_DoubleClick(sender As Object, e As EventArgs) Handles PicVerifyImage.DoubleClick
        Call ImageView()
    End Sub

    ''' <summary>左クリックで点検箇所に矢印を置き、右クリックで「拡大表示／画像クリア」</summary>
    Private Sub PicVerifyImage_MouseDown(sender As Object, e As MouseEventArgs) Handles PicVerifyImage.MouseDown
        If e.Button = MouseButtons.Right Then
            ContextMenuStrip1.Show(PicVerifyImage, e.Location)
        Else
            ' The arrow goes in the parent's coordinates: the image's position plus the click
            ' offset. For example, an image at (100, 50) clicked at (20, 30) puts the arrow's
            ' corner at (120, 80).
            PicArrow.Location = PicVerifyImage.Location + New Size(e.Location)
        End If
    End Sub

    ''' <summary>点検（日付 時間|点検区分|点検者|次回点検予定日|コメント）を端末の yobi50 に保存する</summary>
    Private Sub Pf_OK_Click(sender As Object, e As EventArgs) Handles Pf_OK.Click
        ' OrElse stops at the first failure, so SaveInputData runs only after CheckInputData
        ' returns True.
        If Not CheckInputData() OrElse Not SaveInputData() Then Return
        ' The first field is the date and time joined by a space; an empty next date leaves an
        ' empty field between two pipes. The form closes only when Update_Device returns True.
        If Update_Device(TxtDevice.Text.Trim, "yobi50", Join({InputDate1.ToString("yyyy/MM/dd") & " " & TxtTime.Text.Trim, CmbVerifyDiv.Text.Trim, TxtUser.Text.Trim, TxtNextDate.Text.Trim, TxtComment.Text}, "|")) Then Close()
    End Sub

    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        Close()
    End Sub

End Class
