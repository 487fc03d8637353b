Imports System.Drawing
Imports System.Reflection
Imports DevArrangeExec
Imports DevClassLib
Imports S = DevArrange.Tests.StartTests

''' <summary>
''' 端末配置（DevArrange）の仕事を、メニューの[端末配置]で開いた画面のコントロールから行う。
''' フロア 01 に部署 0101 総務課（図面・ルーム R01・端末 0003 と 0004）と 0102 経理課（空）、フロア 02 に 0201 倉庫を置く。
''' </summary>
Public Class DevArrangeTests

    Private Shared Sub Setup()
        ' Each screen test starts from a new schema-only database file.
        DataAccessTests.FreshDb()
        Dim wPlan As String = Path.Combine(Path.GetTempPath(), "plan_" & Guid.NewGuid().ToString("N") & ".png")
        ' The plan is an 800x600 bitmap filled with Green, which the image test later counts.
        Using wBmp As New Bitmap(800, 600), g As Graphics = Graphics.FromImage(wBmp)
            g.Clear(Color.Green)
            wBmp.Save(wPlan)
        End Using
        ' Only 0101 gets a plan path, a frame in yobi4 and a floor image in yobi5. Its yobi1 puts
        ' it on floor 01.
        S.Exec("INSERT INTO M10_Depart (delflg, DepartCode, DepartName, yobi1, DiagramAddress, yobi4, yobi5) VALUES ('0', '0101', '総務課', '01', '" & wPlan & "', '10|10|700|500', '0|0|800|600|floor.jpg')")
        ' 0102 is on floor 01 with no plan. 0201 is on floor 02, the one department the tab test
        ' expects there.
        S.Exec("INSERT INTO M10_Depart (delflg, DepartCode, DepartName, yobi1) VALUES ('0', '0102', '経理課', '01'), ('0', '0201', '倉庫', '02')")
        ' Adds a K05 name row with code 02 and label 2F, for the floor 02 used by 0201.
        S.Exec("INSERT INTO M09_Name (namedivision, namecode, namename, linkdivision1) VALUES ('K05', '02', '2F', '1')")
        ' Icon settings for the PC type, with LightBlue and Black.
        S.Exec("INSERT INTO M90_Config (configname, number, value, remarks, devicechange, yobi1, yobi2, yobi3, yobi4, yobi7, yobi8, yobi12, yobi13) VALUES ('DevIcon', 1, '00', 'パソコン', '1', '1', '20', 'PC', 'PC', '32', '40', 'LightBlue', 'Black')")
        ' Each "Wid"/"Hig" column is the start plus the size. Left 56 plus width 300 gives 356,
        ' and top 126 plus height 200 gives 326.
        S.Exec("INSERT INTO M02_Room (delflg, DepartCode, RoomCode, RoomName, RoomLeft, RoomLeftWid, RoomWidth, RoomTop, RoomTopHig, RoomHeigth) VALUES ('0', '0101', 'R01', '会議室', 56, 356, 300, 126, 326, 200)")
        For i As Integer = 3 To 4
            ' For i = 3, the icon spans left 300 to 340 and top 200 to 232. The other column
            ' repeats the code, colours and sizes in pipe-separated form.
            S.Exec("INSERT INTO M01_DevArrange (ArrangeCode, DepartCode, RoomCode, DeviceChange, DeviceCode, DeviceType, DeviceName, IconTop, IconTopHig, IconLeft, IconLeftWid, other, delflg, serialno) " &
                   "VALUES ('0000000" & i & "', '0101', 'R01', '1', '000" & i & "', 'PC', 'パソコン', 200, 232, " & (i * 100) & ", " & (i * 100 + 40) & ", '0000000" & i & "|LightBlue|Black||||PC||12|32|40|PC|パソコン|||||||', '0', 0)")
        Next
    End Sub

    ' メニューの[端末配置]で開き（試用版の初回のメッセージは閉じる）、部署 0101 を選んでから wCheck を行う
    Private Shared Sub RunScreen(wCheck As Action(Of DevArrangeExec.DevArrange))
        Setup()
        S.RunMain(Sub()
                      Using closer As New DialogCloser(DialogResult.OK)
                          ' The closer answers the trial notice with OK while the menu opens the
                          ' screen.
                          cMenu.Pf_DevArrange.PerformClick()
                          ' Index 0 of floor 01's combo is 0101 総務課.
                          cDevArrange.Cmb_Dep.SelectedIndex = 0
                      End Using
                      wCheck(cDevArrange)
                  End Sub)
    End Sub

    Private Shared Function Icon(d As Form, wCode As Integer) As Control
        ' The icon control is named "PictureBox" followed by the device code as an integer, such
        ' as PictureBox3. Only the form's direct children are searched.
        Return d.Controls.Find("PictureBox" & wCode, False)(0)
    End Function

    Private Shared Function Ctl(Of T)(d As Form, wName As String) As T
        ' Some controls are not public, so they are read through reflection on a non-public
        ' instance property of the form class.
        Return CType(GetType(DevArrangeExec.DevArrange).GetProperty(wName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), T)
    End Function

    Private Shared Function Scalar(wSql As String) As String
        Dim cnn As ADODB.Connection = Nothing
        Dim db As New ClassDB
        ' Scalar opens its own connection through ClassDB, apart from the screen's connection.
        db.DB_Connect(cnn, "", "")
        Dim rs As ADODB.Recordset = cnn.Execute(wSql)
        ' Returns the first column of the first row as a string, or "" when the query returns no
        ' rows.
        Scalar = If(rs.EOF, "", CStr(rs.Fields(0).Value))
        rs.Close()
        db.DB_Disconnect(cnn)
    End Function

    ' 閉じた印刷プレビューの数（プリンタの無い Mono はプレビューの前後にメッセージを出す）
    Private Shared Function Previews(closer As DialogCloser) As Integer
        ' The closer keeps the text of every dialog it closed. Removing the no-printer messages
        ' leaves the number of previews.
        Return closer.Texts.Where(Function(t) t <> "No printers are installed.").Count
    End Function

    ' アイコンの右クリックメニューの項目を選ぶ
    Private Shared Sub IconMenu(d As DevArrangeExec.DevArrange, wCode As Integer, wItem As String)
        ' The right button press on the icon makes it the current one for the menu item chosen
        ' next.
        S.Raise(Icon(d, wCode), "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        ' Picks the menu item by its text.
        S.Raise(d.ContextMenuStrip1, "OnItemClicked", New ToolStripItemClickedEventArgs(d.ContextMenuStrip1.Items.Cast(Of ToolStripItem).First(Function(x) x.Text = wItem)))
    End Sub

    <Fact>
    Public Sub Department_IsChosenByCombo_NextPrevious_AndTheDepartmentList()
        RunScreen(Sub(d)
                      Assert.True(Icon(d, 3).Visible)
                      Assert.NotNull(d.PictureBox_Base.Image)
                      ' 空の部署：図面もアイコンも無い
                      d.Pf_NextDep.PerformClick()
                      Assert.Equal("経理課", d.Cmb_Dep.Text)
                      ' Icon 3 no longer sits at its 0101 position.
                      Assert.NotEqual(New Point(300, 200), Icon(d, 3).Location)
                      Assert.Null(d.PictureBox_Base.Image)
                      d.Pf_FrontDep.PerformClick()
                      Assert.True(Icon(d, 4).Visible)
                      d.Pf_DepSearch.PerformClick()
                      Assert.True(d.Dep_GridView.Visible)
                      ' Double-clicking row 1 of the list picks 0102 and hides the list.
                      S.Raise(d.Dep_GridView, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, 1))
                      Assert.False(d.Dep_GridView.Visible)
                      Assert.Equal("経理課", d.Cmb_Dep.Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub Icons_AreTweakedMovedDeletedRestored_RoomsDeleted_AndTheDepartmentLocked()
        RunScreen(Sub(d)
                      ' 微調整：→ で1ドット、Enter で保存
                      IconMenu(d, 3, "微調整")
                      ' The right arrow key moves the icon by one dot, from 300 to 301.
                      S.Raise(d, "OnKeyDown", New KeyEventArgs(Keys.Right))
                      ' The Enter release saves the position.
                      S.Raise(d, "OnKeyUp", New KeyEventArgs(Keys.Enter))
                      Assert.Equal("301", Scalar("SELECT iconleft FROM M01_DevArrange WHERE arrangecode = '00000003'"))
                      ' 他の部署へ移動：部署コードを入れて OK
                      IconMenu(d, 4, "移動")
                      d.TextBox6.Text = "0102"
                      ' Pressing Enter in the department box checks the code entered there before
                      ' OK.
                      S.Raise(d.TextBox6, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                      d.Pf_Ok.PerformClick()
                      Assert.Equal("0102", Scalar("SELECT departcode FROM M01_DevArrange WHERE arrangecode = '00000004'"))
                      ' Moving Pf_Ok to top -500 takes the move prompt off screen.
                      Assert.Equal(-500, d.Pf_Ok.Top)
                      Using closer As New DialogCloser(DialogResult.OK)
                          ' Only icon 3 is left in 0101, so deleting it leaves no live icon there.
                          d.Pf_IconDel.PerformClick()
                          Assert.Equal("0", Scalar("SELECT COUNT(*) FROM M01_DevArrange WHERE departcode = '0101' AND delflg = '0'"))
                          ' Undo brings the deleted icon back.
                          d.Pf_Undo.PerformClick()
                          Assert.Equal("1", Scalar("SELECT COUNT(*) FROM M01_DevArrange WHERE departcode = '0101' AND delflg = '0'"))
                          ' Deleting 0101's rooms moves its remaining icon to room R99.
                          d.Pf_roomDel.PerformClick()
                      End Using
                      Assert.Equal("0", Scalar("SELECT COUNT(*) FROM M02_Room WHERE departcode = '0101'"))
                      Assert.Equal("R99", Scalar("SELECT roomcode FROM M01_DevArrange WHERE departcode = '0101' AND delflg = '0'"))
                      d.Pf_IconLock.PerformClick()
                      Assert.Equal("Lock", Scalar("SELECT DepartLock FROM M10_Depart WHERE departcode = '0101'"))
                      ' The remaining icon's device code, read back as an integer, names its
                      ' control (0003 gives 3).
                      Dim wCode As Integer = CInt(Scalar("SELECT devicecode FROM M01_DevArrange WHERE departcode = '0101' AND delflg = '0'"))
                      ' A locked department disables icon deletion and the icon itself.
                      Assert.False(d.Pf_IconDel.Enabled)
                      Assert.False(Icon(d, wCode).Enabled)
                      ' 部署一覧の行の右クリック → Lock解除
                      S.Raise(d.Dep_GridView, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(1, 0, 1, 1, New MouseEventArgs(MouseButtons.Right, 1, 1, 1, 0)))
                      S.Raise(d.ContextMenuStrip3, "OnItemClicked", New ToolStripItemClickedEventArgs(d.Lock解除))
                      Assert.Equal("", Scalar("SELECT DepartLock FROM M10_Depart WHERE departcode = '0101'"))
                      ' Selecting 0101 again reloads it unlocked, which turns deletion back on.
                      d.Cmb_Dep.SelectedIndex = 0
                      Assert.True(d.Pf_IconDel.Enabled)
                  End Sub)
    End Sub

    <Fact>
    Public Sub Print_ThenTransparencyRedrawsThePlan_AndSetBackRestoresTheMaster()
        RunScreen(Sub(d)
                      ' 印刷：取り込んだ画面の印刷プレビュー。そのあと図面の設定（Panel_button）が出る
                      Using closer As New DialogCloser(DialogResult.OK)
                          d.Pf_Print.PerformClick()
                          ' The print makes exactly one preview.
                          Assert.Equal(1, Previews(closer))
                      End Using
                      d.Pf_MatrixOnly.PerformClick()
                      d.Cmb_MATRIX33.SelectedIndex = d.Cmb_MATRIX33.FindStringExact("0.5")
                      ' At 0.5 transparency the centre pixel's alpha must be about half of 255,
                      ' between 120 and 135.
                      Assert.InRange(CType(d.PictureBox_Base.Image, Bitmap).GetPixel(400, 300).A, 120, 135)
                      d.Pf_SetBack.PerformClick()
                      Assert.Equal("1.0", d.Cmb_MATRIX33.Text)
                      ' SetBack brings back the 1.0 setting and a fully opaque plan.
                      Assert.Equal(255, CType(d.PictureBox_Base.Image, Bitmap).GetPixel(400, 300).A)
                  End Sub)
    End Sub

    <Fact>
    Public Sub Range_ChosenByDraggingOnThePlan_AlignsItsIconsLeft()
        RunScreen(Sub(d)
                      ' The drag from (10, 10) to (600, 400) covers both icons, which sit at left
                      ' 300 and 400 with top 200.
                      S.Raise(d.PictureBox_Base, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
                      S.Raise(d.PictureBox_Base, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 600, 400, 0))
                      S.Raise(d.PictureBox_Base, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 600, 400, 0))
                      S.Raise(d.ContextMenuStrip6, "OnItemClicked", New ToolStripItemClickedEventArgs(d.左揃えToolStripMenuItem))
                      ' Left alignment moves icon 4 to 300, the left edge of icon 3.
                      Assert.Equal("300", Scalar("SELECT iconleft FROM M01_DevArrange WHERE arrangecode = '00000004'"))
                  End Sub)
    End Sub

    ' 図面切出し：フロア図面を選ぶと切出し画面。倍率を変え、図面をドラッグし、クリックした所に切出し枠。フロアのタブで部署の一覧が変わる
    <Fact>
    Public Sub SplitView_ScalesDragsAndPlacesTheFrame_AndAFloorTabListsItsDepartments()
        ' A blank 800x600 JPEG saved under the name in 0101's yobi5, floor.jpg, in the Jpeg
        ' folder.
        Dim wFloor As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Jpeg", "floor.jpg")
        Using b As New Bitmap(800, 600)
            b.Save(wFloor, Imaging.ImageFormat.Jpeg)
        End Using
        RunScreen(Sub(d)
                      ' The split view is opened from 0102, which has no plan of its own.
                      d.Pf_NextDep.PerformClick()
                      Using closer As New DialogCloser(DialogResult.OK)
                          closer.Before = Sub(f)
                                              ' The image dialog gets the floor file path and is
                                              ' confirmed.
                                              If TypeOf f Is FrmImgDialog Then CType(f, FrmImgDialog).LblFilePath.Text = wFloor : CType(f, FrmImgDialog).BtnOK.PerformClick()
                                          End Sub
                          d.Pf_DiagramSplit.PerformClick()
                      End Using
                      Assert.True(d.PictureBox_Split.Visible)
                      ' 倍率のコンボは見えていて、切出しの図面より手前にある
                      Assert.True(d.Panel_DispScaling.Visible)
                      ' A lower child index is nearer the front, so the scaling panel lies in
                      ' front of the split plan.
                      Assert.True(d.Controls.GetChildIndex(d.Panel_DispScaling) < d.Controls.GetChildIndex(d.Panel_Base2))
                      d.Cmb_DispScaling.SelectedIndex = d.Cmb_DispScaling.FindStringExact("200%")
                      ' 200% doubles the 800-pixel width to 1600.
                      Assert.Equal(1600, d.PictureBox_Split.Width)
                      S.Raise(d.PictureBox_Split, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
                      S.Raise(d.PictureBox_Split, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 30, 25, 0))
                      S.Raise(d.PictureBox_Split, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 30, 25, 0))
                      ' The mouse moved by (20, 15), and the expected position (22, 17) is that
                      ' offset applied to the picture's position.
                      Assert.Equal(New Point(22, 17), d.PictureBox_Split.Location)
                      S.Raise(d.PictureBox_Split, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
                      S.Raise(d.PictureBox_Split, "OnClick", EventArgs.Empty)
                      Dim wFrame = d.Controls.Find("PicBox_SplitBaseSquare0", True)
                      ' The split frame's top is the cursor's Y in Panel_Base2 coordinates.
                      Assert.Equal(d.Panel_Base2.PointToClient(Cursor.Position).Y, wFrame(0).Top)
                      d.Pf_Close.PerformClick()
                      Assert.False(d.PictureBox_Split.Visible)
                      ' Tab index 1 is floor 02, whose only department is 倉庫.
                      d.TabControl.SelectedIndex = 1
                      Assert.Equal({"倉庫"}, d.Cmb_Dep.Items.Cast(Of String))
                  End Sub)
    End Sub

    <Fact>
    Public Sub Outputs_ExcelInputPlotBuildingAndList()
        Dim wOut As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "XslOut")
        Dim wJpeg As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "JpegOut")
        ' Both output folders are emptied, so each existence check below proves this run wrote the
        ' file.
        For Each f In Directory.GetFiles(wOut).Concat(Directory.GetFiles(wJpeg))
            File.Delete(f)
        Next
        RunScreen(Sub(d)
                      Using closer As New DialogCloser(DialogResult.OK)
                          ' Every save dialog on these paths gets its "Save" button clicked.
                          closer.Before = Sub(f) f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Save")?.PerformClick()
                          d.Pf_Excel.PerformClick()
                          d.Pf_Input.PerformClick()
                          d.Pf_DevPlotExcelOutput.PerformClick()
                          d.Pf_BuilJpegOutput.PerformClick()
                      End Using
                      ' One line of the detail sheet must be a tab-separated header that starts
                      ' with 3.
                      Assert.Contains("3" & vbTab & "№" & vbTab & "端末CD" & vbTab & "端末名称" & vbTab & "資産番号", File.ReadAllLines(Path.Combine(wOut, "詳細表-総務課.xlsx")))
                      Assert.True(File.Exists(Path.Combine(wOut, "0101-総務課(入力).xlsx")))
                      Assert.True(File.Exists(Path.Combine(wOut, "0101-1.jpg")))
                      Assert.True(File.Exists(Path.Combine(wOut, "(図面付一覧).xlsx")))
                      Assert.True(File.Exists(Path.Combine(wJpeg, "0101-総務課(配置図)-1.png")))
                      ' An image is written for each department on the floor, so the empty 0102
                      ' gets one too.
                      Assert.True(File.Exists(Path.Combine(wJpeg, "0102-経理課(配置図)-1.png")))
                      d.Pf_Clipboard.PerformClick()
                      Assert.True(Clipboard.ContainsImage())
                      d.Pf_List.PerformClick()
                      ' The list screen's grid is expected to hold two rows.
                      Assert.Equal(2, cDevArrangeAllList2.MeisaiGridView.Rows.Count)
                      ' 棟の印刷：部署ごとに印刷プレビュー
                      Using closer As New DialogCloser(DialogResult.OK)
                          d.Pf_BuilPrint.PerformClick()
                          ' The building print makes one preview per department on floor 01, two
                          ' in all.
                          Assert.Equal(2, Previews(closer))
                      End Using
                  End Sub)
    End Sub

    <Fact>
    Public Sub Rfid_ReadWithoutAReaderSaysSo_ANumberDroppedOnAnIconBecomesTheAssetNo_AndTheIconIsLent()
        RunScreen(Sub(d)
                      ' The status and number labels are not public, so they are fetched through
                      ' Ctl.
                      Dim wSituation = Ctl(Of Label)(d, "Lbl_Situation"), wNumber = Ctl(Of Label)(d, "Lbl_RFIDNumber")
                      Ctl(Of Button)(d, "Pf_RFIDRead").PerformClick()
                      ' With no reader connected, the status label says so.
                      Assert.Equal("RFIDリーダーに接続されていません。", wSituation.Text)
                      ' 読み取った番号をアイコン 0003 の上へドラッグして離す
                      wNumber.Text = "E2801160600002"
                      S.Raise(wNumber, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
                      ' The label is dropped 3 dots inside icon 3's top-left corner, between the
                      ' press and the release.
                      wNumber.Location = Icon(d, 3).Location + New Size(3, 3)
                      S.Raise(wNumber, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
                      ' The dropped number becomes device 0003's asset number.
                      Assert.Equal("E2801160600002", Scalar("SELECT assetno FROM M01_DevArrange WHERE arrangecode = '00000003'"))
                      Assert.Equal("資産番号を登録しました。", wSituation.Text)
                      ' 貸出：右クリックで選んだ端末の貸出・返却画面
                      IconMenu(d, 3, "コメント入力")
                      d.Pf_Lending.PerformClick()
                      Assert.Equal("00000003", Application.OpenForms.OfType(Of MeRentReturn).Single().TxtDevice.Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub TrayMenu_ClosesOpensAndEndsTheProgram()
        RunScreen(Sub(d)
                      S.Raise(d.Menu_Close, "OnClick", EventArgs.Empty)
                      ' Menu_Close hides the form without closing it, and Menu_Open shows it
                      ' again.
                      Assert.False(d.Visible)
                      S.Raise(d.Menu_Open, "OnClick", EventArgs.Empty)
                      Assert.True(d.Visible)
                      S.Raise(d.Menu_End, "OnClick", EventArgs.Empty)
                      ' Menu_End closes every open form.
                      Assert.Empty(Application.OpenForms)
                  End Sub)
    End Sub

    <Fact>
    Public Sub ErrorPaths_EmptyDepartment_UnknownOrSameDepartmentForAMove()
        RunScreen(Sub(d)
                      ' 同じ部署・無い部署へは移動しない：メッセージのあと OK で入力に戻る
                      For Each wDept In {"0101", "9999"}
                          IconMenu(d, 3, "移動")
                          ' 0101 is the icon's own department and 9999 does not exist, so neither
                          ' move may happen.
                          d.TextBox6.Text = wDept
                          S.Raise(d.TextBox6, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                          ' The message label names the code that was entered.
                          Assert.Contains(wDept, d.Label6.Text)
                          d.Pf_Ok.PerformClick()
                          ' OK moves the message off screen, and Escape then leaves the move
                          ' input.
                          Assert.Equal(-500, d.Label6.Top)
                          S.Raise(d.TextBox6, "OnKeyDown", New KeyEventArgs(Keys.Escape))
                      Next
                      ' Icon 3 is still in 0101 after both attempts.
                      Assert.Equal("0101", Scalar("SELECT departcode FROM M01_DevArrange WHERE arrangecode = '00000003'"))
                      ' 空の部署：戻すアイコンも Excel に出す端末も無い
                      d.Pf_NextDep.PerformClick()
                      Using closer As New DialogCloser(DialogResult.OK)
                          d.Pf_Undo.PerformClick()
                          d.Pf_Excel.PerformClick()
                          ' The first message comes from Undo and the second from Excel.
                          Assert.Equal({"復活するアイコンはありません。"}, closer.Texts.Take(1))
                          Assert.Contains("Excelに出力する項目がありません。", closer.Texts(1))
                      End Using
                  End Sub)
    End Sub
End Class
