Imports System.Drawing
Imports System.Reflection
Imports DevArrangeExec
Imports DevClassLib

''' <summary>
''' フロア図面の画面（DiagramDialogPreview・FloorPreview・FloorPlot・FloorCircle・棚卸）の直した不具合：
''' フィルター、上書きの確認、プリンタの無い印刷、部署図面、図面の無い部署、つないだボタン、アイコンのメニュー、
''' コメントの文字数、小窓の位置、図形の形、図形選択を閉じる。FloorJobsTests の手順を使い、データは FloorScreensTests.Setup のもの。
''' </summary>
Partial Public Class FloorJobsTests

    ''' <summary>
    ''' Walks the control tree depth-first and yields each child followed by all of its own
    ''' descendants, excluding the starting control. Tests use it for controls nested in panels
    ''' whose exact parent does not matter, such as the TreeView inside the filter form or a button
    ''' found by name.
    ''' </summary>
    Private Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ' フロア図面の選択（メニューから）で、フロアの札を右クリックしてメニューの項目を選ぶ
    Private Shared Sub FloorMenu(text As String)
        ' Single fails the test at once if the floor list holds no label containing "floor", or
        ' more than one. This keeps a later menu pick from acting on an unintended floor.
        Dim floor As Label = cDiagramDialogPreview.flpDialogList.Controls.Cast(Of Control).SelectMany(Function(p) p.Controls.OfType(Of Label)).Single(Function(l) l.Text.Contains("floor"))
        ' The right click is raised directly on the label rather than sent as real input. The menu
        ' item is then chosen through ItemClick, which fires ItemClicked without the menu being
        ' shown.
        Raise(floor, "OnClick", New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
        FloorScreensTests.ItemClick(cDiagramDialogPreview.ContextMenuStrip1, cDiagramDialogPreview.ContextMenuStrip1.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = text))
    End Sub

    ''' <summary>
    ''' The filter opens from the plot list, which itself opens from the plot screen's search
    ''' button, so the filter is checked through that whole chain.
    ''' </summary>
    <Fact>
    Public Sub PlotList_Filter_ShowsOnlyTheRowsWithTheCheckedValues()
        Dim jpg As String = FloorScreensTests.Setup()
        Using New DialogCloser(DialogResult.OK)
            cDevArrangeFloorPlot = New DevArrangeFloorPlot("", "", jpg, "")
            cDevArrangeFloorPlot.Show()
            cDevArrangeFloorPlot.pf_search.PerformClick()
            cDevArrangeAllListPlot.Pf_Filter.PerformClick()
            Assert.True(cDevArrangeFilter.Visible)
            ' 資産番号 AS1 を外して表示実行
            AllControls(cDevArrangeFilter).OfType(Of TreeView).SelectMany(Function(t) t.Nodes.Cast(Of TreeNode)).Single(Function(n) n.Text = "AS1").Checked = False
            ' Pf_ProcStart applies the unchecked values to the list behind the filter.
            cDevArrangeFilter.Pf_ProcStart.PerformClick()
            ' Setup seeds exactly AS1 and AS2. The one-element array therefore proves that AS1 was
            ' removed and that no other row was added or lost.
            Assert.Equal({"AS2"}, cDevArrangeAllListPlot.MeisaiGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Assetno").Value.ToString).ToArray)
            cDevArrangeAllListPlot.Close()
            ' The filter form is disposed as soon as its list closes, without being closed on its
            ' own.
            Assert.True(cDevArrangeFilter.IsDisposed)
            cDevArrangeFloorPlot.Pf_Close.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub RidgeList_RelocationDrawings_WriteTheTargetList_AndTheFloorsOutputButtonAsksWhereToSave()
        FloorScreensTests.Setup()
        Using closer As New DialogCloser(DialogResult.Cancel)
            ' The arguments 0, "Ridge" and "01" open the list for ridge 01. That is the ridge of
            ' department D001 in Setup, so both seeded devices are listed.
            Dim list As New DevArrangeAllList2(0, "Ridge", "01")
            list.Show()
            list.MeisaiGridView.Rows(0).Selected = True
            list.MeisaiGridView.Rows(1).Selected = True
            list.Pf_Relocation.PerformClick()
            ' The target list holds a header line naming the floor image, then one arrange code
            ' per selected row. With rows 0 and 1 selected, that gives A0000001 and A0000002.
            Dim target As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "XslOut", "移設", "Relocation_Tmp", "TargetD001.Txt")
            Assert.Equal({"#|FileHeader|FloorImage|floor.jpg", "A0000001", "A0000002"}, File.ReadAllLines(target))
            ' Pf_Relocation opens the circle screen in its sub mode. The screen is reached through
            ' the shared field, not through a return value.
            Dim c As DevArrangeFloorCircle = cDevArrangeFloorCircle
            Assert.True(c.PnlSubModeMenu.Visible)
            ' 出力：対象一覧を読んで保存先を聞く（やめれば何も作らない）
            c.BtnSubModeOk.PerformClick()
            ' With Cancel the save-file dialog is dismissed. Its title is then the only dialog
            ' text recorded, which shows that nothing else was asked.
            Assert.Equal({"移設図面の保存ファイル名を指定"}, closer.Texts)
            ' 保存して出力を始め、1台目で中断（BtnSubModeCancel）に「はい」：2台目の画像は作らずに画面を閉じる
            ' 前に作った移設図面の上書きは聞かれないよう、消しておく
            For Each wFile In Directory.GetFiles(Path.GetDirectoryName(Path.GetDirectoryName(target)), "*.xlsx") : File.Delete(wFile) : Next
            ' Result None stops the closer from answering on its own, so Before decides per
            ' dialog. The save dialog has a "Save" button, which is pressed. Any other dialog,
            ' here the abort question, gets Yes.
            closer.Result = DialogResult.None
            closer.Before = Sub(f)
                                Dim save As Button = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Save")
                                If save IsNot Nothing Then save.PerformClick() Else f.DialogResult = DialogResult.Yes
                            End Sub
            ' The progress label reads "1 / 2" once the first of the two images is done.
            ' Cancelling at that moment raises the abort question, which Before answers with Yes.
            AddHandler c.LblSubModeMsg2.TextChanged, Sub() If c.LblSubModeMsg2.Text = "1 / 2" Then c.BtnSubModeCancel.PerformClick()
            c.BtnSubModeOk.PerformClick()
            ' The images are written to a folder named after the department code, beside
            ' TargetD001.Txt.
            Dim images As String = Path.Combine(Path.GetDirectoryName(target), "D001")
            Assert.Contains("ただいま処理中です。中断して終了しますか？", closer.Texts)
            ' Only the first device's image exists, because the abort came between the first and
            ' the second.
            Assert.True(File.Exists(Path.Combine(images, "Client_1_A0000001.jpg")))
            Assert.False(File.Exists(Path.Combine(images, "Client_2_A0000002.jpg")))
            Assert.True(c.IsDisposed)
            list.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Plot_DroppingARowOnAnIconWithAnAssetNumber_AsksBeforeOverwriting()
        Dim jpg As String = FloorScreensTests.Setup()
        ' A0000002 is given a yobi9 value so that, after Yes, the value taken into CmbLocation can
        ' be checked.
        Sql("UPDATE M01_DevArrange SET yobi9 = '2F西' WHERE ArrangeCode = 'A0000002'")
        Using closer As New DialogCloser(DialogResult.No)
            cDevArrangeFloorPlot = New DevArrangeFloorPlot("", "", jpg, "")
            Dim p As DevArrangeFloorPlot = cDevArrangeFloorPlot
            p.Show()
            p.pf_search.PerformClick()
            ' A left mouse-down on cell (0,0) takes the first list row, AS1, as the row to be
            ' dropped.
            Raise(cDevArrangeAllListPlot.MeisaiGridView, "OnCellMouseDown", New DataGridViewCellMouseEventArgs(0, 0, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)))
            Dim icon As PictureBox = FloorScreensTests.Icons(p.PictureBox_Split).Single(Function(i) i.Tag.ToString.StartsWith("A0000002"))
            ' The drop moves Label_GenData to the icon's position, summing the offsets of
            ' Panel_Base2, PictureBox_Split and the icon, plus 2 pixels to land inside it. It then
            ' raises MouseUp, which the screen treats as the end of the drag.
            Dim drop = Sub()
                           p.Label_GenData.Location = p.Panel_Base2.Location + p.PictureBox_Split.Location + icon.Location + New Size(2, 2)
                           Raise(p.Label_GenData, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                       End Sub
            ' AS1 を AS2 の端末に置く：聞かれて「いいえ」なら変わらない
            drop()
            ' The question names the target device, its name and its current asset number before
            ' anything is written.
            Assert.Contains("デバイスA0000002（端末2）は既に資産番号[AS2]が登録済みです。上書き更新しますか？", closer.Texts)
            ' The answer No leaves the stored asset number at AS2.
            Assert.Equal("AS2", Sql("SELECT assetno FROM M01_DevArrange WHERE ArrangeCode = 'A0000002'"))
            ' 「はい」なら設置場所の欄は今の場所で始まる
            closer.Result = DialogResult.Yes
            ' The earlier drop ended the drag, so the row is picked again before the second drop.
            Raise(cDevArrangeAllListPlot.MeisaiGridView, "OnCellMouseDown", New DataGridViewCellMouseEventArgs(0, 0, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)))
            drop()
            ' After Yes, CmbLocation starts with the yobi9 value set above.
            Assert.Equal("2F西", p.CmbLocation.Text)
            cDevArrangeAllListPlot.Close()
            p.Pf_Close.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub Print_WithoutAPrinter_ShowsTheMessage_AndTheChoosersGoOn()
        FloorScreensTests.Setup()
        Using closer As New DialogCloser(DialogResult.OK)
            cMenu.Show()
            cMenu.Pf_DiagramDialogPreview.PerformClick()
            ' Printing acts only on checked floors, so the first entry is checked first.
            cDiagramDialogPreview.flpDialogList.Controls(0).Controls.OfType(Of CheckBox).Single.Checked = True
            cDiagramDialogPreview.Pf_Print.PerformClick()
            ' On a machine without printers, the printer error is shown as a message and does not
            ' stop the screen. The chooser can then be closed and the next one opened.
            Assert.Contains("No printers are installed.", closer.Texts)
            cDiagramDialogPreview.Pf_Close.PerformClick()
            ' Clearing the texts means the next assertion sees only the message from the inventory
            ' chooser.
            closer.Texts.Clear()
            cMenu.Pf_DevStokDialogPreview.PerformClick()
            ' The checkboxes of this chooser sit deeper than direct children of flpDialogList, so
            ' all descendants are searched.
            AllControls(cDevStokDialogPreview.flpDialogList).OfType(Of CheckBox).First.Checked = True
            cDevStokDialogPreview.Pf_Print.PerformClick()
            Assert.Contains("No printers are installed.", closer.Texts)
            cDevStokDialogPreview.Pf_Close.PerformClick()
            cMenu.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub DepartDrawings_FindTheDrawingStoredWithABackslash()
        Dim jpg As String = FloorScreensTests.Setup()
        Dim dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Diagram")
        ' A 40x30 bitmap is saved as D001.jpg in Data\Diagram to serve as the department drawing.
        Using b As New Bitmap(40, 30)
            b.Save(Path.Combine(dir, "D001.jpg"), Imaging.ImageFormat.Jpeg)
        End Using
        ' 端末配置の図面登録と同じく「フォルダ\ファイル名」で持つ
        Sql("UPDATE M10_Depart SET DiagramAddress = '" & dir & "\D001.jpg' WHERE DepartCode = 'D001'")
        Using closer As New DialogCloser(DialogResult.OK)
            cMenu.Show()
            cMenu.Pf_DiagramDialogPreview.PerformClick()
            ' 開いたあとでフロアのフォルダに、フロアより前に並ぶ図面が増えても、出力するのはチェックしたフロア
            Dim added As String() = {"0a.jpg", "0b.jpg"}.Select(Function(n) Path.Combine(Path.GetDirectoryName(jpg), n)).ToArray
            For Each f In added : File.Copy(jpg, f, True) : Next
            ' The department drawing is requested from the floor label's menu while the extra
            ' files exist.
            FloorMenu("部署図面")
            ' The copies are removed straight away so later folder listings see only floor.jpg.
            For Each f In added : File.Delete(f) : Next
            ' No message appeared, so the drawing stored with a backslash path was found.
            Assert.Empty(closer.Texts)
            ' The detail list shows the department of the drawing.
            Assert.Contains(AllControls(cDiagramDialogPreview.flpDetailList).OfType(Of Label), Function(l) l.Text = "総務課")
            ' The floor.jpg panel is picked by its only label and its checkbox is checked. The
            ' added files are gone by now, so exactly one panel matches.
            cDiagramDialogPreview.flpDialogList.Controls.Cast(Of Control).Single(Function(p) p.Controls.OfType(Of Label).Single.Text = "floor.jpg").Controls.OfType(Of CheckBox).Single.Checked = True
            ' Cancel declines the output confirmation. The recorded text then shows which file
            ' would have been written.
            closer.Result = DialogResult.Cancel
            cDiagramDialogPreview.Pf_JpegOutput.PerformClick()
            Assert.Equal({"floor.jpgを出力します。"}, closer.Texts)
            cDiagramDialogPreview.Pf_Close.PerformClick()
            cMenu.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub Circle_ForADepartmentWithoutAPlan_ClosesAfterTheMessage()
        FloorScreensTests.Setup()
        ' D002 has no drawing fields set, so the circle screen finds no plan for it.
        Sql("INSERT INTO M10_Depart (delflg, DepartCode, DepartName, yobi1) VALUES ('0', 'D002', '図面なし課', '01')")
        ' A0000003 belongs to D002, so opening the circle for it leads to the department without a
        ' plan.
        Sql("INSERT INTO M01_DevArrange (ArrangeCode, DepartCode, RoomCode, DeviceChange, DeviceCode, DeviceType, DeviceName, other, assetno, delflg) " &
            "VALUES ('A0000003', 'D002', 'R99', '1', '0003', 'PC', '端末3', 'A0000003|White|Black| |||PC||9|24|32|PC|パソコン||||||', 'AS3', '0')")
        Using closer As New DialogCloser(DialogResult.OK)
            ' 資産管理の行のメニュー「フロア図面」と同じく開く
            cDevArrangeFloorCircle = New DevArrangeFloorCircle("A0000003", "1", "", "", "")
            Dim c As DevArrangeFloorCircle = cDevArrangeFloorCircle
            c.Show()
            ' DoEvents runs the work queued by Show, where the message is shown and the form
            ' closes itself.
            Application.DoEvents()
            Assert.Equal({"図面が選択されていません。"}, closer.Texts)
            Assert.True(c.IsDisposed)
            ' On closing, the screen also clears the shared field that refers to it.
            Assert.Null(cDevArrangeFloorCircle)
        End Using
    End Sub

    <Fact>
    Public Sub Preview_OutputPrintScaleAndIconSwitch_DoTheirJobs()
        Dim jpg As String = FloorScreensTests.Setup()
        Dim dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "JpegOut")
        Using closer As New DialogCloser(DialogResult.OK)
            Dim v As New DevArrangeFloorPreview("", "", jpg, "")
            v.Show()
            ' 同じ秒に出した同じ名前の画像と数え違えないよう、出力先を空にしておく
            For Each wFile In Directory.GetFiles(dir) : File.Delete(wFile) : Next
            v.Pf_JpegOutput.PerformClick()
            ' One output click writes two image files.
            Assert.Equal(2, Directory.GetFiles(dir).Length)
            v.Pf_Print.PerformClick()
            Assert.Contains("No printers are installed.", closer.Texts)
            ' The setup image is 800 pixels wide, so 50% gives 400.
            v.Cmb_DispScaling.SelectedItem = "50%"
            Assert.Equal(400, v.PictureBox_Split.Width)
            ' アイコン切替2 には端末が無い
            v.Cmb_DeviceChange.SelectedIndex = 1
            Assert.Empty(FloorScreensTests.Icons(v.PictureBox_Split).Where(Function(p) p.Visible))
            v.Pf_Close.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub Plot_Output_SavesTheViewAndTheWholeFloor()
        Dim jpg As String = FloorScreensTests.Setup()
        Dim dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "JpegOut")
        Using New DialogCloser(DialogResult.OK)
            Dim p As New DevArrangeFloorPlot("", "", jpg, "")
            p.Show()
            ' 同じ秒に出した同じ名前の画像と数え違えないよう、出力先を空にしておく
            For Each wFile In Directory.GetFiles(dir) : File.Delete(wFile) : Next
            p.Pf_JpegOutput.PerformClick()
            ' Two files are written: the current view and the whole floor.
            Assert.Equal(2, Directory.GetFiles(dir).Length)
            p.Pf_Close.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub IconRightClick_ShowsTheIconMenu_InTheThreeFloorScreens()
        Dim jpg As String = FloorScreensTests.Setup()
        Using New DialogCloser(DialogResult.OK)
            Dim v As New DevArrangeFloorPreview("", "", jpg, "")
            Dim p As New DevArrangeFloorPlot("", "", jpg, "")
            Dim c As New DevArrangeFloorCircle("A0000002", "1", "", "", "")
            For Each f As Form In {v, p, c}
                f.Show()
                ' The three forms are of different types, so the drawing box is found by name
                ' instead of through a typed field.
                Dim split As PictureBox = CType(AllControls(f).Single(Function(x) x.Name = "PictureBox_Split"), PictureBox)
                Dim icon As PictureBox = FloorScreensTests.Icons(split).Single(Function(i) i.Tag.ToString.StartsWith("A0000002"))
                Raise(icon, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0))
                ' The form's own ContextMenuStrip3 is chosen by its position in the same {v, p, c}
                ' order as the loop.
                Dim menu As ContextMenuStrip = {v.ContextMenuStrip3, p.ContextMenuStrip3, c.ContextMenuStrip3}(Array.IndexOf({v, p, c}, f))
                Assert.True(menu.Visible, f.Text)
                ' The menu carries the icon's Tag, so its commands act on the device that was
                ' clicked.
                Assert.Equal(icon.Tag, menu.Tag)
                ' The menu is closed before its form so the next form starts with no menu open.
                menu.Close()
                f.Close()
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Comment_TypedOverTheLimit_IsCutWithTheWarning()
        FloorScreensTests.Setup()
        ' yobi0 of A0000002 is seeded so the device has a comment label to right-click.
        Sql("UPDATE M01_DevArrange SET yobi0 = '300|250|古い|||||||||' WHERE ArrangeCode = 'A0000002'")
        Using closer As New DialogCloser(DialogResult.OK)
            Dim c As New DevArrangeFloorCircle("A0000002", "1", "", "", "")
            c.Show()
            ' The comment label is named Label_Remarks followed by the index that GetIconIndex
            ' returns for the device.
            Dim label As Label = c.PictureBox_Split.Controls.OfType(Of Label).Single(Function(l) l.Name = "Label_Remarks" & c.GetIconIndex("A0000002"))
            Raise(label, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
            FloorScreensTests.ItemClick(c.ContextMenuStrip5, c.ContextMenuStrip5.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = "アイコンコメント変更"))
            ' 59 文字を打ち込む（キー入力は MaxLength で止まる）
            c.TextBox1.Text = ""
            ' Each character is sent as WM_CHAR (&H102) through the TextBox's WndProc, the path
            ' taken by typed keys. The screen's own length handling therefore runs, not a direct
            ' assignment to Text.
            For Each ch As Char In New String("長"c, 59)
                c.TextBox1.GetType().GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c.TextBox1, {Message.Create(c.TextBox1.Handle, &H102, New IntPtr(AscW(ch)), IntPtr.Zero)})
            Next
            ' Enter commits the edit, and the warning names the limit of 50.
            Raise(c.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Assert.Contains(closer.Texts, Function(m) m.Contains("'50'を超えました"))
            c.Pf_Close.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub SearchAndIconWindows_OpenOnTheScreen()
        Dim jpg As String = FloorScreensTests.Setup()
        Using New DialogCloser(DialogResult.OK)
            ' Every window opened below must have its right edge inside the working area of the
            ' primary screen.
            Dim screenRight As Integer = Screen.PrimaryScreen.WorkingArea.Right
            ' 資産管理から開く丸の画面は画面の幅いっぱい
            Dim c As New DevArrangeFloorCircle("A0000002", "1", "", "", "")
            c.Show()
            c.PF_Filter.PerformClick()
            Dim tree As DevArrangeTreeView = Application.OpenForms.OfType(Of DevArrangeTreeView).Single
            ' A right edge from 1 to screenRight means the window is not pushed past either side
            ' of the screen.
            Assert.InRange(tree.Right, 1, screenRight)
            tree.Close()
            c.Close()
            ' The shared field is assigned because the filter and icon windows opened next are
            ' reached through shared fields too.
            cDevStokFloorPreview = New DevStokFloorPreview("", "", jpg, "", "U01")
            cDevStokFloorPreview.Show()
            cDevStokFloorPreview.PF_Filter.PerformClick()
            cDevStokFloorPreview.Pf_IconPlot.PerformClick()
            Assert.InRange(cDevStokIconTree.Right, 1, screenRight)
            Assert.InRange(cDevStokIconPlot.Right, 1, screenRight)
            cDevStokIconTree.Close()
            cDevStokIconPlot.Close()
            cDevStokFloorPreview.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Shapes_AStarIsCutToItsShape_InBothFloorScreens()
        Dim jpg As String = FloorScreensTests.Setup()
        Using New DialogCloser(DialogResult.OK)
            cDevStokFloorPreview = New DevStokFloorPreview("", "", jpg, "", "U01")
            cDevArrangeFloorPreview = New DevArrangeFloorPreview("", "", jpg, "")
            For Each f As Form In {cDevStokFloorPreview, cDevArrangeFloorPreview}
                f.Show()
                ' The helper finds a named button anywhere in the form, since the two form types
                ' have no common typed field for it.
                Dim button As Func(Of String, Button) = Function(n) CType(AllControls(f).Single(Function(x) x.Name = n), Button)
                button("Pf_Shape").PerformClick()
                ' Picking Star in the selector adds a star shape to the open floor.
                cShapeSelector.LstShape.SelectedItem = "Star"
                ' 星の形の領域（空なら描かれない）で、箱の角は外
                Dim star As PictureBox = AllControls(f).OfType(Of PictureBox).Last(Function(p) p.Name.StartsWith("PicShape"))
                ' Region.IsEmpty needs a Graphics, taken here from the star box itself.
                Using g As Graphics = star.CreateGraphics()
                    Assert.False(star.Region.IsEmpty(g), f.Text)
                End Using
                ' The point (2,2) lies in the box's corner, outside the star, so the box is cut to
                ' the star outline.
                Assert.False(star.Region.IsVisible(2, 2), f.Text)
                ' 長方形は枠だけの領域：中央は外、縁は内（図面が中に見える）
                cShapeSelector.LstShape.SelectedItem = "Rectangle"
                Dim box As PictureBox = AllControls(f).OfType(Of PictureBox).Last(Function(p) p.Name.StartsWith("PicShape"))
                ' The centre lies outside the rectangle's region and x = 1 lies inside it. Only
                ' the frame is solid, so the drawing shows through the middle.
                Assert.Equal({False, True}, {box.Region.IsVisible(box.Width \ 2, box.Height \ 2), box.Region.IsVisible(1, box.Height \ 2)})
                ' 長方形を押すとハンドルが出て、星を右クリックすると消える（ハンドルは最後に押した図形の大きさを変える）
                Raise(box, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 5, 0))
                Raise(box, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 1, 5, 0))
                Dim handle As Control = AllControls(f).Single(Function(x) x.Name = "ShapeHandleR")
                Assert.True(handle.Visible, f.Text)
                ' A right press on another shape hides the handle, so it never resizes a shape
                ' other than the one last pressed.
                Raise(star, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
                Assert.False(handle.Visible, f.Text)
                ' フロアを閉じると図形選択も閉じる
                Dim chooser As ShapeSelector = cShapeSelector
                button("Pf_Close").PerformClick()
                Assert.True(chooser.IsDisposed, f.Text)
            Next
        End Using
    End Sub

End Class
