' Shape editing for the floor preview. Each shape is a PictureBox inside PictureBox_Split whose
' Region is cut to an outline or figure by Shape_SetRegion. Dragging a shape moves it, clicking it
' without moving shows frame lines and handles, dragging the left handle resizes it, and
' right-clicking opens a menu. The mouse handlers share bDrag, ptDragStart and ShapeTargetIndex,
' so a drag runs MouseDown, then MouseMove, then MouseUp. Each committed change writes
' ShapeArrange, sets Status to "Move", "Size", "Color" or "Del", and calls Shape_Save with the
' index.
Imports DevClassLib
Imports System.Drawing.Drawing2D
Partial Public Class DevArrangeFloorPreview
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a GraphicsPath for regionType from the control's current size and sets it as the
    ''' control's Region. Callers must resize the control first. A name not listed below returns
    ''' early and leaves the old Region in place.
    ''' </summary>
    Private Sub Shape_SetRegion(ByRef targetControl As Control, ByVal regionType As String, Optional ByVal lineSize As Integer = 0)
        If lineSize <= 0 Then lineSize = DevArrangeFloor_config(0).M90_yobi11  'START（区間）/ STOP（基準点）錘の幅
        Dim targetWidth As Integer = targetControl.Width
        Dim targetHeight As Integer = targetControl.Height
        ' Shapes that use targetLength work on a square of the larger side. For a 100x60 control,
        ' Circle gives an outer ellipse of 100x100 and, with lineSize 5, an inner one at (5,5) of
        ' 90x90; the bottom 40 pixels fall outside the control.
        Dim targetLength As Integer = Math.Max(targetWidth, targetHeight)
        Dim targetSize As Integer, targetHalf As Integer
        Dim myPath As GraphicsPath
        Select Case regionType
            Case "Circle"
                targetSize = targetLength
                targetHalf = Int(targetSize / 2)
                myPath = New GraphicsPath
                myPath.AddEllipse(New Rectangle(0, 0, targetSize, targetSize))
                ' The inner ellipse is inset by lineSize on every side, so the Xor below leaves a
                ' band lineSize pixels thick.
                myPath.AddEllipse(New Rectangle(lineSize, lineSize, targetSize - lineSize * 2, targetSize - lineSize * 2))
            Case "Oval"
                myPath = New GraphicsPath
                myPath.AddEllipse(New Rectangle(0, 0, targetControl.Width, targetControl.Height))
                myPath.AddEllipse(New Rectangle(lineSize, lineSize, targetControl.Width - lineSize * 2, targetControl.Height - lineSize * 2))
            Case "Square"
                targetSize = targetLength
                targetHalf = Int(targetSize / 2)
                myPath = New GraphicsPath
                myPath.AddRectangle(New Rectangle(0, 0, targetSize, targetSize))
                myPath.AddRectangle(New Rectangle(lineSize, lineSize, targetSize - lineSize * 2, targetSize - lineSize * 2))
            Case "Rectangle"
                myPath = New GraphicsPath
                myPath.AddRectangle(New Rectangle(0, 0, targetControl.Width, targetControl.Height))
                myPath.AddRectangle(New Rectangle(lineSize, lineSize, targetControl.Width - lineSize * 2, targetControl.Height - lineSize * 2))
            ' Builds the same path as Circle; the control's bounds decide how much of the circle
            ' shows.
            Case "Semicircle_Up"
                targetSize = targetLength
                targetHalf = Int(targetSize / 2)
                myPath = New GraphicsPath
                myPath.AddEllipse(New Rectangle(0, 0, targetSize, targetSize))
                myPath.AddEllipse(New Rectangle(lineSize, lineSize, targetSize - lineSize * 2, targetSize - lineSize * 2))
            Case "Semicircle_Down"
                targetSize = targetLength
                targetHalf = Int(targetSize / 2)
                myPath = New GraphicsPath
                ' The circle is shifted up by half its size, so only its lower half lies inside
                ' the control.
                myPath.AddEllipse(New Rectangle(0, 0 - targetHalf, targetSize, targetSize))
                myPath.AddEllipse(New Rectangle(lineSize, lineSize - targetHalf, targetSize - lineSize * 2, targetSize - lineSize * 2))
            Case "Semicircle_Left"
                targetSize = targetLength
                targetHalf = Int(targetSize / 2)
                myPath = New GraphicsPath
                myPath.AddEllipse(New Rectangle(0, 0, targetSize, targetSize))
                myPath.AddEllipse(New Rectangle(lineSize, lineSize, targetSize - lineSize * 2, targetSize - lineSize * 2))
            Case "Semicircle_Right"
                targetSize = targetLength
                targetHalf = Int(targetSize / 2)
                myPath = New GraphicsPath
                ' The circle is shifted left by half its size, so only its right half lies inside
                ' the control.
                myPath.AddEllipse(New Rectangle(0 - targetHalf, 0, targetSize, targetSize))
                myPath.AddEllipse(New Rectangle(lineSize - targetHalf, lineSize, targetSize - lineSize * 2, targetSize - lineSize * 2))
            Case "Sector_UpLeft"
                ' The ellipse is twice the larger side, so a square control of that side holds one
                ' quarter of it. Here the ellipse sits at (0,0), leaving its upper-left quarter
                ' inside.
                targetSize = targetLength * 2
                targetHalf = Int(targetSize / 2)
                myPath = New GraphicsPath
                myPath.AddEllipse(New Rectangle(0, 0, targetSize, targetSize))
                myPath.AddEllipse(New Rectangle(lineSize, lineSize, targetSize - lineSize * 2, targetSize - lineSize * 2))
            Case "Sector_UpRight"
                targetSize = targetLength * 2
                targetHalf = Int(targetSize / 2)
                myPath = New GraphicsPath
                ' With targetHalf equal to targetLength, a 50x50 control gets a 100x100 ellipse at
                ' (-50,0), so the control holds its upper-right quarter.
                myPath.AddEllipse(New Rectangle(0 - targetHalf, 0, targetSize, targetSize))
                myPath.AddEllipse(New Rectangle(lineSize - targetHalf, lineSize, targetSize - lineSize * 2, targetSize - lineSize * 2))
            Case "Sector_DownLeft"
                targetSize = targetLength * 2
                targetHalf = Int(targetSize / 2)
                myPath = New GraphicsPath
                myPath.AddEllipse(New Rectangle(0, 0 - targetHalf, targetSize, targetSize))
                myPath.AddEllipse(New Rectangle(lineSize, lineSize - targetHalf, targetSize - lineSize * 2, targetSize - lineSize * 2))
            Case "Sector_DownRight"
                targetSize = targetLength * 2
                targetHalf = Int(targetSize / 2)
                myPath = New GraphicsPath
                myPath.AddEllipse(New Rectangle(0 - targetHalf, 0 - targetHalf, targetSize, targetSize))
                myPath.AddEllipse(New Rectangle(lineSize - targetHalf, lineSize - targetHalf, targetSize - lineSize * 2, targetSize - lineSize * 2))
            Case "Triangle"
                ' The points are the apex at the top center and the two bottom corners. Each
                ' Double product is converted to Integer when the Point is built.
                Dim myPoints() As Point = {New Point(targetWidth * 0.5, targetHeight * 0), New Point(targetWidth * 1, targetHeight * 1), New Point(targetWidth * 0, targetHeight * 1)}
                Dim myTypes() As Byte = {1, 1, 1}
                myPath = New GraphicsPath(myPoints, myTypes)
            Case "Star"
                ' Ten points alternate between outer tips and inner corners, given as fractions of
                ' the width and height, so the star stretches with the control.
                Dim myPoints() As Point = {New Point(targetWidth * 0.5, targetHeight * 0),
                                           New Point(targetWidth * 0.612, targetHeight * 0.346),
                                           New Point(targetWidth * 0.976, targetHeight * 0.346),
                                           New Point(targetWidth * 0.682, targetHeight * 0.56),
                                           New Point(targetWidth * 0.794, targetHeight * 0.905),
                                           New Point(targetWidth * 0.5, targetHeight * 0.691),
                                           New Point(targetWidth * 0.206, targetHeight * 0.905),
                                           New Point(targetWidth * 0.318, targetHeight * 0.559),
                                           New Point(targetWidth * 0.024, targetHeight * 0.346),
                                           New Point(targetWidth * 0.388, targetHeight * 0.346)}
                Dim myTypes() As Byte = {1, 1, 1, 1, 1, 1, 1, 1, 1, 1}
                myPath = New GraphicsPath(myPoints, myTypes)
            Case "Arrow"
                ' Seven points outline the arrow as fractions of the width and height, tracing one
                ' closed polygon.
                Dim myPoints() As Point = {New Point(targetWidth * 0.3, targetHeight * 0.4),
                                           New Point(targetWidth * 0, targetHeight * 1),
                                           New Point(targetWidth * 0.6, targetHeight * 0.7),
                                           New Point(targetWidth * 0.5, targetHeight * 0.6),
                                           New Point(targetWidth * 1, targetHeight * 0.1),
                                           New Point(targetWidth * 0.9, targetHeight * 0),
                                           New Point(targetWidth * 0.4, targetHeight * 0.5)}
                Dim myTypes() As Byte = {1, 1, 1, 1, 1, 1, 1}
                myPath = New GraphicsPath(myPoints, myTypes)
            Case "Ring"
                ' Width and height are forced to the larger side. The inner ellipse is inset 10%
                ' and scaled to 80%, so the band is a tenth of the diameter and lineSize is not
                ' used.
                targetSize = targetLength
                targetWidth = targetLength
                targetHeight = targetLength
                myPath = New GraphicsPath
                myPath.AddEllipse(New Rectangle(0, 0, targetWidth, targetHeight))
                myPath.AddEllipse(New Rectangle(targetWidth * 0.1, targetHeight * 0.1, targetWidth * 0.8, targetHeight * 0.8))
            Case "DoubleRing"
                targetSize = targetLength
                targetWidth = targetLength
                targetHeight = targetLength
                myPath = New GraphicsPath
                myPath.AddEllipse(New Rectangle(0, 0, targetWidth, targetHeight))
                ' Four nested ellipses Xor into two bands. For a diameter of 100, one band runs 0
                ' to 7 pixels in from the edge and the other 15 to 22.
                myPath.AddEllipse(New Rectangle(targetWidth * 0.07, targetHeight * 0.07, targetWidth * 0.86, targetHeight * 0.86))
                myPath.AddEllipse(New Rectangle(targetWidth * 0.15, targetHeight * 0.15, targetWidth * 0.7, targetHeight * 0.7))
                myPath.AddEllipse(New Rectangle(targetWidth * 0.22, targetHeight * 0.22, targetWidth * 0.56, targetHeight * 0.56))
            Case Else
                Exit Sub
        End Select
        ' Closes the last figure so the polygon shapes form closed outlines before they are split
        ' into subpaths.
        myPath.CloseFigure()
        ' Mono の New Region(path) は Alternate の塗りを見ず外側の図形を塗りつぶすため、図形を一つずつ Xor して内側を抜く
        Dim shapeRegion As New Region(New Rectangle(0, 0, 0, 0))
        Dim pathIterator As New GraphicsPathIterator(myPath), subPath As New GraphicsPath
        ' Each pass copies one figure into subPath and Xors it into the region, so regions inside
        ' an even number of figures become transparent.
        For i As Integer = 1 To pathIterator.SubpathCount
            pathIterator.NextSubpath(subPath, False)
            shapeRegion.Xor(subPath)
        Next
        ' From here on, mouse input and painting only reach the control inside this region.
        targetControl.Region = shapeRegion
    End Sub

    ''' <summary>
    ''' Selects a shape and, on a left press, starts a move drag. The right button does nothing
    ''' here; its menu opens on MouseUp.
    ''' </summary>
    Private Sub PicShape_MouseDown(sender As Object, e As MouseEventArgs)
        Dim temp_pic = DirectCast(sender, PictureBox)
        ' The index is the number after "PicShape" in the control name, e.g. "PicShape12" gives
        ' 12; Val gives 0 when there is none. The handles resize the ShapeTargetIndex shape, so
        ' pressing another shape takes them away.
        If ShapeHandleL.Visible AndAlso Val(temp_pic.Name.Replace("PicShape", "")) <> ShapeTargetIndex Then ShapeHandle_Init("Clear", -1)
        ' A shape that has no number after "PicShape" in its name gets index 0.
        ShapeTargetIndex = Val(temp_pic.Name.Replace("PicShape", ""))
        With e
            Select Case .Button
                Case MouseButtons.Left
                    ' Dragging shapes is allowed only when R_SplitRatio is exactly 1.0.
                    If R_SplitRatio <> 1.0 Then Exit Sub
                    If bDrag Then Exit Sub
                    bDrag = True
                    ' Stores the grab point in the picture's own coordinates; MouseMove uses it to
                    ' keep that point under the cursor.
                    ptDragStart = .Location
                    ShapeHandle_Init("Clear", -1)
                    ' Shows ShapeCenter on the shape's center as the drag marker.
                    ShapeHandle_Init("Move", ShapeTargetIndex)
                Case MouseButtons.Right
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Moves the dragged picture while the left button is held and bDrag is set.
    ''' </summary>
    Private Sub PicShape_MouseMove(sender As Object, e As MouseEventArgs)
        With e
            Select Case .Button
                Case MouseButtons.Left
                    If R_SplitRatio <> 1.0 Then Exit Sub
                    If Not (bDrag) Then Exit Sub
                    Dim temp_pic1 As PictureBox = sender
                    ' e.X is relative to the picture, which moves with each event, so adding e.X -
                    ' ptDragStart.X shifts the picture by the cursor's movement since the last
                    ' event.
                    temp_pic1.Location = New Point(temp_pic1.Left + .X - ptDragStart.X, temp_pic1.Top + .Y - ptDragStart.Y)
                    ' Keeps the ShapeCenter marker centered on the moving picture.
                    ShapeCenter.Left = temp_pic1.Left + temp_pic1.Width / 2 - ShapeCenter.Width / 2
                    ShapeCenter.Top = temp_pic1.Top + temp_pic1.Height / 2 - ShapeCenter.Height / 2
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Ends a move drag on the left button, or opens the shape menu on the right button.
    ''' </summary>
    Private Sub PicShape_MouseUp(sender As Object, e As MouseEventArgs)
        Dim temp_pic As PictureBox = sender
        ShapeTargetIndex = Val(temp_pic.Name.Replace("PicShape", ""))
        With e
            Select Case .Button
                Case MouseButtons.Left
                    If R_SplitRatio <> 1.0 Then Exit Sub
                    bDrag = False
                    ShapeHandle_Init("Clear", -1)
                    ' The clamp runs before the comparison, so the position compared and saved is
                    ' the one kept on screen.
                    Control_KeepInside(temp_pic)
                    Dim IdxChanged As Boolean = False
                    ' An unchanged position means the press was a click rather than a drag. The
                    ' click path shows the resize handles and does not save.
                    If temp_pic.Left = ShapeArrange(ShapeTargetIndex).ShapeLeft And temp_pic.Top = ShapeArrange(ShapeTargetIndex).ShapeTop Then
                        IdxChanged = True
                    Else
                        ShapeArrange(ShapeTargetIndex).ShapeLeft = temp_pic.Left
                        ShapeArrange(ShapeTargetIndex).ShapeTop = temp_pic.Top
                        ShapeArrange(ShapeTargetIndex).Status = "Move"
                        Shape_Save(ShapeTargetIndex)
                    End If
                    If IdxChanged Then
                        ShapeHandle_Init("Start", ShapeTargetIndex)
                    End If
                ' The menu is rebuilt on each right-click. ShapeMenu_ItemClicked matches these
                ' exact texts, so both places must change together.
                Case MouseButtons.Right
                    ShapeMenu.Items.Clear()
                    If ShapeHandleL.Visible Then
                        ' Offered only while the resize handles are shown.
                        ShapeMenu.Items.Add("サイズ変更中止")
                    End If
                    ShapeMenu.Items.Add("色変更")
                    ShapeMenu.Items.Add(New ToolStripSeparator)
                    ShapeMenu.Items.Add("削除")
                    ShapeMenu.Show(Cursor.Position)
            End Select
        End With
    End Sub

    ''' <summary>
    ''' In "Floor" mode, moves a control so that at least half its width and half its height stay
    ''' inside PictureBox_Split. Any other mode does nothing.
    ''' </summary>
    Private Sub Control_KeepInside(ByRef targetCtrl As Control, Optional ByVal mode As String = "Floor")
        Select Case mode
            Case "Floor"
                ' For example, with PictureBox_Split 400 wide, a 100-wide control is limited to
                ' Left from -50 to 350, so Left 380 becomes 350.
                If targetCtrl.Left < -targetCtrl.Width / 2 Then
                    targetCtrl.Left = -targetCtrl.Width / 2
                End If
                If targetCtrl.Left > PictureBox_Split.Width - targetCtrl.Width / 2 Then
                    targetCtrl.Left = PictureBox_Split.Width - targetCtrl.Width / 2
                End If

                If targetCtrl.Top < -targetCtrl.Height / 2 Then
                    targetCtrl.Top = -targetCtrl.Height / 2
                End If
                ' Testing Bottom > height + H/2 is the same as Top > height - H/2, which is the
                ' limit that is then set.
                If targetCtrl.Bottom > PictureBox_Split.Height + targetCtrl.Height / 2 Then
                    targetCtrl.Top = PictureBox_Split.Height - targetCtrl.Height / 2
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Runs the menu item whose text was clicked, on the shape at ShapeTargetIndex.
    ''' </summary>
    Private Sub ShapeMenu_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ShapeMenu.ItemClicked
        Select Case e.ClickedItem.Text
            Case "サイズ変更中止"
                ShapeHandle_Init("Clear", -1)
            Case "色変更"
                Dim tmp_Color As Color = ShapeArrange(ShapeTargetIndex).Picture.BackColor
                ' The dialog starts with the shape's current color. Its result is read from
                ' Ret_BackColor and Ret_Status after it closes.
                Dim dlg As New ColorDialog("", "", tmp_Color, tmp_Color, True)
                dlg.ShowDialog()
                Dim rtnColor As Color = dlg.Ret_BackColor
                Dim rtnStatus As String = dlg.Ret_Status
                dlg.Close()
                If rtnStatus = "OK" Then
                    ' Saves nothing when the user confirms the same color.
                    If rtnColor = tmp_Color Then Exit Sub
                    ShapeArrange(ShapeTargetIndex).Picture.BackColor = rtnColor
                    ' Stores the color as HTML text: "#RRGGBB", or a name for known colors.
                    ShapeArrange(ShapeTargetIndex).ShapeColor = ColorTranslator.ToHtml(rtnColor)
                    ShapeArrange(ShapeTargetIndex).Status = "Color"
                    Shape_Save(ShapeTargetIndex)
                End If

            Case "削除"
                ShapeHandle_Init("Clear", -1)
                With ShapeArrange(ShapeTargetIndex)
                    ' Removes the picture from the form and stores Nothing in the entry. "Del"
                    ' then tells Shape_Save that the shape has been deleted.
                    PictureBox_Split.Controls.Remove(.Picture)
                    .Picture = Nothing
                    .Status = "Del"
                    Shape_Save(ShapeTargetIndex)
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Shows or hides the editing overlays. "Clear" hides all of them, "Move" shows the center
    ''' marker, and "Start" draws the frame and handles around the shape at shapeIndex. "End" does
    ''' nothing.
    ''' </summary>
    Private Sub ShapeHandle_Init(ByVal mode As String, Optional ByVal shapeIndex As Integer = -1)
        Select Case mode
            Case "Clear"
                ' Frames and handles are always shown and hidden together, so checking
                ' ShapeHandleL is enough to know their state.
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
                Dim targetPic As PictureBox = ShapeArrange(shapeIndex).Picture
                ShapeCenter.Left = targetPic.Left + targetPic.Width / 2 - ShapeCenter.Width / 2
                ShapeCenter.Top = targetPic.Top + targetPic.Height / 2 - ShapeCenter.Height / 2
                ' Adding the marker to PictureBox_Split puts it in the same coordinate space as
                ' the shape pictures.
                PictureBox_Split.Controls.Add(ShapeCenter)
                ShapeCenter.BackColor = targetPic.BackColor
                ShapeCenter.Show()
                ShapeCenter.BringToFront()
            Case "Start"
                Try
                    Dim targetPic As PictureBox = ShapeArrange(shapeIndex).Picture

                    ' The four frame controls outline the picture's bounds: left edge, right edge,
                    ' top edge and bottom edge.
                    ShapeFrameL.Left = targetPic.Left
                    ShapeFrameL.Top = targetPic.Top
                    ShapeFrameL.Height = targetPic.Height
                    ShapeFrameR.Left = targetPic.Right
                    ShapeFrameR.Top = ShapeFrameL.Top
                    ShapeFrameR.Height = ShapeFrameL.Height
                    ShapeFrameU.Top = ShapeFrameL.Top
                    ShapeFrameU.Left = ShapeFrameL.Left
                    ShapeFrameU.Width = targetPic.Width
                    ShapeFrameD.Top = ShapeFrameL.Bottom
                    ShapeFrameD.Left = ShapeFrameU.Left
                    ShapeFrameD.Width = ShapeFrameU.Width
                    ' Each handle is centered on the midpoint of its frame side.
                    ShapeHandleL.Left = ShapeFrameL.Left - ShapeHandleL.Width / 2
                    ShapeHandleL.Top = ShapeFrameL.Top + ShapeFrameL.Height / 2 - ShapeHandleL.Height / 2
                    ShapeHandleR.Left = ShapeFrameR.Left - ShapeHandleR.Width / 2
                    ShapeHandleR.Top = ShapeHandleL.Top
                    ShapeHandleU.Left = ShapeFrameU.Left + ShapeFrameU.Width / 2 - ShapeHandleU.Width / 2
                    ShapeHandleU.Top = ShapeFrameU.Top - ShapeHandleU.Height / 2
                    ShapeHandleD.Left = ShapeHandleU.Left
                    ShapeHandleD.Top = ShapeFrameD.Top - ShapeHandleD.Height / 2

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

                    ' Frames are brought to front before handles, so the handles stay on top where
                    ' they overlap.
                    ShapeFrameL.BringToFront()
                    ShapeFrameR.BringToFront()
                    ShapeFrameU.BringToFront()
                    ShapeFrameD.BringToFront()
                    ShapeHandleL.BringToFront()
                    ShapeHandleR.BringToFront()
                    ShapeHandleU.BringToFront()
                    ShapeHandleD.BringToFront()

                    ' ShapeTargetIndex is set only when every step above succeeded, because any
                    ' exception skips the rest of this branch.
                    ShapeTargetIndex = shapeIndex
                Catch ex As Exception

                End Try
            Case "End"
        End Select
    End Sub

    ''' <summary>
    ''' Starts a left-handle drag, recording the grab point within the handle.
    ''' </summary>
    Private Sub ShapeHandleL_MouseDown(sender As Object, e As MouseEventArgs) Handles ShapeHandleL.MouseDown
        With e
            Select Case .Button
                Case MouseButtons.Left
                    If bDrag Then Exit Sub
                    bDrag = True
                    ptDragStart = .Location
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Drags the left handle horizontally. The shape's right edge stays fixed, and the frame
    ''' previews the new size.
    ''' </summary>
    Private Sub ShapeHandleL_MouseMove(sender As Object, e As MouseEventArgs) Handles ShapeHandleL.MouseMove
        With e
            Select Case .Button
                Case MouseButtons.Left
                    If bDrag = False Then Exit Sub
                    Dim temp_lbl As Control = sender
                    temp_lbl.Location = New Point(temp_lbl.Left + .X - ptDragStart.X, temp_lbl.Top)

                    Try
                        With ShapeArrange(ShapeTargetIndex)
                            Dim tmp_ratio As Single = .ShapeHeight / .ShapeWidth '縦横比
                            Dim tmp_Height As Integer = .ShapeHeight
                            ' Keeps the handle at least half inside PictureBox_Split.
                            Control_KeepInside(temp_lbl, "Floor")
                            ' Keeps the distance between the left and right handles at least
                            ' ShapeMinSize by pulling the left handle back.
                            If ShapeHandleR.Left - ShapeHandleL.Left < ShapeMinSize Then
                                temp_lbl.Left = ShapeHandleR.Left - ShapeMinSize
                            End If
                            ' The frame's left edge follows the handle's center.
                            ShapeFrameL.Left = temp_lbl.Left + temp_lbl.Width / 2
                            ' The new width is the fixed right edge, ShapeLeft + ShapeWidth, minus
                            ' the new left edge.
                            Dim tmp_Width As Integer = .ShapeLeft + .ShapeWidth - ShapeFrameL.Left
                            Dim tmp_Height2 As Integer = CInt(tmp_Width * tmp_ratio)
                            If .IsFixedAspect Then
                                ' The height follows the width's ratio and grows equally above and
                                ' below. For a 100x50 shape at (200,100), moving the left edge to
                                ' 180 gives width 120, height 60 and top 95. The left and right
                                ' handles keep their vertical center, so their Top is left
                                ' unchanged.
                                ShapeFrameR.Top = .ShapeTop - (tmp_Height2 - tmp_Height) / 2
                                ShapeFrameR.Height = tmp_Height2
                                ShapeFrameL.Top = ShapeFrameR.Top
                                ShapeFrameL.Height = ShapeFrameR.Height
                                ShapeFrameU.Top = ShapeFrameL.Top
                                ShapeFrameU.Left = ShapeFrameL.Left
                                ShapeFrameU.Width = tmp_Width
                                ShapeFrameD.Top = ShapeFrameL.Bottom
                                ShapeFrameD.Left = ShapeFrameU.Left
                                ShapeFrameD.Width = ShapeFrameU.Width
                                ShapeHandleU.Left = ShapeFrameU.Left + ShapeFrameU.Width / 2 - ShapeHandleU.Width / 2
                                ShapeHandleU.Top = ShapeFrameU.Top - ShapeHandleU.Height / 2
                                ShapeHandleD.Left = ShapeHandleU.Left
                                ShapeHandleD.Top = ShapeFrameD.Top - ShapeHandleD.Height / 2
                            Else
                                ' Without a fixed aspect, only the horizontal frame parts and the
                                ' top and bottom handles move.
                                ShapeFrameU.Left = ShapeFrameL.Left
                                ShapeFrameU.Width = tmp_Width
                                ShapeFrameD.Left = ShapeFrameU.Left
                                ShapeFrameD.Width = ShapeFrameU.Width
                                ShapeHandleU.Left = ShapeFrameU.Left + ShapeFrameU.Width / 2 - ShapeHandleU.Width / 2
                                ShapeHandleD.Left = ShapeHandleU.Left
                            End If
                        End With
                    Catch ex As Exception

                    End Try

            End Select
        End With
    End Sub

    ''' <summary>
    ''' Ends a handle drag from either side and commits the frame as the new size.
    ''' </summary>
    Private Sub ShapeHandleL_MouseUp(sender As Object, e As MouseEventArgs) Handles ShapeHandleL.MouseUp, ShapeHandleR.MouseUp
        With e
            Select Case .Button
                Case MouseButtons.Left
                    bDrag = False
                    ShapeHandle_Fix()
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Copies the frame geometry into ShapeArrange and the picture, then rebuilds the region and
    ''' saves with "Size".
    ''' </summary>
    Private Sub ShapeHandle_Fix()
        With ShapeArrange(ShapeTargetIndex)
            ' The left frame gives position and height, and the top frame gives width.
            .ShapeLeft = ShapeFrameL.Left
            .ShapeTop = ShapeFrameL.Top
            .ShapeWidth = ShapeFrameU.Width
            .ShapeHeight = ShapeFrameL.Height
            .Picture.Left = .ShapeLeft
            .Picture.Top = .ShapeTop
            .Picture.Width = .ShapeWidth
            .Picture.Height = .ShapeHeight
            Control_KeepInside(.Picture)
            ' Reads the position back after the clamp. The clamp only moves the picture, so width
            ' and height stay as set.
            .ShapeLeft = .Picture.Left
            .ShapeTop = .Picture.Top
            .Picture.Hide()
            ' The region is rebuilt after the resize because Shape_SetRegion measures the
            ' control's current size. ShapeName must be one of its case names for the region to
            ' follow the new size.
            Shape_SetRegion(.Picture, .ShapeName)
            .Picture.Show()
            .Status = "Size"
            ShapeHandle_Init("Clear", -1)
            Shape_Save(ShapeTargetIndex)
        End With

    End Sub

    ''' <summary>
    ''' Starts a right-handle drag. bDrag and ptDragStart are the same fields the shape drag and the
    ''' left handle use, so only one drag can run at a time.
    ''' </summary>
    Private Sub ShapeHandleR_MouseDown(sender As Object, e As MouseEventArgs) Handles ShapeHandleR.MouseDown
        With e
            Select Case .Button
                Case MouseButtons.Left
                    If bDrag Then Exit Sub
                    bDrag = True
                    ptDragStart = .Location
            End Select
        End With
    End Sub

End Class
