''' <summary>
''' 図形選択：図形と色を選ぶと、開いた画面（"FloorPreview" / "StokFloorPreview"）の Shape_Selected を呼ぶ。
''' 選んだ図形は ShapeName、色は ShapeColor。
''' </summary>
Public Class ShapeSelector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The preview's Shape_Selected reads ShapeName and ShapeColor from this form.
    ''' </summary>
    Public ShapeName As String = ""
    Public ShapeColor As String = ""
    Private R_Proc As String
    Friend WithEvents LstShape As New ListBox With {.Dock = DockStyle.Fill}
    Friend WithEvents Pf_Color As New Button With {.Text = "色", .Dock = DockStyle.Bottom}

    Public Sub New(ByVal ParaProc As String, ByVal ParaOpt1 As String, ByVal ParaOpt2 As String)
        R_Proc = ParaProc
        ' The default colour is a colour name, which Color.FromName turns into the button colour.
        ShapeColor = "LightBlue"
        LstShape.Items.AddRange({"Circle", "Oval", "Square", "Rectangle", "Semicircle_Up", "Semicircle_Down", "Semicircle_Left", "Semicircle_Right",
                                 "Sector_UpLeft", "Sector_UpRight", "Sector_DownLeft", "Sector_DownRight", "Triangle", "Star", "Arrow", "Ring", "DoubleRing"})
        Controls.AddRange({LstShape, Pf_Color})
        Pf_Color.BackColor = Color.FromName(ShapeColor)
        Text = "図形選択"
        Size = New Size(200, 400)
        ' The form stays above the preview screen it serves.
        TopMost = True
    End Sub

    Private Sub Pf_Color_Click(sender As Object, e As EventArgs) Handles Pf_Color.Click
        ' The colour changes only when Ret_Status is "OK", and ShapeColor then holds the colour as
        ' HTML text from ColorTranslator.ToHtml.
        Dim wColor As New ColorDialog("", "", Pf_Color.BackColor, Pf_Color.BackColor, True)
        wColor.ShowDialog()
        If wColor.Ret_Status = "OK" Then
            Pf_Color.BackColor = wColor.Ret_BackColor
            ShapeColor = ColorTranslator.ToHtml(wColor.Ret_BackColor)
        End If
        wColor.Close()
    End Sub

    ''' <summary>図形を選んだら呼出し元に配置させる</summary>
    Private Sub LstShape_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LstShape.SelectedIndexChanged
        ' Clearing the selection does nothing. Choosing the item that is already selected raises
        ' no event, so it does not call the preview again.
        If LstShape.SelectedItem Is Nothing Then Return
        ShapeName = LstShape.SelectedItem.ToString
        ' Any R_Proc other than these two, or a preview that is not open, calls nothing.
        Select Case R_Proc
            Case "FloorPreview"
                If cDevArrangeFloorPreview IsNot Nothing Then cDevArrangeFloorPreview.Shape_Selected()
            Case "StokFloorPreview"
                If cDevStokFloorPreview IsNot Nothing Then cDevStokFloorPreview.Shape_Selected()
        End Select
    End Sub

End Class
