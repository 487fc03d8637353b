Imports DevClassLib

Partial Public Class MeVerify
    Inherits System.Windows.Forms.Form

    ''' <summary>点検登録を開く（MeReplenish と同じ引数：呼出し元、端末の配置コード、モード、データ）</summary>
    Public Sub New(Optional ByVal procName As String = "MeVerify", Optional ByVal arrangeCode As String = "", Optional ByVal optMode As String = "", Optional ByVal optData As String = "")
        InitializeComponent()
        R_ProcName = procName
        R_ArrangeCode = arrangeCode
        R_OptMode = optMode
        R_OptData = optData
    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim wWidth As Integer = Me.Width, wHeight As Integer = Me.Height
        Dim cCom As New ClassCommon
        cCom.All_load(Me, TextBox1)
        Me.Width = wWidth
        Me.Height = wHeight
        Me.Text = "点検登録"
        ProcMode = "Verify"
        DEFAULT_BasePath = cCom.Get_Defalut("資料先Path")
        PicCalendar = Calendar_Boxes(Me, 1, CalendarBoxCount)
        InputDate1 = Now.Date
        CalendarSelectedDate = InputDate1
        TxtDate.Text = InputDate1.ToString("yy/MM/dd (ddd)")
        Calendar_Draw(PicCalendar, CalendarSelectedDate, CalendarSelectedDate, LblYear1, LblMonth1, LblMonth1_E)
        TxtUser.Text = cDevArrange.UserCode
        LblUser.Text = cDevArrange.UserName
        For Each wLabel As Label In {LblDepart, LblRoom, LblDevice, LblDeviceDetail, LblAssetNo}
            wLabel.Text = ""
        Next
        TxtDevice.Text = R_ArrangeCode
        Dim wRec As ClassDevArrange.Type_DevArrange = Nothing, wDepart As String = "", wRoom As String = ""
        If R_ArrangeCode <> "" AndAlso Me_DeviceInfo(R_ArrangeCode, wRec, wDepart, wRoom) Then
            LblDepart.Text = wRec.M01_DepartCode & " " & wDepart
            LblRoom.Text = wRec.M01_RoomCode & " " & wRoom
            LblDevice.Text = wRec.M01_DeviceCode & " " & wRec.M01_DeviceName
            LblDeviceDetail.Text = wRec.M01_yobi(15) & " " & wRec.M01_yobi(17)
            LblAssetNo.Text = wRec.M01_Assetno
        End If
        Me_Loaded = True
    End Sub

    Private Sub Me_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dim cCom As New ClassCommon
        cCom.All_UNload(Me, "Close")
    End Sub

    ''' <summary>点検箇所の画像を別の窓に大きく出す</summary>
    Private Sub ImageView()
        If PicVerifyImage.Image Is Nothing Then Return
        Using wView As New Form With {.Text = LblVerifyTitle.Text, .Size = New Size(800, 600), .StartPosition = FormStartPosition.CenterParent}
            wView.Controls.Add(New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom, .Image = PicVerifyImage.Image})
            wView.ShowDialog(Me)
        End Using
    End Sub

End Class
