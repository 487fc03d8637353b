Imports System.Drawing
Imports System.Reflection
Imports DevArrangeExec
Imports DevClassLib

''' <summary>
''' 棚卸管理・棚卸集計表の直した所：メニューから開き、利用者と同じイベントを上げてデータベースと画面を見る。
''' StokTests の手順（OpenFloor など）を使う。図面・端末は FloorScreensTests.Setup（部署 D001、端末 A0000001 資産 AS1 棚卸済、A0000002 資産 AS2、種別 PC は画像なし）。
''' </summary>
Partial Public Class StokTests

    <Fact>
    Public Sub IconMove_ATypeWithoutAPicture_IsDraggedAndSaved()
        ' The drag is driven by Cursor.Position set before the down and move events, a move of 30
        ' right and 20 down; the test expects the saved split position 250|290 and the icon of a
        ' type without a picture to still hold an image.
        Using New DialogCloser(DialogResult.OK)
            Dim stok As DevStokFloorPreview = OpenFloor()
            Dim pic As PictureBox = Icon(stok, "A0000002")
            Cursor.Position = New Point(500, 400)
            Raise(pic, "OnMouseDown", Mouse())
            Cursor.Position = New Point(530, 420)
            Raise(pic, "OnMouseMove", Mouse())
            Raise(pic, "OnMouseUp", Mouse())
            Assert.Equal("250|290", Query("SELECT SplitIconLeft || '|' || SplitIconTop FROM M01_DevArrange WHERE arrangecode = 'A0000002'"))
            Assert.NotNull(pic.Image)
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub IconComment_DroppedOnAnIcon_IsSavedWithItsText()
        Using c As New DialogCloser(DialogResult.OK)
            ' The K04 entry is inserted before the floor opens; RemarksSearch and Remarks1 then
            ' show it as the label that is dragged.
            Dim stok As DevStokFloorPreview = OpenFloor("INSERT INTO M09_Name (namedivision, namecode, namename, linkdivision1) VALUES ('K04', '01', '修理中', '1')")
            stok.Pf_RemarksSearch.PerformClick()
            stok.Pf_Remarks1.PerformClick()
            Dim lbl As Label = stok.Controls.OfType(Of Label).Single(Function(l) l.Name = "Label_SearchRemarks0")
            Assert.Equal("修理中", lbl.Text)
            ' コメントをアイコンの上へ持って行って離し、出た入力欄で Enter
            Dim pic As PictureBox = Icon(stok, "A0000002")
            Raise(lbl, "OnMouseDown", Mouse())
            ' The label is placed 2 pixels inside the icon's top-left corner in form coordinates,
            ' by adding the offsets of Panel_Base2, PictureBox_Split and the icon.
            lbl.Location = New Point(stok.Panel_Base2.Left + stok.PictureBox_Split.Left + pic.Left + 2, stok.Panel_Base2.Top + stok.PictureBox_Split.Top + pic.Top + 2)
            Raise(lbl, "OnMouseUp", Mouse())
            Assert.True(stok.TextBox1.Visible)
            Raise(stok.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            ' Enter in the box that appeared saves the comment into yobi0 of the icon's row, and
            ' no message is raised.
            Assert.Contains("修理中", Query("SELECT yobi0 FROM M01_DevArrange WHERE arrangecode = 'A0000002'"))
            Assert.Empty(c.Texts)
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub CloseTheFloor_ClosesTheShapeChooser()
        Using New DialogCloser(DialogResult.OK)
            Dim stok As DevStokFloorPreview = OpenFloor()
            stok.Pf_Shape.PerformClick()
            Dim chooser As ShapeSelector = MainProc.cShapeSelector
            Assert.True(chooser.Visible)
            stok.Pf_Close.PerformClick()
            ' IsDisposed shows the chooser was closed together with the floor, not just hidden.
            Assert.True(chooser.IsDisposed)
            CloseAll()
        End Using
    End Sub

    ' 棚卸管理 → 棚卸詳細表（全フロア）、フロアに印を付けて → 棚卸表（開いた一覧を返す）
    Private Shared Function OpenLists() As DevArrangeAllList2()
        ' A floor is opened and closed only to reach the dialog screen read from
        ' MainProc.cDevStokDialogPreview.
        OpenFloor().Close()
        Dim dlg As DevStokDialogPreview = MainProc.cDevStokDialogPreview
        dlg.Pf_StokAllList.PerformClick()
        ' Each panel in flpDialogList holds one label and one checkbox; the panel labelled
        ' floor.jpg is ticked before the list of marked floors is opened.
        dlg.flpDialogList.Controls.Cast(Of Control).Single(Function(p) p.Controls.OfType(Of Label).Single.Text = "floor.jpg").Controls.OfType(Of CheckBox).Single.Checked = True
        dlg.Pf_StokList.PerformClick()
        Return {MainProc.cDevArrangeAllList2, MainProc.cDevStokList}
    End Function

    <Fact>
    Public Sub InventoryLists_ShowTheStockCheckedMark()
        Using New DialogCloser(DialogResult.OK)
            For Each list In OpenLists()
                Dim g As DataGridView = list.MeisaiGridView
                Dim col As Integer = g.Columns.Cast(Of DataGridViewColumn).Single(Function(x) x.HeaderText = "棚卸").Index
                ' Rows follow the devices from Setup: AS1 was stock-checked and shows *, AS2 was
                ' not and shows an empty cell.
                Assert.Equal({"*", ""}, g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(col).Value)).ToArray)
            Next
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub InventoryLists_WriteTheirExcelLists()
        Dim outDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "XslOut")
        ' Old output is deleted so the files read below are the ones this run writes.
        For Each w In Directory.GetFiles(outDir, "棚卸詳細表*")
            File.Delete(w)
        Next
        Using c As New DialogCloser(DialogResult.OK)
            ' 保存のダイアログでは「Save」を押す
            c.Before = Sub(f) f.Controls.Cast(Of Control).SelectMany(Function(x) x.Controls.Cast(Of Control).Concat({x})).OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Save")?.PerformClick()
            For Each list In OpenLists()
                list.Pf_Excel.PerformClick()
            Next
            Dim book As Func(Of String, String()) = Function(n) File.ReadAllLines(Path.Combine(outDir, n))
            ' The output is read as text lines: the first is skipped and each following line
            ' starts with its row number and a tab.
            Assert.Equal({"1" & vbTab & "棚卸詳細表（全フロア）", "2" & vbTab & "№" & vbTab & "端末CD" & vbTab & "端末名称" & vbTab & "資産番号" & vbTab & "棚卸",
                          "3" & vbTab & "1" & vbTab & "0001" & vbTab & "端末1" & vbTab & "AS1" & vbTab & "*"}, book("棚卸詳細表（全フロア）.xlsx").Skip(1).Take(3))
            Assert.Equal({"1" & vbTab & "棚卸詳細表-floor", "2" & vbTab & "№" & vbTab & "端末CD" & vbTab & "端末名称" & vbTab & "資産番号" & vbTab & "棚卸"},
                         book("棚卸詳細表-floor.xlsx").Skip(1).Take(2))
            CloseAll()
        End Using
    End Sub

    <Fact>
    Public Sub Totals_EachTypeBlockFollowsTheTotals()
        Using New DialogCloser(DialogResult.OK)
            FloorScreensTests.Setup()
            ' PC は副アイコンを持つ（副アイコンはアイコン切替2）。種別の絞り込みは PC 自身のアイコン切替1 で行う
            Query("UPDATE M90_Config SET yobi1 = '2' WHERE configname = 'DevIcon' AND yobi3 = 'PC'")
            Query("INSERT INTO M90_Config (configname, number, value, remarks, devicechange, yobi1, yobi3) VALUES ('DevIcon2', 1, 'PC', 'ノート', '2', '3', 'PCN')")
            MainProc.cMenu.Show()
            MainProc.cMenu.Pf_DevStokTotal.PerformClick()
            Dim grid As DataGridView = MainProc.cDevStokTotal.DepGridView
            ' 合計（2-4）と区切り（5）のすぐ後に種別 PC の台数・資産数・棚卸数（6-8）
            Assert.Equal({"台数", "資産数", "棚卸数"}, Enumerable.Range(6, 3).Select(Function(i) grid.Columns(i).HeaderText.Trim).ToArray)
            Dim row As DataGridViewRow = grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(1).Value).Contains("総合計"))
            ' The grand total row counts both devices and both assets, one of them stock-checked.
            Assert.Equal({"2", "2", "1"}, Enumerable.Range(6, 3).Select(Function(i) CStr(row.Cells(i).Value)).ToArray)
            ' 見出しの2行目（台数・資産数・棚卸数）まで入る高さ
            Assert.InRange(grid.ColumnHeadersHeight, TextRenderer.MeasureText(grid.Columns(6).HeaderText, grid.ColumnHeadersDefaultCellStyle.Font).Height, 100)
            MainProc.cDevStokTotal.Pf_Close.PerformClick()
            CloseAll()
        End Using
    End Sub

End Class
