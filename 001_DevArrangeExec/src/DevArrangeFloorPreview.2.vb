' Loads a floor drawing into PictureBox_Split, draws department rectangles and device icons on top
' of it, and handles the context-menu commands that edit them. Disp_DiagramSplit must run first,
' because it sets R_SplitRatio and R_SplitName. Depart_Square then uses that ratio to scale the
' rectangles, and Depart_Square and Disp_DiagramIcon both use that name to pick records. The
' commands for moving departments, saving positions and fine adjustment only run at 100% scale.
' Icon_AdjustmentStart fills AdjustmentInfo, and Icon_AdjustmentMove reads it on each arrow key.
Imports DevClassLib
Imports DevClassLib.ClassDevArrange
Imports DevClassLib.ClassDevArrangeB
Imports DevClassLib.ClassConfig_FLOOR
Imports DevClassLib.ClassConfig_ICON

Imports DevClassLib.ClassDepart
Imports DevClassLib.ClassConfig
Imports System.Math
Partial Public Class DevArrangeFloorPreview
    Inherits System.Windows.Forms.Form

    '縮小率

    ' 予備項目

    ' 微調整用

    ' 部署情報キャッシュ

    Private Sub Disp_DiagramSplit(ByVal w_Path As String, Optional ByVal mode As String = "")
        ' These are declared outside the Try so the Catch can dispose whatever was created before
        ' a failure.
        Dim bmp As Image = Nothing
        Dim w_gr As Graphics = Nothing

        ' The diagonal entries scale the red, green, blue and alpha channels of every drawn pixel.
        ' Val returns 0 for non-numeric text, which zeroes that channel. cm and ia are form
        ' fields, and ia is reused by the DrawImage call below.
        cm.Matrix00 = Val(Me.R_MATRIX00)
        cm.Matrix11 = Val(Me.R_MATRIX11)
        cm.Matrix22 = Val(Me.R_MATRIX22)
        cm.Matrix33 = Val(Me.R_MATRIX33)
        cm.Matrix44 = Val(Diagram_config(0).M90_yobi38)
        'イメージ属性にカラーマトリックスを設定
        ia.SetColorMatrix(cm)

        ' All four lookups search Cmb_MATRIX00's item list. FindStringExact returns -1 when there
        ' is no exact match, which leaves the combo with no selection.
        Cmb_MATRIX00.SelectedIndex = Cmb_MATRIX00.FindStringExact(Me.R_MATRIX00)
        Cmb_MATRIX11.SelectedIndex = Cmb_MATRIX00.FindStringExact(Me.R_MATRIX11)
        Cmb_MATRIX22.SelectedIndex = Cmb_MATRIX00.FindStringExact(Me.R_MATRIX22)
        Cmb_MATRIX33.SelectedIndex = Cmb_MATRIX00.FindStringExact(Me.R_MATRIX33)

        Try
            ' Any exception in this block, including a failure to create the image, ends in the
            ' Catch's "no drawing selected" message.
            bmp = CreateImage(w_Path)

            ' 初回時に図面サイズに合わせる
            If mode = "Load" Then
                ' 画像の幅と縦
                R_SplitWidth = bmp.Width
                ' Example: a 800x600 box (rat 1.333) and a 1600x900 image (rat1 1.778) take the
                ' width branch, so the height becomes 450 and the ratio is 800/1600 = 0.5, which
                ' adds "50.0%" to the scaling combo. The fitted size is only offered as a combo
                ' choice: the lines after it reset the view to 100%.
                R_SplitHeight = bmp.Height
                'ピクチャーボックスの縦横比
                Dim rat As Single = CSng(PictureBox_Split.Width / PictureBox_Split.Height)
                'イメージの縦横比
                Dim rat1 As Single = CSng(R_SplitWidth / R_SplitHeight)

                ' Zoom mode keeps the aspect ratio while the box is being fitted.
                PictureBox_Split.SizeMode = PictureBoxSizeMode.Zoom
                If rat1 > rat Then
                    '幅の方が広い時
                    PictureBox_Split.Height = CInt(PictureBox_Split.Width / rat1)
                Else
                    '高さの方が高い時
                    PictureBox_Split.Width = CInt(PictureBox_Split.Height * rat1)
                End If

                ' 倍率の算出
                R_SplitRatio = CSng(PictureBox_Split.Width / R_SplitWidth)

                ' コンボの初期化(縮尺コンボにも表示)
                Dim wStr As String = (100 * R_SplitRatio).ToString("0.0") & "%"
                ' On repeated loads this check stops the same fitted percentage from being added
                ' twice.
                If Cmb_DispScaling.Items.Contains(wStr) = False Then
                    Cmb_DispScaling.Items.Add(wStr)
                End If

                ' 縮尺100%で画像を表示する場合
                R_SplitRatio = 1
                ' At 100% the box takes the image's full pixel size. Outside Load mode the current
                ' box size and R_SplitRatio are kept, which lets other scale choices redraw at
                ' their own size.
                PictureBox_Split.Width = R_SplitWidth
                PictureBox_Split.Height = R_SplitHeight

                Cmb_DispScaling.Text = "100%"
            End If

            Dim w_images() As String

            ' The text after the last backslash is kept as the drawing name. A path with no
            ' backslash keeps the whole string. The department and device queries use this name as
            ' their key.
            w_images = w_Path.Split("\")
            Dim i As Integer = w_images.Length
            R_SplitName = w_images(i - 1)

            ' The source is drawn into a bitmap the size of the box, scaled by R_SplitRatio and
            ' passed through the color matrix in ia.
            Dim w_bmp As New Bitmap(PictureBox_Split.Width, PictureBox_Split.Height)
            w_gr = Graphics.FromImage(w_bmp)

            ' 規定の比率に変換
            w_gr.DrawImage(bmp, New Rectangle(0, 0, CInt(bmp.Width * R_SplitRatio), CInt(bmp.Height * R_SplitRatio)), 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel, ia)
            ' The old image is disposed only after the new one is assigned, so the box never
            ' points at a disposed image.
            Dim w_oldImage As Image = PictureBox_Split.Image
            PictureBox_Split.Image = w_bmp
            If w_oldImage IsNot Nothing Then w_oldImage.Dispose()

            bmp.Dispose()
            w_gr.Dispose()
            Panel_Base2.Controls.Add(PictureBox_Split)
        Catch ex As Exception
            ' On failure the Catch disposes only what was created; w_bmp is not reached if
            ' CreateImage throws.
            If w_gr IsNot Nothing Then w_gr.Dispose()
            If bmp IsNot Nothing Then bmp.Dispose()
            MsgBox("図面が選択されていません。", , Me.Name)
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Reads the departments linked to the current drawing and works out each one's label text and
    ''' scaled rectangle. It then has Depart_Square_Main place the labels and edges.
    ''' </summary>
    Private Sub Depart_Square()
        Dim dept As New DevClassLib.ClassDepart
        Dim w_para_depart As String = Me.R_SplitName


        ' Query kind 17 is keyed by the drawing name; "NG" means no departments exist for this
        ' drawing.
        If dept.DepartSelect(17, "", "", w_para_depart) = "NG" Then
            MsgBox("図面「" & R_SplitName & "」の部署はありません。")
            Exit Sub
        End If

        R_SplitDepartCnt = dept.Depart_Cnt

        ' The loop is inclusive, so Depart_Cnt is the last index, not the count. Depart_Cnt = 2
        ' covers three departments and, further down, edge boxes 0 to 11.
        For i = 0 To dept.Depart_Cnt

            If Trim(Diagram_config(0).M90_yobi43) = "" Then
                R_SplitDepart(i) = dept.Back_Depart(i).M10_DepartCode & " " & dept.Back_Depart(i).M10_DepartName
            Else
                ' Example: a yobi43 of "()" gives "A01(Sales)". When yobi43 holds only one
                ' character, Mid returns an empty second separator.
                Dim w_Slash1 As String = Mid(Diagram_config(0).M90_yobi43, 1, 1)
                Dim w_Slash2 As String = Mid(Diagram_config(0).M90_yobi43, 2, 1)
                R_SplitDepart(i) = dept.Back_Depart(i).M10_DepartCode & w_Slash1 & dept.Back_Depart(i).M10_DepartName & w_Slash2
            End If

            ' yobi5 holds the base X and Y, and yobi4 holds the offset X, offset Y, width and
            ' height. A field list shorter than that raises an index error that is not caught
            ' here.
            Dim w_query1() As String = dept.Back_Depart(i).M10_yobi4.Split("|")
            Dim w_query2() As String = dept.Back_Depart(i).M10_yobi5.Split("|")

            R_Splitleft(i) = Val(w_query2(0))
            R_SplitTop(i) = Val(w_query2(1))
            ' Example: yobi5 "100|50", yobi4 "20|30|200|120" and ratio 0.5 give left 60, top 40,
            ' width 100, height 60, right 160 and bottom 100.
            PicBox_DepartSquare_Left(i) = CInt((Val(w_query1(0)) + Val(w_query2(0))) * R_SplitRatio)
            PicBox_DepartSquare_Width(i) = CInt(Val(w_query1(2)) * R_SplitRatio)
            PicBox_DepartSquare_Left_Wid(i) = PicBox_DepartSquare_Left(i) + PicBox_DepartSquare_Width(i)
            PicBox_DepartSquare_Top(i) = CInt((Val(w_query1(1)) + Val(w_query2(1))) * R_SplitRatio)
            PicBox_DepartSquare_Height(i) = CInt(Val(w_query1(3)) * R_SplitRatio)
            PicBox_DepartSquare_Top_Hig(i) = PicBox_DepartSquare_Top(i) + PicBox_DepartSquare_Height(i)

            Label_Depart(i).Text = R_SplitDepart(i)
            Label_Depart(i).AutoSize = True

        Next
        ' Passing -1 for both positions with zero offsets places everything at the positions just
        ' computed.
        Depart_Square_Main(dept.Depart_Cnt - 0, -1, -1, 0, 0)
        ' The edges and labels are only attached when both the edge thickness (R_M90_yobi33) and
        ' the label font size (R_M90_yobi42) are non-zero. Depart_Square_Main also lays out
        ' nothing unless both are set.
        If R_M90_yobi33 <> 0 And R_M90_yobi42 <> 0 Then
            ' Each department owns four boxes, i*4 to i*4+3, for its top, bottom, left and right
            ' edges.
            For i = 0 To dept.Depart_Cnt * 4 + 3
                PicBox_DepartSquare(i).Visible = True
                Me.PictureBox_Split.Controls.Add(PicBox_DepartSquare(i))
            Next

            For i = 0 To dept.Depart_Cnt - 0
                Label_Depart(i).Visible = True
                Me.PictureBox_Split.Controls.Add(Label_Depart(i))
                Label_Depart(i).BringToFront()
            Next
        End If

        Dim F_Size As Integer
        Dim F_Kind As String
        If Val(Diagram_config(0).M90_yobi40) = 0.0 Then
            F_Size = 9
        Else
            F_Size = Val(Diagram_config(0).M90_yobi40)
        End If
        F_Kind = Trim(Diagram_config(0).M90_yobi39)
        Dim fon As New Font(F_Kind, F_Size, FontStyle.Regular)

        ' The drawing label is hidden and the title shows the drawing name once the rectangles
        ' exist.
        Label_Diagram.Hide()
        Me.Text = "フロア図面(Preview) - " & R_SplitName
        dept = Nothing
    End Sub
    ''' <summary>
    ''' Places each department label at its scaled corner plus the offset, and builds the rectangle
    ''' from four edge boxes that are R_M90_yobi33 pixels thick. Example: left 60, top 40, width
    ''' 100, height 60 and thickness 2 give a top edge at (60,40) of size 100x2, a bottom edge at
    ''' top 100, a left edge of size 2x60, and a right edge at left 160.
    ''' </summary>
    Private Sub Depart_Square_Main(ByVal para_cnt As Integer, ByVal para_XPos As Integer, ByVal para_YPos As Integer, ByVal para_XPosZen As Integer, ByVal para_YPosZen As Integer)
        If R_M90_yobi42 <> 0 Then
            Dim f_Size As Integer
            f_Size = R_M90_yobi42
            Dim f_Kind As String
            f_Kind = Trim(Diagram_config(0).M90_yobi41)
            Dim fon As New Font(f_Kind, f_Size, FontStyle.Regular)

            If R_M90_yobi33 <> 0 Then
                Dim m_Height As Integer = R_M90_yobi33
                ' All 100 label slots are checked, and only labels whose text is not blank are
                ' laid out.
                For i = 0 To 99
                    If Trim(Label_Depart(i).Text) <> "" Then
                        Label_Depart(i).Font = fon
                        Label_Depart(i).Text = R_SplitDepart(i)
                        Label_Depart(i).Left = PicBox_DepartSquare_Left(i) + para_XPosZen
                        Label_Depart(i).Top = PicBox_DepartSquare_Top(i) + para_YPosZen
                        Label_Depart(i).AutoSize = True

                        ' A -1 in para_XPos or para_YPos leaves the offset off those edges. The
                        ' bottom edge's Top and the right edge's Left always add the offset. With
                        ' the zero offsets from Depart_Square, both paths give the same result.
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
                        PicBox_DepartSquare(i * 4).Height = m_Height

                        If para_XPos = -1 Then
                            PicBox_DepartSquare(i * 4 + 1).Left = PicBox_DepartSquare_Left(i)
                        Else
                            PicBox_DepartSquare(i * 4 + 1).Left = PicBox_DepartSquare_Left(i) + para_XPosZen
                        End If
                        PicBox_DepartSquare(i * 4 + 1).Width = PicBox_DepartSquare_Width(i)
                        PicBox_DepartSquare(i * 4 + 1).Top = PicBox_DepartSquare_Top_Hig(i) + para_YPosZen
                        PicBox_DepartSquare(i * 4 + 1).Height = m_Height

                        If para_XPos = -1 Then
                            PicBox_DepartSquare(i * 4 + 2).Left = PicBox_DepartSquare_Left(i)
                        Else
                            PicBox_DepartSquare(i * 4 + 2).Left = PicBox_DepartSquare_Left(i) + para_XPosZen
                        End If
                        PicBox_DepartSquare(i * 4 + 2).Width = m_Height
                        If para_YPos = -1 Then
                            PicBox_DepartSquare(i * 4 + 2).Top = PicBox_DepartSquare_Top(i)
                        Else
                            PicBox_DepartSquare(i * 4 + 2).Top = PicBox_DepartSquare_Top(i) + para_YPosZen
                        End If
                        PicBox_DepartSquare(i * 4 + 2).Height = PicBox_DepartSquare_Height(i)

                        PicBox_DepartSquare(i * 4 + 3).Left = PicBox_DepartSquare_Left_Wid(i) + para_XPosZen
                        PicBox_DepartSquare(i * 4 + 3).Width = m_Height
                        If para_YPos = -1 Then
                            PicBox_DepartSquare(i * 4 + 3).Top = PicBox_DepartSquare_Top(i)
                        Else
                            PicBox_DepartSquare(i * 4 + 3).Top = PicBox_DepartSquare_Top(i) + para_YPosZen
                        End If
                        PicBox_DepartSquare(i * 4 + 3).Height = PicBox_DepartSquare_Height(i)
                    End If
                Next
                Me.Refresh()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the devices for this drawing and shows each one as a small label or a picture,
    ''' according to the icon display setting. It records each device's unscaled split position for
    ''' a later save, and can scroll the drawing so that the device named in R_ParaArrangeCode is
    ''' centered.
    ''' </summary>
    Private Sub Disp_DiagramIcon(Optional ByVal para_syori As String = "", Optional ByVal para_XPosZen As Integer = 0, Optional ByVal para_YPosZen As Integer = 0)

        Dim dev As New ClassDevArrange
        Dim cnt As Integer = 0
        Dim w_Path As String
        Dim w_DevArrangeCode As String
        Dim w_DevInfo As String

        Dim w_PosX As Integer
        Dim w_PosY As Integer

        ' Layout is suspended while many icon controls are repositioned and resumed once at the
        ' end.
        Me.SuspendLayout()


        ' 小アイコンをhideする
        DispNot_DepartSquareSmallLabel()
        IconLabel_Clear()
        ' 部署枠の中に配置されている機器を表示する
        cnt = 0
        ' Query kind 272 is filtered by R_DeviceChange and the drawing name.
        If dev.DeviceSelect(272, dev.KeyD_DevArrange, Me.R_DeviceChange, 0, 0, 0, 0, Me.R_SplitName) = "OK" Then
            For i = 0 To dev.Device_Cnt

                ' Dev_Count is the last usable slot in the icon arrays. Records beyond it are not
                ' shown, and a message gives the limit.
                If i > Dev_Count Then
                    MsgBox("この部署(図面全体)の端末アイコンが、" & Me.Dev_Count + 1 & "を超えました。")
                    Exit For
                End If


                With dev.Back_DevArrange(i)
                    ' The device info is joined with "|" so other handlers can split it again by
                    ' field position.
                    w_DevInfo = .M01_Assetno & "|" & .M01_yobi(15) & "|" & .M01_yobi(17) & "|" & .M01_yobi(9) & "|" & .M01_DeviceCode & "|" & .M01_yobi(5)

                    ' "上下" and "種別" show a small label, "Picture" shows a picture box, and any
                    ' other setting shows nothing, although the position arrays are still filled.
                    Select Case Trim(Icon_config_bass(0).M90_yobi17)
                        Case "上下", "種別"
                            Call Disp_SmallLabel(i, .M01_other, .M01_SplitIconLeft + para_XPosZen, .M01_SplitIconTop + para_YPosZen, 6, R_SplitTop_ScrollBarMoving, .M01_DeviceCode, w_DevInfo, "", "", .M01_DepartCode, Trim(Icon_config_bass(0).M90_yobi17))

                            w_PosX = Label_Small_DevArrange(i).Width / 2
                            w_PosY = Label_Small_DevArrange(i).Height / 2
                        Case "Picture"
                            Call Icon_Disp(i, .M01_other, .M01_SplitIconLeft + para_XPosZen, .M01_SplitIconTop + para_YPosZen, 6, R_SplitTop_ScrollBarMoving, .M01_DepartCode, .M01_DeviceCode, w_DevInfo)
                            w_PosX = PictureBox_DevArrange(i).Width / 2
                            w_PosY = PictureBox_DevArrange(i).Height / 2
                        Case Else
                    End Select
                    ' These arrays keep the database positions without the offset. "移動情報の更新" adds
                    ' X_PosZen and Y_PosZen to them when saving.
                    R_DevArrangeCode(i) = .M01_ArrangeCode
                    R_SplitIconleft(i) = .M01_SplitIconLeft
                    R_SplitIconTop(i) = .M01_SplitIconTop

                    If .M01_ArrangeCode = Me.R_ParaArrangeCode Then
                        ' Example: an icon at left 900 in a 600-wide panel gives a shift of 600,
                        ' so the drawing moves to left -598 and the icon appears at 302, near the
                        ' panel's center. Passing "Off" skips the scroll.
                        Dim w_ShiftLeft As Double = .M01_SplitIconLeft - Me.Panel_Base2.Width / 2
                        Dim w_ShiftTop As Double = .M01_SplitIconTop - Me.Panel_Base2.Height / 2

                        If para_syori <> "Off" Then
                            Me.PictureBox_Split.Left = 2 - w_ShiftLeft
                            Me.PictureBox_Split.Top = 2 - w_ShiftTop
                            Me.PictureBox_Split_Trim()

                            ' The scrolled position is stored as the drawing's current floor
                            ' offset.
                            Me.R_FloorLeft = Me.PictureBox_Split.Left
                            Me.R_FloorTop = Me.PictureBox_Split.Top
                        End If
                    End If
                End With

            Next
            cnt = cnt + dev.Device_Cnt + 1
            ' Like Device_Cnt, this is the last index and is used as an inclusive loop bound.
            Me.R_SplitIconCnt = dev.Device_Cnt

            Call DevCode_BringToFront()
        End If

        Me.ResumeLayout()
        dev = Nothing
    End Sub

    ''' <summary>
    ''' Handles the department-editing commands: entering move mode, undoing moves by reloading from
    ''' the database, and saving moved icon positions.
    ''' </summary>
    Private Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        ContextMenuStrip1.Visible = False
        Dim w_Item As String = e.ClickedItem.Text
        Dim w_DeviceCode As String
        Dim w_Assetno As String
        Dim wDevInfo As String

        Dim w_PosX As Integer
        Dim w_PosY As Integer

        Select Case w_Item
            Case "部署移動モード"
                ' 部署移動の場合は縮尺100%に限定する
                If Me.R_SplitRatio <> 1 Then
                    MessageBox.Show("編集モード（縮尺100%）で実行してください。", "部署編集", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' 他の入力待ち中は押せない
                Dim buf As String = ""
                ' IsInputWaiting returning True means another edit is in progress, so the command
                ' is refused.
                If IsInputWaiting(buf, True) Then
                    Exit Sub
                End If

                For i = 0 To 99

                    ' Dragging is enabled by attaching mouse handlers to all 100 department
                    ' labels.
                    AddHandler Label_Depart(i).MouseMove, AddressOf Label_Depart_MouseMove
                    AddHandler Label_Depart(i).MouseUp, AddressOf Label_Depart_MouseUp

                Next
                AdjustmentInfo.Clear()
                AdjustmentInfo.Mode = "Depart"

                ' ESCキーで抜けたいことから
                Me.KeyPreview = True

                ' Icons are switched off and locked while departments are being moved.
                Check_Smallicon1.Checked = False        ' 部署移動の場合はアイコン表示はOFFにする。
                Check_Smallicon1.Enabled = False        ' 部署移動の場合はアイコン表示はOFFにする。
            Case "移動を元に戻す"
                ' 部署移動の場合は縮尺100%に限定する
                If Me.R_SplitRatio <> 1 Then
                    MessageBox.Show("編集モード（縮尺100%）で実行してください。", "部署編集", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' 移動を元に戻すことから
                Call Depart_Square()
                Call Disp_DiagramIcon("", 0, 0)

                Me.KeyPreview = False
                Check_Smallicon1.Enabled = True
            Case "移動情報の更新"
                ' 部署移動の場合は縮尺100%に限定する
                If Me.R_SplitRatio <> 1 Then
                    MessageBox.Show("編集モード（縮尺100%）で実行してください。", "部署編集", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' Each icon's unscaled position plus the current move offset is written back as
                ' field name and value pairs. Example: an icon at 300 with X_PosZen 15 is saved as
                ' 315.
                For i = 0 To R_SplitIconCnt
                    Call Update_Device(R_DevArrangeCode(i), "SplitIconLeft", R_SplitIconleft(i) + Me.X_PosZen,
                    "SplitIconTop", R_SplitIconTop(i) + Me.Y_PosZen, "", "", "", "", "", "", "", "")
                Next

                Me.KeyPreview = False
                Check_Smallicon1.Enabled = True
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' The menu's Tag carries the clicked icon's "|"-separated info string, and field 0 is the
    ''' arrange code. A Tag of Nothing would throw on ToString.
    ''' </summary>
    Private Sub ContextMenuStrip3_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip3.ItemClicked
        Dim w_iconInfo As String = ContextMenuStrip3.Tag.ToString()
        Dim w_ArrangeCode As String = GetTargetSplitData(0, w_iconInfo, "|")

        Select Case (e.ClickedItem.Text)
            Case "詳細入力"
                Call Icon_DetailInputStart(w_iconInfo)
            ' This item has no action.
            Case "最新の情報に更新"

            Case "微調整"
                ' 微調整の場合は縮尺100%に限定する
                If Me.R_SplitRatio <> 1 Then
                    MessageBox.Show("編集モード（縮尺100%）で実行してください。", "微調整", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' 他の入力待ち中は押せない
                Dim buf As String = ""
                If IsInputWaiting(buf, True) Then
                    Exit Sub
                End If
                Call Icon_AdjustmentStart(w_iconInfo)

            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Looks up the device by its arrange code, records it in PlotInfo, and opens a single
    ''' DetailInput window for it. DetailInput_Pf_Close_Click runs when that window closes.
    ''' </summary>
    Private Sub Icon_DetailInputStart(ByVal iconInfo As String)
        Dim arrangeCode As String
        Dim dev As ClassDevArrange

        Dim buf As String = ""
        If IsInputWaiting(buf, True) Then
            Exit Sub
        End If

        arrangeCode = GetTargetSplitData(0, iconInfo, "|")

        dev = New ClassDevArrange
        Try
            dev.KeyD_DevArrange.M01_ArrangeCode = arrangeCode
            ' Query kind 13 selects by arrange code, and Back_DevArrange(0) is taken as the match.
            Dim RtnCode As String = dev.DeviceSelect(13, dev.KeyD_DevArrange, "", 0, 0, 0, 0, "")
            If RtnCode <> "OK" Then
                Exit Sub
            End If

            With PlotInfo
                .Clear()
                .IconTag = iconInfo
                .ArrangeCode = arrangeCode
                .IconIndex = GetIconIndex(.ArrangeCode)
                .DepartCode = dev.Back_DevArrange(0).M01_DepartCode.Trim()
                .OldAssetNo = dev.Back_DevArrange(0).M01_Assetno.Trim()
            End With

            ' Any detail window already open is closed and disposed, so only one exists at a time.
            If Not cDetailInput Is Nothing Then
                ' Closeしないとジャンクインスタンスが生成されてしまう
                cDetailInput.Close()
                cDetailInput.Dispose()
            End If
            cDetailInput = New DetailInput()
            cDetailInput.TargetDevice = arrangeCode
            cDetailInput.Show()
            ' 詳細入力を閉じた後の処理を登録
            AddHandler cDetailInput.FormClosed, AddressOf DetailInput_Pf_Close_Click
        Catch ex As Exception
            MessageBox.Show("デバイス " & arrangeCode & " は詳細入力できません。マスタ内容を確認してください。(" & ex.Message & ")" & vbCrLf,
               System.Reflection.MethodBase.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dev = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Starts keyboard fine adjustment of one icon. It stores the icon's start position, its stored
    ''' coordinates and its department's unscaled bounds in AdjustmentInfo, then highlights the icon
    ''' and moves focus to the drawing so that arrow keys reach Icon_AdjustmentMove.
    ''' </summary>
    Private Sub Icon_AdjustmentStart(ByVal iconInfo As String)
        Dim arrangeCode As String
        arrangeCode = GetTargetSplitData(0, iconInfo, "|")

        Dim dev As New ClassDevArrange
        Try
            Dim pic As PictureBox

            dev.KeyD_DevArrange.M01_ArrangeCode = arrangeCode
            Dim RtnCode As String = dev.DeviceSelect(13, dev.KeyD_DevArrange, "", 0, 0, 0, 0, "")
            If RtnCode <> "OK" Then
                Exit Sub
            End If

            With AdjustmentInfo
                .Clear()
                .Mode = "Icon"
                .IconTag = iconInfo
                .ArrangeCode = arrangeCode
                .IconIndex = GetIconIndex(arrangeCode)

                ' The adjustment works on PictureBox_DevArrange at the icon's index, whatever the
                ' icon display setting is.
                pic = PictureBox_DevArrange(.IconIndex)
                .StartPositionTop = pic.Top
                .StartPositionLeft = pic.Left

                ' 図面ファイルパスをタグから取得(GetTargetSplitDataの第2引数はIconTag)
                .PicturePath = GetTargetSplitData(18, .IconTag, "|").Trim()

                ' DB上の座標
                .DepartCode = dev.Back_DevArrange(0).M01_DepartCode.Trim()
                .DB_IconTop = dev.Back_DevArrange(0).M01_IconTop
                .DB_IconLeft = dev.Back_DevArrange(0).M01_IconLeft
                .DB_SplitIconTop = dev.Back_DevArrange(0).M01_SplitIconTop
                .DB_SplitIconLeft = dev.Back_DevArrange(0).M01_SplitIconLeft

                ' IsHighlight is True when the device has an asset number.
                .IsHighlight = dev.Back_DevArrange(0).M01_Assetno.Trim() <> ""

                ' 所属部署を取得
                For i As Integer = 0 To DepartMaster.Length - 1
                    ' The department rectangle is base (yobi5) plus offset (yobi4), unscaled,
                    ' which matches the 100% requirement. With fewer than four fields in yobi4 or
                    ' two in yobi5, the bounds are not set here.
                    If DepartMaster(i).DepartCode = .DepartCode Then
                        Dim yobi4() As String = DepartMaster(i).Yobi4.Split("|")
                        Dim yobi5() As String = DepartMaster(i).Yobi5.Split("|")
                        If (yobi4.Length >= 4 AndAlso yobi5.Length >= 2) Then
                            .DepartLeft = Val(yobi5(0)) + Val(yobi4(0))
                            .DepartTop = Val(yobi5(1)) + Val(yobi4(1))
                            .DepartWidth = Val(yobi4(2))
                            .DepartHeight = Val(yobi4(3))
                        End If
                        .RidgeCode = DepartMaster(i).RidgeCode
                        Exit For
                    End If
                Next
                ' Icons with no picture path are shown blue with white text; others get a 3D
                ' border.
                If .PicturePath = "" Then
                    pic.BackColor = Color.Blue
                    pic.ForeColor = Color.White
                Else
                    pic.BorderStyle = BorderStyle.Fixed3D
                End If

            End With

            ' KeyPreview lets the form see arrow keys before the focused control does.
            Me.KeyPreview = True
            PictureBox_Split.Focus()
            Return
        Catch ex As Exception
            MessageBox.Show("デバイス " & arrangeCode & " は微調整できません。マスタ内容を確認してください。(" & ex.Message & ")" & vbCrLf,
                            System.Reflection.MethodBase.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        Finally
            dev = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Moves the adjusted icon one pixel per arrow key, keeping its top-left corner strictly inside
    ''' the department bounds. Example: DepartTop 100 and height 50 keep Top between 101 and 149.
    ''' Only the corner is checked, so the icon can reach past the right or bottom edge. Exceptions
    ''' are ignored and the key then does nothing.
    ''' </summary>
    Private Sub Icon_AdjustmentMove(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            Dim pic As PictureBox
            pic = PictureBox_DevArrange(AdjustmentInfo.IconIndex)

            Select Case e.KeyCode
                Case Keys.Up
                    If pic.Top - 1 > AdjustmentInfo.DepartTop Then
                        pic.Top -= 1
                    End If
                Case Keys.Down
                    If pic.Top + 1 < AdjustmentInfo.DepartTop + AdjustmentInfo.DepartHeight Then
                        pic.Top += 1
                    End If
                Case Keys.Left
                    If pic.Left - 1 > AdjustmentInfo.DepartLeft Then
                        pic.Left -= 1
                    End If
                Case Keys.Right
                    If pic.Left + 1 < AdjustmentInfo.DepartLeft + AdjustmentInfo.DepartWidth Then
                        pic.Left += 1
                    End If
                Case Else
            End Select
        Catch ex As Exception
        End Try
    End Sub

End Class
