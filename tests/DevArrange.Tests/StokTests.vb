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
        c.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    Private Shared Function Mouse(Optional b As MouseButtons = MouseButtons.Left, Optional x As Integer = 5, Optional y As Integer = 5) As MouseEventArgs
        Return New MouseEventArgs(b, 1, x, y, 0)
    End Function

    Private Shared Sub Key(c As Control, k As Keys)
        Raise(c, "OnKeyDown", New KeyEventArgs(k))
    End Sub

    Private Shared Function Icon(f As DevStokFloorPreview, code As String) As PictureBox
        Return f.PictureBox_Split.Controls.OfType(Of PictureBox).Single(Function(p) p.Tag IsNot Nothing AndAlso p.Tag.ToString.StartsWith(code))
    End Function

    ' 1列目（"a || '|' || b" で幾つも）を行ごとに ";" でつなぐ
    Private Shared Function Query(sql As String) As String
        Dim cnn As ADODB.Connection = Nothing
        Dim db As New ClassDB
        db.DB_Connect(cnn, "", "")
        Dim rs As ADODB.Recordset = cnn.Execute(sql)
        Dim w As New List(Of String)
        Do Until rs.EOF
            w.Add(MainProc.Type_Null(rs.Fields(0).Value).Trim)
            rs.MoveNext()
        Loop
        db.DB_Disconnect(cnn)
        Return String.Join(";", w)
    End Function

    ' メニュー → 棚卸管理 → フロアの絵をダブルクリック（開く画面を返す）
    Private Shared Function OpenFloor() As DevStokFloorPreview
        FloorScreensTests.Setup()
        MainProc.cMenu.Show()
        MainProc.cMenu.Pf_DevStokDialogPreview.PerformClick()
        Dim lbl As Label = MainProc.cDevStokDialogPreview.flpDialogList.Controls.Cast(Of Control).SelectMany(Function(p) p.Controls.OfType(Of Label)).Single(Function(l) l.Text = "floor.jpg")
        Raise(lbl, "OnDoubleClick", Mouse())
        Return MainProc.cDevStokFloorPreview
    End Function

    Private Shared Sub CloseAll()
        For Each f In Application.OpenForms.Cast(Of Form).Reverse().ToList()
            If f IsNot MainProc.cMenu AndAlso f IsNot MainProc.cDevArrange Then f.Close()
        Next
        MainProc.cMenu.Hide()
    End Sub

    <Fact>
    Public Sub StockCheck_DoubleClickAnIcon_TypeTheAssetNo_Register_MarksTheDeviceChecked()
        Using c As New DialogCloser(DialogResult.OK)
            Dim stok As DevStokFloorPreview = OpenFloor()
            Raise(Icon(stok, "A0000002"), "OnMouseDoubleClick", Mouse())
            Assert.True(stok.PnlScanInput.Visible, String.Join(",", c.Texts))
            stok.TxtScanInput.Text = "NEW9"
            Key(stok.TxtScanInput, Keys.Return)
            stok.BtnScanOK.PerformClick()
            Assert.False(stok.PnlScanInput.Visible)
            Assert.Equal("NEW9|*", Query("SELECT assetno || '|' || yobi5 FROM M01_DevArrange WHERE arrangecode = 'A0000002'"))
            Assert.Equal(Color.Red, Icon(stok, "A0000002").BackColor)
            CloseAll()
        End Using
    End Sub

End Class
