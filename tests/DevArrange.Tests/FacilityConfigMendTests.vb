Imports System.ComponentModel
Imports System.Drawing
Imports System.Reflection
Imports DevArrangeExec

''' <summary>
''' 資産管理の一覧と出力パネル、補充処理の記録、点検登録の位置、設定マスタ保守の先頭行、HELP の明細
''' （メニューから開く）。部署 D001、端末種別 パソコン（PC）・プリンタ（PR）、補充物品 S001（トナー 1200）。
''' </summary>
Public Class FacilityConfigMendTests

    ''' <summary>
    ''' Seed gives each test the same start: a fresh database, no INI files in Data\Config, then the
    ''' rows the class summary lists.
    ''' </summary>
    Private Shared Sub Seed()
        DataAccessTests.FreshDb()
        ' Settings that an earlier test wrote to these files cannot carry over into the forms
        ' opened here.
        For Each wFile In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Config"), "*.INI")
            File.Delete(wFile)
        Next
        ' Both DevIcon rows use devicechange 1 and List1. Their yobi3 codes PC and PR match the
        ' DeviceType of the two devices inserted below.
        StartTests.Exec("INSERT INTO M90_Config (configname, number, value, remarks, devicechange, yobi1, yobi3, yobi30) VALUES ('DevIcon', 1, '00', 'パソコン', '1', '1', 'PC', 'List1'), ('DevIcon', 2, '01', 'プリンタ', '1', '1', 'PR', 'List1')")
        ' The value column names yobi40 and yobi41. These are the M01_DevArrange columns that the
        ' replenish tests read back.
        StartTests.Exec("INSERT INTO M90_Config (configname, number, value, yobi1, yobi2, yobi6, yobi8) VALUES ('FacilityAssetsName', 9, 'yobi40', '補充1', '60', '101', '消耗品'), ('FacilityAssetsName', 10, 'yobi41', '補充2', '60', '102', '消耗品')")
        ' The 1200 in shortname2 is the price that shows up in the saved record "S001|1|1200|…".
        StartTests.Exec("INSERT INTO M09_Name (namedivision, namecode, namename, shortname2) VALUES ('S01', 'S001', 'トナー', '1200')")
        StartTests.Exec("INSERT INTO M10_Depart (delflg, DepartCode, DepartName, yobi1) VALUES ('0', 'D001', '総務課', '01')")
        StartTests.Exec("INSERT INTO M02_Room (delflg, DepartCode, RoomCode, RoomName) VALUES ('0', 'D001', 'R01', '会議室')")
        ' A0000001 already holds S001 in yobi40, so its replenish grid has one item row. A0000002
        ' is the printer that the detail-output test drops.
        StartTests.Exec("INSERT INTO M01_DevArrange (ArrangeCode, DepartCode, RoomCode, DeviceChange, DeviceCode, DeviceType, DeviceName, assetno, delflg, yobi40) VALUES " &
                        "('A0000001', 'D001', 'R01', '1', '0001', 'PC', '受付端末', 'AS1', '0', 'S001'), ('A0000002', 'D001', 'R01', '1', '0002', 'PR', '複合機', 'AS2', '0', '')")
    End Sub

    ''' <summary>
    ''' Value returns the first field of the first row, passed through Type_Null, or Nothing when
    ''' the query returns no row.
    ''' </summary>
    Private Shared Function Value(wSql As String) As String
        Dim cnn As ADODB.Connection = Nothing
        Dim db As New DevClassLib.ClassDB
        db.DB_Connect(cnn, "", "")
        Dim rs As ADODB.Recordset = cnn.Execute(wSql)
        ' Assigning to the function name sets the result without returning, so the connection is
        ' still closed after it.
        Value = If(rs.EOF, Nothing, Type_Null(rs.Fields(0).Value))
        db.DB_Disconnect(cnn)
    End Function

    Private Shared Sub Raise(wCtrl As Object, wMethod As String, wArgs As EventArgs)
        ' Reflection finds the protected On… method by name and by the exact runtime type of
        ' wArgs. Tests can then raise grid, menu and mouse events as user input would, which the
        ' public API does not offer.
        wCtrl.GetType().GetMethod(wMethod, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {wArgs.GetType()}, Nothing).Invoke(wCtrl, {wArgs})
    End Sub

    Private Shared Sub Click(wGrid As DataGridView, wCol As Integer, wRow As Integer, Optional wButton As MouseButtons = MouseButtons.Left)
        ' CurrentCell is set first, so handlers that read it see the clicked cell. The event then
        ' carries one click of the given button.
        wGrid.CurrentCell = wGrid(wCol, wRow)
        Raise(wGrid, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(wCol, wRow, 0, 0, New MouseEventArgs(wButton, 1, 0, 0, 0)))
    End Sub

    ' 資産管理の行メニュー → 補充処理（端末 A0000001 の行）
    Private Shared Function OpenReplenish() As MeReplenish
        ' The menu button opens the asset list. Row 0 of its grid, device A0000001, is selected
        ' before Pf_Replenish is pressed.
        cMenu.Pf_FacilityAssets.PerformClick()
        cFacilityAsset.MeisaiGridView.Rows(0).Selected = True
        cFacilityAsset.Pf_Replenish.PerformClick()
        ' The replenish button leaves its form in cMeReplenish, which is returned to the caller.
        Return cMeReplenish
    End Function

    <Fact>
    Public Sub FacilityAssets_ListDrawsTheJapaneseNamesItsCellsHold_AndTheRowNumbers()
        Seed()
        ' パソコンには副アイコンが 11 ある（10 を超えても種別ごとのタブが作れる）
        StartTests.Exec("UPDATE M90_Config SET yobi1 = '2' WHERE configname = 'DevIcon' AND yobi3 = 'PC'")
        StartTests.Exec("INSERT INTO M90_Config (configname, number, value, remarks, devicechange, yobi1, yobi3) VALUES " &
                        String.Join(", ", Enumerable.Range(1, 11).Select(Function(i) "('DevIcon2', " & i & ", 'PC', '機種" & i & "', '1', '3', 'PC" & i & "')")))
        StartTests.RunMain(Sub()
                               Using New DialogCloser(DialogResult.OK)
                                   cMenu.Pf_FacilityAssets.PerformClick()
                               End Using
                               ' There is one tab per DevIcon type, titled from remarks in number
                               ' order.
                               Assert.Equal({"パソコン", "プリンタ"}, cFacilityAsset.TabControl.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray)
                               Dim g As DataGridView = cFacilityAsset.MeisaiGridView
                               Assert.Equal("受付端末", g(2, 0).Value)
                               ' Column index -1 gives the row header's rectangle for row 0.
                               Dim wCell As Rectangle = g.GetCellDisplayRectangle(2, 0, False)
                               Dim wHeader As Rectangle = g.GetCellDisplayRectangle(-1, 0, False)
                               Dim wDark As Integer = 0, wNumber As Integer = 0
                               Using wBmp As New Bitmap(g.Width, g.Height)
                                   g.DrawToBitmap(wBmp, New Rectangle(0, 0, g.Width, g.Height))
                                   ' A 2-pixel inset skips the cell's borders and grid lines. Only
                                   ' pixels with brightness below 0.5 are counted as drawn text.
                                   For x As Integer = wCell.Left + 2 To wCell.Right - 3
                                       For y As Integer = wCell.Top + 2 To wCell.Bottom - 3
                                           If wBmp.GetPixel(x, y).GetBrightness < 0.5 Then wDark += 1
                                       Next
                                   Next
                                   ' 行番号（行ヘッダーの右寄せの 1）
                                   For x As Integer = wHeader.Left + wHeader.Width \ 2 To wHeader.Right - 5
                                       For y As Integer = wHeader.Top + 2 To wHeader.Bottom - 3
                                           If wBmp.GetPixel(x, y).GetBrightness < 0.5 Then wNumber += 1
                                       Next
                                   Next
                               End Using
                               ' The thresholds are loose: any drawn text passes, while a blank
                               ' cell counts 0.
                               Assert.True(wDark > 20, "端末名称のセルに文字が描かれていない")
                               Assert.True(wNumber > 3, "行番号が描かれていない")
                           End Sub)
    End Sub

    <Fact>
    Public Sub FacilityAssets_ACategoryClickedOffIsLeftOutOfTheDetailOutput()
        Seed()
        ' The detail list is saved to this file. Only its "#" sheet header lines are checked.
        Dim wSaved As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "XslOut", "資産管理詳細一覧.xlsx")
        File.Delete(wSaved)
        StartTests.RunMain(Sub()
                               Using closer As New DialogCloser(DialogResult.OK)
                                   ' 保存ダイアログでは「Save」を押す
                                   closer.Before = Sub(f) f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Save")?.PerformClick()
                                   cMenu.Pf_FacilityAssets.PerformClick()
                                   Dim fa As FacilityAssets = cFacilityAsset
                                   fa.Pf_Meisai.PerformClick()
                                   ' アイコン切替2 には種別が無い。切替1 に戻すと2種別
                                   fa.Cmb_PrintDeviceChange.SelectedIndex = 1
                                   Assert.Equal(0, fa.PrintGridView.RowCount)
                                   fa.Cmb_PrintDeviceChange.SelectedIndex = 0
                                   Assert.Equal(2, fa.PrintGridView.RowCount)
                                   ' プリンタの行をクリックして外す
                                   Click(fa.PrintGridView, 1, 1)
                                   fa.Pf_Print.PerformClick()
                               End Using
                           End Sub)
        ' Each sheet starts with a "#name" line, so the first tab field of these lines lists the
        ' sheets. Only the PC category is left.
        Dim wSheets = File.ReadAllLines(wSaved).Where(Function(l) l.StartsWith("#")).Select(Function(l) l.Split(ControlChars.Tab)(0)).ToArray
        File.Delete(wSaved)
        Assert.Equal({"#パソコン"}, wSheets)
    End Sub

    <Fact>
    Public Sub MeReplenish_KeepsDateTimeAndComment_AndShowsTheDateAsLastReplenished()
        Seed()
        StartTests.RunMain(Sub()
                               Using New DialogCloser(DialogResult.OK)
                                   Dim f As MeReplenish = OpenReplenish()
                                   ' The 3rd day exists in every month, so its calendar cell is
                                   ' always found.
                                   Dim wDay As Date = New Date(Now.Year, Now.Month, 1).AddDays(2)
                                   ' Controls Pic1 to Pic74 are looked up deep in the form, and
                                   ' missing names are skipped. The calendar cell whose Tag equals
                                   ' that Date is taken.
                                   Dim wPic = Enumerable.Range(1, 74).Select(Function(i) f.Controls.Find("Pic" & i, True)).Where(Function(a) a.Length > 0).Select(Function(a) a(0)).First(Function(p) wDay.Equals(p.Tag))
                                   Raise(wPic, "OnClick", EventArgs.Empty)
                                   f.BtnTime1.PerformClick()
                                   Raise(f.ContextTimeMenu, "OnItemClicked", New ToolStripItemClickedEventArgs(f.ContextTimeMenu.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = "現在時刻")))
                                   f.TxtComment.Text = "トナー交換"
                                   ' Column 2 of row 0 is clicked before OK, as in the other
                                   ' replenish tests.
                                   Click(f.GridMain, 2, 0)
                                   f.Pf_OK.PerformClick()
                                   ' The record in yobi40 is pipe-separated: item code, quantity
                                   ' 1, price 1200, chosen date, time, an empty field, then the
                                   ' comment.
                                   Assert.Equal("S001|1|1200|" & wDay.ToString("yyyy/MM/dd") & "|" & f.TxtTime1.Text & "||トナー交換", Value("SELECT yobi40 FROM M01_DevArrange WHERE ArrangeCode = 'A0000001'"))
                                   Assert.Matches("^\d\d:\d\d$", f.TxtTime1.Text)
                                   f.Close()
                                   ' Clearing cMeReplenish makes OpenReplenish build a new form.
                                   ' Its column 5 then shows the saved date as the last
                                   ' replenishment.
                                   cMeReplenish = Nothing
                                   Assert.Equal(wDay.ToString("yyyy/MM/dd"), OpenReplenish().GridMain(5, 0).Value)
                               End Using
                           End Sub)
    End Sub

    <Fact>
    Public Sub MeReplenish_AnItemChosenFromTheRowMenuIsSavedWithItsPrice()
        Seed()
        StartTests.RunMain(Sub()
                               Using New DialogCloser(DialogResult.OK)
                                   Dim f As MeReplenish = OpenReplenish()
                                   ' 物品の無い2行目に、右クリックのメニューでトナーを選ぶ
                                   Click(f.GridMain, 3, 1, MouseButtons.Right)
                                   ' Items(0), the first menu entry, puts S001 into the empty
                                   ' second row.
                                   Raise(f.GridMenu, "OnItemClicked", New ToolStripItemClickedEventArgs(f.GridMenu.Items(0)))
                                   Click(f.GridMain, 2, 1)
                                   f.Pf_OK.PerformClick()
                                   ' The second row is saved to yobi41 with S001's price of 1200.
                                   Assert.StartsWith("S001|1|1200|", Value("SELECT yobi41 FROM M01_DevArrange WHERE ArrangeCode = 'A0000001'"))
                               End Using
                           End Sub)
    End Sub

    ' 試用版：補充処理は見本の補充物品を出し、2品の補充を記録すると次に開いたとき前回補充日が出る
    <Fact>
    Public Sub MeReplenish_OnTheTrialDatabase_RecordsTwoItems_AndShowsTheirLastDate()
        ' The trial database replaces Seed here. The device uses department 0101 and room F01, so
        ' it matches that database's rows.
        TrialDataTests.TrialDb()
        StartTests.Exec("INSERT INTO M01_DevArrange (ArrangeCode, DepartCode, RoomCode, DeviceChange, DeviceCode, DeviceType, DeviceName, delflg) VALUES ('00000001', '0101', 'F01', '1', '0001', 'PC', 'パソコン', '0')")
        StartTests.RunMain(Sub()
                               Using New DialogCloser(DialogResult.OK)
                                   Dim f As MeReplenish = OpenReplenish()
                                   For Each wItem In {"トナー", "用紙 A4"}
                                       ' Toner goes to row 0 and paper to row 1. Each pick is made
                                       ' by right-clicking column 3, choosing the menu item by its
                                       ' text, then clicking column 2.
                                       Dim wRow As Integer = If(wItem = "トナー", 0, 1)
                                       Click(f.GridMain, 3, wRow, MouseButtons.Right)
                                       Raise(f.GridMenu, "OnItemClicked", New ToolStripItemClickedEventArgs(f.GridMenu.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = wItem)))
                                       Click(f.GridMain, 2, wRow)
                                   Next
                                   ' The label shows the sum of the two chosen items' prices, with
                                   ' a thousands separator.
                                   Assert.Equal("1,700", f.LblTotalPrice.Text)
                                   f.Pf_OK.PerformClick()
                                   f.Close()
                                   cMeReplenish = Nothing
                                   f = OpenReplenish()
                                   ' Both recorded rows show today in column 5. The third row has
                                   ' no date, and CStr turns its Nothing into "".
                                   Assert.Equal({Now.ToString("yyyy/MM/dd"), Now.ToString("yyyy/MM/dd"), ""}, Enumerable.Range(0, 3).Select(Function(r) CStr(f.GridMain(5, r).Value)))
                               End Using
                           End Sub)
    End Sub

    <Fact>
    Public Sub MeVerify_AndMeReplenish_OpenBelowTheMenu()
        Seed()
        StartTests.RunMain(Sub()
                               cMenu.Pf_MeVerify.PerformClick()
                               ' Forms opened from the menu sit 40 pixels above its bottom edge.
                               ' For example, a menu at Top 100 with Height 300 gives a Top of
                               ' 360.
                               Assert.Equal(cMenu.Top + cMenu.Height - 40, cMenu.cMeVerify.Top)
                               Using New DialogCloser(DialogResult.OK)
                                   Assert.Equal(cMenu.Top + cMenu.Height - 40, OpenReplenish().Top)
                               End Using
                           End Sub)
    End Sub

    <Fact>
    Public Sub ConfigInput_TheFirstRowKeepsItsSettingName_WhenEdited()
        Seed()
        StartTests.RunMain(Sub()
                               Using New DialogCloser(DialogResult.OK)
                                   cMenu.Pf_Maintenance.PerformClick()
                                   ' Choosing DevStokTotal before ConfigInput opens that setting's
                                   ' rows. Row 0 shows the name in column 0.
                                   cMaintenance.Cmb_Config.SelectedItem = "DevStokTotal"
                                   cMaintenance.Pf_ConfigInput.PerformClick()
                                   Dim g As DataGridView = cConfigInput.MeisaiGridView
                                   Assert.Equal("DevStokTotal", g(0, 0).Value)
                                   ' yobi8 に入力して次の行へ移ると保存される
                                   g.CurrentCell = g(11, 0)
                                   g.BeginEdit(True)
                                   g.EditingControl.Text = "x"
                                   g.CurrentCell = g(11, 1)
                                   Application.DoEvents()
                               End Using
                           End Sub)
        Assert.Equal("x", Value("SELECT yobi8 FROM M90_Config WHERE configname = 'DevStokTotal' AND number = 0"))
        ' Editing the first row must not add a row with an empty configname.
        Assert.Equal("0", Value("SELECT COUNT(*) FROM M90_Config WHERE configname = ''"))
    End Sub

    <Fact>
    Public Sub RoomDialog_ShowsItsFirstTitle_NotAnEmptyEditor()
        Seed()
        Dim wTitle As String = Nothing, wEditing As Boolean = True
        StartTests.RunMain(Sub()
                               Using New DialogCloser(DialogResult.OK)
                                   cMenu.Pf_DevArrange.PerformClick()
                               End Using
                               ' Diagram_Dsp draws department D001's layout. Its room label
                               ' Label_Room1 is then found deep among the form's controls.
                               cDevArrange.Diagram_Dsp("D001", "総務課", "")
                               ' A right-button mouse down on the room label comes before the menu
                               ' item click, as with a user.
                               Raise(cDevArrange.Controls.Find("Label_Room1", True)(0), "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
                               ' None leaves every answer to Before. It records the RoomDialog
                               ' grid's state, then cancels each dialog it meets.
                               Using closer As New DialogCloser(DialogResult.None)
                                   closer.Before = Sub(f)
                                                       If TypeOf f Is RoomDialog Then
                                                           Dim g As DataGridView = CType(f, RoomDialog).DataGridView1
                                                           ' Edit mode and the first cell's shown text are read
                                                           ' while the dialog is still open in its modal loop.
                                                           wEditing = g(0, 0).IsInEditMode
                                                           wTitle = CStr(g(0, 0).EditedFormattedValue)
                                                       End If
                                                       f.DialogResult = DialogResult.Cancel
                                                   End Sub
                                   Raise(cDevArrange.ContextMenuStrip2, "OnItemClicked", New ToolStripItemClickedEventArgs(cDevArrange.ルーム保守ToolStripMenuItem))
                               End Using
                           End Sub)
        Assert.False(wEditing)
        ' The first cell shows the column title and is not in edit mode.
        Assert.Equal("ルームコード", wTitle)
    End Sub

    <Fact>
    Public Sub DevHelp_ACategoryWithNoEntriesShowsNoneOfAnother()
        Seed()
        StartTests.RunMain(Sub()
                               Using New DialogCloser(DialogResult.OK)
                                   cMenu.Pf_DevHelp.PerformClick()
                                   cDevHelp.Pf_Manual2.PerformClick()
                                   ' Manual2's category has an entry, so row 0 is filled.
                                   Assert.Equal("操作マニュアル", cDevHelp.DataGridView1(0, 0).Value)
                                   cDevHelp.Pf_Manual3.PerformClick()
                                   ' After switching to Manual3, every cell is empty, so no row
                                   ' from Manual2 is left showing.
                                   Assert.All(cDevHelp.DataGridView1.Rows.Cast(Of DataGridViewRow).SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)), Sub(c) Assert.True(String.IsNullOrEmpty(CStr(c.Value))))
                               End Using
                           End Sub)
    End Sub

End Class
