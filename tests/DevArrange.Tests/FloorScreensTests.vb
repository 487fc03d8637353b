Imports System.Drawing
Imports DevArrangeExec
Imports DevClassLib

''' <summary>
''' フロア図面・資産管理・Me 画面・一覧の各画面を、開く画面と同じ形で作って開き、データベースの内容が出ることを見る。
''' 図面 floor.jpg に部署 D001（総務課、連棟 01）、端末 A0000001（棚卸済）と A0000002、端末種別 PC を置く。
''' </summary>
Public Class FloorScreensTests

    ''' <summary>
    ''' Each test starts from a fresh database with one PC icon type, department D001 on floor.jpg
    ''' and two devices. It writes an 800x600 floor.jpg and returns its path, creating the shared
    ''' menu and DevArrange screen only when they are missing or disposed.
    ''' </summary>
    Friend Shared Function Setup() As String
        DataAccessTests.FreshDb()
        Dim cnn As ADODB.Connection = Nothing
        Dim db As New ClassDB
        ' A connection is opened with empty arguments and closed again before any screen is built,
        ' so the screens read the committed rows.
        db.DB_Connect(cnn, "", "")
        cnn.Execute("INSERT INTO M90_Config (configname, number, value, remarks, devicechange, yobi1, yobi3, yobi30) VALUES ('DevIcon', 1, '00', 'パソコン', '1', '1', 'PC', 'List1')")
        ' The last field of yobi5 is floor.jpg, which ties D001 to the floor image.
        cnn.Execute("INSERT INTO M10_Depart (delflg, DepartCode, DepartName, yobi1, yobi4, yobi5) VALUES ('0', 'D001', '総務課', '01', '20|30|400|300', '0|0|||floor.jpg')")
        ' For i = 1 and 2, SplitIconTop is 150 + 60i (210, 270) and SplitIconLeft is 100 + 60i
        ' (160, 220). The asset numbers are AS1 and AS2, and yobi5 is "*" for A0000001 only.
        For i As Integer = 1 To 2
            cnn.Execute("INSERT INTO M01_DevArrange (ArrangeCode, DepartCode, RoomCode, DeviceChange, DeviceCode, DeviceType, DeviceName, IconTop, IconLeft, SplitIconTop, SplitIconLeft, other, assetno, delflg, yobi3, yobi5) " &
                        "VALUES ('A000000" & i & "', 'D001', 'R99', '1', '000" & i & "', 'PC', '端末" & i & "', 100, 100, " & (150 + i * 60) & ", " & (100 + i * 60) & ", " &
                        "'A000000" & i & "|White|Black| |||PC||9|24|32|PC|パソコン||||||', 'AS" & i & "', '0', 'floor.jpg', '" & If(i = 1, "*", "") & "')")
        Next
        db.DB_Disconnect(cnn)
        Dim jpg As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Jpeg", "floor.jpg")
        ' The image is 800 pixels wide, which the 50% scaling test uses to expect 400.
        Using b As New Bitmap(800, 600)
            b.Save(jpg, Imaging.ImageFormat.Jpeg)
        End Using
        ' An earlier test may have disposed the menu, so it is recreated in that case.
        If MainProc.cMenu Is Nothing OrElse MainProc.cMenu.IsDisposed Then MainProc.cMenu = New DevArrangeExec.Menu
        ' cDevArrange is created once with user "U01：テスト". Later tests compare the user fields
        ' against its UserCode.
        If MainProc.cDevArrange Is Nothing Then MainProc.cDevArrange = New DevArrangeExec.DevArrange("U01：テスト", "")
        Return jpg
    End Function

    ' メニューの項目を選んだとき（ItemClicked）と同じ
    Friend Shared Sub ItemClick(menu As ToolStrip, item As ToolStripItem)
        ' OnItemClicked is protected, so it is invoked by reflection. This raises ItemClicked just
        ' as a user's pick would, without the menu being displayed.
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(menu, {New ToolStripItemClickedEventArgs(item)})
    End Sub

    ''' <summary>
    ''' Only direct children whose Tag starts with "A000000" count as device icons. Shape boxes and
    ''' other PictureBoxes are left out.
    ''' </summary>
    Friend Shared Function Icons(floor As Control) As PictureBox()
        Return floor.Controls.OfType(Of PictureBox).Where(Function(p) p.Tag IsNot Nothing AndAlso p.Tag.ToString.StartsWith("A000000")).ToArray
    End Function

    <Fact>
    Public Sub FloorScreens_OpenAsTheirOpenersDo_ShowTheDrawingDepartmentAndIcons()
        Dim jpg As String = Setup()
        Using New DialogCloser(DialogResult.OK)
            Dim stok As New DevStokFloorPreview("", "", jpg, "", "U01")
            Dim prev As New DevArrangeFloorPreview("", "", jpg, "")
            Dim plot As New DevArrangeFloorPlot("", "", jpg, "")
            Dim circle As New DevArrangeFloorCircle("A0000002", "1", "", "", "")
            For Each f As Form In {stok, prev, plot, circle}
                ' All four forms are shown before any check, since the drawing and icons are
                ' loaded when a form is shown.
                f.Show()
            Next
            For Each split As PictureBox In {stok.PictureBox_Split, prev.PictureBox_Split, plot.PictureBox_Split, circle.PictureBox_Split}
                Assert.NotNull(split.Image)
                Assert.Equal(2, Icons(split).Length)
                ' Each screen shows a visible label containing the department name of D001.
                Assert.Contains(split.Controls.OfType(Of Label), Function(l) l.Text.Contains("総務課") AndAlso l.Visible)
            Next
            ' 棚卸済み（yobi5）の端末だけ赤い枠（画像の無い種別も描いたアイコンの画像になる）、丸は指した端末の中心
            Dim corner As Func(Of String, Integer) = Function(code) CType(Icons(stok.PictureBox_Split).Single(Function(p) p.Tag.ToString.StartsWith(code)).Image, Bitmap).GetPixel(0, 0).ToArgb
            Assert.Equal(Color.Red.ToArgb, corner("A0000001"))
            Assert.NotEqual(Color.Red.ToArgb, corner("A0000002"))
            Dim target As PictureBox = Icons(circle.PictureBox_Split).Single(Function(p) p.Tag.ToString.StartsWith("A0000002"))
            Assert.True(circle.PicCircle.Visible)
            ' The circle and the A0000002 icon are compared by their horizontal centres, each
            ' found as Left plus Width \ 2.
            Assert.Equal(target.Left + target.Width \ 2, circle.PicCircle.Left + circle.PicCircle.Width \ 2)
            For Each f As Form In {stok, prev, plot, circle}
                f.Close()
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TreeViewFilter_CallsBackItsOwner_AndShapeSelector_SavesTheShapeForTheFloor()
        Dim jpg As String = Setup()
        Using New DialogCloser(DialogResult.OK)
            Dim circle As New DevArrangeFloorCircle("A0000001", "1", "", "", "")
            circle.Show()
            circle.PF_Filter.PerformClick()
            Dim tree As DevArrangeTreeView = Application.OpenForms.OfType(Of DevArrangeTreeView).Single
            ' The filter window is owned by the circle screen, which is how the search reaches
            ' back into it.
            Assert.Same(circle, tree.Owner)
            tree.TxtAssetNo.Text = "AS2"
            tree.Pf_Search.PerformClick()
            ' Ordering by Tag puts A0000001 first. Searching AS2 hides A0000001 and leaves
            ' A0000002 shown.
            Assert.Equal({False, True}, Icons(circle.PictureBox_Split).OrderBy(Function(p) p.Tag.ToString).Select(Function(p) p.Visible).ToArray)
            tree.Pf_Cancel.PerformClick()
            ' Cancel makes every icon visible again.
            Assert.True(Icons(circle.PictureBox_Split).All(Function(p) p.Visible))
            tree.Close()
            circle.Close()

            ' The shared field is assigned because the shape selector acts on the floor through
            ' it.
            MainProc.cDevStokFloorPreview = New DevStokFloorPreview("", "", jpg, "", "U01")
            MainProc.cDevStokFloorPreview.Show()
            MainProc.cDevStokFloorPreview.Pf_Shape.PerformClick()
            MainProc.cShapeSelector.LstShape.SelectedItem = "Star"
            ' The selector is closed right after picking Star, so the shape must be stored by then
            ' for the reopened floor to show it.
            MainProc.cShapeSelector.Close()
            MainProc.cDevStokFloorPreview.Close()
            ' 開き直すと保存した図形が図面に出る
            Dim again As New DevStokFloorPreview("", "", jpg, "", "U01")
            again.Show()
            ' Exactly one shape box appears, so the saved star was loaded once and not duplicated.
            Assert.Single(again.PictureBox_Split.Controls.OfType(Of PictureBox).Where(Function(p) p.Name.StartsWith("PicShape")))
            again.Close()
        End Using
    End Sub

    <Fact>
    Public Sub FacilityAssets_FromTheMenu_ListsTheDevices_OpensTheRowMenusScreens_AndScrapsTheSelectedRow()
        Setup()
        Using New DialogCloser(DialogResult.OK)
            MainProc.cMenu.Show()
            MainProc.cMenu.Pf_FacilityAssets.PerformClick()
            Dim fa As FacilityAssets = MainProc.cFacilityAsset
            Assert.Equal("パソコン", fa.TabControl.TabPages(0).Text)
            ' Column 3 holds the asset numbers, in the order of the seeded devices.
            Assert.Equal({"AS1", "AS2"}, fa.MeisaiGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(3).Value.ToString).ToArray)
            ' The total row counts both PCs.
            Assert.Equal("2", fa.TotalGridView.Rows(0).Cells(2).Value.ToString.Trim)
            ' 行のメニュー：補充処理は選んだ端末で、フロア図面はその端末を丸で示して開く
            fa.MeisaiGridView.Rows(0).Selected = True
            ' Replenishment uses the selected row, AS1, and shows its department.
            ItemClick(fa.ContextMenuStrip1, fa.補充処理ToolStripMenuItem)
            Assert.Equal("AS1", MainProc.cMeReplenish.LblAssetNo.Text)
            Assert.Contains("総務課", MainProc.cMeReplenish.LblDepart.Text)
            MainProc.cMeReplenish.Close()
            ItemClick(fa.ContextMenuStrip1, fa.フロア図面ToolStripMenuItem)
            ' The floor opened from the row menu points at the device with the circle.
            Assert.True(MainProc.cDevArrangeFloorCircle.PicCircle.Visible)
            MainProc.cDevArrangeFloorCircle.Pf_Close.PerformClick()
            fa.Pf_Scrap.PerformClick()
            ' Confirming the scrap removes AS1 from the list and leaves AS2.
            MainProc.cMeScrap.Pf_OK.PerformClick()
            Assert.Equal({"AS2"}, fa.MeisaiGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(3).Value.ToString).ToArray)
            fa.Pf_Close.PerformClick()
            MainProc.cMenu.Pf_MeRentReturn.PerformClick()
            ' D001 is the only department seeded, so it is the only entry.
            Assert.Equal({"D001 総務課"}, MainProc.cMenu.cMeRentReturn.CmbDepart.Items.Cast(Of String).ToArray)
            Assert.Equal(MainProc.cDevArrange.UserCode, MainProc.cMenu.cMeRentReturn.TxtUser.Text)
            MainProc.cMenu.cMeRentReturn.Close()
            MainProc.cMenu.Pf_MeVerify.PerformClick()
            Assert.Equal(MainProc.cDevArrange.UserCode, MainProc.cMenu.cMeVerify.TxtUser.Text)
            MainProc.cMenu.cMeVerify.Close()
            MainProc.cMenu.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub Lists_OpenWithTheDevicesOfTheirFloorOrRidge()
        Setup()
        Using New DialogCloser(DialogResult.OK)
            ' Each list is built for the floor or ridge of the Setup data and should show both
            ' devices.
            For Each l As DevArrangeAllList2 In {New DevArrangeAllList2(0, "Stok", ""), New DevStokList("D0", 0, "floor", "1"), New DevArrangeAllListPlot("01")}
                l.Show()
                Assert.Equal(2, l.MeisaiGridView.Rows.Count)
                l.Close()
            Next
            ' Ridge 02 has no devices in Setup, so this list is empty.
            Dim other As New DevArrangeAllListPlot("02")
            other.Show()
            Assert.Equal(0, other.MeisaiGridView.Rows.Count)
            other.Close()
        End Using
    End Sub

End Class
