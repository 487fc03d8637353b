' Drives a replenishment-entry form. The constructor only stores its arguments, and the Load
' handler does the setup: shared library load, settings, configs, masters, then Form_Init.
' Form_Init builds the grid and calendar, resets the fields, fills in the user and any passed-in
' device, then snapshots every input into the Bak_ fields. Closing asks hasChangeData whether to
' offer a save first. Form_Clear resets the form to different depths depending on its mode.
Option Explicit On

Partial Public Class MeReplenish
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These R_ fields keep the constructor arguments; R_ArrangeCode is read in Form_Init to
    ''' prefill the device.
    ''' </summary>
    Private R_ProcName As String = ""                       '遷移元(機能名)
    Private R_OptMode As String = ""
    Private R_OptData As String = ""
    Private R_ArrangeCode As String = ""


    ''' <summary>
    ''' Set True only as the last step of Me_Load.
    ''' </summary>
    Private Me_Loaded As Boolean = False                '画面ロード完了？

    Private DEFAULT_BasePath As String = ""         '共通フォルダ
    Private DEFAULT_DiagramPath As String = ""      '図面データフォルダ
    Private DEFAULT_JpegPath As String = ""      'JPEGデータフォルダ

    ''' <summary>
    ''' Column indexes of the main grid.
    ''' </summary>
    Private Col_Number As Integer = 0
    Private Col_Category As Integer = 1
    Private Col_Check As Integer = 2
    Private Col_Name As Integer = 3
    Private Col_Quantity As Integer = 4
    Private Col_LastDate As Integer = 5

    Private SaveMode As String = ""                 'データセーブ区分(New:新規登録 Edit:変更保存)
    Private ProcMode As String = "Replenish"

    Private DepartMaster(0) As DepartMaster_Type           '部門マスター
    Private RoomMaster(0) As RoomMaster_Type               '室名マスター
    Private RidgeMaster(0) As RidgeMaster_Type               '埋設敷設建柱マスター
    Private AssetNameMaster(0) As AssetName_Type               '設備機器名称マスター

    ''' <summary>
    ''' Holds 74 PictureBox slots (indexes 0 to 73).
    ''' </summary>
    Private PicCalendar(73) As PictureBox


    ''' <summary>
    ''' Only stores the arguments; nothing is loaded until the Load event.
    ''' </summary>
    Public Sub New(Optional ByVal procName As String = "MeReplenish", Optional ByVal arrangeCode As String = "", Optional ByVal optMode As String = "", Optional ByVal optData As String = "")

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        R_ProcName = procName
        R_ArrangeCode = arrangeCode
        R_OptMode = optMode
        R_OptData = optData


    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load

        '当該ClassLibの旧処理(Sub Me_Load())の代用メソッド
        '--------------------------------------------------
        Dim wWidth As Integer = Me.Width
        Dim wHeight As Integer = Me.Height
        Dim W_ENDTIME As String = ""        '終了時間
        Dim W_ERRNO As String = ""          'ret用
        Dim cCom As New DevClassLib.ClassCommon

        cCom.All_load(Me, TextBox1, "", W_ENDTIME, "", "", 0, 0, 0, 0, 0, 0, W_ERRNO)
        ' A position of -1,-1 places the form just under cMenu at the left edge.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = cMenu.Top + cMenu.Height - 40
            Me.Left = 2
        End If

        'Width、Heightの退避と復元
        Me.Width = wWidth
        Me.Height = wHeight
        '---------------------------------------------------

        Me.Text = "補充処理"

        GetDefaultIni()                             '環境設定情報のロード
        Select_Config_MeReplenish("")
        Select_Config_Diagram("")

        ' The masters load before Form_Init, so any Disp_DeviceInfo call it makes runs with them
        ' filled.
        Call GetDepartMaster()                      '部門マスター
        Call GetRidgeMaster()                       '埋設敷設建柱マスター
        Call GetAssetNameMaster()                   '設備機器名称マスター
        Call GetRoomMaster()                        '部屋名マスター
        Call Form_Init()

        Me_Loaded = True                                        '画面ロード完了

    End Sub
    Private Sub Me_Shown(sender As System.Object, e As EventArgs) Handles Me.Shown
        Call TxtDevice.Focus()
    End Sub

    Private Sub Me_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Local_Unload()
    End Sub

    ''' <summary>
    ''' Public so it can be called directly; FormClosed also calls it.
    ''' </summary>
    Public Sub Local_Unload()
        '当該ClassLibの旧処理(Sub Local_Unload())の代用メソッド
        '--------------------------------------------------
        Dim cCom As New DevClassLib.ClassCommon

        cCom.All_UNload(Me, "Close", "", "", 0, 0, 0, 0, 0, 0, "")

    End Sub

    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click

        ' Yes saves and returns without closing, Cancel returns, and No falls through to Close
        ' without saving.
        If hasChangeData("All") = True Then
            Select Case MessageBox.Show("変更を保存してから終了しますか？", "終了確認", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case DialogResult.Cancel
                    Exit Sub
                Case DialogResult.No
                Case DialogResult.Yes
                    Call Pf_Save()
                    Exit Sub
            End Select
        End If

        Me.Close()

    End Sub


    ''' <summary>
    ''' フォーム初期化処理
    ''' </summary>
    Private Sub Form_Init()

        ' The grid and calendar are set up before Form_Clear, which calls GridMain_Disp and
        ' Calendar_Disp.
        Call GridMain_Init()
        Call Calendar_Init()
        Call Form_Clear()

        TxtUser.Text = cDevArrange.UserCode
        LblUser.Text = cDevArrange.UserName

        '------------------------------------------------------------
        '引き渡し機番がある場合
        '------------------------------------------------------------
        If Not R_ArrangeCode = "" Then
            TxtDevice.Text = R_ArrangeCode
            Call Disp_DeviceInfo(TxtDevice.Text)
        End If

        ' The snapshot is taken last, so a prefilled device and its shown data count as unchanged.
        Call Form_Backup()

    End Sub

    Private Sub Form_Backup(Optional ByVal mode = "")

        Bak_UserCode = TxtUser.Text
        Bak_DeviceCode = TxtDevice.Text
        Bak_Date = TxtDate.Text
        Bak_Time1 = TxtTime1.Text
        Bak_Time2 = TxtTime2.Text

        If MeGridData Is Nothing Then
            Bak_MeGridData = Nothing
        Else
            ' Fills a separate array of the same length, so replacing or resizing MeGridData later
            ' leaves the snapshot intact.
            ReDim Bak_MeGridData(MeGridData.Length - 1)
            For iRow As Integer = 0 To MeGridData.Length - 1
                Bak_MeGridData(iRow) = MeGridData(iRow)
            Next
        End If

        Bak_Comment = TxtComment.Text

    End Sub

    Private Sub Form_Clear(Optional ByVal mode As String = "")

        ' "Device" clears the device labels, times, comment and grid; "Date" clears the same
        ' things except the device labels. Both return before the date, device code or user are
        ' touched. "All" also blanks the user and then does the full reset. Any other mode does
        ' the full reset but keeps the user.
        If mode = "Device" OrElse mode = "Date" Then
            If mode = "Device" Then
                LblDepart.Text = ""
                LblRoom.Text = ""
                LblDevice.Text = ""
                LblDeviceDetail.Text = ""
                LblAssetNo.Text = ""
            End If
            TxtTime1.Text = ""
            TxtTime2.Text = ""
            TxtComment.Text = ""

            Call GridMain_Disp("Clear")
            Exit Sub

        ElseIf mode = "All" Then
            TxtUser.Text = ""
            LblUser.Text = ""
        End If

        '［日付］に(システム日付)を表示
        InputDate1 = CDate(Now).Date
        TxtDate.Text = InputDate1.ToString("yy/MM/dd (ddd)")
        TxtTime1.Text = ""
        TxtTime2.Text = ""

        CalendarSelectedDate = InputDate1
        Call Calendar_Disp(CalendarSelectedDate)

        ' Tag is cleared along with the text.
        TxtDevice.Text = ""
        TxtDevice.Tag = ""

        '各注記
        Me.LblDepart.Text = ""
        Me.LblRoom.Text = ""
        Me.LblDevice.Text = ""
        Me.LblDeviceDetail.Text = ""
        Me.LblAssetNo.Text = ""
        TxtComment.Text = ""
        LblTotalPrice.Text = ""

        Call GridMain_Disp("Clear")

    End Sub

End Class
