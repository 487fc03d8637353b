Imports System.Drawing
Imports System.Reflection
Imports DevArrangeExec
Imports DevClassLib

''' <summary>
''' 棚卸の画面（棚卸管理・棚卸チェック・名称の検索・棚卸集計表）を、メニューから開く形で動かし、データベースを見る。
''' 図面・端末は FloorScreensTests.Setup（部署 D001、端末 A0000001 資産 AS1 棚卸済、A0000002 資産 AS2）。
''' </summary>
Public Class StokTests

    ' コントロールの保護された On～ を呼ぶ（利用者の操作と同じイベントが上がる）
    Private Shared Sub Raise(c As Object, name As String, e As EventArgs)
        ' Looks the method up by name, with the runtime type of the event args as its only
        ' parameter type, among public and non-public instance members, then invokes it, so every
        ' handler attached to that event runs as it would for a real user action. If no overload
        ' takes exactly that type, GetMethod returns Nothing and the Invoke call throws, which
        ' fails the test.
        c.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    ''' <summary>
    ''' Builds a single click (click count 1, wheel delta 0). The defaults are the left button at
    ''' 5,5, and callers pass only x or y when a drag distance matters.
    ''' </summary>
    Private Shared Function Mouse(Optional b As MouseButtons = MouseButtons.Left, Optional x As Integer = 5, Optional y As Integer = 5) As MouseEventArgs
        Return New MouseEventArgs(b, 1, x, y, 0)
    End Function

    ''' <summary>
    ''' Only key-down is raised, with no KeyUp or KeyPress, so the screens react to the KeyDown
    ''' handler alone.
    ''' </summary>
    Private Shared Sub Key(c As Control, k As Keys)
        Raise(c, "OnKeyDown", New KeyEventArgs(k))
    End Sub

    Private Shared Function Icon(f As DevStokFloorPreview, code As String) As PictureBox
        ' Picks the one icon on the drawing whose Tag starts with the arrangement code. Single
        ' throws when the icon is missing or appears twice, so a lost or duplicated icon fails the
        ' test here.
        Return f.PictureBox_Split.Controls.OfType(Of PictureBox).Single(Function(p) p.Tag IsNot Nothing AndAlso p.Tag.ToString.StartsWith(code))
    End Function

    ' 1列目（"a || '|' || b" で幾つも）を行ごとに ";" でつなぐ
    Private Shared Function Query(sql As String) As String
        ' Each call opens its own connection through ClassDB and closes it after reading, so a
        ' query sees whatever the screens have already written.
        Dim cnn As ADODB.Connection = Nothing
        Dim db As New ClassDB
        db.DB_Connect(cnn, "", "")
        Dim rs As ADODB.Recordset = cnn.Execute(sql)
        Dim w As New List(Of String)
        Do Until rs.EOF
            ' Only field 0 is read and then trimmed, which is why callers join several columns
            ' with || '|' || in the SQL. For example, rows "S02|110|メーカC" and "S03|110|別" come
            ' back as "S02|110|メーカC;S03|110|別".
            w.Add(MainProc.Type_Null(rs.Fields(0).Value).Trim)
            rs.MoveNext()
        Loop
        db.DB_Disconnect(cnn)
        Return String.Join(";", w)
    End Function

    ' メニュー → 棚卸管理 → フロアの絵をダブルクリック（開く画面を返す）
    Private Shared Function OpenFloor(Optional sql As String = Nothing) As DevStokFloorPreview
        ' The optional SQL runs after Setup, so it can change the fixture rows before the screen
        ' reads them.
        FloorScreensTests.Setup()
        If sql IsNot Nothing Then Query(sql)
        ' 前のテストが保存した画面の状態（アイコン切替など）は使わない
        For Each w In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Config"), "*-DevStokFloorPreview*.INI")
            File.Delete(w)
        Next
        MainProc.cMenu.Show()
        MainProc.cMenu.Pf_DevStokDialogPreview.PerformClick()
        ' The floor list holds one panel per drawing, each with a name label. The floor.jpg label
        ' must be there exactly once.
        Dim lbl As Label = MainProc.cDevStokDialogPreview.flpDialogList.Controls.Cast(Of Control).SelectMany(Function(p) p.Controls.OfType(Of Label)).Single(Function(l) l.Text = "floor.jpg")
        Raise(lbl, "OnDoubleClick", Mouse())
        ' The double-click handler fills the shared MainProc field, and the screen is read back
        ' from there rather than searched for in OpenForms.
        Return MainProc.cDevStokFloorPreview
    End Function

    Private Shared Sub CloseAll()
        ' The forms are copied to a list first because closing a form removes it from OpenForms
        ' during the loop, and they are closed newest first. The menu and the arrangement screen
        ' stay open for later tests; the menu is only hidden.
        For Each f In Application.OpenForms.Cast(Of Form).Reverse().ToList()
            If f IsNot MainProc.cMenu AndAlso f IsNot MainProc.cDevArrange Then f.Close()
        Next
        MainProc.cMenu.Hide()
        ' The shared field is cleared so that nothing later reaches the closed screen through it.
        MainProc.cDevStokFloorPreview = Nothing
    End Sub

    <Fact>
    Public Sub StockCheck_OnTheTrialDatabase_IsRefused_ByDoubleClickAndByTheMenu()
        ' Every message box is answered OK, and its text lands in c.Texts for the asserts.
        Using c As New DialogCloser(DialogResult.OK)
            Dim stok As DevStokFloorPreview = OpenFloor()
            ' The stock check is tried two ways, by double-clicking A0000002 and through its
            ' right-click item, and each attempt gives the same refusal, hence two identical
            ' texts.
            Raise(Icon(stok, "A0000002"), "OnMouseDoubleClick", Mouse())
            Raise(Icon(stok, "A0000002"), "OnMouseDown", Mouse(MouseButtons.Right))
            FloorScreensTests.ItemClick(stok.ContextMenuStrip3, stok.ContextMenuStrip3.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "資産番号入力"))
            Assert.Equal({"このバージョンで棚卸管理は使用できません。", "このバージョンで棚卸管理は使用できません。"}, c.Texts)
            Assert.False(stok.PnlScanInput.Visible)
            ' A0000002 keeps an empty yobi5, so the refused check wrote nothing.
            Assert.Equal("AS2|", Query("SELECT assetno || '|' || yobi5 FROM M01_DevArrange WHERE arrangecode = 'A0000002'"))
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub Names_PickAddChangeAndDeleteAMakerName_FromTheScanGrid()
        Using New DialogCloser(DialogResult.OK)
            Dim stok As DevStokFloorPreview = OpenFloor()
            ' The S03 row uses code 110, the same code the new S02 name ends up with, so the final
            ' query shows that edits and deletes touch only the S02 division.
            Query("INSERT INTO M09_Name (namedivision, namecode, namename) VALUES ('S02', '0100', 'メーカA')")
            ' 別の区分の同じコード（修正・削除で変わらない）
            Query("INSERT INTO M09_Name (namedivision, namecode, namename) VALUES ('S03', '110', '別')")
            Raise(Icon(stok, "A0000002"), "OnMouseDoubleClick", Mouse())
            ' CurrentCell is set first, as a real click would do, and then the cell click for
            ' column 1, row 2 is raised, which opens the name tree for that cell.
            stok.GridScan.CurrentCell = stok.GridScan.Rows(2).Cells(1)
            Raise(stok.GridScan, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(1, 2, 5, 5, Mouse()))
            Dim tree As DevStokNameTreeView = MainProc.cDevStokNameTreeView
            ' Finds a child of the first root node by its text. Single fails if the name is
            ' missing or listed twice.
            Dim node As Func(Of String, TreeNode) = Function(t) tree.SelectionTreeView.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = t)
            Dim click As Action(Of String, MouseButtons) = Sub(t, b) Raise(tree.SelectionTreeView, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(node(t), b, 1, 0, 0))
            ' 右クリック → 参照追加 → 名前を入れて Enter
            click("メーカA", MouseButtons.Right)
            FloorScreensTests.ItemClick(tree.ContextMenuStrip1, tree.ContextMenuStrip1.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "参照追加"))
            tree.TextBox1.Text = "メーカB"
            Key(tree.TextBox1, Keys.Enter)
            ' A left click picks the name and writes it into the grid cell that opened the tree.
            click("メーカB", MouseButtons.Left)
            Assert.Equal("メーカB", stok.GridScan.Rows(2).Cells(1).Value)
            click("メーカB", MouseButtons.Right)
            ' 修正 renames the chosen node in place, so after Enter メーカB becomes メーカC.
            FloorScreensTests.ItemClick(tree.ContextMenuStrip1, tree.ContextMenuStrip1.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "修正"))
            tree.TextBox1.Text = "メーカC"
            Key(tree.TextBox1, Keys.Enter)
            click("メーカA", MouseButtons.Right)
            FloorScreensTests.ItemClick(tree.ContextMenuStrip1, tree.ContextMenuStrip1.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "削除"))
            ' After メーカA is deleted, the only S02 row left is code 110 named メーカC, and the S03 row
            ' is unchanged.
            Assert.Equal("S02|110|メーカC;S03|110|別", Query("SELECT namedivision || '|' || namecode || '|' || namename FROM M09_Name WHERE namedivision IN ('S02', 'S03') ORDER BY namedivision"))
            ' 削除の後で残った名前を削除すると、その名前の行が消える
            click("メーカC", MouseButtons.Right)
            FloorScreensTests.ItemClick(tree.ContextMenuStrip1, tree.ContextMenuStrip1.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "削除"))
            ' No ORDER BY is needed because a single row is left.
            Assert.Equal("S03|110|別", Query("SELECT namedivision || '|' || namecode || '|' || namename FROM M09_Name WHERE namedivision IN ('S02', 'S03')"))
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub Totals_FromTheMenu_CountDevicesAssetsAndChecked_AndTheTrialTurnsTheExcelOutputOff()
        Using c As New DialogCloser(DialogResult.OK)
            FloorScreensTests.Setup()
            ' 階 01（K05 の名前 1F）の部署 0101 を足す。D001 の D0 には名前が無いので、部署計は 01 の1行だけ
            Query("INSERT INTO M10_Depart (delflg, DepartCode, DepartName, ShortName1, yobi1) VALUES ('0', '0101', '医事課', '医事', '01')")
            MainProc.cMenu.Show()
            ' The totals screen opens straight from the menu, without choosing a floor first.
            MainProc.cMenu.Pf_DevStokTotal.PerformClick()
            Dim total As DevStokTotal = MainProc.cDevStokTotal
            ' 総合計：台数 2、資産数 2、棚卸数 1
            Dim row As DataGridViewRow = total.DepGridView.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(1).Value).Contains("総合計"))
            Assert.Equal({"2", "2", "1"}, Enumerable.Range(2, 3).Select(Function(i) CStr(row.Cells(i).Value)).ToArray)
            ' The rows come in a fixed order: the department short name, the department subtotal,
            ' then the grand total.
            Assert.Equal({"医事", "＜　部署計　＞", "＜＜　総合計　＞＞"}, total.DepGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value).Trim).ToArray)
            ' The trial message shows exactly once, and the export button is left disabled.
            Assert.Equal({"試用版は【集計出力】ボタンは使用できません。"}, c.Texts)
            Assert.False(total.Pf_Cnt.Enabled)
            total.Pf_Close.PerformClick()
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub FloorList_TickAFloor_OpensItsListsAndTotals()
        ' None is passed as the default answer, so the Before hook decides how each dialog is
        ' closed.
        Using c As New DialogCloser(DialogResult.None)
            ' 保存のダイアログは「保存」を押し、ほかは OK で閉じる
            c.Before = Sub(f)
                           ' Searches the top-level controls and their direct children only. A
                           ' Save button nested deeper is not found, and the dialog is then closed
                           ' with OK.
                           Dim save As Button = f.Controls.Cast(Of Control).SelectMany(Function(x) x.Controls.Cast(Of Control).Concat({x})).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Contains("Save") OrElse b.Text.Contains("保存"))
                           If save IsNot Nothing Then save.PerformClick() Else f.DialogResult = DialogResult.OK
                       End Sub
            ' Opening the floor and closing it again leaves the floor list dialog open, with a
            ' checkbox for each drawing.
            OpenFloor().Close()
            Dim dlg As DevStokDialogPreview = MainProc.cDevStokDialogPreview
            ' Ticking the floor.jpg checkbox chooses the floor that the list, total and image
            ' buttons work on.
            dlg.flpDialogList.Controls.Cast(Of Control).Single(Function(p) p.Controls.OfType(Of Label).Single.Text = "floor.jpg").Controls.OfType(Of CheckBox).Single.Checked = True
            dlg.Pf_StokList.PerformClick()
            ' Two rows appear, one for each fixture device.
            Assert.Equal(2, MainProc.cDevStokList.MeisaiGridView.Rows.Count)
            dlg.Pf_StokAllList.PerformClick()
            Assert.Equal(2, MainProc.cDevArrangeAllList2.MeisaiGridView.Rows.Count)
            dlg.Pf_StokTotalList.PerformClick()
            Assert.True(MainProc.cDevStokTotal.Visible)
            ' 画像出力：Mono の保存ダイアログは画像のあるフォルダで縮小画像を作る間に「保存」を押すと止まるので、出力先を空にしておく
            Dim dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "JpegOut")
            For Each w In Directory.GetFiles(dir)
                File.Delete(w)
            Next
            dlg.Pf_JpegOutput.PerformClick()
            ' Exactly one file is written, and its name starts with the drawing name followed by
            ' フロア図面.
            Assert.Single(Directory.GetFiles(dir, "floor-フロア図面*"))
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub NewDevice_PickATypeInIconSettings_DropItInTheDepartment_AndRegisterItsAssetNo()
        Using New DialogCloser(DialogResult.OK)
            ' 端末種別のアイコンの色と大きさ（新しい端末のアイコン情報になる）
            Dim stok As DevStokFloorPreview = OpenFloor("UPDATE M90_Config SET yobi12 = 'White', yobi13 = 'Black', yobi17 = '24', yobi18 = '32' WHERE configname = 'DevIcon'")
            stok.Pf_IconPlot.PerformClick()
            Dim plot As DevStokIconPlot = MainProc.cDevStokIconPlot
            ' Clicking the first device-type node starts a placement and shows the floating
            ' Label_GenData on the floor.
            Raise(plot.DevTreeView, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(plot.DevTreeView.Nodes(0), MouseButtons.Left, 1, 0, 0))
            Assert.True(stok.Label_GenData.Visible)
            ' 部署 D001（図面の 20,30 から 400x300）の空いた所へ持って行って離す
            stok.Label_GenData.Location = New Point(stok.Panel_Base2.Left + stok.PictureBox_Split.Left + 350, stok.Panel_Base2.Top + stok.PictureBox_Split.Top + 80)
            ' Releasing the mouse drops the device into the department and opens the asset-number
            ' input.
            Raise(stok.Label_GenData, "OnMouseUp", Mouse())
            Assert.True(stok.PnlScanInput.Visible)
            stok.TxtScanInput.Text = "NEW5"
            stok.BtnScanOK.PerformClick()
            ' NOT LIKE 'A%' leaves out the fixture rows. The new row gets code 00000001,
            ' department D001, type PC and asset NEW5, and its yobi5 is '*', the same value the
            ' checked device carries.
            Assert.Equal("00000001|D001|PC|NEW5|*", Query("SELECT arrangecode || '|' || departcode || '|' || devicetype || '|' || assetno || '|' || yobi5 FROM M01_DevArrange WHERE arrangecode NOT LIKE 'A%'"))
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub Shapes_ClickAShape_DragItsLowerAndRightHandles_SavesTheNewSize()
        Using New DialogCloser(DialogResult.OK)
            Dim stok As DevStokFloorPreview = OpenFloor()
            ' フロアの一覧を閉じても、開いたフロアは開いたままで使える
            MainProc.cDevStokDialogPreview.Pf_Close.PerformClick()
            Assert.False(stok.IsDisposed)
            stok.Pf_Shape.PerformClick()
            ' Closing the selector with Star chosen adds one shape, named PicShape…, to the
            ' drawing.
            MainProc.cShapeSelector.LstShape.SelectedItem = "Star"
            MainProc.cShapeSelector.Close()
            Dim shape As PictureBox = stok.PictureBox_Split.Controls.OfType(Of PictureBox).Single(Function(p) p.Name.StartsWith("PicShape"))
            ' The shape's position and size are kept in M02_Room, keyed by the drawing's file name
            ' in departcode; the column name roomheigth is used as it stands.
            Dim size As Func(Of String) = Function() Query("SELECT roomleft || '|' || roomtop || '|' || roomwidth || '|' || roomheigth FROM M02_Room WHERE departcode = 'floor.jpg'")
            ' 新しい図形は画面に見えている図面の中ほどに置かれる（メニューの下に開いた画面の位置による）
            Assert.Equal("576|386|100|100", size())
            ' A click, down then up, selects the shape and shows its resize handles.
            Raise(shape, "OnMouseDown", Mouse())
            Raise(shape, "OnMouseUp", Mouse())
            Assert.True(stok.ShapeHandleD.Visible)
            ' Dragging the lower handle from y 2 to y 42 adds 40 to the height.
            Raise(stok.ShapeHandleD, "OnMouseDown", Mouse(y:=2))
            Raise(stok.ShapeHandleD, "OnMouseMove", Mouse(y:=42))
            Raise(stok.ShapeHandleD, "OnMouseUp", Mouse(y:=42))
            ' 縦横比は固定：幅も同じだけ伸び、左右の中心（626）は動かない
            Assert.Equal("556|386|140|140", size())
            Raise(shape, "OnMouseDown", Mouse())
            Raise(shape, "OnMouseUp", Mouse())
            ' Dragging the right handle 20 to the left takes the width from 140 to 120. The height
            ' follows, and top moves from 386 to 396, which keeps the vertical centre at 456
            ' (386+70 = 396+60).
            Raise(stok.ShapeHandleR, "OnMouseDown", Mouse(x:=2))
            Raise(stok.ShapeHandleR, "OnMouseMove", Mouse(x:=-18))
            Raise(stok.ShapeHandleR, "OnMouseUp", Mouse(x:=-18))
            Assert.Equal("556|396|120|120", size())
            ' The control on screen matches the saved row.
            Assert.Equal(New Rectangle(556, 396, 120, 120), shape.Bounds)
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub Display_HalfScaleRedrawsTheDrawingAndIcons_AndLayout2ShowsItsOwnIcons()
        Using New DialogCloser(DialogResult.OK)
            Dim stok As DevStokFloorPreview = OpenFloor()
            ' At 100% the icon's left edge is 214. At 50% the drawing becomes 400x300 and the
            ' icon's left halves to 107.
            Assert.Equal(214, Icon(stok, "A0000002").Left)
            stok.Cmb_DispScaling.SelectedItem = "50%"
            Assert.Equal(New Size(400, 300), stok.PictureBox_Split.Size)
            Assert.Equal(107, Icon(stok, "A0000002").Left)
            stok.Cmb_DeviceChange.SelectedItem = "アイコン切替2"
            ' After switching to layout 2, none of the fixture A000 icons stays visible.
            Assert.Empty(stok.PictureBox_Split.Controls.OfType(Of PictureBox).Where(Function(p) p.Visible AndAlso p.Tag IsNot Nothing AndAlso p.Tag.ToString.StartsWith("A000")))
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub Buttons_ListAndFloor_OpenTheRidgeListAndTheFloorChooser_AndCloseKeepsTheScroll()
        Using New DialogCloser(DialogResult.OK)
            Dim stok As DevStokFloorPreview = OpenFloor()
            ' The search button opens the all-devices list with the two fixture rows.
            stok.pf_search.PerformClick()
            Assert.Equal(2, MainProc.cDevArrangeAllList2.MeisaiGridView.Rows.Count)
            stok.Pf_Floor.PerformClick()
            Assert.True(MainProc.cDiagramDialogPreview.Visible)
            ' The scroll file is named after the host. It is deleted first, so the Contains check
            ' proves that Close wrote it again with a floor.jpg entry.
            Dim ini As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Config", Net.Dns.GetHostName & "-DevStokFloorPreview~Scroll.INI")
            File.Delete(ini)
            stok.Pf_Close.PerformClick()
            Assert.True(stok.IsDisposed)
            Assert.Contains("floor.jpg|", File.ReadAllText(ini))
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub ImageOutput_TheRightClickMenuSavesTheVisiblePartAndTheWholeFloor()
        Using New DialogCloser(DialogResult.OK)
            Dim stok As DevStokFloorPreview = OpenFloor()
            Dim dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "JpegOut")
            ' The output folder is emptied first, so the count below covers only the files from
            ' this click.
            For Each w In Directory.GetFiles(dir)
                File.Delete(w)
            Next
            Raise(stok.PictureBox_Split, "OnMouseClick", Mouse(MouseButtons.Right))
            Assert.True(stok.ContextMenuStrip4.Visible)
            ' The first item of the drawing's right-click menu writes two images, one of the
            ' visible part and one of the whole floor.
            Raise(stok.ContextMenuStrip4, "OnItemClicked", New ToolStripItemClickedEventArgs(stok.ContextMenuStrip4.Items(0)))
            Assert.Equal(2, Directory.GetFiles(dir).Length)
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub Comments_TheCategoryButtonsPickTheComment_AndMinusClosesThePanel()
        Using New DialogCloser(DialogResult.OK)
            Dim stok As DevStokFloorPreview = OpenFloor()
            stok.Pf_RemarksSearch.PerformClick()
            ' Each category button selects the matching index, Remarks3 to 3 and Remarks2 to 2.
            stok.Pf_Remarks3.PerformClick()
            Assert.Equal(3, stok.Cmb_RemarksDisp.SelectedIndex)
            stok.Pf_Remarks2.PerformClick()
            Assert.Equal(2, stok.Cmb_RemarksDisp.SelectedIndex)
            ' Closing hides the category buttons but keeps the comment combo box shown.
            stok.Pf_RemarksClose.PerformClick()
            Assert.False(stok.Pf_Remarks1.Visible)
            Assert.True(stok.Cmb_RemarksDisp.Visible)
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub MoveAdjustAndPurge_DragAnIconInItsDepartment_NudgeItWithTheArrowKeys_ThenPurgeIt()
        Using New DialogCloser(DialogResult.OK)
            ' 絵のアイコン（アイコン情報の18番目が絵のファイル）
            Dim png As String = Path.Combine(Path.GetTempPath(), "stok_icon.png")
            ' The image is rewritten on every run, and the other column below points at its path.
            Using b As New Bitmap(24, 32)
                b.Save(png, Imaging.ImageFormat.Png)
            End Using
            Dim stok As DevStokFloorPreview = OpenFloor("UPDATE M01_DevArrange SET other = 'A0000002|White|Black| |||PC||9|24|32|PC|パソコン||||||" & png & "' WHERE arrangecode = 'A0000002'")
            Dim pic As PictureBox = Icon(stok, "A0000002")
            ' The event arguments stay at 5,5, so the drag distance comes from the cursor's screen
            ' position. A move of 30,20 between the down and move events ends at a saved 250,290.
            Cursor.Position = New Point(500, 400)
            Raise(pic, "OnMouseDown", Mouse())
            Cursor.Position = New Point(530, 420)
            Raise(pic, "OnMouseMove", Mouse())
            Raise(pic, "OnMouseUp", Mouse())
            Assert.Equal("250|290", Query("SELECT SplitIconLeft || '|' || SplitIconTop FROM M01_DevArrange WHERE arrangecode = 'A0000002'"))
            ' 微調整：矢印キーで1ドットずつ、Enter で保存
            Raise(pic, "OnMouseDown", Mouse(MouseButtons.Right))
            FloorScreensTests.ItemClick(stok.ContextMenuStrip3, stok.ContextMenuStrip3.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "微調整"))
            ' The keys go to the form, not the icon. Two Rights and one Down turn 250,290 into
            ' 252,291, and Enter saves it.
            For Each k In {Keys.Right, Keys.Right, Keys.Down, Keys.Enter}
                Key(stok, k)
            Next
            Assert.Equal("252|291", Query("SELECT SplitIconLeft || '|' || SplitIconTop FROM M01_DevArrange WHERE arrangecode = 'A0000002'"))
            Raise(pic, "OnMouseDown", Mouse(MouseButtons.Right))
            ' 完全削除 hides the icon and removes its row from the table, leaving only A0000001.
            FloorScreensTests.ItemClick(stok.ContextMenuStrip3, stok.ContextMenuStrip3.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "完全削除"))
            Assert.False(pic.Visible)
            Assert.Equal("A0000001", Query("SELECT arrangecode FROM M01_DevArrange"))
            CloseAll()
        End Using
    End Sub

End Class
