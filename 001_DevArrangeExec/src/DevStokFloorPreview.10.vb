' Lets the user move, resize, recolour and delete shapes placed on a floor preview, where each
' shape is a PictureBox clipped by a Region built from GraphicsPath figures. A left drag moves a
' shape while a centre marker follows it. On release the shape is clamped so at least half stays
' over PictureBox_Split, and its new position is stored in ShapeArrange and saved. A release
' without movement shows four frame strips and four handles; dragging a handle resizes from the
' stored bounds, and releasing it writes the frame back, rebuilds the Region and saves. All
' handlers share bDrag and ptDragStart and act on the ShapeArrange entry at ShapeTargetIndex,
' which shape mouse events set from the control's name.
Imports DevClassLib.AlwaysTopMostForm
Imports DevClassLib.G_Function
Partial Public Class DevStokFloorPreview
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a path for the named shape and assigns its region to the control. Outlined kinds add
    ''' an outer and an inner figure, so the Xor step leaves a band lineSize pixels wide. Every
    ''' figure is in the control's own coordinates, so any part lying outside the control's bounds
    ''' is not seen. This is how the semicircles and quarter sectors below are cut from a whole
    ''' circle.
    ''' </summary>
    Private Sub Shape_SetRegion(ByRef targetControl As Control,
                                regionType As String,
                                Optional lineSize As Integer = 0)
        Dim shapeTemp As Drawing2D.GraphicsPath
        Dim ani2 As Integer  '角の多い図形用２倍角を表すもの
        Dim HalfW As Integer
        Dim wk_W As Integer
        Dim wk_H As Integer
        wk_W = targetControl.Width
        wk_H = targetControl.Height
        ' ani2 is the longer side. For a 60x40 control, ani2 is 60 and HalfW is 30.
        ani2 = Math.Max(targetControl.Height, targetControl.Width)
        HalfW = CInt(ani2 / 2)

        ' A lineSize of 0 or less, including the default, falls back to the configured width in
        ' DevArrangeFloor_config(0).M90_yobi11.
        If lineSize <= 0 Then lineSize = DevArrangeFloor_config(0).M90_yobi11
        Select Case regionType
            ' Circle uses a square box of side ani2 centred on the control. For 60x40 with
            ' lineSize 3, the outer box is (0,-10,60,60) and the inner box is (3,-7,54,54), so the
            ' top and bottom of the ring fall outside the control.
            Case "Circle"
                shapeTemp = New Drawing2D.GraphicsPath()
                shapeTemp.AddEllipse(New Rectangle(CInt(targetControl.Width / 2 - ani2 / 2),
                                                   CInt(targetControl.Height / 2 - ani2 / 2),
                                                   ani2,
                                                   ani2))
                shapeTemp.AddEllipse(New Rectangle(CInt(targetControl.Width / 2 - ani2 / 2 + lineSize),
                                                   CInt(targetControl.Height / 2 - ani2 / 2 + lineSize),
                                                   ani2 - lineSize * 2,
                                                   ani2 - lineSize * 2))
            ' Oval and Rectangle follow the control's own box rather than a square, so they
            ' stretch to its aspect, with the band inset by lineSize on every side.
            Case "Oval"
                shapeTemp = New Drawing2D.GraphicsPath()
                shapeTemp.AddEllipse(New Rectangle(0,
                                                   0,
                                                   targetControl.Width,
                                                   targetControl.Height))
                shapeTemp.AddEllipse(New Rectangle(lineSize,
                                                   lineSize,
                                                   targetControl.Width - lineSize * 2,
                                                   targetControl.Height - lineSize * 2))
            ' Square uses the same centred ani2 box as Circle, but with rectangles. The longer
            ' side sets the square, and whatever lies beyond the shorter side is cut off.
            Case "Square"
                shapeTemp = New Drawing2D.GraphicsPath()
                shapeTemp.AddRectangle(New Rectangle(CInt(targetControl.Width / 2 - ani2 / 2),
                                                     CInt(targetControl.Height / 2 - ani2 / 2),
                                                     ani2,
                                                     ani2))
                shapeTemp.AddRectangle(New Rectangle(CInt(targetControl.Width / 2 - ani2 / 2 + lineSize),
                                                     CInt(targetControl.Height / 2 - ani2 / 2 + lineSize),
                                                     ani2 - lineSize * 2,
                                                     ani2 - lineSize * 2))
            Case "Rectangle"
                shapeTemp = New Drawing2D.GraphicsPath()
                shapeTemp.AddRectangle(New Rectangle(0,
                                                     0,
                                                     targetControl.Width,
                                                     targetControl.Height))
                shapeTemp.AddRectangle(New Rectangle(lineSize,
                                                     lineSize,
                                                     targetControl.Width - lineSize * 2,
                                                     targetControl.Height - lineSize * 2))
            ' The whole circle sits at the top-left corner. An 80x40 control (ani2 80) shows its
            ' upper half. Semicircle_Left uses the same placement, so a 40x80 control shows its
            ' left half.
            Case "Semicircle_Up"
                shapeTemp = New Drawing2D.GraphicsPath()
                shapeTemp.AddEllipse(New Rectangle(0,
                                                   0,
                                                   ani2,
                                                   ani2))
                shapeTemp.AddEllipse(New Rectangle(lineSize,
                                                   lineSize,
                                                   ani2 - lineSize * 2,
                                                   ani2 - lineSize * 2))
            ' The circle is shifted up by HalfW. For 80x40, it spans y -40..40, and the control
            ' shows its lower half.
            Case "Semicircle_Down"
                shapeTemp = New Drawing2D.GraphicsPath()
                shapeTemp.AddEllipse(New Rectangle(0,
                                                   -HalfW,
                                                   ani2,
                                                   ani2))
                shapeTemp.AddEllipse(New Rectangle(lineSize,
                                                   lineSize - HalfW,
                                                   ani2 - lineSize * 2,
                                                   ani2 - lineSize * 2))
            Case "Semicircle_Left"
                shapeTemp = New Drawing2D.GraphicsPath()
                shapeTemp.AddEllipse(New Rectangle(0,
                                                   0,
                                                   ani2,
                                                   ani2))
                shapeTemp.AddEllipse(New Rectangle(lineSize,
                                                   lineSize,
                                                   ani2 - lineSize * 2,
                                                   ani2 - lineSize * 2))
            ' The circle is shifted left by HalfW. For 40x80, it spans x -40..40, and the control
            ' shows its right half.
            Case "Semicircle_Right"
                shapeTemp = New Drawing2D.GraphicsPath()
                shapeTemp.AddEllipse(New Rectangle(-HalfW,
                                                   0,
                                                   ani2,
                                                   ani2))
                shapeTemp.AddEllipse(New Rectangle(lineSize - HalfW,
                                                   lineSize,
                                                   ani2 - lineSize * 2,
                                                   ani2 - lineSize * 2))
            ' For sectors, ani2 is doubled so the radius equals the longer side. For a 50x50
            ' control, ani2 is 100, and the control covers one quarter of the circle, here the
            ' top-left one.
            Case "Sector_UpLeft"
                ani2 = Math.Max(targetControl.Height, targetControl.Width) * 2
                HalfW = CInt(ani2 / 2)
                shapeTemp = New Drawing2D.GraphicsPath()
                shapeTemp.AddEllipse(New Rectangle(0,
                                                   0,
                                                   ani2,
                                                   ani2))
                shapeTemp.AddEllipse(New Rectangle(lineSize,
                                                   lineSize,
                                                   ani2 - lineSize * 2,
                                                   ani2 - lineSize * 2))
            ' Shifting left by HalfW exposes the top-right quarter. Sector_DownLeft shifts up
            ' instead, and Sector_DownRight shifts both ways.
            Case "Sector_UpRight"
                ani2 = Math.Max(targetControl.Height, targetControl.Width) * 2
                HalfW = CInt(ani2 / 2)
                shapeTemp = New Drawing2D.GraphicsPath()
                shapeTemp.AddEllipse(New Rectangle(-HalfW,
                                                   0,
                                                   ani2,
                                                   ani2))
                shapeTemp.AddEllipse(New Rectangle(lineSize - HalfW,
                                                   lineSize,
                                                   ani2 - lineSize * 2,
                                                   ani2 - lineSize * 2))
            Case "Sector_DownLeft"
                ani2 = Math.Max(targetControl.Height, targetControl.Width) * 2
                HalfW = CInt(ani2 / 2)
                shapeTemp = New Drawing2D.GraphicsPath()
                shapeTemp.AddEllipse(New Rectangle(0,
                                                   -HalfW,
                                                   ani2,
                                                   ani2))
                shapeTemp.AddEllipse(New Rectangle(lineSize,
                                                   lineSize - HalfW,
                                                   ani2 - lineSize * 2,
                                                   ani2 - lineSize * 2))
            Case "Sector_DownRight"
                ani2 = Math.Max(targetControl.Height, targetControl.Width) * 2
                HalfW = CInt(ani2 / 2)
                shapeTemp = New Drawing2D.GraphicsPath()
                shapeTemp.AddEllipse(New Rectangle(-HalfW,
                                                   -HalfW,
                                                   ani2,
                                                   ani2))
                shapeTemp.AddEllipse(New Rectangle(lineSize - HalfW,
                                                   lineSize - HalfW,
                                                   ani2 - lineSize * 2,
                                                   ani2 - lineSize * 2))

            ' Polygon cases take no lineSize and have no hole. The figure is closed before the
            ' Region is made. Width and Height scale separately, so the shape stretches with the
            ' box.
            Case "Triangle"
                wk_W = targetControl.Width
                wk_H = targetControl.Height
                ' The apex is at the top middle and the base runs along the bottom edge. CInt
                ' rounds half to even, so for a width of 61 the apex x is 30.
                Dim Points() As Point = {
                    New Point(CInt(wk_W * 0.5), wk_H * 0),
                    New Point(wk_W * 1, wk_H * 1),
                    New Point(wk_W * 0, wk_H * 1)}
                ' The GraphicsPath constructor needs one type per point, so this array must stay
                ' the same length as Points.
                Dim types() As Byte = {
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line
                    }
                shapeTemp = New Drawing2D.GraphicsPath(Points, types)
            Case "Star"
                wk_W = targetControl.Width
                wk_H = targetControl.Height
                ' Ten points alternate between outer tips and inner corners, running clockwise
                ' from the top tip. Each is a fraction of width and height, so the star stretches
                ' with the box.
                Dim Points() As Point = {
                    New Point(CInt(wk_W * 0.5), wk_H * 0),
                    New Point(CInt(wk_W * 0.612), CInt(wk_H * 0.346)),
                    New Point(CInt(wk_W * 0.976), CInt(wk_H * 0.346)),
                    New Point(CInt(wk_W * 0.682), CInt(wk_H * 0.56)),
                    New Point(CInt(wk_W * 0.794), CInt(wk_H * 0.905)),
                    New Point(CInt(wk_W * 0.5), CInt(wk_H * 0.691)),
                    New Point(CInt(wk_W * 0.206), CInt(wk_H * 0.905)),
                    New Point(CInt(wk_W * 0.318), CInt(wk_H * 0.559)),
                    New Point(CInt(wk_W * 0.024), CInt(wk_H * 0.346)),
                    New Point(CInt(wk_W * 0.388), CInt(wk_H * 0.346))}
                Dim types() As Byte = {
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line}
                shapeTemp = New Drawing2D.GraphicsPath(Points, types)
            Case "Arrow"
                wk_W = targetControl.Width
                wk_H = targetControl.Height
                ' Seven points form an arrow whose tip is at the bottom-left corner, with barbs at
                ' (0.3,0.4) and (0.6,0.7) and the shaft running out to the top-right corner.
                Dim Points() As Point = {
                    New Point(CInt(wk_W * 0.3), CInt(wk_H * 0.4)),
                    New Point(wk_W * 0, wk_H * 1),
                    New Point(CInt(wk_W * 0.6), CInt(wk_H * 0.7)),
                    New Point(CInt(wk_W * 0.5), CInt(wk_H * 0.6)),
                    New Point(wk_W * 1, CInt(wk_H * 0.1)),
                    New Point(CInt(wk_W * 0.9), wk_H * 0),
                    New Point(CInt(wk_W * 0.4), CInt(wk_H * 0.5))}
                Dim types() As Byte = {
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line}
                shapeTemp = New Drawing2D.GraphicsPath(Points, types)
            ' Ring ignores lineSize and insets the inner ellipse by 10% on each side, so the band
            ' scales with the control. For 100x50, the inner box is (10,5,80,40).
            Case "Ring"
                wk_W = targetControl.Width
                wk_H = targetControl.Height
                shapeTemp = New Drawing2D.GraphicsPath()
                shapeTemp.AddEllipse(New Rectangle(0,
                                                   0,
                                                   wk_W,
                                                   wk_H))
                shapeTemp.AddEllipse(New Rectangle(CInt(wk_W * 0.1),
                                                   CInt(wk_H * 0.1),
                                                   CInt(wk_W * 0.8),
                                                   CInt(wk_H * 0.8)))
            ' Four nested ellipses are inset by 0%, 7%, 15% and 22%. The Xor below toggles each
            ' one in turn, leaving two bands (0-7% and 15-22%) with a gap between them and an
            ' empty centre.
            Case "DoubleRing"
                wk_W = targetControl.Width
                wk_H = targetControl.Height
                shapeTemp = New Drawing2D.GraphicsPath()
                shapeTemp.AddEllipse(New Rectangle(0,
                                                   0,
                                                   wk_W,
                                                   wk_H))
                shapeTemp.AddEllipse(New Rectangle(CInt(wk_W * 0.07),
                                                   CInt(wk_H * 0.07),
                                                   CInt(wk_W * 0.86),
                                                   CInt(wk_H * 0.86)))
                shapeTemp.AddEllipse(New Rectangle(CInt(wk_W * 0.15),
                                                   CInt(wk_H * 0.15),
                                                   CInt(wk_W * 0.7),
                                                   CInt(wk_H * 0.7)))
                shapeTemp.AddEllipse(New Rectangle(CInt(wk_W * 0.22),
                                                   CInt(wk_H * 0.22),
                                                   CInt(wk_W * 0.56),
                                                   CInt(wk_H * 0.56)))
        End Select
        ' For the polygon cases this joins the last point back to the first; the ellipse figures
        ' are already closed.
        shapeTemp.CloseFigure()
        ' Mono の New Region(path) は Alternate の塗りを見ず外側の図形を塗りつぶすため、図形を一つずつ Xor して内側を抜く
        Dim shapeRegion As New Region(New Rectangle(0, 0, 0, 0))
        Dim pathIterator As New Drawing2D.GraphicsPathIterator(shapeTemp), subPath As New Drawing2D.GraphicsPath
        ' SubpathCount is the number of figures; each NextSubpath call copies the next figure into
        ' subPath, replacing the previous one.
        For i As Integer = 1 To pathIterator.SubpathCount
            pathIterator.NextSubpath(subPath, False)
            shapeRegion.Xor(subPath)
        Next
        ' The new region replaces any earlier one. Only pixels inside it are painted, so the holes
        ' and the cut-off parts of a figure show what lies behind the shape.
        targetControl.Region = shapeRegion

    End Sub

    ''' <summary>
    ''' The shape index is read from the control's name after removing "PicShape", so "PicShape12"
    ''' gives 12. A left press starts a move only when no drag is in progress, recording the grab
    ''' point in the PictureBox's own coordinates.
    ''' </summary>
    Private Sub PicShape_MouseDown(sender As Object, e As MouseEventArgs)
        Dim targetPictureBox As PictureBox
        targetPictureBox = CType(sender, PictureBox)
        ' The handles resize the ShapeTargetIndex shape, so pressing another shape takes them away.
        If ShapeHandleL.Visible AndAlso CInt(Val(targetPictureBox.Name.Replace("PicShape", ""))) <> ShapeTargetIndex Then ShapeHandle_Init("Clear")
        ShapeTargetIndex = CInt(Val(targetPictureBox.Name.Replace("PicShape", "")))
        Select Case e.Button
            Case MouseButtons.Left
                ' Moving is only possible while R_SplitRatio is exactly 1. At any other value the
                ' press still sets ShapeTargetIndex, but no drag begins.
                If R_SplitRatio <> 1 Then Exit Sub
                If Not bDrag Then
                    bDrag = True
                    ptDragStart = e.Location
                    ShapeHandle_Init("Clear")
                    ShapeHandle_Init("Move", ShapeTargetIndex)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Moves the shape by the mouse's offset from the grab point. Because e is in the PictureBox's
    ''' coordinates and the box moves with the mouse, each event applies only the new step. Grabbed
    ''' at (10,10) with the mouse now at (14,9), the box moves 4 right and 1 up.
    ''' </summary>
    Private Sub PicShape_MouseMove(sender As Object, e As MouseEventArgs)
        Select Case e.Button
            Case MouseButtons.Left
                If R_SplitRatio <> 1 Then Exit Sub
                If bDrag Then
                    Dim targetPictureBox As PictureBox
                    targetPictureBox = CType(sender, PictureBox)
                    targetPictureBox.Location = New Point(
                        targetPictureBox.Left + e.X - ptDragStart.X,
                        targetPictureBox.Top + e.Y - ptDragStart.Y
                        )
                    ' Keeps the centre marker, shown by ShapeHandle_Init("Move"), centred on the
                    ' shape while it moves.
                    ShapeCenter.Left = CInt(targetPictureBox.Left + targetPictureBox.Width / 2 - ShapeCenter.Width / 2)
                    ShapeCenter.Top = CInt(targetPictureBox.Top + targetPictureBox.Height / 2 - ShapeCenter.Height / 2)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' A left release ends the drag, clamps the shape onto the floor, then either saves the move
    ''' or, if nothing moved, opens resizing. A right release shows the context menu for the shape.
    ''' </summary>
    Private Sub PicShape_MouseUp(sender As Object, e As MouseEventArgs)
        Dim TargetControl As Control
        Dim targetPictureBox As PictureBox
        targetPictureBox = CType(sender, PictureBox)
        ShapeTargetIndex = CInt(Val(targetPictureBox.Name.Replace("PicShape", "")))
        Select Case e.Button
            Case MouseButtons.Left
                If R_SplitRatio <> 1 Then Exit Sub
                bDrag = False
                ShapeHandle_Init("Clear")
                TargetControl = targetPictureBox
                ' Control_KeepInside takes its argument ByRef as Control, so the PictureBox passes
                ' through a Control variable and is cast back afterwards.
                Control_KeepInside(TargetControl, "Floor")
                targetPictureBox = CType(TargetControl, PictureBox)

                ' Comparing with the stored position tells a click from a drag. A press and
                ' release in place leaves Left and Top equal to ShapeLeft and ShapeTop, which
                ' shows the resize handles instead of saving.
                Dim blnNoMove As Boolean = False
                If targetPictureBox.Left = ShapeArrange(ShapeTargetIndex).ShapeLeft AndAlso
                    targetPictureBox.Top = ShapeArrange(ShapeTargetIndex).ShapeTop Then
                    blnNoMove = True
                Else
                    ShapeArrange(ShapeTargetIndex).ShapeLeft = targetPictureBox.Left
                    ShapeArrange(ShapeTargetIndex).ShapeTop = targetPictureBox.Top
                    ' Status tells Shape_Save what changed; this handler, the menu and
                    ' ShapeHandle_Fix set "Move", "Color", "Del" and "Size".
                    ShapeArrange(ShapeTargetIndex).Status = "Move"
                    Shape_Save(ShapeTargetIndex)
                End If
                If blnNoMove Then
                    ShapeHandle_Init("Start", ShapeTargetIndex)
                End If
            Case MouseButtons.Right
                ' The menu is rebuilt on every right click. ShapeMenu_ItemClicked matches items by
                ' their text, so these strings must stay identical to its Case labels.
                ShapeMenu.Items.Clear()
                If ShapeHandleL.Visible Then
                    ShapeMenu.Items.Add("サイズ変更中止")
                End If
                ShapeMenu.Items.Add("色変更")
                ShapeMenu.Items.Add(New ToolStripSeparator())
                ShapeMenu.Items.Add("削除")
                ShapeMenu.Show(Cursor.Position)
        End Select
    End Sub

    ''' <summary>
    ''' Only the "Floor" mode acts. It keeps the control's left and top at least half its size
    ''' inside PictureBox_Split: a 40-wide control on a 300-wide floor keeps Left within -20..280.
    ''' </summary>
    Private Sub Control_KeepInside(ByRef targetCtrl As Control,
                                   Optional mode As String = "Floor")
        Select Case mode
            Case "Floor"
                If targetCtrl.Left < -targetCtrl.Width / 2 Then targetCtrl.Left = CInt(-targetCtrl.Width / 2)
                If targetCtrl.Left > PictureBox_Split.Width - targetCtrl.Width / 2 Then targetCtrl.Left = CInt(PictureBox_Split.Width - targetCtrl.Width / 2)
                If targetCtrl.Top < -targetCtrl.Height / 2 Then targetCtrl.Top = CInt(-targetCtrl.Height / 2)
                ' When Bottom passes the floor height plus half the control's height, Top is set
                ' to the floor height minus half the control's height.
                If targetCtrl.Bottom > PictureBox_Split.Height + targetCtrl.Height / 2 Then targetCtrl.Top = CInt(PictureBox_Split.Height - targetCtrl.Height / 2)
        End Select

    End Sub

    ''' <summary>
    ''' Acts on the shape at ShapeTargetIndex, which the mouse-up that opened the menu has just set.
    ''' </summary>
    Private Sub ShapeMenu_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ShapeMenu.ItemClicked
        Dim cBackColor_init As Color

        Select Case e.ClickedItem.Text
            Case "サイズ変更中止"
                ShapeHandle_Init("Clear")
            Case "色変更"
                cBackColor_init = ShapeArrange(ShapeTargetIndex).Picture.BackColor
                ' This ColorDialog takes five arguments and reports through Ret_BackColor and
                ' Ret_Status. A change is saved only when the status is "OK" and the colour
                ' differs from the starting one.
                Dim frmColor As New ColorDialog("", "", cBackColor_init, cBackColor_init, True)
                frmColor.ShowDialog()
                Dim cBackColor = frmColor.Ret_BackColor
                Dim sStatus As String = frmColor.Ret_Status
                frmColor.Close()
                If sStatus = "OK" Then
                    If cBackColor <> cBackColor_init Then
                        With ShapeArrange(ShapeTargetIndex)
                            .Picture.BackColor = cBackColor
                            ' The colour is stored as an HTML string: a colour made by
                            ' FromArgb(18,52,86) becomes "#123456".
                            .ShapeColor = ColorTranslator.ToHtml(cBackColor)
                            .Status = "Color"
                        End With
                        Shape_Save(ShapeTargetIndex)
                    End If
                End If
            ' The PictureBox is taken off the floor and the entry's Picture becomes Nothing. The
            ' entry itself stays in ShapeArrange with Status "Del" for Shape_Save.
            Case "削除"
                ShapeHandle_Init("Clear")
                With ShapeArrange(ShapeTargetIndex)
                    PictureBox_Split.Controls.Remove(.Picture)
                    .Picture = Nothing
                    .Status = "Del"
                End With
                Shape_Save(ShapeTargetIndex)
        End Select
    End Sub

    ''' <summary>
    ''' mode selects the action. "Clear" hides the frame, the handles and the centre marker. "Move"
    ''' shows the centre marker on the shape at shapeIndex. "Start" frames that shape with four
    ''' strips and four handles. "End" does nothing. ShapeHandleL's visibility stands for the whole
    ''' frame set here and in the shape mouse handlers.
    ''' </summary>
    Private Sub ShapeHandle_Init(mode As String,
                                 Optional shapeIndex As Integer = -1)
        Select Case mode
            Case "Clear"
                If ShapeHandleL.Visible Then
                    ShapeHandleL.Hide()
                    ShapeHandleR.Hide()
                    ShapeHandleU.Hide()
                    ShapeHandleD.Hide()
                    ShapeFrameL.Hide()
                    ShapeFrameR.Hide()
                    ShapeFrameU.Hide()
                    ShapeFrameD.Hide()
                End If
                ShapeCenter.Hide()
            Case "Move"
                Dim targetPictureBox As PictureBox = ShapeArrange(shapeIndex).Picture
                ShapeCenter.Left = CInt(targetPictureBox.Left + targetPictureBox.Width / 2 - ShapeCenter.Width / 2)
                ShapeCenter.Top = CInt(targetPictureBox.Top + targetPictureBox.Height / 2 - ShapeCenter.Height / 2)
                ' Adding the marker to PictureBox_Split puts it in the same coordinate space as
                ' the shapes, so the centring above is correct.
                PictureBox_Split.Controls.Add(ShapeCenter)
                ShapeCenter.BackColor = targetPictureBox.BackColor
                ShapeCenter.Show()
                ShapeCenter.BringToFront()
            ' Frame strips lie along the shape's four edges, and each handle is centred on the
            ' middle of its strip. For a shape at (100,50) sized 80x40 with 10x10 handles, the
            ' left handle goes to (95,65).
            Case "Start"
                Try
                    Dim targetPictureBox As PictureBox = ShapeArrange(shapeIndex).Picture
                    ShapeFrameL.Left = targetPictureBox.Left
                    ShapeFrameL.Top = targetPictureBox.Top
                    ShapeFrameL.Height = targetPictureBox.Height
                    ShapeFrameR.Left = targetPictureBox.Right
                    ShapeFrameR.Top = ShapeFrameL.Top
                    ShapeFrameR.Height = ShapeFrameL.Height
                    ShapeFrameU.Top = ShapeFrameL.Top
                    ShapeFrameU.Left = ShapeFrameL.Left
                    ShapeFrameU.Width = targetPictureBox.Width
                    ShapeFrameD.Top = ShapeFrameL.Bottom
                    ShapeFrameD.Left = ShapeFrameU.Left
                    ShapeFrameD.Width = ShapeFrameU.Width
                    ShapeHandleL.Left = CInt(ShapeFrameL.Left - ShapeHandleL.Width / 2)
                    ShapeHandleL.Top = CInt(ShapeFrameL.Top + ShapeFrameL.Height / 2 - ShapeHandleL.Height / 2)
                    ShapeHandleR.Left = CInt(ShapeFrameR.Left - ShapeHandleR.Width / 2)
                    ShapeHandleR.Top = ShapeHandleL.Top
                    ShapeHandleU.Left = CInt(ShapeFrameU.Left + ShapeFrameU.Width / 2 - ShapeHandleU.Width / 2)
                    ShapeHandleU.Top = CInt(ShapeFrameU.Top - ShapeHandleU.Height / 2)
                    ShapeHandleD.Left = ShapeHandleU.Left
                    ShapeHandleD.Top = CInt(ShapeFrameD.Top - ShapeHandleD.Height / 2)
                    PictureBox_Split.Controls.Add(ShapeFrameL)
                    PictureBox_Split.Controls.Add(ShapeFrameR)
                    PictureBox_Split.Controls.Add(ShapeFrameU)
                    PictureBox_Split.Controls.Add(ShapeFrameD)
                    PictureBox_Split.Controls.Add(ShapeHandleL)
                    PictureBox_Split.Controls.Add(ShapeHandleR)
                    PictureBox_Split.Controls.Add(ShapeHandleU)
                    PictureBox_Split.Controls.Add(ShapeHandleD)
                    ShapeFrameL.Show()
                    ShapeFrameR.Show()
                    ShapeFrameU.Show()
                    ShapeFrameD.Show()
                    ShapeHandleL.Show()
                    ShapeHandleR.Show()
                    ShapeHandleU.Show()
                    ShapeHandleD.Show()
                    ShapeFrameL.BringToFront()
                    ShapeFrameR.BringToFront()
                    ShapeFrameU.BringToFront()
                    ShapeFrameD.BringToFront()
                    ShapeHandleL.BringToFront()
                    ShapeHandleR.BringToFront()
                    ShapeHandleU.BringToFront()
                    ShapeHandleD.BringToFront()
                    ' ShapeTargetIndex is set only after every placement succeeds. Any exception,
                    ' such as from a Picture that is Nothing, is caught, and the index keeps its
                    ' earlier value.
                    ShapeTargetIndex = shapeIndex
                Catch ex As Exception

                End Try
            Case "End"

        End Select
    End Sub


    ''' <summary>
    ''' Handle presses share bDrag and ptDragStart with shape moves; here the grab point is in the
    ''' handle's coordinates.
    ''' </summary>
    Private Sub ShapeHandleL_MouseDown(sender As Object, e As MouseEventArgs) Handles ShapeHandleL.MouseDown
        Select Case e.Button
            Case MouseButtons.Left
                If Not bDrag Then
                    bDrag = True
                    ptDragStart = e.Location
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Moves the left handle horizontally, then recomputes the frame from the stored shape so only
    ''' the left edge moves and the right edge stays at ShapeLeft + ShapeWidth. With a fixed aspect
    ''' the height follows the new width about the same vertical centre. Otherwise only the top and
    ''' bottom strips and their handles are adjusted.
    ''' </summary>
    Private Sub ShapeHandleL_MouseMove(sender As Object, e As MouseEventArgs) Handles ShapeHandleL.MouseMove
        Select Case e.Button
            Case MouseButtons.Left
                If bDrag Then
                    Dim targetControl As Control = CType(sender, Control)
                    targetControl.Location = New Point(targetControl.Left + e.X - ptDragStart.X, targetControl.Top)
                    Try
                        With ShapeArrange(ShapeTargetIndex)
                            ' The ratio comes from the stored size, not from the live frame, so
                            ' repeated move events do not build up rounding.
                            Dim R As Single = .ShapeHeight / .ShapeWidth
                            Dim withF As Integer = .ShapeHeight
                            Control_KeepInside(targetControl, "Floor")
                            ' If the handles come closer than ShapeMinSize, the left handle is
                            ' pushed back to exactly that distance from the right one.
                            If ShapeHandleR.Left - ShapeHandleL.Left < ShapeMinSize Then targetControl.Left = ShapeHandleR.Left - ShapeMinSize
                            ShapeFrameL.Left = CInt(targetControl.Left + targetControl.Width / 2)
                            ' A stored shape at left 100 and width 100, with the handle centre at
                            ' 80, gives a new width of 120. If its height was 50 at top 20, the
                            ' fixed-aspect height is 60 and the top becomes 20 - (60-50)/2 = 15.
                            Dim withH As Integer = .ShapeLeft + .ShapeWidth - ShapeFrameL.Left
                            Dim withF2 As Integer = CInt(withH * R)
                            If .IsFixedAspect Then
                                ShapeFrameR.Top = CInt(.ShapeTop - (withF2 - withF) / 2)
                                ShapeFrameR.Height = withF2
                                ShapeFrameL.Top = ShapeFrameR.Top
                                ShapeFrameL.Height = ShapeFrameR.Height
                                ShapeFrameU.Top = ShapeFrameL.Top
                                ShapeFrameU.Left = ShapeFrameL.Left
                                ShapeFrameU.Width = withH
                                ShapeFrameD.Top = ShapeFrameL.Bottom
                                ShapeFrameD.Left = ShapeFrameU.Left
                                ShapeFrameD.Width = ShapeFrameU.Width
                                ShapeHandleU.Left = CInt(ShapeFrameU.Left + ShapeFrameU.Width / 2 - ShapeHandleU.Width / 2)
                                ShapeHandleU.Top = CInt(ShapeFrameU.Top - ShapeHandleU.Height / 2)
                                ShapeHandleD.Left = ShapeHandleU.Left
                                ShapeHandleD.Top = CInt(ShapeFrameD.Top - ShapeHandleD.Height / 2)
                            Else
                                ShapeFrameU.Left = ShapeFrameL.Left
                                ShapeFrameU.Width = withH
                                ShapeFrameD.Left = ShapeFrameU.Left
                                ShapeFrameD.Width = ShapeFrameU.Width
                                ShapeHandleU.Left = CInt(ShapeFrameU.Left + ShapeFrameU.Width / 2 - ShapeHandleU.Width / 2)
                                ShapeHandleD.Left = ShapeHandleU.Left
                            End If
                        End With
                    Catch ex As Exception

                    End Try
                End If
        End Select
    End Sub

    ''' <summary>
    ''' One release handler serves all four handles: it ends the drag and commits the frame as the
    ''' shape's new bounds.
    ''' </summary>
    Private Sub ShapeHandleL_MouseUp(sender As Object, e As MouseEventArgs) Handles ShapeHandleL.MouseUp, ShapeHandleR.MouseUp, ShapeHandleU.MouseUp, ShapeHandleD.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                bDrag = False
                ShapeHandle_Fix()
        End Select
    End Sub

    ''' <summary>
    ''' Takes left, top and height from ShapeFrameL and width from ShapeFrameU, applies them to the
    ''' PictureBox, then clamps it and keeps the clamped position.
    ''' </summary>
    Private Sub ShapeHandle_Fix()
        With ShapeArrange(ShapeTargetIndex)
            .ShapeLeft = ShapeFrameL.Left
            .ShapeTop = ShapeFrameL.Top
            .ShapeWidth = ShapeFrameU.Width
            .ShapeHeight = ShapeFrameL.Height
            .Picture.Left = .ShapeLeft
            .Picture.Top = .ShapeTop
            .Picture.Width = .ShapeWidth
            .Picture.Height = .ShapeHeight
            Control_KeepInside(.Picture, "Floor")
            .ShapeLeft = .Picture.Left
            .ShapeTop = .Picture.Top
            .Picture.Hide()
            ' The region is built from the control's size, so it must be rebuilt after a resize.
            ' The default lineSize is used, and the picture is hidden while this happens and shown
            ' again after.
            Shape_SetRegion(.Picture, .ShapeName)
            .Picture.Show()
            .Status = "Size"
        End With
        ShapeHandle_Init("Clear")
        Shape_Save(ShapeTargetIndex)
    End Sub

    ''' <summary>
    ''' Same press handling as the left handle, shared by the right, top and bottom handles.
    ''' </summary>
    Private Sub ShapeHandleR_MouseDown(sender As Object, e As MouseEventArgs) Handles ShapeHandleR.MouseDown, ShapeHandleU.MouseDown, ShapeHandleD.MouseDown
        Select Case e.Button
            Case MouseButtons.Left
                If Not bDrag Then
                    bDrag = True
                    ptDragStart = e.Location
                End If
        End Select
    End Sub

    ''' <summary>
    ''' 右・上・下のハンドルのドラッグ（左の ShapeHandleL_MouseMove と同じ）：動かした辺だけを動かし、
    ''' 縦横比固定なら他方の長さも合わせて中心を保つ。大きさは保存済みの形から毎回求める。
    ''' </summary>
    Private Sub ShapeHandleRUD_MouseMove(sender As Object, e As MouseEventArgs) Handles ShapeHandleR.MouseMove, ShapeHandleU.MouseMove, ShapeHandleD.MouseMove
        If e.Button <> MouseButtons.Left OrElse Not bDrag Then Exit Sub
        Dim targetControl As Control = CType(sender, Control)
        If sender Is ShapeHandleR Then
            ' The right handle moves only horizontally and the top and bottom handles only
            ' vertically, each by the mouse's offset from the grab point.
            targetControl.Left += e.X - ptDragStart.X
        Else
            targetControl.Top += e.Y - ptDragStart.Y
        End If
        Control_KeepInside(targetControl, "Floor")
        With ShapeArrange(ShapeTargetIndex)
            ' Starts from the stored bounds on every event, so only the edge being dragged
            ' changes.
            Dim l As Integer = .ShapeLeft, t As Integer = .ShapeTop, w As Integer = .ShapeWidth, h As Integer = .ShapeHeight
            If sender Is ShapeHandleR Then
                ' The width runs from the stored left to the handle centre, never below
                ' ShapeMinSize. With a fixed aspect, stored 100x50 at top 20 and a new width of
                ' 120 give h = 6000 \ 100 = 60 and t = 20 - 5 = 15, keeping the vertical centre.
                w = Math.Max(ShapeMinSize, CInt(targetControl.Left + targetControl.Width / 2) - .ShapeLeft)
                If .IsFixedAspect Then h = w * .ShapeHeight \ .ShapeWidth : t = .ShapeTop - (h - .ShapeHeight) \ 2
            Else
                If sender Is ShapeHandleU Then
                    ' The top follows the handle while the bottom stays fixed, and it cannot go
                    ' below the bottom minus ShapeMinSize. With top 20, height 50 and a minimum of
                    ' 10, t is at most 60.
                    t = Math.Min(CInt(targetControl.Top + targetControl.Height / 2), .ShapeTop + .ShapeHeight - ShapeMinSize)
                    h = .ShapeTop + .ShapeHeight - t
                Else
                    ' The bottom follows the handle centre while the top stays fixed, keeping the
                    ' height at least ShapeMinSize.
                    h = Math.Max(ShapeMinSize, CInt(targetControl.Top + targetControl.Height / 2) - .ShapeTop)
                End If
                ' With a fixed aspect, the width follows the new height by integer division, and
                ' the left shifts by half the change to keep the horizontal centre.
                If .IsFixedAspect Then w = h * .ShapeWidth \ .ShapeHeight : l = .ShapeLeft - (w - .ShapeWidth) \ 2
            End If
            ' 枠とハンドルは "Start" と同じ置き方
            ShapeFrameL.SetBounds(l, t, ShapeFrameL.Width, h)
            ShapeFrameR.SetBounds(l + w, t, ShapeFrameR.Width, h)
            ShapeFrameU.SetBounds(l, t, w, ShapeFrameU.Height)
            ShapeFrameD.SetBounds(l, t + h, w, ShapeFrameD.Height)
            ' Each handle is centred on the middle of its edge of the new l, t, w, h box.
            ShapeHandleL.Location = New Point(CInt(l - ShapeHandleL.Width / 2), CInt(t + h / 2 - ShapeHandleL.Height / 2))
            ShapeHandleR.Location = New Point(CInt(l + w - ShapeHandleR.Width / 2), ShapeHandleL.Top)
            ShapeHandleU.Location = New Point(CInt(l + w / 2 - ShapeHandleU.Width / 2), CInt(t - ShapeHandleU.Height / 2))
            ShapeHandleD.Location = New Point(ShapeHandleU.Left, CInt(t + h - ShapeHandleD.Height / 2))
        End With
    End Sub

End Class
