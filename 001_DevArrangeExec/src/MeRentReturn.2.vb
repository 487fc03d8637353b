Imports DevClassLib

Partial Public Class MeRentReturn
    Inherits System.Windows.Forms.Form

    Private R_ArrangeCode As String

    ''' <summary>部課マスタ構造体（MeVerify と同じ）</summary>
    Private Structure DepartMaster_Type
        Dim DepartCode As String
        Dim DepartName As String
        Dim ShortName1 As String
        Dim ImageFullPath As String
        Dim ImagePath As String
        Dim ImageFile As String
        Dim RidgeCode As String
        Dim Yobi4 As String
        Dim Yobi5 As String
        Dim BaseImageFile As String
    End Structure

    Private Structure RidgeMaster_Type
        Dim RidgeCode As String
        Dim RidgeName As String
        Dim ShortName1 As String
    End Structure

    Private Structure RoomMaster_Type
        Dim DepartCode As String
        Dim RoomCode As String
        Dim RoomName As String
    End Structure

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
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = cMenu.Top + cMenu.Height - 40
            Me.Left = 2
        End If
        Me.Text = "貸出・返却"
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
        For i As Integer = 0 To cDep.Depart_Cnt
            With cDep.Back_Depart(i)
                If .M10_yobi1.Trim <> "" Then
                    wDeparts.Add(New DepartMaster_Type With {.DepartCode = cDep.Back_Depart(i).M10_DepartCode.Trim, .DepartName = cDep.Back_Depart(i).M10_DepartName.Trim, .RidgeCode = cDep.Back_Depart(i).M10_yobi1.Trim})
                    CmbDepart.Items.Add(.M10_DepartCode.Trim & " " & .M10_DepartName.Trim)
                End If
            End With
        Next
        DepartMaster = wDeparts.ToArray
        Dim cRoom As New ClassRoom
        cRoom.KeyD_Room.M02_DepartCode = ""
        cRoom.RoomSelect(10, cRoom.KeyD_Room)
        RoomMaster = Enumerable.Range(0, cRoom.Room_Cnt + 1).Select(Function(i) New RoomMaster_Type With {
            .DepartCode = cRoom.Back_Room(i).M02_DepartCode.Trim, .RoomCode = cRoom.Back_Room(i).M02_RoomCode.Trim, .RoomName = cRoom.Back_Room(i).M02_RoomName.Trim}).ToArray

        For h As Integer = 8 To 20
            LstTime1.Items.Add(h.ToString("00") & ":00")
            LstTime2.Items.Add(h.ToString("00") & ":00")
        Next
        InputDate1 = Now.Date
        CalendarSelectedDate = InputDate1
        CalendarStartDate1 = New Date(InputDate1.Year, InputDate1.Month, 1)
        CalendarStartDate2 = CalendarStartDate1.AddMonths(1)
        TxtDate1.Text = InputDate1.ToString("yy/MM/dd (ddd)")
        TxtDate2.Text = "未定"
        PicCalendar = Calendar_Boxes(Me, 1, CalendarBoxCount * 2)
        Calendar_Draw(PicCalendar.Take(CalendarBoxCount).ToArray, CalendarStartDate1, CalendarSelectedDate, LblYear1, LblMonth1, LblMonth1_E)
        Calendar_Draw(PicCalendar.Skip(CalendarBoxCount).ToArray, CalendarStartDate2, CalendarSelectedDate, LblYear2, LblMonth2, LblMonth2_E)
    End Sub

    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        Dim cCom As New ClassCommon
        cCom.All_UNload(Me, "Close")
        Me.Close()
    End Sub

    ''' <summary>部署を選ぶとその部署のルームを出す</summary>
    Private Sub CmbDepart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbDepart.SelectedIndexChanged
        CmbRoom.Items.Clear()
        If CmbDepart.SelectedIndex < 0 Then Return
        For Each wRoom As RoomMaster_Type In RoomMaster
            If wRoom.DepartCode = DepartMaster(CmbDepart.SelectedIndex).DepartCode Then CmbRoom.Items.Add(wRoom.RoomCode & " " & wRoom.RoomName)
        Next
    End Sub

End Class
