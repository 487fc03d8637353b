Imports System.ComponentModel
Imports System.Reflection
Imports DevArrangeExec
Imports DevClassLib

''' <summary>
''' 資産管理（メニュー → 資産管理）と Me 画面（点検登録、貸出・返却、行メニューの補充処理・接続機器）。
''' 部署 D001（総務課、ルーム R01 会議室）、端末種別 PC、端末 A0000001/A0000002、補充物品 S001（トナー）を置く。
''' </summary>
Public Class FacilityMeTests

    ''' <summary>
    ''' Rebuilds the database with DataAccessTests.FreshDb and then inserts a fixed set of rows, so
    ''' every test in this class starts from the same data. The rows are one DevIcon config row, two
    ''' FacilityAssetsName rows numbered 9 and 10 whose value columns hold 'yobi40' and 'yobi41',
    ''' one S01 name row S001 with shortname2 '1200', department D001, room R01, and two devices.
    ''' </summary>
    Private Shared Sub Setup()
        DataAccessTests.FreshDb()
        Dim cnn As ADODB.Connection = Nothing
        Dim db As New ClassDB
        db.DB_Connect(cnn, "", "")
        ' Only one DevIcon row exists, and it is numbered 1. Later assertions rely on this: the
        ' print list holds just パソコン, and choosing layout index 1 leaves no tabs and no rows.
        cnn.Execute("INSERT INTO M90_Config (configname, number, value, remarks, devicechange, yobi1, yobi3, yobi30) VALUES ('DevIcon', 1, '00', 'パソコン', '1', '1', 'PC', 'List1')")
        cnn.Execute("INSERT INTO M90_Config (configname, number, value, yobi1, yobi2, yobi6, yobi8) VALUES ('FacilityAssetsName', 9, 'yobi40', '補充1', '60', '101', '消耗品'), ('FacilityAssetsName', 10, 'yobi41', '補充2', '60', '102', '消耗品')")
        ' The replenish steps expect a total of 1,200 for one item and 2,400 after a second item,
        ' which matches this '1200'.
        cnn.Execute("INSERT INTO M09_Name (namedivision, namecode, namename, shortname2) VALUES ('S01', 'S001', 'トナー', '1200')")
        cnn.Execute("INSERT INTO M10_Depart (delflg, DepartCode, DepartName, yobi1) VALUES ('0', 'D001', '総務課', '01')")
        cnn.Execute("INSERT INTO M02_Room (delflg, DepartCode, RoomCode, RoomName) VALUES ('0', 'D001', 'R01', '会議室')")
        ' Creates A0000001 and A0000002 with device codes 0001/0002, names 端末1/端末2, asset numbers
        ' AS1/AS2 and yobi40 'S001'. The codes stay eight characters only because i is a single
        ' digit.
        For i As Integer = 1 To 2
            cnn.Execute("INSERT INTO M01_DevArrange (ArrangeCode, DepartCode, RoomCode, DeviceChange, DeviceCode, DeviceType, DeviceName, assetno, delflg, yobi40) " &
                        "VALUES ('A000000" & i & "', 'D001', 'R01', '1', '000" & i & "', 'PC', '端末" & i & "', 'AS" & i & "', '0', 'S001')")
        Next
        db.DB_Disconnect(cnn)
        ' The menu is reused between tests unless it was disposed. CloseAll closes it, and closing
        ' a shown, non-modal form disposes it, so the next Setup builds a new one.
        If MainProc.cMenu Is Nothing OrElse MainProc.cMenu.IsDisposed Then MainProc.cMenu = New DevArrangeExec.Menu
        ' Created only once per process. Its UserCode is embedded in the inspection and lending
        ' records that the tests compare.
        If MainProc.cDevArrange Is Nothing Then MainProc.cDevArrange = New DevArrangeExec.DevArrange("U01：テスト", "")
        MainProc.cMenu.Show()
    End Sub

    ' 開いた画面をすべて閉じる
    Private Shared Sub CloseAll()
        ' Copies OpenForms into a list before closing anything, because each Close removes a form
        ' from the collection being enumerated. Reversing the list closes the later entries first.
        For Each f In Application.OpenForms.Cast(Of Form).Reverse().ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>
    ''' Calls a protected On* handler through reflection, so an event fires without real input. The
    ''' parameter-type array picks the overload that takes the args type, since several On* methods
    ''' may share a name.
    ''' </summary>
    Private Shared Sub Raise(ctrl As Object, method As String, args As EventArgs)
        ctrl.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(ctrl, {args})
    End Sub

    ''' <summary>
    ''' Reads one numbered yobi field of a device straight from storage, so the assertions check
    ''' what was saved rather than what a form shows. Nothing becomes "" so that comparisons with ""
    ''' hold.
    ''' </summary>
    Private Shared Function Yobi(code As String, n As Integer) As String
        Dim cDev As New ClassDevArrange
        cDev.KeyD_DevArrange.M01_ArrangeCode = code
        cDev.DeviceSelect(13, cDev.KeyD_DevArrange, "")
        Return If(cDev.Back_DevArrange(0).M01_yobi(n), "")
    End Function

    ' カレンダーの日（Tag が date の枠）をクリックする
    Private Shared Sub ClickDay(f As Form, day As Date)
        ' Searches Pic1 to Pic74 recursively and clicks the first control whose Tag equals the
        ' date. First throws if the visible month lacks that day, which is why callers move the
        ' calendar forward first.
        Dim pic = Enumerable.Range(1, 74).Select(Function(i) f.Controls.Find("Pic" & i, True)).Where(Function(a) a.Length > 0).Select(Function(a) a(0)).First(Function(p) day.Equals(p.Tag))
        Raise(pic, "OnClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub FacilityAssets_ListsSwitchesSelects_AndOpensReplenishAndConnectedDevices()
        Setup()
        Using New DialogCloser(DialogResult.OK)
            cMenu.Pf_FacilityAssets.PerformClick()
            Dim fa As FacilityAssets = cFacilityAsset
            ' Row index 1 is the second device, so AS2 in column 3 shows the grid lists devices in
            ' the order they were inserted.
            Assert.Equal({"部署", "AS2"}, {fa.MeisaiGridView.Columns(0).HeaderText, fa.MeisaiGridView(3, 1).Value.ToString})
            ' 印刷：選べる端末種別の一覧（種別がすべて埋まっていても全部出る）
            fa.Pf_Meisai.PerformClick()
            Assert.Equal({"パソコン"}, fa.PrintGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value.ToString).ToArray)
            fa.Pf_PanelClose.PerformClick()
            ' Switching to the total view hides the detail panel and shows the total panel.
            fa.Check_Syukei.Checked = True
            Assert.False(fa.Panel_Meisai.Visible)
            Assert.True(fa.Panel_Total.Visible)
            fa.Check_Syousai.Checked = True
            ' アイコン切替2 には端末種別も端末も無い。切替1 に戻すとタブと端末が戻る
            fa.Cmb_DeviceChange.SelectedIndex = 1
            Assert.Equal({0, 0}, {fa.TabControl.TabCount, fa.MeisaiGridView.Rows.Count})
            fa.Cmb_DeviceChange.SelectedIndex = 0
            Assert.Equal({1, 2}, {fa.TabControl.TabCount, fa.MeisaiGridView.Rows.Count})
            fa.Cmb_DispScaling.SelectedIndex = 3
            ' Scaling index 3 is expected to widen column 0 from 60 to 60 × 1.5 = 90. Both sides
            ' go through CInt so that integers are compared.
            Assert.Equal(CInt(fa.MeisaiGridView.Columns(0).Width), CInt(60 * 1.5))
            fa.Pf_ChoiceL.PerformClick()
            Assert.Equal(2, fa.MeisaiGridView.SelectedRows.Count)
            fa.Pf_ReleaseL.PerformClick()
            Assert.Equal(0, fa.MeisaiGridView.SelectedRows.Count)
            ' DevConfig acts on the selected row, here row 1 (AS2). The value typed in is then
            ' read back from field 6 of A0000002.
            fa.MeisaiGridView.Rows(1).Selected = True
            fa.Pf_DevConfig.PerformClick()
            Assert.Contains("AS2", cMeDevSetting.LblDevice.Text)
            cMeDevSetting.TxtIPAddress.Text = "192.0.2.5"
            cMeDevSetting.Pf_OK.PerformClick()
            Assert.Equal("192.0.2.5", Yobi("A0000002", 6))
            ' 行メニューの詳細入力で直すと、閉じたとき明細の行が読み直される
            Raise(fa.ContextMenuStrip1, "OnItemClicked", New ToolStripItemClickedEventArgs(fa.詳細入力ToolStripMenuItem))
            cDetailInput.Controls(0).Controls(3).Text = "AS2-NEW"
            cDetailInput.Pf_Save.PerformClick()
            Assert.Equal("AS2-NEW", fa.MeisaiGridView(3, 1).Value)
            ' Replenish opens on the device in the selected row, which is still row 1.
            fa.Pf_Replenish.PerformClick()
            Assert.Equal("A0000002", cMeReplenish.TxtDevice.Text)
            ' 補充：物品の行をクリックして保存すると、端末の台帳項目に「物品|数|単価」
            Raise(cMeReplenish.GridMain, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(2, 0, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
            Assert.Equal("1,200", cMeReplenish.LblTotalPrice.Text)
            ' 物品の無い行は右クリックのメニューで物品を選んでから補充する
            Raise(cMeReplenish.GridMain, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(3, 1, 0, 0, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0)))
            Raise(cMeReplenish.GridMenu, "OnItemClicked", New ToolStripItemClickedEventArgs(cMeReplenish.GridMenu.Items(0)))
            Raise(cMeReplenish.GridMain, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(2, 1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
            Assert.Equal("2,400", cMeReplenish.LblTotalPrice.Text)
            cMeReplenish.Pf_OK.PerformClick()
            ' Only the item and count prefix is checked; the rest of the stored value is not
            ' asserted.
            Assert.StartsWith("S001|1|", Yobi("A0000002", 40))
            Assert.StartsWith("S001|1|", Yobi("A0000002", 41))
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub MeVerify_RecordsAnInspection_OnTheChosenDayForTheDevice()
        Setup()
        Using closer As New DialogCloser(DialogResult.OK)
            cMenu.Pf_MeVerify.PerformClick()
            Dim f As MeVerify = cMenu.cMeVerify
            ' 機器・点検区分が無ければ保存しない
            f.Pf_OK.PerformClick()
            Assert.Contains("機器コードを入力してください", closer.Texts)
            f.TxtDevice.Text = "A0000001"
            Raise(f.TxtDevice, "OnValidating", New CancelEventArgs)
            Assert.Equal("0001 端末1", f.LblDevice.Text)
            f.Pf_OK.PerformClick()
            Assert.Contains("点検区分を選択してください", closer.Texts)
            f.BtnMonthNext.PerformClick()
            ' The 5th of next month, which is why the calendar is first moved forward one month.
            Dim day As Date = New Date(Now.Year, Now.Month, 1).AddMonths(1).AddDays(4)
            ClickDay(f, day)
            f.LstTime.SelectedIndex = 2
            f.CmbVerifyDiv.Text = "定期"
            f.Pf_OK.PerformClick()
            ' The stored value is the date, the hour from LstTime index 2 (" 15"), the division,
            ' the user code and two empty trailing fields. A successful save also closes the form.
            Assert.Equal(day.ToString("yyyy/MM/dd") & " 15|定期|" & cDevArrange.UserCode & "||", Yobi("A0000001", 50))
            Assert.True(f.IsDisposed)
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub MeRentReturn_LendsToADepartmentAndRoom_ThenTakesTheDeviceBack()
        Setup()
        Using closer As New DialogCloser(DialogResult.OK)
            cMenu.Pf_MeRentReturn.PerformClick()
            Dim f As MeRentReturn = cMenu.cMeRentReturn
            f.TxtDevice.Text = "A0000002"
            Raise(f.TxtDevice, "OnValidating", New CancelEventArgs)
            ' 部署が無ければ貸し出さない
            f.Pf_OK.PerformClick()
            ' With no department set, the save is refused with a message.
            Assert.Contains("利用者、機器コード、部署を入力してください", closer.Texts)
            f.CmbDepart.Text = "D001"
            Raise(f.CmbDepart, "OnValidating", New CancelEventArgs)
            f.CmbRoom.SelectedIndex = 0
            ' Focuses the second date box so that the clicked day lands there, as the stored
            ' record confirms.
            Raise(f.TxtDate2, "OnGotFocus", EventArgs.Empty)
            Dim day As Date = New Date(Now.Year, Now.Month, 1).AddMonths(1).AddDays(9)
            ClickDay(f, day)
            f.LstTime2.SelectedIndex = 1
            f.Pf_OK.PerformClick()
            ' The stored value is department|room|user|today|chosen day plus the time from
            ' LstTime2 index 1 (09:00).
            Assert.Equal("D001|R01|" & cDevArrange.UserCode & "|" & Now.ToString("yy/MM/dd (ddd)") & "|" & day.ToString("yy/MM/dd (ddd)") & " 09:00", Yobi("A0000002", 51))
            ' 貸出中の端末を開くと返却になり、保存で貸出が消える
            cMenu.Pf_MeRentReturn.PerformClick()
            f = cMenu.cMeRentReturn
            f.TxtDevice.Text = "A0000002"
            Raise(f.TxtDevice, "OnValidating", New CancelEventArgs)
            Assert.Equal("返却", f.LblProcMode.Text)
            Assert.Equal("R01 会議室", f.CmbRoom.Text)
            f.BtnUndecided.PerformClick()
            f.Pf_OK.PerformClick()
            Assert.Equal("", Yobi("A0000002", 51))
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub InputChecks_NoRowNoUserOrUnknownDevice_SaveNothing()
        Setup()
        Using closer As New DialogCloser(DialogResult.OK)
            cMenu.Pf_FacilityAssets.PerformClick()
            ' The variable is cleared first, so Assert.Null proves that no replenish form was
            ' opened without a selected row.
            cMeReplenish = Nothing
            cFacilityAsset.Pf_Replenish.PerformClick()
            Assert.Contains("端末の行を選んでください。", closer.Texts)
            Assert.Null(cMeReplenish)
            ' 補充：無い機器コードは知らせ、保存しない
            cMeReplenish = New MeReplenish()
            cMeReplenish.Show()
            cMeReplenish.TxtDevice.Text = "X9999999"
            Raise(cMeReplenish.TxtDevice, "OnValidating", New CancelEventArgs)
            Assert.Contains("機器コード「X9999999」がありません。", closer.Texts)
            Assert.Equal(0, cMeReplenish.GridMain.RowCount)
            ' 点検：点検者が無ければ保存しない
            cMenu.Pf_MeVerify.PerformClick()
            ' With the inspector box empty, the save is refused and the form stays open.
            cMenu.cMeVerify.TxtUser.Text = ""
            cMenu.cMeVerify.Pf_OK.PerformClick()
            Assert.Contains("点検者を入力してください", closer.Texts)
            Assert.False(cMenu.cMeVerify.IsDisposed)
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub MeRentReturn_ALentDevice_ShowsItsLendAndReturnDates()
        Setup()
        ' Presets field 51 as a lend record split by '|': department, room, user code, lend date,
        ' return date.
        StartTests.Exec("UPDATE M01_DevArrange SET yobi51 = 'D001|R01|suzuki|26/12/01 (火) 09:00|26/12/20 (日) 10:00' WHERE ArrangeCode = 'A0000002'")
        Using New DialogCloser(DialogResult.OK)
            cMenu.Pf_MeRentReturn.PerformClick()
            Dim f As MeRentReturn = cMenu.cMeRentReturn
            f.TxtDevice.Text = "A0000002"
            Raise(f.TxtDevice, "OnValidating", New CancelEventArgs)
            ' The stored user code has no matching name, so LblUser stays empty while the two
            ' dates are shown as stored.
            Assert.Equal({"返却", "suzuki", "", "26/12/01 (火) 09:00", "26/12/20 (日) 10:00"}, {f.LblProcMode.Text, f.TxtUser.Text, f.LblUser.Text, f.TxtDate1.Text, f.TxtDate2.Text})
            CloseAll()
        End Using
    End Sub

End Class
