Imports System.Drawing
Imports System.Reflection
Imports DevArrangeExec
Imports Timer = System.Windows.Forms.Timer

''' <summary>The start: MainProc.Main opens the menu, and the menu's buttons open their screens.</summary>
Public Class StartTests

    ' Main を走らせ、メニューが開いたら wCheck を行ってメニューを閉じる（Main はそこで戻る）。
    ' 画面の処理で起きた例外（Application.ThreadException）も失敗にする
    Friend Shared Sub RunMain(wCheck As Action)
        ' The timer polls every 100 ms because Main runs its own message loop and only returns
        ' when the menu closes; the check runs inside a Tick once the menu is visible, and errors
        ' from it and from ThreadException are asserted together after Main returns.
        Dim wTimer As New Timer With {.Interval = 100}
        Dim wErrors As New List(Of String)
        Dim wOnError As Threading.ThreadExceptionEventHandler = Sub(o, e) wErrors.Add(e.Exception.ToString())
        ' 起動時（メニューが出る前）の試用版のメッセージには OK で答える
        Dim wStart As New DialogCloser(DialogResult.OK)
        AddHandler wTimer.Tick, Sub()
                                    ' Ticks before the menu exists or is shown do nothing and keep
                                    ' the timer running.
                                    If cMenu Is Nothing OrElse Not cMenu.Visible Then Return
                                    wTimer.Stop()
                                    ' The start-up closer is disposed before the check, so
                                    ' messages raised by the check are answered by the closers the
                                    ' check opens itself.
                                    wStart.Dispose()
                                    Try
                                        ' An assertion thrown here would land inside Main's
                                        ' message loop, so it is caught and recorded instead.
                                        wCheck()
                                    Catch ex As Exception
                                        wErrors.Add(ex.ToString())
                                    End Try
                                    ' 開いた画面を閉じる（残すと後のテストのメッセージが出なくなる）
                                    For Each wForm In Application.OpenForms.Cast(Of Form).Reverse().ToList()
                                        wForm.Close()
                                    Next
                                End Sub
        ' The handler is attached before Main and removed in Finally even if Main throws, so it
        ' does not collect errors of later tests.
        AddHandler Application.ThreadException, wOnError
        ' 前のテストが保存した端末配置の画面の状態（配置番号など）は使わない
        For Each wFile In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Config"), "*-DevArrange.INI")
            File.Delete(wFile)
        Next
        wTimer.Start()
        Try
            MainProc.Main()
        Finally
            RemoveHandler Application.ThreadException, wOnError
        End Try
        Assert.True(wErrors.Count = 0, String.Join(vbLf, wErrors))
    End Sub

    ' ボタンを押し（開いたメッセージは閉じる）、画面が開いたかを返す
    Private Function Opens(wButton As Button, wForm As Func(Of Form)) As Boolean
        ' The getter is called after the click, so it sees the MainProc field the click sets; a
        ' form that exists but is not visible counts as not opened.
        Using closer As New DialogCloser(DialogResult.OK)
            wButton.PerformClick()
        End Using
        Return wForm() IsNot Nothing AndAlso wForm().Visible
    End Function

    <Fact>
    Public Sub Main_OpensTheMenu_WhoseButtonsOpenTheirScreens()
        DataAccessTests.FreshDb()
        RunMain(Sub()
                    Assert.True(cMenu.Visible)
                    ' 試用版の初回起動：使用期限を決めたメッセージのあと端末配置が開く
                    Assert.True(Opens(cMenu.Pf_DevArrange, Function() cDevArrange))
                    Assert.Equal("端末配置（架空の施設）", cDevArrange.Text)
                    Assert.True(Opens(cMenu.Pf_DiagramDialogPreview, Function() cDiagramDialogPreview))
                    Assert.True(Opens(cMenu.Pf_DevStokDialogPreview, Function() cDevStokDialogPreview))
                    Assert.True(Opens(cMenu.Pf_DevStokTotal, Function() cDevStokTotal))
                    Assert.True(Opens(cMenu.Pf_DevHelp, Function() cDevHelp))
                    ' Pf_Maintenance must open first, since the next four clicks go to buttons on
                    ' cMaintenance.
                    Assert.True(Opens(cMenu.Pf_Maintenance, Function() cMaintenance))
                    Assert.True(Opens(cMaintenance.Pf_ConfigInput, Function() cConfigInput))
                    Assert.True(Opens(cMaintenance.Pf_FormSize, Function() cFormSize))
                    Assert.True(Opens(cMaintenance.Pf_DetailListInput, Function() cDetailListInput))
                    Assert.True(Opens(cMaintenance.Pf_ColorDialog, Function() cColorDialog))
                End Sub)
    End Sub

    ''' <summary>
    ''' Friend Shared so other test classes in the assembly can run SQL the same way.
    ''' </summary>
    Friend Shared Sub Exec(wSql As String)
        Dim cnn As ADODB.Connection = Nothing
        Dim db As New DevClassLib.ClassDB
        db.DB_Connect(cnn, "", "")
        cnn.Execute(wSql)
        db.DB_Disconnect(cnn)
    End Sub

    ' コントロールのイベントを起こす（右クリック、メニュー項目のクリック）
    Friend Shared Sub Raise(wCtrl As Object, wMethod As String, wArgs As EventArgs)
        ' The method is found by name only, which suits methods with a single non-public instance
        ' overload on the control's type.
        wCtrl.GetType().GetMethod(wMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(wCtrl, {wArgs})
    End Sub

    <Fact>
    Public Sub DevArrange_ShowsTheChosenDepartment_AndItsDialogsOpen()
        DataAccessTests.FreshDb()
        ' The plan image gets a unique temp name so runs do not share a file; its path goes into
        ' DiagramAddress.
        Dim wPlan As String = Path.Combine(Path.GetTempPath(), "plan_" & Guid.NewGuid().ToString("N") & ".png")
        Using wBmp As New Bitmap(800, 600)
            wBmp.Save(wPlan)
        End Using
        Exec("INSERT INTO M10_Depart (delflg, DepartCode, DepartName, yobi1, DiagramAddress, yobi4, yobi5) VALUES ('0', '0101', '総務課', '01', '" & wPlan & "', '10|10|700|500', '0|0|800|600|floor.jpg')")
        Exec("INSERT INTO M90_Config (configname, number, value, remarks, devicechange, yobi1, yobi2, yobi3, yobi4, yobi7, yobi8, yobi12, yobi13) VALUES ('DevIcon', 1, '00', 'パソコン', '1', '1', '20', 'PC', 'PC', '32', '40', 'LightBlue', 'Black')")
        Exec("INSERT INTO M02_Room (delflg, DepartCode, RoomCode, RoomName, RoomLeft, RoomLeftWid, RoomWidth, RoomTop, RoomTopHig, RoomHeigth) VALUES ('0', '0101', 'R01', '会議室', 56, 356, 300, 126, 326, 200)")
        ' IconTopHig and IconLeftWid are the bottom and right edges, 200 + 32 = 232 and 300 + 40 =
        ' 340; the icon is expected at (IconLeft, IconTop) = (300, 200).
        Exec("INSERT INTO M01_DevArrange (ArrangeCode, DepartCode, RoomCode, DeviceChange, DeviceCode, DeviceType, DeviceName, IconTop, IconTopHig, IconLeft, IconLeftWid, other, delflg, serialno) " &
             "VALUES ('00000001', '0101', 'R01', '1', '0003', 'PC', 'パソコン', 200, 232, 300, 340, '00000001|LightBlue|Black||||PC||12|32|40|PC|パソコン|||||||', '0', 0)")
        RunMain(Sub()
                    Using closer As New DialogCloser(DialogResult.OK)
                        cMenu.Pf_DevArrange.PerformClick()
                    End Using
                    cDevArrange.Diagram_Dsp("0101", "総務課", "")
                    Dim wIcon As Control = cDevArrange.Controls.Find("PictureBox3", False)(0)
                    Assert.True(wIcon.Visible AndAlso wIcon.Location = New Point(300, 200))
                    Assert.Equal("R01会議室", cDevArrange.Controls.Find("Label_Room1", False)(0).Text)
                    Assert.NotNull(cDevArrange.PictureBox_Base.Image)
                    ' アイコンの右クリック → 詳細入力：名前を直して保存するとツールチップに出る
                    Raise(wIcon, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
                    Raise(cDevArrange.ContextMenuStrip1, "OnItemClicked", New ToolStripItemClickedEventArgs(cDevArrange.DevInfoInputToolStripMenuItem))
                    Assert.True(cDetailInput.Visible)
                    ' The name box is reached by position, the second control of the first
                    ' container, so this depends on that control order.
                    cDetailInput.Controls(0).Controls(1).Text = "受付のパソコン"
                    cDetailInput.Pf_Save.PerformClick()
                    Assert.Contains("端末名称：受付のパソコン", cDevArrange.ToolTip1.GetToolTip(wIcon))
                    ' RFID接続：リーダーが無ければ接続できないと出て、選び直せるよう接続の画面は開いたまま
                    Using closer As New DialogCloser(DialogResult.OK)
                        cDevArrange.Pf_RFIDConnect.PerformClick()
                        Assert.Equal({"Failed in connecting.", "Connect"}, closer.Texts)
                    End Using
                    ' 閉じると部署を探す画面（フロア図面選択）に戻る
                    cDevArrange.Pf_Close.PerformClick()
                    Assert.False(cDevArrange.Visible)
                    Assert.True(cDiagramDialogPreview.Visible)
                End Sub)
    End Sub
End Class
