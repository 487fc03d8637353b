Imports System.Drawing
Imports System.Net
Imports System.Reflection
Imports DevArrangeExec
Imports DevClassLib

''' <summary>
''' 保守の画面（メニュー → 保守 → ボタン）と、画面が開くダイアログ（色の設定、HELP、画像選択、ルーム名変更・部署名変更、RFID 接続）。
''' </summary>
Public Class MaintenanceTests

    ''' <summary>
    ''' Each test starts from the same state: a fresh database, no saved INI screen settings, the
    ''' menu shown, a DevArrange screen created with the user string, and the maintenance screen
    ''' opened, which the tests then reach through MainProc.cMaintenance.
    ''' </summary>
    Private Shared Sub Setup()
        ' The thread culture is fixed to ja-JP before any form is created, so a culture left by an
        ' earlier test or set on the host does not change what the screens format or parse.
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.GetCultureInfo("ja-JP")
        DataAccessTests.FreshDb()
        ' Every INI file under Data\Config is removed, so screen state saved by an earlier test is
        ' not read back when the forms open.
        For Each wFile In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Config"), "*.INI")
            File.Delete(wFile)
        Next
        MainProc.cMenu = New DevArrangeExec.Menu
        MainProc.cMenu.Show()
        ' The ConfigInput test expects updateid U01 after a save, which is the code in front of
        ' the colon in this user string.
        MainProc.cDevArrange = New DevArrangeExec.DevArrange("U01：テスト", "DevArrange")
        MainProc.cMenu.Pf_Maintenance.PerformClick()
    End Sub

    ''' <summary>
    ''' Forms are closed newest first, over a copy of Application.OpenForms because closing removes
    ''' entries from it; cMaintenance is cleared so the next Setup does not see the form of this
    ''' test.
    ''' </summary>
    Private Shared Sub CloseAll()
        For Each wForm In Application.OpenForms.Cast(Of Form).Reverse().ToList()
            wForm.Close()
        Next
        MainProc.cMaintenance = Nothing
    End Sub

    ''' <summary>
    ''' Each call opens its own connection through ClassDB and closes it again, so tests can run SQL
    ''' between screen actions without keeping a connection open.
    ''' </summary>
    Private Shared Sub Exec(wSql As String)
        Dim cnn As ADODB.Connection = Nothing
        Dim db As New ClassDB
        db.DB_Connect(cnn, "", "")
        cnn.Execute(wSql)
        db.DB_Disconnect(cnn)
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row, passed through MainProc.Type_Null, or Nothing
    ''' when the query returns no row, so an assertion against a missing row fails instead of
    ''' throwing.
    ''' </summary>
    Private Shared Function Value(wSql As String) As String
        Dim cnn As ADODB.Connection = Nothing
        Dim db As New ClassDB
        db.DB_Connect(cnn, "", "")
        Dim rs As ADODB.Recordset = cnn.Execute(wSql)
        Value = If(rs.EOF, Nothing, MainProc.Type_Null(rs.Fields(0).Value))
        db.DB_Disconnect(cnn)
    End Function

    ' コントロールのイベントを起こす（キー、クリック、見出しのクリックなど）
    Private Shared Sub Raise(wCtrl As Object, wMethod As String, wArgs As EventArgs)
        ' The argument's runtime type is given as the parameter list, which picks the overload
        ' taking exactly that type, e.g. OnKeyDown(KeyEventArgs); the non-public On... method is
        ' invoked directly, so the event fires without a real key press or mouse click.
        wCtrl.GetType().GetMethod(wMethod, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {wArgs.GetType()}, Nothing).Invoke(wCtrl, {wArgs})
    End Sub

    ' セルに入力して別の行へ移る（行の検証は移り終えてから起きる）
    Private Shared Sub EditCell(wGrid As DataGridView, wCol As Integer, wRow As Integer, wText As String, wNextRow As Integer)
        ' BeginEdit(True) selects the cell text and the editing control's text is replaced as
        ' typing would; moving CurrentCell to wNextRow commits the value, and DoEvents runs the
        ' messages queued by the move before the caller checks the database or the messages.
        wGrid.CurrentCell = wGrid(wCol, wRow)
        wGrid.BeginEdit(True)
        wGrid.EditingControl.Text = wText
        wGrid.CurrentCell = wGrid(wCol, wNextRow)
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub ConfigInput_SavesTheRowLeft_AndTheMaintenanceFormReloadsTheNames()
        Setup()
        ' The closer answers every message box with OK for the whole test; its Texts are checked
        ' at the end for the refusal of the empty number.
        Using closer As New DialogCloser(DialogResult.OK)
            Dim wMnt As Maintenance = MainProc.cMaintenance
            wMnt.Cmb_Config.SelectedItem = "DevStokTotal"
            wMnt.Pf_ConfigInput.PerformClick()
            Dim wGrid As DataGridView = MainProc.cConfigInput.MeisaiGridView
            ' Column 1 holds the numbers of the DevStokTotal rows, 0 to 4 in order, so grid row 1
            ' is the database row with number = 1.
            Assert.Equal({"0", "1", "2", "3", "4"}, wGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value.ToString).ToArray)
            EditCell(wGrid, 4, 1, "部署コード", 2)
            Assert.Equal("部署コード", Value("SELECT yobi1 FROM M90_Config WHERE configname = 'DevStokTotal' AND number = 1"))
            Assert.Equal("U01", Value("SELECT updateid FROM M90_Config WHERE configname = 'DevStokTotal' AND number = 1"))
            ' A save sets the maintenance screen's Update_sw to On, which is what makes it reload
            ' on its next activation.
            Assert.Equal("On", wMnt.Update_sw)
            ' 入力したままボタンへ移っても、その行を保存する
            wGrid.CurrentCell = wGrid(4, 2)
            wGrid.BeginEdit(True)
            wGrid.EditingControl.Text = "端末コード"
            MainProc.cConfigInput.Pf_ReDisp.Focus()
            Application.DoEvents()
            Assert.Equal("端末コード", Value("SELECT yobi1 FROM M90_Config WHERE configname = 'DevStokTotal' AND number = 2"))
            ' 設定名を変えると、保守画面に戻ったとき設定名の一覧を読み直す
            EditCell(wGrid, 0, 3, "DevStokTotal2", 1)
            ' OnActivated is raised on the maintenance form itself to play the user's return to
            ' it; with Update_sw On it reloads the names and sets the switch back to Off.
            Raise(wMnt, "OnActivated", EventArgs.Empty)
            Assert.Equal("Off", wMnt.Update_sw)
            Assert.Contains("DevStokTotal2", wMnt.Cmb_Config.Items.Cast(Of String))
            ' 数値の列を空にして行を離れようとすると、数値を求めて保存しない
            EditCell(wGrid, 1, 1, "", 2)
            Assert.Equal({"数値を入力してください。"}, closer.Texts)
            ' CancelEdit drops the empty text that the refused row still holds before the forms
            ' are closed.
            wGrid.CancelEdit()
        End Using
        CloseAll()
    End Sub

    <Fact>
    Public Sub FormSize_SavesThePresetSizeOfThePlan_AndRefusesSizesTheScreenCannotHold()
        Setup()
        Using closer As New DialogCloser(DialogResult.OK)
            MainProc.cMaintenance.Pf_FormSize.PerformClick()
            Dim wSize As FormSize = MainProc.cFormSize
            ' 数字でない高さ、画面に入らない幅は保存しない
            wSize.TxtHeight.Text = "abc"
            Raise(wSize.TxtHeight, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            wSize.Check_Wide.Checked = True
            wSize.Pf_Set.PerformClick()
            Assert.Equal({"図面高さは数字で入力してください。", "ディスプレイの作業領域の幅（" & (Screen.PrimaryScreen.WorkingArea.Width - 126) & "）を超えています。"}, closer.Texts)
            ' Neither refusal wrote anything: yobi4 still holds 800 from the fresh database.
            Assert.Equal("800", Value("SELECT yobi4 FROM M90_Config WHERE configname = 'Diagram'"))
            wSize.Check_Squer.Checked = True
            wSize.Pf_Set.PerformClick()
            ' The Check_Squer choice saves two size pairs, 754 and 1034 in yobi3/yobi4 and 760 and
            ' 1040 in yobi1/yobi2, the second pair 6 larger than the first in both directions.
            Assert.Equal({"754", "1034", "760", "1040"}, {"yobi3", "yobi4", "yobi1", "yobi2"}.Select(Function(f) Value("SELECT " & f & " FROM M90_Config WHERE configname = 'Diagram'")))
            ' A successful save closes the size screen, clearing MainProc.cFormSize, and marks the
            ' maintenance screen for reload.
            Assert.Null(MainProc.cFormSize)
            Assert.Equal("On", MainProc.cMaintenance.Update_sw)
            ' 打った高さと幅は Enter を押さずに保存しても、その値で残る
            MainProc.cMaintenance.Pf_FormSize.PerformClick()
            MainProc.cFormSize.TxtHeight.Text = "720"
            MainProc.cFormSize.TxtWidth.Text = "1020"
            MainProc.cFormSize.Pf_Set.PerformClick()
            Assert.Equal({"720", "1020"}, {"yobi3", "yobi4"}.Select(Function(f) Value("SELECT " & f & " FROM M90_Config WHERE configname = 'Diagram'")))
        End Using
        CloseAll()
    End Sub

    <Fact>
    Public Sub DetailListInput_EditsClearsSortsAndPreviewsTheColumns()
        Setup()
        Exec("UPDATE M90_Config SET yobi4 = '項目名称' WHERE configname = 'DetailListInput' AND number = 2")
        Using closer As New DialogCloser(DialogResult.OK)
            MainProc.cMaintenance.Pf_DetailListInput.PerformClick()
            Dim wInput As DetailListInput = MainProc.cDetailListInput
            Dim wGrid As DataGridView = wInput.MeisaiGridView
            ' wYobi reads one field of a DevArrangeName row; grid row r holds number r + 1, so row
            ' 0 saves to number 1 and row 1 to number 2.
            Dim wYobi = Function(f As String, n As Integer) Value("SELECT " & f & " FROM M90_Config WHERE configname = 'DevArrangeName' AND number = " & n)
            ' 名称を変えて行を離れると保存
            EditCell(wGrid, 1, 0, "端末コード", 1)
            Assert.Equal("端末コード", wYobi("yobi1", 1))
            ' 名称を空にして行を離れると、保存せずに元の行へ戻る
            Dim wName2 As String = wYobi("yobi1", 2)
            EditCell(wGrid, 1, 1, "", 2)
            Assert.Equal({"名称を入力してください。"}, closer.Texts)
            Assert.Equal(1, wGrid.CurrentCell.RowIndex)
            Assert.Equal(wName2, wYobi("yobi1", 2))
            EditCell(wGrid, 1, 1, wName2, 2)
            closer.Texts.Clear()
            ' Delete：幅は既定の 100 に戻り、名称は空にできない
            wGrid.ClearSelection()
            wGrid(2, 1).Selected = True
            wGrid.CurrentCell = wGrid(2, 1)
            Raise(wGrid, "OnKeyUp", New KeyEventArgs(Keys.Delete))
            Assert.Equal("100", wYobi("yobi2", 2))
            wGrid.ClearSelection()
            wGrid.CurrentCell = wGrid(1, 2)
            wGrid(1, 2).Selected = True
            Raise(wGrid, "OnKeyUp", New KeyEventArgs(Keys.Delete))
            Assert.Equal({"名称を入力してください。"}, closer.Texts)
            Assert.Equal("資産番号", wYobi("yobi1", 3))
            ' 貼り付け：選んだセルから右へ
            Clipboard.SetText("機器名" & vbTab & "120")
            wGrid.ClearSelection()
            wGrid.CurrentCell = wGrid(1, 1)
            Raise(wGrid, "OnKeyPress", New KeyPressEventArgs(ChrW(22)))
            Assert.Equal({"機器名", "120"}, {wYobi("yobi1", 2), wYobi("yobi2", 2)})
            ' 位置の列の見出しを2回押すと降順
            For i = 1 To 2
                ' Row index -1 marks a click on the header of column 3, the position column.
                Raise(wGrid, "OnColumnHeaderMouseClick", New DataGridViewCellMouseEventArgs(3, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
            Next
            ' 見出しを押すと今のセルは無く、貼り付けと Delete は何もしない
            Raise(wGrid, "OnKeyPress", New KeyPressEventArgs(ChrW(22)))
            Raise(wGrid, "OnKeyUp", New KeyEventArgs(Keys.Delete))
            ' The names are untouched by the paste and Delete, and their order is now descending
            ' by position.
            Assert.Equal({"資産番号", "機器名", "端末コード"}, wGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value.ToString).ToArray)
            ' プレビューは一覧1の位置の順に見出しを並べる
            wInput.Pf_Preview.PerformClick()
            ' The preview orders its first three headers by ascending position, the reverse of the
            ' grid rows, so it does not follow the grid's sort.
            Assert.Equal({"端末コード", "機器名", "資産番号"}, MainProc.cDetailListPreview.MeisaiGridView.Columns.Cast(Of DataGridViewColumn).Take(3).Select(Function(c) c.HeaderText).ToArray)
            wInput.Pf_Close.PerformClick()
            ' Closing the input screen also closes its preview and clears
            ' MainProc.cDetailListPreview.
            Assert.Null(MainProc.cDetailListPreview)
        End Using
        CloseAll()
    End Sub

    ' 一覧1の位置の見出しに 999 があるので、位置は 999 か 1～項目の数に限られる（範囲外の位置でプレビューが落ちない）
    <Fact>
    Public Sub DetailListInput_APositionBeyondTheItemsIsRefused()
        Setup()
        Using closer As New DialogCloser(DialogResult.OK)
            MainProc.cMaintenance.Pf_DetailListInput.PerformClick()
            Dim wGrid As DataGridView = MainProc.cDetailListInput.MeisaiGridView
            ' Column 3 of row 2 is the position of number 3 (yobi10); moving to row 0 checks 5
            ' against the item count 3, which is refused and leaves 3 stored.
            EditCell(wGrid, 3, 2, "5", 0)
            Assert.Equal({"999または1～3までの数字を入力してください。"}, closer.Texts)
            Assert.Equal("3", Value("SELECT yobi10 FROM M90_Config WHERE configname = 'DevArrangeName' AND number = 3"))
            ' 項目の数（3）までの位置は通る
            EditCell(wGrid, 3, 2, "2", 0)
            ' Assert.Single shows no new message was added: the value 2 passed and was saved.
            Assert.Single(closer.Texts)
            Assert.Equal("2", Value("SELECT yobi10 FROM M90_Config WHERE configname = 'DevArrangeName' AND number = 3"))
            ' 1 列の貼り付けを幅と位置の 2 列の選択へ：どちらの列にも入る
            Clipboard.SetText("2")
            ' The position cell is made current and the width cell of the same row is added to the
            ' selection, so one pasted value goes into both columns of number 1.
            wGrid.CurrentCell = wGrid(3, 0)
            wGrid(2, 0).Selected = True
            Raise(wGrid, "OnKeyPress", New KeyPressEventArgs(ChrW(22)))
            Assert.Equal({"2", "2"}, {"yobi2", "yobi10"}.Select(Function(f) Value("SELECT " & f & " FROM M90_Config WHERE configname = 'DevArrangeName' AND number = 1")))
        End Using
        CloseAll()
    End Sub

    <Fact>
    Public Sub ColorDialog_ReturnsThePickedColours_FromTheConfiguredChips()
        Setup()
        MainProc.cMaintenance.Pf_ColorDialog.PerformClick()
        Dim wDlg As DevArrangeExec.ColorDialog = MainProc.cColorDialog
        Dim wChips = Function(p As FlowLayoutPanel) p.Controls.OfType(Of ColorChip).ToList
        ' 背景に出さない色（Transparent）は出ず、文字色は設定の6色だけ
        Assert.DoesNotContain(wChips(wDlg.flpColorCollection1), Function(c) c.Text = "Transparent")
        Assert.Equal({"Black", "White", "Red", "Blue", "Green", "Yellow"}, wChips(wDlg.flpColorCollection2).Select(Function(c) c.Text).ToArray)
        ' Clicking a chip picks it for its panel: panel 1 gives the background colour and panel 2
        ' the text colour, which OK returns in Ret_BackColor and Ret_ForeColor.
        Raise(wChips(wDlg.flpColorCollection1).First(Function(c) c.Text = "Orange"), "OnClick", EventArgs.Empty)
        Raise(wChips(wDlg.flpColorCollection2).First(Function(c) c.Text = "Blue"), "OnClick", EventArgs.Empty)
        wDlg.Pf_OK.PerformClick()
        Assert.Equal({"OK", "Orange", "Blue"}, {wDlg.Ret_Status, wDlg.Ret_BackColor.Name, wDlg.Ret_ForeColor.Name})
        ' OK closes the dialog and clears MainProc.cColorDialog, while the returned values stay
        ' readable on the form object.
        Assert.Null(MainProc.cColorDialog)
        CloseAll()
    End Sub

    <Fact>
    Public Sub DevHelp_ListsTheEntriesOfACategory_AndOpensItsManual()
        Setup()
        ' An extra K08 entry is added; the test expects it listed after 操作マニュアル under the second
        ' manual button, with no manual file behind it.
        Exec("INSERT INTO M09_Name (namedivision, namecode, namename, linkdivision1, shortname1, shortname2) VALUES ('K08', '22', '古い手引き', '21', '', '無い手引き')")
        MainProc.cMenu.Pf_DevHelp.PerformClick()
        Dim wHelp As DevHelp = MainProc.cDevHelp
        wHelp.Pf_Manual2.PerformClick()
        ' The first tab's text keeps its surrounding spaces.
        Assert.Equal(" 操作 ", wHelp.TabControl.TabPages(0).Text)
        Assert.Equal({"操作マニュアル", "古い手引き"}, wHelp.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value.ToString).ToArray)
        Dim c As New ClassCommon
        ' The path is the two default settings joined as they are, and the first entry's PDF is
        ' expected to exist there.
        Assert.True(File.Exists(c.Get_Default("資料先Path") & c.Get_Default("ManualPath") & "\操作マニュアル.PDF"))
        ' マニュアルの無い行は開けないと出る
        For Each wRow In {0, 1}
            Using closer As New DialogCloser(DialogResult.OK)
                ' Each row gets its own closer, so row 0 must raise no missing-file message and
                ' row 1 must raise one.
                Raise(wHelp.DataGridView1, "OnCellDoubleClick", New DataGridViewCellEventArgs(2, wRow))
                Assert.Equal(wRow = 1, closer.Texts.Contains("Cannot find the specified file"))
            End Using
        Next
        CloseAll()
    End Sub

    <Fact>
    Public Sub ConnectForm_ConnectsTheReaderThatItsSettingsPointAt_AndSaysWhenItCannot()
        ' Both listeners bind to port 0 so the system picks a free port; the second is stopped at
        ' once, leaving a port number that nothing listens on, so connecting to it fails.
        Dim wListener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        wListener.Start()
        Dim wClosed As New Sockets.TcpListener(IPAddress.Loopback, 0)
        wClosed.Start()
        Dim wClosedPort As Integer = CType(wClosed.LocalEndpoint, IPEndPoint).Port
        wClosed.Stop()
        Using closer As New DialogCloser(DialogResult.OK), wForm As New ConnectForm
            ' 開くと USB でつなぎ（リーダーが無いので失敗）、そのあと LAN の設定をこの機械に向けて OK を押す
            AddHandler wForm.Load, Sub()
                                       Dim wCtl = Function(n As String) wForm.Controls.Find(n, True)(0)
                                       CType(wCtl("radioButton_lan"), RadioButton).Checked = True
                                       wCtl("textBox_IP").Text = "127.0.0.1"
                                       ' The closed port is tried first and fails, then the open
                                       ' one; a listening socket takes the TCP connection into its
                                       ' backlog without Accept being called.
                                       For Each wPort In {wClosedPort, CType(wListener.LocalEndpoint, IPEndPoint).Port}
                                           wCtl("textBox_port").Text = wPort.ToString
                                           Raise(wCtl("button_OK"), "OnClick", EventArgs.Empty)
                                       Next
                                   End Sub
            wForm.ShowDialog()
            Assert.True(wForm.iCommNo >= 1)
            ' Two failures are expected, the USB attempt at open and the closed port; the
            ' listener's port then connects, giving a communication number and DialogResult OK.
            Assert.Equal({"Failed in connecting.", "Failed in connecting."}, closer.Texts)
            Assert.Equal(DialogResult.OK, wForm.DialogResult)
        End Using
        wListener.Stop()
    End Sub

    ' 端末配置に部署 0101（図面なし）とルーム R01 を出す
    Private Shared Sub ShowDepartment()
        ' The room's RoomLeftWid and RoomTopHig are its right and bottom edges: 56 + 300 = 356 and
        ' 126 + 200 = 326.
        Exec("INSERT INTO M10_Depart (delflg, DepartCode, DepartName, yobi1) VALUES ('0', '0101', '総務課', '01')")
        Exec("INSERT INTO M02_Room (delflg, DepartCode, RoomCode, RoomName, RoomLeft, RoomLeftWid, RoomWidth, RoomTop, RoomTopHig, RoomHeigth) VALUES ('0', '0101', 'R01', '会議室', 56, 356, 300, 126, 326, 200)")
        Exec("INSERT INTO M01_DevArrange (ArrangeCode, DepartCode, RoomCode, DeviceCode, delflg) VALUES ('00000001', '0101', 'R01', '0001', '0')")
        ' Messages shown while the arrangement screen opens are answered with OK; Diagram_Dsp then
        ' shows department 0101.
        Using New DialogCloser(DialogResult.OK)
            MainProc.cMenu.Pf_DevArrange.PerformClick()
        End Using
        MainProc.cDevArrange.Diagram_Dsp("0101", "総務課", "")
    End Sub

    ' ダイアログ T が開いたら wAct で操作し、メッセージには OK で答える（Mono のタイマーは Tick の中で再び起きないので、操作は Tick を抜けてから行う）
    Friend Shared Sub OnDialog(Of T As Form)(wOpen As Action, wAct As Action(Of T))
        ' wOpen runs inside the closer, so only dialogs it opens are handled; BeginInvoke posts
        ' wAct to the dialog's own message loop with the dialog as its argument.
        Using closer As New DialogCloser(DialogResult.None)
            closer.Before = Sub(f)
                                If TypeOf f Is T Then f.BeginInvoke(wAct, f) Else f.DialogResult = DialogResult.OK
                            End Sub
            wOpen()
        End Using
    End Sub

    <Fact>
    Public Sub RoomDialog_RenamesTheRoom_RenamesAndDeletesTheDepartment()
        Setup()
        ShowDepartment()
        Dim wDev As DevArrangeExec.DevArrange = MainProc.cDevArrange
        Dim wRoom As Control = wDev.Controls.Find("Label_Room1", True)(0)
        Dim wStayed As Integer = -1
        ' The right-click on the room label comes before the menu item click, as when a user opens
        ' the context menu on that room.
        Raise(wRoom, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        OnDialog(Of RoomDialog)(Sub() Raise(wDev.ContextMenuStrip2, "OnItemClicked", New ToolStripItemClickedEventArgs(wDev.ルーム保守ToolStripMenuItem)),
                 Sub(f)
                     ' 50 文字を超える名前を入れたセルは離れられない。直した名前は OK へ移るときに確定する
                     Dim wGrid As DataGridView = f.DataGridView1
                     wGrid.CurrentCell = wGrid(1, 1)
                     wGrid.BeginEdit(True)
                     wGrid.EditingControl.Text = New String("あ"c, 51)
                     wGrid.CurrentCell = wGrid(1, 0)
                     ' wStayed is read right after the move: a value of 1 means the 51-character
                     ' name kept the current cell in row 1.
                     wStayed = wGrid.CurrentCell.RowIndex
                     wGrid.EditingControl.Text = "応接室"
                     ' Moving focus to OK ends the edit, which commits 応接室 before the click; the
                     ' room label then shows code and name together.
                     f.BtnOK.Focus()
                     f.BtnOK.PerformClick()
                 End Sub)
        Assert.Equal(1, wStayed)
        Assert.Equal("R01応接室", wRoom.Text)
        Assert.Equal("応接室", Value("SELECT RoomName FROM M02_Room WHERE RoomCode = 'R01'"))
        ' wDepart opens the same RoomDialog from the department menu; the name is set on the cell
        ' value directly, so there is no edit to commit.
        Dim wDepart = Sub(wAct As Action(Of RoomDialog)) OnDialog(Of RoomDialog)(Sub() Raise(wDev.ContextMenuStrip3, "OnItemClicked", New ToolStripItemClickedEventArgs(wDev.部署保守)), wAct)
        wDepart(Sub(f)
                    f.DataGridView1(1, 1).Value = "総務部"
                    f.BtnOK.PerformClick()
                End Sub)
        Assert.Equal("総務部", Value("SELECT DepartName FROM M10_Depart WHERE DepartCode = '0101'"))
        ' 部署を削除すると、そのルームと端末も消える（部署を開き直し、削除ボタンはデザイナーで隠されているので Click を起こす）
        wDev.Diagram_Dsp("0101", "総務部", "")
        wDepart(Sub(f) Raise(f.BtnDelete, "OnClick", EventArgs.Empty))
        ' Only rows with delflg = '0' are counted, so the check holds whether the rows are removed
        ' or flagged as deleted.
        Assert.Equal({"0", "0", "0"}, {"M10_Depart", "M02_Room", "M01_DevArrange"}.Select(Function(t) Value("SELECT COUNT(*) FROM " & t & " WHERE DepartCode = '0101' AND delflg = '0'")))
        CloseAll()
    End Sub

    <Fact>
    Public Sub FrmImgDialog_ReturnsTheChosenImage_ToThePlanCutOut()
        Setup()
        ShowDepartment()
        ' The cut-out image is cleared first, so the NotNull check at the end only passes if the
        ' chosen image was set.
        MainProc.cDevArrange.PictureBox_Split.Image = Nothing
        Dim c As New ClassCommon
        Dim wDir As String = c.Get_Default("資料先Path") & c.Get_Default("JpegPath")
        ' A 400×300 JPEG is written into the configured JPEG folder so the dialog has cut.jpg to
        ' list.
        Using b As New Bitmap(400, 300)
            b.Save(Path.Combine(wDir, "cut.jpg"), Imaging.ImageFormat.Jpeg)
        End Using
        ' 画像を選ばずに確定すると、選ぶよう出る
        Using closer As New DialogCloser(DialogResult.OK)
            ' The temp folder with the pattern *.none lists no file, so OK has nothing chosen.
            Dim wEmpty As New FrmImgDialog(Path.GetTempPath(), "*.none")
            wEmpty.Show()
            wEmpty.BtnOK.PerformClick()
            Assert.Equal({"画像が選択されていません。"}, closer.Texts)
            wEmpty.Close()
        End Using
        Dim wDev As DevArrangeExec.DevArrange = MainProc.cDevArrange
        Dim wEmptyRow As String = Nothing
        OnDialog(Of FrmImgDialog)(Sub() wDev.Pf_DiagramSplit.PerformClick(),
                 Sub(f)
                     Dim wGrid As DataGridView = f.DataGridView1
                     ' 一番下の空の行をダブルクリックしても、選んだことにはならない
                     wGrid.CurrentCell = wGrid(0, wGrid.RowCount - 1)
                     Raise(wGrid, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, wGrid.RowCount - 1))
                     wEmptyRow = f.RetPath
                     Dim wRow As Integer = wGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "cut.jpg").Index
                     wGrid.CurrentCell = wGrid(0, wRow)
                     Raise(wGrid, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, wRow))
                 End Sub)
        Assert.Equal("", wEmptyRow)
        ' 選んだ画像が切取りの画面に（図面の大きさに合わせて）出る
        Assert.True(wDev.PictureBox_Split.Visible)
        Assert.NotNull(wDev.PictureBox_Split.Image)
        CloseAll()
    End Sub
End Class
