Imports System.Drawing
Imports System.Reflection
Imports DevArrangeExec
Imports DevClassLib
Imports S = DevArrange.Tests.StartTests

''' <summary>
''' 端末配置（DevArrange）の直した不具合。DevArrangeTests の RunScreen で開いた画面（部署 0101 総務課、緑の図面・
''' ルーム R01・端末 0003 と 0004、0102 経理課）をコントロールから操作する。
''' </summary>
Partial Public Class DevArrangeTests

    ' アイコンを左クリックする（押して、動かさずに離す）
    Private Shared Sub LeftClick(wIcon As Control)
        ' The cursor is put at the same point as the events' (5, 5), so the press and the release
        ' happen where the cursor is, with no movement between them.
        Cursor.Position = wIcon.PointToScreen(New Point(5, 5))
        S.Raise(wIcon, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        S.Raise(wIcon, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
    End Sub

    ' 部署一覧で 0102 の行を右クリック → 部署変更：0102 の名前が変わり、画面は実在の部署のまま
    <Fact>
    Public Sub DepartmentMenu_ActsOnTheRightClickedRow_AndLeavesAReadDepartment()
        ' RunScreen has already opened the screen on 0101, so the check below sees whether the
        ' menu acts on the clicked row instead.
        RunScreen(Sub(d)
                      d.Pf_DepSearch.PerformClick()
                      ' Right-clicks column 1 of grid row 1, the 0102 row of the department list.
                      S.Raise(d.Dep_GridView, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(1, 1, 1, 1, New MouseEventArgs(MouseButtons.Right, 1, 1, 1, 0)))
                      ' The closer does not set a result itself; its Before hook decides what each
                      ' dialog does.
                      Using closer As New DialogCloser(DialogResult.None)
                          closer.Before = Sub(f)
                                              If TypeOf f Is RoomDialog Then
                                                  ' BeginInvoke queues the edit and the OK click on
                                                  ' the dialog's thread, so they run after Before
                                                  ' returns and the dialog is up.
                                                  f.BeginInvoke(Sub()
                                                                    ' Renames the department in cell (1, 1) of the
                                                                    ' dialog's grid.
                                                                    CType(f, RoomDialog).DataGridView1(1, 1).Value = "経理部"
                                                                    CType(f, RoomDialog).BtnOK.PerformClick()
                                                                End Sub)
                                              Else
                                                  ' Any other dialog on this path, such as a
                                                  ' confirmation, is answered with OK.
                                                  f.DialogResult = DialogResult.OK
                                              End If
                                          End Sub
                          S.Raise(d.ContextMenuStrip3, "OnItemClicked", New ToolStripItemClickedEventArgs(d.部署保守))
                      End Using
                      ' The right-clicked 0102 gets the new name, while 0101, the department shown
                      ' on screen, keeps its name.
                      Assert.Equal("経理部", Scalar("SELECT DepartName FROM M10_Depart WHERE DepartCode = '0102'"))
                      Assert.Equal("総務課", Scalar("SELECT DepartName FROM M10_Depart WHERE DepartCode = '0101'"))
                      ' The combo shows the renamed department, so the screen stays on a
                      ' department that was read back from the database.
                      Assert.Equal("経理部", d.Cmb_Dep.Text)
                  End Sub)
    End Sub

    ' 画像出力：保存した画像に図面（緑）とアイコン（LightBlue）が写っている
    <Fact>
    Public Sub ImageOutput_HoldsThePlanAndTheIcons()
        ' The output name is code-name(配置図)-1.png. It is deleted first, so its existence
        ' afterwards proves this run wrote it.
        Dim wFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "JpegOut", "0101-総務課(配置図)-1.png")
        File.Delete(wFile)
        RunScreen(Sub(d)
                      Using closer As New DialogCloser(DialogResult.OK)
                          ' Any dialog that has a button labelled "Save" gets that button clicked.
                          closer.Before = Sub(f) f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Save")?.PerformClick()
                          d.Pf_JpegOutput.PerformClick()
                      End Using
                  End Sub)
        ' Each channel may differ by less than 20, so slightly shifted shades still count as the
        ' colour.
        Dim wNear = Function(c As Color, t As Color) Math.Abs(CInt(c.R) - t.R) < 20 AndAlso Math.Abs(CInt(c.G) - t.G) < 20 AndAlso Math.Abs(CInt(c.B) - t.B) < 20
        Dim wGreen, wBlue As Integer
        ' The file's first four bytes must equal these fixed values.
        Assert.Equal({&H89, &H50, &H4E, &H47}, File.ReadAllBytes(wFile).Take(4).Select(Function(b) CInt(b)))
        Using wBmp As New Bitmap(wFile)
            ' Sampling every second pixel in both directions reads a quarter of the image.
            For y As Integer = 0 To wBmp.Height - 1 Step 2
                For x As Integer = 0 To wBmp.Width - 1 Step 2
                    Dim c As Color = wBmp.GetPixel(x, y)
                    If wNear(c, Color.Green) Then wGreen += 1
                    If wNear(c, Color.LightBlue) Then wBlue += 1
                Next
            Next
        End Using
        ' Setup's plan is an 800x600 bitmap filled with Green, and the icons are LightBlue from
        ' the DevIcon config row. Both must show up in the saved image.
        Assert.True(wGreen > 10000, "plan pixels: " & wGreen)
        Assert.True(wBlue > 200, "icon pixels: " & wBlue)
    End Sub

    ' 部署を開いた直後は、どのアイコンも選ばれていない：マウスを動かして離しても、どの端末も動かない
    <Fact>
    Public Sub AfterLoading_NoIconIsPicked_SoAStrayMoveAndReleaseMovesNothing()
        RunScreen(Sub(d)
                      ' The cursor is moved far from icon 3, to (600, 500) on the form.
                      Cursor.Position = d.PointToScreen(New Point(600, 500))
                      ' A move and a release with no press before them.
                      S.Raise(Icon(d, 3), "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 5, 5, 0))
                      S.Raise(Icon(d, 3), "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                      ' Setup places each icon at left i*100 and top 200, so icon 3 sits at (300,
                      ' 200) and icon 4 at (400, 200).
                      Assert.Equal(New Point(300, 200), Icon(d, 3).Location)
                      Assert.Equal(New Point(400, 200), Icon(d, 4).Location)
                      ' The saved iconleft values are unchanged as well.
                      Assert.Equal({"300", "400"}, {"3", "4"}.Select(Function(i) Scalar("SELECT iconleft FROM M01_DevArrange WHERE arrangecode = '0000000" & i & "'")))
                  End Sub)
    End Sub

    ' 左クリックしたアイコンの端末を[貸出]が開く
    <Fact>
    Public Sub Lending_OpensTheLeftClickedIcon()
        RunScreen(Sub(d)
                      ' The icon picked by the left click, not the department, decides which
                      ' device the lending screen opens.
                      LeftClick(Icon(d, 4))
                      d.Pf_Lending.PerformClick()
                      Assert.Equal("00000004", Application.OpenForms.OfType(Of MeRentReturn).Single().TxtDevice.Text)
                  End Sub)
    End Sub

    ' 0003 の詳細入力を開いたまま 0004 を左クリックし、名前を直して保存すると、0003 のツールチップが変わり 0004 のは変わらない
    <Fact>
    Public Sub DetailInput_SavedAfterAnotherIconIsClicked_UpdatesItsOwnIconsTooltip()
        RunScreen(Sub(d)
                      ' Opens the detail input for icon 3 through its right-click menu. The left
                      ' click on 4 then changes the current icon while that input is still open.
                      IconMenu(d, 3, "詳細入力")
                      LeftClick(Icon(d, 4))
                      ' The name edited here is the text of the second control inside the detail
                      ' input's first child.
                      cDetailInput.Controls(0).Controls(1).Text = "受付のパソコン"
                      cDetailInput.Pf_Save.PerformClick()
                      ' The saved name goes onto icon 3, whose detail input was opened, and not
                      ' onto the icon clicked last.
                      Assert.Contains("端末名称：受付のパソコン", d.ToolTip1.GetToolTip(Icon(d, 3)))
                      Assert.DoesNotContain("受付のパソコン", d.ToolTip1.GetToolTip(Icon(d, 4)))
                  End Sub)
    End Sub

    ' [返却]：貸出中の端末のアイコンをクリックして押すと返却になり、保存で貸出（yobi51）が消える
    <Fact>
    Public Sub Repayment_ReturnsTheClickedLentDevice()
        RunScreen(Sub(d)
                      ' A non-empty yobi51 marks device 0003 as lent. The pipe-separated fields
                      ' hold department, room, user, date and a return note.
                      S.Exec("UPDATE M01_DevArrange SET yobi51 = '0101|R01|user|26/12/01 (火)|未定' WHERE arrangecode = '00000003'")
                      LeftClick(Icon(d, 3))
                      d.Pf_Repayment.PerformClick()
                      Dim f As MeRentReturn = Application.OpenForms.OfType(Of MeRentReturn).Single()
                      Assert.Equal("返却", f.LblProcMode.Text)
                      f.Pf_OK.PerformClick()
                      ' After OK, the lending field is empty.
                      Assert.Equal("", Scalar("SELECT yobi51 FROM M01_DevArrange WHERE arrangecode = '00000003'"))
                  End Sub)
    End Sub

    ' 印刷のあと、部署の枠が戻る
    <Fact>
    Public Sub Print_RestoresTheDepartmentFrame()
        RunScreen(Sub(d)
                      ' The search is recursive, because the department frame is not a direct
                      ' child of the form.
                      Assert.True(d.Controls.Find("PicBox_BaseSquare0", True)(0).Visible)
                      Using closer As New DialogCloser(DialogResult.OK)
                          ' The closer answers the print dialogs with OK.
                          d.Pf_Print.PerformClick()
                      End Using
                      Assert.True(d.Controls.Find("PicBox_BaseSquare0", True)(0).Visible)
                  End Sub)
    End Sub

    ' タスクトレイのアイコンは、アイコンとメニューを持って出ている
    <Fact>
    Public Sub TrayIcon_IsShownWithItsIconAndMenu()
        RunScreen(Sub(d)
                      Assert.NotNull(d.NotifyIcon1.Icon)
                      ' The tray icon's menu is the form's ContextMenuStrip7.
                      Assert.Same(d.ContextMenuStrip7, d.NotifyIcon1.ContextMenuStrip)
                      Assert.True(d.NotifyIcon1.Visible)
                  End Sub)
    End Sub
End Class
