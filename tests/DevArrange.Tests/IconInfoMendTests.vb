Imports System.Drawing
Imports System.Reflection
Imports DevArrangeExec
Imports DevClassLib
Imports S = DevArrange.Tests.StartTests

''' <summary>
''' 端末配置（DevArrange）の直した不具合：アイコン情報（M01 other）の並び、RFID の番号のドロップ（Mono）、部署を替えたときの小ラベル。
''' DevArrangeTests の手順を使い、メニューの[端末配置]で開き、フロア floor.jpg の部署 0101 総務課（端末 00000003、種別 PC は 40x32）と 0102 経理課を置いた画面を操作する。
''' </summary>
Partial Public Class DevArrangeTests

    ''' <summary>
    ''' The database is rebuilt, and one bitmap is saved both as a uniquely named temporary plan and
    ''' as floor.jpg. Departments 0101 and 0102 share that plan and floor, and device 00000003 is
    ''' placed in 0101. The extra SQL then runs, the app starts, DevArrange opens from the menu with
    ''' the first department selected, and the check runs on that screen.
    ''' </summary>
    Private Shared Sub RunScreenOnFloor(wCheck As Action(Of DevArrangeExec.DevArrange), ParamArray wSeed() As String)
        DataAccessTests.FreshDb()
        ' A new GUID in the name keeps plan files from different runs apart.
        Dim wPlan As String = Path.Combine(Path.GetTempPath(), "plan_" & Guid.NewGuid().ToString("N") & ".png")
        Using wBmp As New Bitmap(800, 600)
            wBmp.Save(wPlan)
            wBmp.Save(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Jpeg", "floor.jpg"), Imaging.ImageFormat.Jpeg)
        End Using
        S.Exec("INSERT INTO M10_Depart (delflg, DepartCode, DepartName, yobi1, DiagramAddress, yobi4, yobi5) VALUES ('0', '0101', '総務課', '01', '" & wPlan & "', '10|10|700|500', '0|0|800|600|floor.jpg'), " &
               "('0', '0102', '経理課', '01', '" & wPlan & "', '10|10|700|500', '0|0|800|600|floor.jpg')")
        S.Exec("INSERT INTO M90_Config (configname, number, value, remarks, devicechange, yobi1, yobi2, yobi3, yobi4, yobi6, yobi7, yobi8, yobi12, yobi13) VALUES ('DevIcon', 1, '00', 'パソコン', '1', '1', '20', 'PC', 'PC', '12', '32', '40', 'LightBlue', 'Black')")
        S.Exec("INSERT INTO M01_DevArrange (ArrangeCode, DepartCode, RoomCode, DeviceChange, DeviceCode, DeviceType, DeviceName, IconTop, IconTopHig, IconLeft, IconLeftWid, SplitIconTop, SplitIconLeft, other, delflg, serialno, yobi3) " &
               "VALUES ('00000003', '0101', 'R99', '1', '0003', 'PC', 'パソコン', 200, 232, 300, 340, 190, 290, '00000003|LightBlue|Black||||PC||12|32|40|PC|パソコン|||||||', '0', 0, 'floor.jpg')")
        ' The extra SQL runs after the base rows, so UPDATE statements can change them.
        For Each wSql In wSeed
            S.Exec(wSql)
        Next
        S.RunMain(Sub()
                      Using closer As New DialogCloser(DialogResult.OK)
                          cMenu.Pf_DevArrange.PerformClick()
                          ' Dialogs raised while opening the screen and choosing the department
                          ' are answered OK. The check itself runs outside this closer.
                          cDevArrange.Cmb_Dep.SelectedIndex = 0
                      End Using
                      wCheck(cDevArrange)
                  End Sub)
    End Sub

    ' 一覧の PC（Icon 99）を押して図面の (200, 150) まで動かして離す
    Private Shared Sub DropTheListPC(d As DevArrangeExec.DevArrange)
        Dim wList As Control = Icon(d, 99)
        ' The real cursor is moved as well as the events raised. The drop point is set by the
        ' cursor, while the event coordinates stay at (5,5) within the list icon.
        Cursor.Position = wList.PointToScreen(New Point(5, 5))
        S.Raise(wList, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        ' The drop point (200,150) is given relative to the form and converted to screen
        ' coordinates.
        Cursor.Position = d.PointToScreen(New Point(200, 150))
        S.Raise(wList, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 5, 5, 0))
        S.Raise(wList, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
    End Sub

    ' 端末配置で一覧の PC を図面へ置くと、棚卸管理のフロアにも種別の大きさ（40x32）で出る
    <Fact>
    Public Sub AnIconPlacedInDevArrange_ShowsAtItsTypesSizeOnTheInventoryFloor()
        RunScreenOnFloor(Sub(d)
                      DropTheListPC(d)
                      ' The dropped PC is the only live device other than 00000003, so this query
                      ' finds its new code.
                      Dim wCode As String = Scalar("SELECT arrangecode FROM M01_DevArrange WHERE arrangecode <> '00000003' AND delflg = '0'")
                      Assert.NotEqual("", wCode)
                      Using closer As New DialogCloser(DialogResult.OK)
                          cMenu.Pf_DevStokDialogPreview.PerformClick()
                          ' Double-clicking the floor entry opens the inventory floor preview for
                          ' floor.jpg.
                          Dim wFloor As Label = cDevStokDialogPreview.flpDialogList.Controls.Cast(Of Control).SelectMany(Function(p) p.Controls.OfType(Of Label)).Single(Function(l) l.Text = "floor.jpg")
                          S.Raise(wFloor, "OnDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
                      End Using
                      Dim wIcon As PictureBox = cDevStokFloorPreview.PictureBox_Split.Controls.OfType(Of PictureBox).Single(Function(p) p.Tag IsNot Nothing AndAlso p.Tag.ToString.StartsWith(wCode))
                      Assert.Equal(New Size(40, 32), wIcon.Size)
                  End Sub)
    End Sub

    ' 置いた PC のサブタイプを出た一覧から PC1 と選んでも、機器区分（yobi15）は種別の PC
    <Fact>
    Public Sub ASubtypePickedAfterTheDrop_KeepsTheTypeAsTheDevicesClass()
        RunScreenOnFloor(Sub(d)
                      DropTheListPC(d)
                      ' Clicking Label_DeviceSub0 picks the first subtype in the list that
                      ' appears, PC1 from the seed row DevIcon2.
                      S.Raise(d.Controls.Find("Label_DeviceSub0", True)(0), "OnClick", EventArgs.Empty)
                      Assert.Equal("PC", Scalar("SELECT yobi15 FROM M01_DevArrange WHERE arrangecode <> '00000003' AND delflg = '0'"))
                  End Sub, "UPDATE M90_Config SET yobi1 = '2' WHERE configname = 'DevIcon'",
                  "INSERT INTO M90_Config (configname, number, value, remarks, yobi3) VALUES ('DevIcon2', 1, 'PC', 'ノートPC', 'PC1')")
    End Sub

    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Shared Function XOpenDisplay(ByVal name As IntPtr) As IntPtr
    End Function
    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Shared Function XGrabPointer(ByVal d As IntPtr, ByVal w As IntPtr, ByVal owner As Boolean, ByVal mask As UInteger, ByVal pMode As Integer, ByVal kMode As Integer, ByVal confine As IntPtr, ByVal cursor As IntPtr, ByVal time As IntPtr) As Integer
    End Function
    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Shared Function XDefaultRootWindow(ByVal d As IntPtr) As IntPtr
    End Function
    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Shared Function XUngrabPointer(ByVal d As IntPtr, ByVal time As IntPtr) As Integer
    End Function
    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Shared Function XCloseDisplay(ByVal d As IntPtr) As Integer
    End Function

    ' 画面のマウスを誰かがつかんでいるか（X サーバーに別の接続からつかみに行き、AlreadyGrabbed なら True）
    Private Shared Function MouseHeld() As Boolean
        ' A separate connection to the default display is opened, so the grab test does not use
        ' Mono's own connection.
        Dim wDisplay As IntPtr = XOpenDisplay(IntPtr.Zero)
        ' The grab asks for the root window pointer with no event mask, async modes and no confine
        ' window or cursor. The result is 1 (AlreadyGrabbed) when another client already holds the
        ' pointer.
        Dim wResult As Integer = XGrabPointer(wDisplay, XDefaultRootWindow(wDisplay), False, 0, 1, 1, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero)
        ' The test's own grab is released at once so it does not change what the screen receives.
        XUngrabPointer(wDisplay, IntPtr.Zero)
        XCloseDisplay(wDisplay)
        Return wResult = 1
    End Function

    ' RFID の番号を押す（Mono がラベルに送る WM_LBUTTONDOWN）と、番号を図面へ移してもラベルがマウスをつかんだまま。アイコンの上で離すと資産番号になる
    <Fact>
    Public Sub RfidNumber_HoldsTheMouseWhenPressed_AndItsDropOnAnIconSetsTheAssetNo()
        RunScreenOnFloor(Sub(d)
                      ' Lbl_RFIDNumber is not public, so it is read through reflection.
                      Dim wNumber As Label = CType(GetType(DevArrangeExec.DevArrange).GetProperty("Lbl_RFIDNumber", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), Label)
                      wNumber.Text = "E2801160600002"
                      Dim wProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
                      ' WM_LBUTTONDOWN is sent with wParam MK_LBUTTON and lParam packing y in the
                      ' high word and x in the low word, giving the point (2,2).
                      wProc.Invoke(wNumber, {Message.Create(wNumber.Handle, &H201, New IntPtr(1), New IntPtr(2 * 65536 + 2))})
                      wNumber.PointToScreen(Point.Empty)      'ここまでの Mono の要求を X サーバーへ送り切る（返事を待つ問い合わせ）
                      Dim wHeld As Boolean = MouseHeld()
                      ' The label is moved 3 pixels inside device 00000003's icon before the
                      ' button is released there.
                      wNumber.Location = Icon(d, 3).Location + New Size(3, 3)
                      ' The button-up is sent before the assertion, so the label releases the
                      ' mouse even when the check fails.
                      wProc.Invoke(wNumber, {Message.Create(wNumber.Handle, &H202, IntPtr.Zero, New IntPtr(2 * 65536 + 2))})
                      Assert.True(wHeld, "the number lost the mouse")
                      Assert.Equal("E2801160600002", Scalar("SELECT assetno FROM M01_DevArrange WHERE arrangecode = '00000003'"))
                  End Sub)
    End Sub

    ' 小ラベル（自部署）のある部署から、端末の無い部署へ替えると、前の部署の小ラベルは消える
    <Fact>
    Public Sub ChoosingAnotherDepartment_HidesTheSmallLabelsOfTheOneBefore()
        RunScreenOnFloor(Sub(d)
                      ' Only visible labels named Label_Small_DevArrange followed by digits count
                      ' as the small labels of the chosen department.
                      Dim wOwn As Func(Of Label()) = Function() d.Controls.OfType(Of Label).Where(Function(l) l.Visible AndAlso System.Text.RegularExpressions.Regex.IsMatch(l.Name, "^Label_Small_DevArrange\d+$")).ToArray
                      Assert.Equal({"PC"}, wOwn().Select(Function(l) l.Text))
                      ' Index 1 selects the department with no devices.
                      d.Cmb_Dep.SelectedIndex = 1
                      Assert.Equal("経理課", d.Cmb_Dep.Text)
                      Assert.Empty(wOwn())
                  End Sub)
    End Sub

End Class
