' Renders a floor-plan image at 100% scale and overlays department outlines, department name
' labels and device icons on it, then handles the mouse and menu actions on those icons.
' Disp_DiagramSplit loads the image and sets R_SplitRatio and R_SplitName. Depart_Square and
' Disp_DiagramIcon then position their overlays in pixel coordinates scaled by that ratio or
' placed inside PictureBox_Split. Clicking an icon records its index in Icon_Pos and its tag. The
' context menu, double-click and drag handlers then act on that icon, and deleting an icon removes
' its M01_DevArrange row and hides the icon.
Imports DevClassLib

Partial Public Class DevStokFloorPreview
    Inherits Form

    ''' <summary>
    ''' Loads the image at w_Path into PictureBox_Split through the colour matrix ia. With mode
    ''' "Load", it first measures the fit-to-box scale and offers it as a zoom choice, then resets
    ''' the view to the actual size. Any exception, such as an unreadable or empty path, is reported
    ''' as "no drawing selected" and leaves the current picture untouched.
    ''' </summary>
    Private Sub Disp_DiagramSplit(ByVal w_Path As String, Optional ByVal mode As String = "")

        ' The first four diagonal values come from the saved R_MATRIX settings and the fifth from
        ' the diagram config, so every later draw through ia uses these colour weights.
        cm.Matrix00 = Val(R_MATRIX00)
        cm.Matrix11 = Val(R_MATRIX11)
        cm.Matrix22 = Val(R_MATRIX22)
        cm.Matrix33 = Val(R_MATRIX33)
        cm.Matrix44 = Val(Diagram_config(0).M90_yobi38)

        ia.SetColorMatrix(cm)

        Cmb_MATRIX00.SelectedIndex = Cmb_MATRIX00.FindStringExact(R_MATRIX00)
        Cmb_MATRIX11.SelectedIndex = Cmb_MATRIX00.FindStringExact(R_MATRIX11)
        Cmb_MATRIX22.SelectedIndex = Cmb_MATRIX00.FindStringExact(R_MATRIX22)
        Cmb_MATRIX33.SelectedIndex = Cmb_MATRIX00.FindStringExact(R_MATRIX33)

        Try

            ' The image is loaded before the mode check, so a failed load skips both the resize
            ' and the redraw.
            Dim img2 As Image = CreateImage(w_Path)
            If mode = "Load" Then
                R_SplitWidth = img2.Width
                R_SplitHeight = img2.Height
                Dim pbar2 As Single
                pbar2 = PictureBox_Split.Width / PictureBox_Split.Height
                '↓画像の縦横比を計算↓
                Dim gazo2 As Single
                gazo2 = R_SplitWidth / R_SplitHeight
                'Zoomは比が同じ時にちょうどぴったり、もしくは両サイドのどちらかが隙間ができてしまい、ストレッチは全てぴったり埋まるが倍率が異なる場合の歪みが生じます。
                PictureBox_Split.SizeMode = PictureBoxSizeMode.Zoom
                ' When the image is wider in proportion than the box, the height shrinks;
                ' otherwise the width shrinks. For example, a box of 800x600 (ratio 1.33) and an
                ' image of 2000x1000 (ratio 2.0) give a height of 800/2.0 = 400, so the box
                ' becomes 800x400.
                If gazo2 > pbar2 Then
                    PictureBox_Split.Height = CInt(PictureBox_Split.Width / gazo2)
                Else
                    PictureBox_Split.Width = CInt(PictureBox_Split.Height * gazo2)
                End If

                ' The fit scale is box width over image width; in the example 800/2000 = 0.4
                ' becomes "40.0%". The entry is added only once, however often the file is loaded.
                R_SplitRatio = CDbl(PictureBox_Split.Width / R_SplitWidth)
                Dim DispScaleName2 As String = (100 * R_SplitRatio).ToString("0.0") & "%"
                If Not Cmb_DispScaling.Items.Contains(DispScaleName2) Then
                    Cmb_DispScaling.Items.Add(DispScaleName2)
                End If

                ' The fit scale is only offered in the zoom combo. The view itself always opens at
                ' 1:1 with the box sized to the full image, which the drag and fine-adjust actions
                ' require.
                R_SplitRatio = 1.0
                PictureBox_Split.Width = R_SplitWidth
                PictureBox_Split.Height = R_SplitHeight
                Cmb_DispScaling.Text = "100%"

            End If

            Dim Oldfilename_1 As String()

            ' The file name is the last backslash-separated segment. A path with no backslash
            ' yields the whole string, which is then used as the department lookup key.
            Oldfilename_1 = w_Path.Split("\")
            Dim MaxIndex2 As Integer
            MaxIndex2 = Oldfilename_1.Length
            R_SplitName = Oldfilename_1(MaxIndex2 - 1)

            '下記で図面全体（分割したもの）を拡大したItemに移しこむ
            Dim bmp2 As Bitmap = New Bitmap(PictureBox_Split.Width, PictureBox_Split.Height)
            Dim g2 As Graphics = Graphics.FromImage(bmp2)                              'Panel用

            ' The image is drawn from the origin, scaled by R_SplitRatio, with ia applying the
            ' colour matrix. At a ratio of 1.0 it fills the new bitmap exactly.
            g2.DrawImage(img2, New Rectangle(0, 0, CInt(img2.Width * R_SplitRatio), CInt(img2.Height * R_SplitRatio)), 0, 0, img2.Width, img2.Height, GraphicsUnit.Pixel, ia)

            ' The previous bitmap is disposed only after the new one is assigned, so the control
            ' never holds a disposed image.
            Dim oldImg2 As Image = PictureBox_Split.Image
            PictureBox_Split.Image = bmp2
            If oldImg2 IsNot Nothing Then oldImg2.Dispose()

            img2.Dispose()
            g2.Dispose()
            Panel_Base2.Controls.Add(PictureBox_Split)

        Catch ex As Exception
            MsgBox("図面が選択されていません。", vbOKOnly, Me.Name)
            Exit Sub
        End Try


    End Sub

    ''' <summary>
    ''' Fetches the departments for the current drawing and turns each stored rectangle into pixel
    ''' bounds at the current ratio. It then lays out the four edge boxes and a label per department
    ''' through Depart_Square_Main. If no department is found, nothing is changed.
    ''' </summary>
    Private Sub Depart_Square()

        Dim CL_Depart As New ClassDepart
        Dim Genformname As String = ""
        Dim GenDepartCode As String = ""
        Dim SplitName As String = R_SplitName
        ' Mode 17 queries by drawing name. An "NG" result stops before any array or control is
        ' touched.
        If CL_Depart.DepartSelect(CType(17, Short), Genformname, GenDepartCode, SplitName) = "NG" Then
            MsgBox("図面「" & R_SplitName & "」の部署はありません。")
            Exit Sub
        End If

        R_SplitDepartCnt = CL_Depart.Depart_Cnt
        ' Depart_Cnt is the last index, not a count, so a single department gives Depart_Cnt = 0
        ' and the loop runs once.
        For count_i As Integer = 0 To CL_Depart.Depart_Cnt
            ' With no bracket setting the label reads "code name". Otherwise the first two
            ' characters of M90_yobi43 wrap the name, for example "(" and ")" give "code(name)".
            If Trim(Diagram_config(0).M90_yobi43) = "" Then
                R_SplitDepart(count_i) = CL_Depart.Back_Depart(count_i).M10_DepartCode & " " & CL_Depart.Back_Depart(count_i).M10_DepartName
            Else
                Dim bra21 As String = Mid(Diagram_config(0).M90_yobi43, 1, 1)
                Dim bra22 As String = Mid(Diagram_config(0).M90_yobi43, 2, 1)
                R_SplitDepart(count_i) = CL_Depart.Back_Depart(count_i).M10_DepartCode & bra21 & CL_Depart.Back_Depart(count_i).M10_DepartName & bra22
            End If

            Dim SplitStr1 As String()
            Dim SplitStr2 As String()

            ' M10_yobi4 holds "left|top|width|height" and M10_yobi5 holds a "left|top" offset.
            ' Fewer fields than that throws an out-of-range error here.
            SplitStr1 = CL_Depart.Back_Depart(count_i).M10_yobi4.Split("|")
            SplitStr2 = CL_Depart.Back_Depart(count_i).M10_yobi5.Split("|")
            R_Splitleft(count_i) = Val(SplitStr2(0))
            R_SplitTop(count_i) = Val(SplitStr2(1))

            ' For example, yobi4 "10|20|100|50" and yobi5 "5|5" at a ratio of 1.0 give left 15,
            ' width 100, right 115, top 25, height 50 and bottom 75.
            PicBox_DepartSquare_Left(count_i) = CInt((Val(SplitStr1(0)) + Val(SplitStr2(0))) * R_SplitRatio)
            PicBox_DepartSquare_Width(count_i) = CInt(Val(SplitStr1(2)) * R_SplitRatio)
            PicBox_DepartSquare_Left_Wid(count_i) = PicBox_DepartSquare_Left(count_i) + PicBox_DepartSquare_Width(count_i)
            PicBox_DepartSquare_Top(count_i) = CInt((Val(SplitStr1(1)) + Val(SplitStr2(1))) * R_SplitRatio)
            PicBox_DepartSquare_Height(count_i) = CInt(Val(SplitStr1(3)) * R_SplitRatio)
            PicBox_DepartSquare_Top_Hig(count_i) = PicBox_DepartSquare_Top(count_i) + PicBox_DepartSquare_Height(count_i)

            Label_Depart(count_i).Text = R_SplitDepart(count_i)
            Label_Depart(count_i).AutoSize = True

        Next

        ' A -1 for both positions and zero offsets places every box exactly at the stored pixel
        ' bounds.
        Depart_Square_Main(CL_Depart.Depart_Cnt, -1, -1, 0, 0)

        ' A zero line width (yobi33) or a zero font size (yobi42) means outlines are hidden
        ' entirely, which matches the early exits in Depart_Square_Main.
        If R_M90_yobi33 = 0 Or R_M90_yobi42 = 0 Then
        Else
            ' Each department owns four consecutive edge boxes, at indexes i*4 to i*4+3, so the
            ' last index shown is Depart_Cnt*4+3.
            For count_i As Integer = 0 To CL_Depart.Depart_Cnt * 4 + 3
                Call PicBox_DepartSquare(count_i).Show()
                PictureBox_Split.Controls.Add(PicBox_DepartSquare(count_i)) '1番目：手前
            Next
            For count_i As Integer = 0 To CL_Depart.Depart_Cnt
                Call Label_Depart(count_i).Show()
                PictureBox_Split.Controls.Add(Label_Depart(count_i)) '2番目：背面
                Label_Depart(count_i).BringToFront()

            Next
        End If

        Dim Font_size As Integer
        If Val(Diagram_config(0).M90_yobi40) = 0 Then
            Font_size = 9
        Else
            Font_size = CInt(Val(Diagram_config(0).M90_yobi40))
        End If
        Dim myFont As New Font(Trim(Diagram_config(0).M90_yobi39), Font_size, FontStyle.Regular)
        myFont.Dispose()

        Label_Diagram.Hide()
        ' The title shows the drawing's file name taken from the path in Disp_DiagramSplit.
        Me.Text = "棚卸管理（フロア図面：棚卸チェック) - " & R_SplitName

        CL_Depart = Nothing

    End Sub
    ''' <summary>
    ''' Lays out every department that has label text as four thin boxes forming a rectangle
    ''' outline, with the label at its top-left corner. para_XPosZen and para_YPosZen shift the
    ''' layout, and a position of -1 keeps the left, top and left edges at the stored coordinates.
    ''' </summary>
    Private Sub Depart_Square_Main(ByVal para_cnt As Integer, ByVal para_XPos As Integer, ByVal para_YPos As Integer, ByVal para_XPosZen As Integer, ByVal para_YPosZen As Integer)


        ' A font size of zero or a line width of zero leaves the existing outlines unchanged.
        If R_M90_yobi42 = 0 Then
            Exit Sub
        Else
        End If
        Dim Font_size As Integer = R_M90_yobi42

        Dim myFont2 As New Font(Trim(Diagram_config(0).M90_yobi41), Font_size, FontStyle.Regular)

        If R_M90_yobi33 = 0 Then
            Exit Sub
        Else
        End If

        Dim Depart_Square_Width As Integer = R_M90_yobi33
        ' The loop covers a fixed 100 slots rather than Depart_Cnt, so the label array needs 100
        ' entries and the box array 400. Blank labels mark unused slots.
        For i As Integer = 0 To 99

            If Trim(Label_Depart(i).Text) = "" Then
                Continue For
            End If
            Label_Depart(i).Font = myFont2
            Label_Depart(i).Text = R_SplitDepart(i)
            ' Labels always take the offset, whatever para_XPos and para_YPos are.
            Label_Depart(i).Left = PicBox_DepartSquare_Left(i) + para_XPosZen
            Label_Depart(i).Top = PicBox_DepartSquare_Top(i) + para_YPosZen
            Label_Depart(i).AutoSize = True

            ' Box i*4 is the top edge: the department's width, one line-width tall.
            If para_XPos = -1 Then
                PicBox_DepartSquare(i * 4).Left = PicBox_DepartSquare_Left(i)
            Else
                PicBox_DepartSquare(i * 4).Left = PicBox_DepartSquare_Left(i) + para_XPosZen
            End If

            PicBox_DepartSquare(i * 4).Width = PicBox_DepartSquare_Width(i)
            If para_YPos = -1 Then
                PicBox_DepartSquare(i * 4).Top = PicBox_DepartSquare_Top(i)
            Else
                PicBox_DepartSquare(i * 4).Top = PicBox_DepartSquare_Top(i) + para_YPosZen
            End If
            PicBox_DepartSquare(i * 4).Height = Depart_Square_Width

            ' Box i*4+1 is the bottom edge, placed at the stored bottom (top + height) plus the Y
            ' offset whatever para_YPos is.
            If para_XPos = -1 Then
                PicBox_DepartSquare(i * 4 + 1).Left = PicBox_DepartSquare_Left(i)
            Else
                PicBox_DepartSquare(i * 4 + 1).Left = PicBox_DepartSquare_Left(i) + para_XPosZen
            End If

            PicBox_DepartSquare(i * 4 + 1).Width = PicBox_DepartSquare_Width(i)
            PicBox_DepartSquare(i * 4 + 1).Top = PicBox_DepartSquare_Top_Hig(i) + para_YPosZen
            PicBox_DepartSquare(i * 4 + 1).Height = Depart_Square_Width
            ' Box i*4+2 is the left edge: one line-width wide and the department's height tall.
            If para_XPos = -1 Then
                PicBox_DepartSquare(i * 4 + 2).Left = PicBox_DepartSquare_Left(i)
            Else
                PicBox_DepartSquare(i * 4 + 2).Left = PicBox_DepartSquare_Left(i) + para_XPosZen
            End If
            PicBox_DepartSquare(i * 4 + 2).Width = Depart_Square_Width
            If para_YPos = -1 Then
                PicBox_DepartSquare(i * 4 + 2).Top = PicBox_DepartSquare_Top(i)
            Else
                PicBox_DepartSquare(i * 4 + 2).Top = PicBox_DepartSquare_Top(i) + para_YPosZen
            End If
            PicBox_DepartSquare(i * 4 + 2).Height = PicBox_DepartSquare_Height(i)

            ' Box i*4+3 is the right edge at the stored right (left + width). It always adds the X
            ' offset.
            PicBox_DepartSquare(i * 4 + 3).Left = PicBox_DepartSquare_Left_Wid(i) + para_XPosZen
            PicBox_DepartSquare(i * 4 + 3).Width = Depart_Square_Width
            If para_YPos = -1 Then
                PicBox_DepartSquare(i * 4 + 3).Top = PicBox_DepartSquare_Top(i)
            Else
                PicBox_DepartSquare(i * 4 + 3).Top = PicBox_DepartSquare_Top(i) + para_YPosZen
            End If
            PicBox_DepartSquare(i * 4 + 3).Height = PicBox_DepartSquare_Height(i)

        Next
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Reloads every device icon for the current drawing, shifted by the given offsets, and records
    ''' each icon's code and position. If one icon matches R_ParaArrangeCode, the floor picture is
    ''' scrolled so that icon sits near the panel centre, unless para_syori is "Off".
    ''' </summary>
    Private Sub Disp_DiagramIcon(Optional ByVal para_syori As String = "", Optional ByVal para_XPosZen As Integer = 0, Optional ByVal para_YPosZen As Integer = 0)

        Dim Cl_DevArrange As New ClassDevArrange



        ' Layout is suspended while up to Dev_Count+1 icons are repositioned and is resumed at the
        ' end, so the form lays out once.
        Me.SuspendLayout()

        Call DispNot_DepartSquareSmallLabel()
        Call IconLabel_Clear()

        Dim count_ As Integer = 0

        ' Mode 272 selects devices by drawing name and R_DeviceChange. Anything other than "OK"
        ' leaves the icons cleared.
        Dim OKNG As String = Cl_DevArrange.DeviceSelect(272, Cl_DevArrange.KeyD_DevArrange, R_DeviceChange, 0, 0, 0, 0, R_SplitName)

        If OKNG = "OK" Then

            For count_d As Integer = 0 To Cl_DevArrange.Device_Cnt
                ' Icon slots run from 0 to Dev_Count. Extra devices are reported once and not
                ' shown.
                If count_d > Dev_Count Then
                    MsgBox("この部署(図面全体)の端末アイコンが、" & Dev_Count + 1 & "を超えました。")
                    Exit For
                End If


                ' The icon key is six pipe-separated fields: asset number, yobi(15), yobi(17),
                ' yobi(9), device code and yobi(5).
                Dim KeyIcon As String = Cl_DevArrange.Back_DevArrange(count_d).M01_Assetno & "|" & Cl_DevArrange.Back_DevArrange(count_d).M01_yobi(15) & "|" & Cl_DevArrange.Back_DevArrange(count_d).M01_yobi(17) & "|" & Cl_DevArrange.Back_DevArrange(count_d).M01_yobi(9) & "|" & Cl_DevArrange.Back_DevArrange(count_d).M01_DeviceCode & "|" & Cl_DevArrange.Back_DevArrange(count_d).M01_yobi(5)

                Dim ShapeStr As String = Trim(Icon_config_bass(0).M90_yobi17)
                ' Only the "Picture" shape creates an icon control. The arrays below are filled
                ' for every device whatever the shape.
                If ShapeStr = "Picture" Then
                    Call Icon_Disp(count_d, Cl_DevArrange.Back_DevArrange(count_d).M01_other, Cl_DevArrange.Back_DevArrange(count_d).M01_SplitIconLeft + para_XPosZen, Cl_DevArrange.Back_DevArrange(count_d).M01_SplitIconTop + para_YPosZen, 6, R_SplitTop_ScrollBarMoving, Cl_DevArrange.Back_DevArrange(count_d).M01_DepartCode, Cl_DevArrange.Back_DevArrange(count_d).M01_DeviceCode, KeyIcon)
                    Dim ww As Double = PictureBox_DevArrange(count_d).Width / 2
                    Dim hh As Double = PictureBox_DevArrange(count_d).Height / 2

                End If

                ' The stored positions exclude the display offsets, so they stay in drawing
                ' coordinates.
                R_DevArrangeCode(count_d) = Cl_DevArrange.Back_DevArrange(count_d).M01_ArrangeCode
                R_SplitIconleft(count_d) = CInt(Cl_DevArrange.Back_DevArrange(count_d).M01_SplitIconLeft)
                R_SplitIconTop(count_d) = CInt(Cl_DevArrange.Back_DevArrange(count_d).M01_SplitIconTop)

                If Cl_DevArrange.Back_DevArrange(count_d).M01_ArrangeCode = R_ParaArrangeCode Then
                    Dim Diff_FlameBase_Width As Double = CType(Cl_DevArrange.Back_DevArrange(count_d).M01_SplitIconLeft, Double) - Panel_Base2.Width / 2
                    Dim Diff_FlameBase_Height As Double = CType(Cl_DevArrange.Back_DevArrange(count_d).M01_SplitIconTop, Double) - Panel_Base2.Height / 2

                    If para_syori <> "Off" Then

                        ' For example, an icon at x 1000 in a panel 600 wide gives a difference of
                        ' 700, so the picture moves to left -698 and the icon appears at 302,
                        ' which is the centre plus 2.
                        PictureBox_Split.Left = CInt(2 - Diff_FlameBase_Width)
                        PictureBox_Split.Top = CInt(2 - Diff_FlameBase_Height)

                        Call PictureBox_Split_Trim()
                        R_FloorLeft = PictureBox_Split.Left
                        R_FloorTop = PictureBox_Split.Top

                    End If

                End If

            Next
            count_ = count_ + Cl_DevArrange.Device_Cnt + 1

            ' The value is the last device index, like Device_Cnt, not the number of icons.
            R_SplitIconCnt = (CInt(Cl_DevArrange.Device_Cnt))

            Call DevCode_BringToFront()

        End If
        Me.ResumeLayout()

        Cl_DevArrange = Nothing

    End Sub

    ''' <summary>
    ''' Acts on the icon that was last right-clicked. Its tag, whose first pipe field is the
    ''' arrangement code, was stored in the menu's Tag by the MouseDown handler.
    ''' </summary>
    Private Sub ContextMenuStrip3_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip3.ItemClicked

        Dim ArrangeCode As String = ContextMenuStrip3.Tag.ToString
        Dim Dummy As String = GetTargetSplitData(0, ArrangeCode, "|")


        Select Case e.ClickedItem.Text
            ' Asset-number entry is available only when stocktaking (R_StokSyori) is on. Any error
            ' from starting it is swallowed.
            Case "資産番号入力"
                R_DeviceType_Old = ""
                R_DeviceType_New = ""

                If R_StokSyori = "On" Then
                    Try
                        RadioDeviceCk.Checked = True
                        R_BtnScanOkFg = "IconClick"
                        Call Icon_AssetNoInputStart(PictureBox_DevArrange(Icon_Pos).Tag.ToString, "AssetNo")
                    Catch ex As Exception
                    End Try

                Else
                    MsgBox("このバージョンで棚卸管理は使用できません。")
                    Exit Sub

                End If
            Case "詳細入力"
                Call Icon_DetailInputStart(ArrangeCode)
            Case "最新の情報に更新"
            Case "微調整"
                ' Fine adjustment needs the 1:1 view because icon coordinates are stored unscaled.
                ' It also needs no input to be pending.
                If R_SplitRatio <> 1.0 Then
                    Call MessageBox.Show("編集モード（縮尺100%）で実行してください。", "微調整", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Dim ResultFg As String = ""
                If IsInputWaiting(ResultFg, True) = True Then Exit Sub

                Call Icon_AdjustmentStart(ArrangeCode)
            Case "完全削除"
                ' The first tag field is the arrangement code. The icon is hidden only after its
                ' database row is deleted.
                Dim DeviceCode As String = GetTargetSplitData(0, ArrangeCode, "|")

                If uDelete_DepartIcon(DeviceCode) = "OK" Then
                    Icon_Remarks_False("Remarks", Icon_Pos)
                    Icon_Remarks_False("Icon", Icon_Pos)
                End If

            Case Else

        End Select


    End Sub

    ''' <summary>
    ''' Deletes the arrangement row whose delflg is '0' and returns "OK", or returns "NG" after
    ''' showing a message if the command throws. The connection is closed either way.
    ''' </summary>
    Private Function uDelete_DepartIcon(ByVal para_ArrangeCode As String) As String
        uDelete_DepartIcon = "NG"
        Dim CL_DB As New ClassDB
        CL_DB.DB_Connect(cnn, HiKg, HiKan)
        lstrSQL = "DELETE *   FROM  M01_DevArrange "
        lstrSQL = lstrSQL & " Where delflg = '0'"
        ' Single quotes in the code are doubled so the value stays inside the SQL string literal.
        lstrSQL = lstrSQL & " And   ArrangeCode = '" & Replace(para_ArrangeCode, "'", "''") & "'"

        Try
            cnn.Execute(lstrSQL)
            uDelete_DepartIcon = "OK"

        Catch ex As Exception
            MsgBox("端末配置マスタの削除ができませんでした。")
        End Try
        CL_DB.DB_Disconnect(cnn)
        CL_DB = Nothing
    End Function

    ''' <summary>
    ''' For "Icon", removes an icon from view without releasing its slot. An index of -1 means
    ''' nothing is done.
    ''' </summary>
    Private Sub Icon_Remarks_False(ByVal SyoriFlg As String, ByVal para_Icon_Count As Integer)


        If SyoriFlg = "Remarks" And para_Icon_Count <> -1 Then
        End If

        If SyoriFlg = "Icon" And para_Icon_Count <> -1 Then

            ' Blanking the first eight characters of the tag stops the slot from still carrying
            ' that icon's arrangement code.
            Mid(PictureBox_DevArrange(para_Icon_Count).Tag, 1, 8) = Space(8)
            Label_DevCode(para_Icon_Count).Visible = False
            PictureBox_DevArrange(para_Icon_Count).Visible = False
            ' Moving the icon and its label above the visible area keeps them away from hit tests,
            ' as well as hiding them.
            Label_DevCode(para_Icon_Count).Top = -100
            PictureBox_DevArrange(para_Icon_Count).Top = -100
        End If
    End Sub

    ''' <summary>
    ''' Opens a new, non-modal detail-input form for the icon whose tag is given. First it loads the
    ''' device's arrangement row and fills PlotInfo with its department, asset number and icon
    ''' index.
    ''' </summary>
    Private Sub Icon_DetailInputStart(ByVal iconInfo As String)

        ' 処理待ち状態チェック
        Dim ResultFg As String = ""
        If IsInputWaiting(ResultFg, True) = True Then Exit Sub

        Dim ArrangeCode As String = GetTargetSplitData(0, iconInfo, "|")

        Dim Cl_DevArrange As New ClassDevArrange
        Try
            Cl_DevArrange.KeyD_DevArrange.M01_ArrangeCode = ArrangeCode

            ' Mode 13 selects by arrangement code. If no row is found, the method returns without
            ' opening the form.
            Dim DeviceSelect As String = Cl_DevArrange.DeviceSelect(13, Cl_DevArrange.KeyD_DevArrange, "", 0, 0, 0, 0, "")
            If DeviceSelect <> "OK" Then Exit Sub

            With PlotInfo
                .Clear()
                .IconTag = iconInfo
                .ArrangeCode = ArrangeCode
                .IconIndex = GetIconIndex(.ArrangeCode)
                .DepartCode = Cl_DevArrange.Back_DevArrange(0).M01_DepartCode.Trim
                .OldAssetNo = Cl_DevArrange.Back_DevArrange(0).M01_Assetno.Trim
            End With

            ' Only one detail form exists at a time; any previous one is closed and disposed
            ' before the new one is created.
            If cDetailInput IsNot Nothing Then
                cDetailInput.Close()
                cDetailInput.Dispose()
            End If
            cDetailInput = New DetailInput
            cDetailInput.TargetDevice = ArrangeCode
            cDetailInput.Show()
            ' The close handler is attached after Show, and it is attached to each new form
            ' instance.
            AddHandler cDetailInput.FormClosed, AddressOf DetailInput_Pf_Close_Click
        Catch ex As Exception
            MessageBox.Show("デバイス " & ArrangeCode & " は詳細入力できません。マスタ内容を確認してください。(" & ex.Message & ")" & vbCrLf, System.Reflection.MethodBase.GetCurrentMethod.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cl_DevArrange = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Focus events re-select the box. A click then highlights all of its text, so a new scan or
    ''' typed value replaces it.
    ''' </summary>
    Private Sub TxtScanInput_GotFocus(sender As Object, e As EventArgs) Handles TxtScanInput.GotFocus
        TxtScanInput.Select()

    End Sub

    Private Sub TxtScanInput_Click(sender As Object, e As EventArgs) Handles TxtScanInput.Click
        TxtScanInput.SelectAll()
    End Sub

    Private Sub TxtIPAddress_GotFocus(sender As Object, e As EventArgs) Handles TxtIPAddress.GotFocus
        TxtIPAddress.Select()

    End Sub

    Private Sub TxtIPAddress_Click(sender As Object, e As EventArgs) Handles TxtIPAddress.Click
        TxtIPAddress.SelectAll()
    End Sub

    Private Sub TxtDefaultGateway_GotFocus(sender As Object, e As EventArgs) Handles TxtDefaultGateway.GotFocus
        TxtDefaultGateway.Select()

    End Sub

    Private Sub TxtDefaultGateway_Click(sender As Object, e As EventArgs) Handles TxtDefaultGateway.Click
        TxtDefaultGateway.SelectAll()
    End Sub

    ''' <summary>
    ''' The grab point inside the label is stored so that dragging keeps the same point under the
    ''' cursor.
    ''' </summary>
    Private Sub Label_GenData_MouseDown(sender As Object, e As MouseEventArgs) Handles Label_GenData.MouseDown
        Lbl_GenDataNewSize = New Size(e.X, e.Y)
    End Sub
    Private Sub Label_GenData_MouseMove(sender As Object, e As MouseEventArgs) Handles Label_GenData.MouseMove
        Select Case e.Button
            Case MouseButtons.Left
                ' The cursor's screen position is converted to form coordinates and the grab
                ' offset is subtracted, so the label follows the mouse without jumping.
                Label_GenData.Location = Me.PointToClient(System.Windows.Forms.Cursor.Position) - Lbl_GenDataNewSize
            Case Else
                System.Windows.Forms.Cursor.Current = Cursors.Hand
        End Select
    End Sub

    ''' <summary>
    ''' Releasing with the left button applies the label's data to a device. The label is hidden on
    ''' any button release.
    ''' </summary>
    Private Sub Label_GenData_MouseUp(sender As Object, e As MouseEventArgs) Handles Label_GenData.MouseUp

        System.Windows.Forms.Cursor.Current = Cursors.Default
        Select Case e.Button
            Case MouseButtons.Left
                RadioDeviceCk.Checked = False
                RadioIconChangeOK.Checked = True

                Call Label_GenData_To_Device()

        End Select
        Call Label_GenData_Hide("")

    End Sub

    ''' <summary>
    ''' Attached at runtime because it has no Handles clause. A left double-click starts
    ''' asset-number entry for the clicked icon, using that icon's own tag.
    ''' </summary>
    Private Sub PictureBox_DevArrange_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)

        Select Case e.Button

            Case MouseButtons.Left
                R_DeviceType_Old = ""
                R_DeviceType_New = ""
                If R_StokSyori = "On" Then
                    Try
                        RadioDeviceCk.Checked = True
                        R_BtnScanOkFg = "IconClick"
                        Call Icon_AssetNoInputStart(CType(sender, PictureBox).Tag.ToString, "AssetNo")
                    Catch ex As Exception
                    End Try

                Else
                    MsgBox("このバージョンで棚卸管理は使用できません。")
                    Exit Sub

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Records the clicked icon in Icon_Pos and passes its tag to Use_IconInfo. The left button
    ''' then starts fine adjustment with Ctrl, or a drag with no modifier, and the right button
    ''' opens the icon menu at the press position.
    ''' </summary>
    Private Sub PictureBox_DevArrange_MouseDown(sender As Object, e As MouseEventArgs)

        Dim CL_Comn As New ClassCommon
        Dim Cl_DevArrange As New ClassDevArrange

        Dim PB_DevArrange As PictureBox = CType(sender, PictureBox)

        ' The index is taken from the control name, so "PictureBox12" gives 12. A name without a
        ' trailing number throws here.
        Icon_Pos = CType(CType(sender, PictureBox).Name.Replace("PictureBox", ""), Integer)
        Dim ResultFg As String

        Dim MenuPosition As System.Drawing.Point = System.Windows.Forms.Cursor.Position

        Call Use_IconInfo(PictureBox_DevArrange(Icon_Pos).Tag)
        Dim ArrangeCode As String = PictureBox_DevArrange(Icon_Pos).Tag

        Select Case e.Button

            Case MouseButtons.Left  'Shift(Ctrl)キー同時押し
                ' ModifierKeys must match exactly, so Ctrl+Shift falls through to the drag case,
                ' and Shift or Alt alone does nothing.
                Select Case Control.ModifierKeys
                    Case Keys.Shift

                    Case Keys.Alt

                    Case Keys.Control
                        If R_SplitRatio <> 1.0 Then
                            MessageBox.Show("編集モード（縮尺100%）で実行してください。", "微調整", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                        ResultFg = ""
                        If IsInputWaiting(ResultFg, True) = True Then Exit Sub

                        ' The highlight depends on R_PicturePath: solid blue when it is empty, or
                        ' white with a border otherwise.
                        If R_PicturePath = "" Then
                            PictureBox_DevArrange(Icon_Pos).BackColor = Color.Blue
                            PictureBox_DevArrange(Icon_Pos).ForeColor = Color.White
                        Else
                            PictureBox_DevArrange(Icon_Pos).BackColor = Color.White
                            PictureBox_DevArrange(Icon_Pos).ForeColor = Color.Black
                            PictureBox_DevArrange(Icon_Pos).BorderStyle = BorderStyle.FixedSingle
                        End If
                        KeyPreview = True

                        Call Icon_AdjustmentStart(ArrangeCode)

                    ' A drag is refused at any scale other than 100%, while input is pending, or
                    ' while the scan panel is open.
                    Case Else
                        If R_SplitRatio <> 1.0 Then
                            MessageBox.Show("編集モード（縮尺100%）で実行してください。", "アイコン移動", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                        ResultFg = ""
                        If IsInputWaiting(ResultFg, True) = True Then Exit Sub

                        If PnlScanInput.Visible = True Then
                            MsgBox("資産番号の入力画面を閉じて下さい。")
                            Exit Sub
                        End If
                        System.Windows.Forms.Cursor.Current = Cursors.Hand
                        ' The start position and the colours from tag fields 1 and 2 are kept so
                        ' the icon can be put back after the drag.
                        Dim Position As Point = System.Windows.Forms.Cursor.Position     '(0)Gets the Mouse Position.
                        X_IconPosSt = PictureBox_DevArrange(Icon_Pos).Left
                        Y_IconPosSt = PictureBox_DevArrange(Icon_Pos).Top
                        PictureBox_DevArrange(Icon_Pos).Image = Nothing
                        R_IconBackColor = GetTargetSplitData(1, CType(sender, PictureBox).Tag.ToString, "|")
                        R_IconForeColor = GetTargetSplitData(2, CType(sender, PictureBox).Tag.ToString, "|")
                        PictureBox_DevArrange(Icon_Pos).BackColor = Color.Blue
                        PictureBox_DevArrange(Icon_Pos).ForeColor = Color.White
                        ' The grab offset in screen terms is the form position plus the picture
                        ' position plus the icon position, minus the cursor position.
                        Grab_X_Pos = CType(Me.Left + PictureBox_Split.Left + PictureBox_DevArrange(Icon_Pos).Left - (Position.X), Integer)
                        Grab_Y_Pos = CType(Me.Top + PictureBox_Split.Top + PictureBox_DevArrange(Icon_Pos).Top - (Position.Y), Integer)
                        ' ドラッグ状態でマウスを動かすと、MouseMove イベントで追随する
                        KeyPreview = True
                        R_ParaArrangeCode = GetTargetSplitData(0, CType(sender, PictureBox).Tag.ToString, "|")

                End Select

            Case MouseButtons.Right

                Icon_Pos = CType(CType(sender, PictureBox).Name.Replace("PictureBox", ""), Integer)

                ' The menu's item handler reads the icon's tag from here, not from Icon_Pos.
                ContextMenuStrip3.Tag = CType(sender, PictureBox).Tag

                'コンテキストメニューを表示する
                Call ContextMenuStrip3.Show(MenuPosition)

        End Select
    End Sub

End Class
