Imports System.Drawing
Imports System.Reflection
Imports DevArrangeExec
Imports DevClassLib
Imports S = DevArrange.Tests.StartTests

''' <summary>
''' 端末配置（DevArrange）の直した不具合（issue 16）。メニューの[端末配置]で開き、部署 0101 総務課（緑の図面・ルーム R01・
''' 端末 0003 と 0004）と 0102 経理課を置いた画面をコントロールから操作する。
''' </summary>
Public Class DevArrangeMendTests

    Private Shared Sub RunScreen(wCheck As Action(Of DevArrangeExec.DevArrange))
        DataAccessTests.FreshDb()
        Dim wPlan As String = Path.Combine(Path.GetTempPath(), "plan_" & Guid.NewGuid().ToString("N") & ".png")
        Using wBmp As New Bitmap(800, 600), g As Graphics = Graphics.FromImage(wBmp)
            g.Clear(Color.Green)
            wBmp.Save(wPlan)
        End Using
        S.Exec("INSERT INTO M10_Depart (delflg, DepartCode, DepartName, yobi1, DiagramAddress, yobi4, yobi5) VALUES ('0', '0101', '総務課', '01', '" & wPlan & "', '10|10|700|500', '0|0|800|600|floor.jpg')")
        S.Exec("INSERT INTO M10_Depart (delflg, DepartCode, DepartName, yobi1) VALUES ('0', '0102', '経理課', '01')")
        S.Exec("INSERT INTO M90_Config (configname, number, value, remarks, devicechange, yobi1, yobi2, yobi3, yobi4, yobi7, yobi8, yobi12, yobi13) VALUES ('DevIcon', 1, '00', 'パソコン', '1', '1', '20', 'PC', 'PC', '32', '40', 'LightBlue', 'Black')")
        S.Exec("INSERT INTO M02_Room (delflg, DepartCode, RoomCode, RoomName, RoomLeft, RoomLeftWid, RoomWidth, RoomTop, RoomTopHig, RoomHeigth) VALUES ('0', '0101', 'R01', '会議室', 56, 356, 300, 126, 326, 200)")
        For i As Integer = 3 To 4
            S.Exec("INSERT INTO M01_DevArrange (ArrangeCode, DepartCode, RoomCode, DeviceChange, DeviceCode, DeviceType, DeviceName, IconTop, IconTopHig, IconLeft, IconLeftWid, other, delflg, serialno) " &
                   "VALUES ('0000000" & i & "', '0101', 'R01', '1', '000" & i & "', 'PC', 'パソコン', 200, 232, " & (i * 100) & ", " & (i * 100 + 40) & ", '0000000" & i & "|LightBlue|Black||||PC||12|32|40|PC|パソコン|||||||', '0', 0)")
        Next
        S.RunMain(Sub()
                      Using closer As New DialogCloser(DialogResult.OK)
                          cMenu.Pf_DevArrange.PerformClick()
                          cDevArrange.Cmb_Dep.SelectedIndex = 0
                      End Using
                      wCheck(cDevArrange)
                  End Sub)
    End Sub

    Private Shared Function Icon(d As Form, wCode As Integer) As Control
        Return d.Controls.Find("PictureBox" & wCode, False)(0)
    End Function

    Private Shared Function Scalar(wSql As String) As String
        Dim cnn As ADODB.Connection = Nothing
        Dim db As New ClassDB
        db.DB_Connect(cnn, "", "")
        Dim rs As ADODB.Recordset = cnn.Execute(wSql)
        Scalar = If(rs.EOF, "", CStr(rs.Fields(0).Value))
        rs.Close()
        db.DB_Disconnect(cnn)
    End Function

    ' アイコンを左クリックする（押して、動かさずに離す）
    Private Shared Sub LeftClick(wIcon As Control)
        Cursor.Position = wIcon.PointToScreen(New Point(5, 5))
        S.Raise(wIcon, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        S.Raise(wIcon, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
    End Sub

    ' 部署一覧で 0102 の行を右クリック → 部署変更：0102 の名前が変わり、画面は実在の部署のまま
    <Fact>
    Public Sub DepartmentMenu_ActsOnTheRightClickedRow_AndLeavesAReadDepartment()
        RunScreen(Sub(d)
                      d.Pf_DepSearch.PerformClick()
                      S.Raise(d.Dep_GridView, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(1, 1, 1, 1, New MouseEventArgs(MouseButtons.Right, 1, 1, 1, 0)))
                      Using closer As New DialogCloser(DialogResult.None)
                          closer.Before = Sub(f)
                                              If TypeOf f Is RoomDialog Then
                                                  f.BeginInvoke(Sub()
                                                                    CType(f, RoomDialog).DataGridView1(1, 1).Value = "経理部"
                                                                    CType(f, RoomDialog).BtnOK.PerformClick()
                                                                End Sub)
                                              Else
                                                  f.DialogResult = DialogResult.OK
                                              End If
                                          End Sub
                          S.Raise(d.ContextMenuStrip3, "OnItemClicked", New ToolStripItemClickedEventArgs(d.部署保守))
                      End Using
                      Assert.Equal("経理部", Scalar("SELECT DepartName FROM M10_Depart WHERE DepartCode = '0102'"))
                      Assert.Equal("総務課", Scalar("SELECT DepartName FROM M10_Depart WHERE DepartCode = '0101'"))
                      Assert.Equal("経理部", d.Cmb_Dep.Text)
                  End Sub)
    End Sub

    ' 画像出力：保存した画像に図面（緑）とアイコン（LightBlue）が写っている
    <Fact>
    Public Sub ImageOutput_HoldsThePlanAndTheIcons()
        Dim wFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "JpegOut", "0101-総務課(配置図)-1.png")
        File.Delete(wFile)
        RunScreen(Sub(d)
                      Using closer As New DialogCloser(DialogResult.OK)
                          closer.Before = Sub(f) f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Save")?.PerformClick()
                          d.Pf_JpegOutput.PerformClick()
                      End Using
                  End Sub)
        Dim wNear = Function(c As Color, t As Color) Math.Abs(CInt(c.R) - t.R) < 20 AndAlso Math.Abs(CInt(c.G) - t.G) < 20 AndAlso Math.Abs(CInt(c.B) - t.B) < 20
        Dim wGreen, wBlue As Integer
        Using wBmp As New Bitmap(wFile)
            For y As Integer = 0 To wBmp.Height - 1 Step 2
                For x As Integer = 0 To wBmp.Width - 1 Step 2
                    Dim c As Color = wBmp.GetPixel(x, y)
                    If wNear(c, Color.Green) Then wGreen += 1
                    If wNear(c, Color.LightBlue) Then wBlue += 1
                Next
            Next
        End Using
        Assert.True(wGreen > 10000, "plan pixels: " & wGreen)
        Assert.True(wBlue > 200, "icon pixels: " & wBlue)
    End Sub

    ' 部署を開いた直後は、どのアイコンも選ばれていない：マウスを動かして離しても、どの端末も動かない
    <Fact>
    Public Sub AfterLoading_NoIconIsPicked_SoAStrayMoveAndReleaseMovesNothing()
        RunScreen(Sub(d)
                      Cursor.Position = d.PointToScreen(New Point(600, 500))
                      S.Raise(Icon(d, 3), "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 5, 5, 0))
                      S.Raise(Icon(d, 3), "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                      Assert.Equal(New Point(300, 200), Icon(d, 3).Location)
                      Assert.Equal(New Point(400, 200), Icon(d, 4).Location)
                      Assert.Equal({"300", "400"}, {"3", "4"}.Select(Function(i) Scalar("SELECT iconleft FROM M01_DevArrange WHERE arrangecode = '0000000" & i & "'")))
                  End Sub)
    End Sub

    ' 左クリックしたアイコンの端末を[貸出]が開く
    <Fact>
    Public Sub Lending_OpensTheLeftClickedIcon()
        RunScreen(Sub(d)
                      LeftClick(Icon(d, 4))
                      d.Pf_Lending.PerformClick()
                      Assert.Equal("00000004", Application.OpenForms.OfType(Of MeRentReturn).Single().TxtDevice.Text)
                  End Sub)
    End Sub

    ' [返却]：貸出中の端末のアイコンをクリックして押すと返却になり、保存で貸出（yobi51）が消える
    <Fact>
    Public Sub Repayment_ReturnsTheClickedLentDevice()
        RunScreen(Sub(d)
                      S.Exec("UPDATE M01_DevArrange SET yobi51 = '0101|R01|user|26/12/01 (火)|未定' WHERE arrangecode = '00000003'")
                      LeftClick(Icon(d, 3))
                      d.Pf_Repayment.PerformClick()
                      Dim f As MeRentReturn = Application.OpenForms.OfType(Of MeRentReturn).Single()
                      Assert.Equal("返却", f.LblProcMode.Text)
                      f.Pf_OK.PerformClick()
                      Assert.Equal("", Scalar("SELECT yobi51 FROM M01_DevArrange WHERE arrangecode = '00000003'"))
                  End Sub)
    End Sub

    ' 印刷のあと、部署の枠が戻る
    <Fact>
    Public Sub Print_RestoresTheDepartmentFrame()
        RunScreen(Sub(d)
                      Assert.True(d.Controls.Find("PicBox_BaseSquare0", True)(0).Visible)
                      Using closer As New DialogCloser(DialogResult.OK)
                          d.Pf_Print.PerformClick()
                      End Using
                      Assert.True(d.Controls.Find("PicBox_BaseSquare0", True)(0).Visible)
                  End Sub)
    End Sub

    ' 切出し画面（倍率が働く所）で、倍率のコンボが見えていて、切出しの図面より手前にある
    <Fact>
    Public Sub SplitView_ShowsTheScaleComboOnTop()
        Dim wFloor As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Jpeg", "floor.jpg")
        Using b As New Bitmap(800, 600)
            b.Save(wFloor, Imaging.ImageFormat.Jpeg)
        End Using
        RunScreen(Sub(d)
                      d.Pf_NextDep.PerformClick()
                      Using closer As New DialogCloser(DialogResult.OK)
                          closer.Before = Sub(f)
                                              If TypeOf f Is FrmImgDialog Then CType(f, FrmImgDialog).LblFilePath.Text = wFloor : CType(f, FrmImgDialog).BtnOK.PerformClick()
                                          End Sub
                          d.Pf_DiagramSplit.PerformClick()
                      End Using
                      Assert.True(d.PictureBox_Split.Visible)
                      Assert.True(d.Panel_DispScaling.Visible)
                      Assert.True(d.Controls.GetChildIndex(d.Panel_DispScaling) < d.Controls.GetChildIndex(d.Panel_Base2))
                  End Sub)
    End Sub

    ' タスクトレイのアイコンは、アイコンとメニューを持って出ている
    <Fact>
    Public Sub TrayIcon_IsShownWithItsIconAndMenu()
        RunScreen(Sub(d)
                      Assert.NotNull(d.NotifyIcon1.Icon)
                      Assert.Same(d.ContextMenuStrip7, d.NotifyIcon1.ContextMenuStrip)
                      Assert.True(d.NotifyIcon1.Visible)
                  End Sub)
    End Sub
End Class
