' Draws a floor diagram into PictureBox_Split through a color matrix, then overlays department
' frames, department labels and device icons. The frames and labels come from department master
' rows, and the icons come from device arrangement rows. Disp_DiagramSplit must run first, because
' the file name it stores in R_SplitName is the key that Depart_Square and Disp_DiagramIcon use
' for their queries. Depart_Square fills the shared PicBox_DepartSquare_* coordinate arrays and
' the R_SplitDepart texts, and Depart_Square_Main reads them to lay out four edge boxes per
' department. The context menus handle department move mode, undo, saving shifted positions, the
' detail-input form, image export and icon remarks. Fine adjustment flows from
' Icon_AdjustmentStart through Icon_AdjustmentMove to Icon_AdjustmentFixed, sharing
' AdjustmentInfo, with KeyPreview on so arrow keys reach the form.
Imports DevClassLib
Partial Public Class DevArrangeFloorCircle
    Inherits System.Windows.Forms.Form

    Private Sub Disp_DiagramSplit(ByVal w_Path As String)

        ' Fills the diagonal of the color matrix from stored strings: entries 00 to 22 scale red,
        ' green and blue, 33 scales alpha, and 44 comes from the diagram config. Val returns 0 for
        ' blank or non-numeric text, which zeroes that channel.
        With cm
            .Matrix00 = Val(R_MATRIX00)
            .Matrix11 = Val(R_MATRIX11)
            .Matrix22 = Val(R_MATRIX22)
            .Matrix33 = Val(R_MATRIX33)
            .Matrix44 = Val(Diagram_config(0).M90_yobi38)
        End With
        ' ia carries the matrix into both DrawImage calls below, so it must be set before drawing.
        ia.SetColorMatrix(cm)

        '----- 画像選択時のコンボボックス初期値表示
        Cmb_MATRIX00.SelectedIndex = Cmb_MATRIX00.FindStringExact(R_MATRIX00)
        ' FindStringExact returns -1 when the text is not in the list, and a SelectedIndex of -1
        ' leaves the combo with no selection.
        Cmb_MATRIX11.SelectedIndex = Cmb_MATRIX00.FindStringExact(R_MATRIX11)
        Cmb_MATRIX22.SelectedIndex = Cmb_MATRIX00.FindStringExact(R_MATRIX22)
        Cmb_MATRIX33.SelectedIndex = Cmb_MATRIX00.FindStringExact(R_MATRIX33)

        '       ----- 表示の境界点を取得する

        Dim splitPath() As String                                               '図面パス
        Dim splitPathCnt As Integer                                             '配列数

        ' Any failure while loading or drawing shows the "no diagram selected" message and
        ' returns. If CreateImage itself throws, R_SplitName and the picture box keep their
        ' previous values.
        Try
            Dim img As Image = CreateImage(w_Path)
            splitPath = w_Path.Split("\")                                           '図面ファイル名を取り出し
            splitPathCnt = splitPath.Length                                         '配列数
            ' Takes the last backslash-separated segment, so "C:\maps\F3.png" gives "F3.png" and a
            ' path with no backslash is used whole. This name is the lookup key for departments
            ' and devices.
            R_SplitName = splitPath(splitPathCnt - 1)                               '配列最終値が図面ファイル名

            Dim aspect As Decimal

            aspect = PictureBox_Split.Height / img.Height     'ピクチャーボックスの高さと画像の高さ

            aspect = PictureBox_Split.Width / img.Width     'ピクチャーボックスの幅と画像の幅

            ' The box is resized to the image whenever the image is at least as tall or as wide as
            ' it. For example, a 800x600 box with a 1000x500 image becomes 1000x500, so the height
            ' shrinks even though only the width triggered the resize.
            If PictureBox_Split.Height <= img.Height Or _
                PictureBox_Split.Width <= img.Width Then

                PictureBox_Split.Height = img.Height                                '画像の高さ
                PictureBox_Split.Width = img.Width                                  '画像の幅

            End If

            ' The bitmap takes the box size, so it equals the image after a resize. Otherwise it
            ' is larger, and the image sits in its top-left corner with the rest left transparent.
            Dim bit As New Bitmap(PictureBox_Split.Width, PictureBox_Split.Height)
            Dim g As Graphics = Graphics.FromImage(bit)

            ' Both branches draw at 1:1 from the top-left through ia; the "* 1" factors leave the
            ' size unchanged.
            If PictureBox_Split.Height <= img.Height Or _
                PictureBox_Split.Width <= img.Width _
            Then
                g.DrawImage(img, New Rectangle(0, 0, img.Width, img.Height), _
                        0, 0, img.Width, img.Height, GraphicsUnit.Pixel, ia)
            Else
                g.DrawImage(img, New Rectangle(0, 0, img.Width, img.Height), _
                        0, 0, img.Width * 1, img.Height * 1, GraphicsUnit.Pixel, ia)
            End If

            ' The old bitmap is disposed only after the box stops referencing it, which releases
            ' its GDI resources without leaving the box pointing at a disposed image.
            Dim oldImage As Image = PictureBox_Split.Image
            PictureBox_Split.Image = bit
            If oldImage IsNot Nothing Then oldImage.Dispose()

            img.Dispose()
            g.Dispose()

            ' Places the picture box inside Panel_Base2 so it scrolls and clips with that panel.
            Panel_Base2.Controls.Add(PictureBox_Split)                             'パネルでPictureBox_Spritコントロールが使用できる

            '-----
        Catch ex As Exception
            MsgBox("図面が選択されていません。", MsgBoxStyle.OkOnly, Name)
            Exit Sub
        End Try

    End Sub

    '---------------------------------------------------------------------------
    '　Module      : Depart_Square
    '　Input       : 
    '　Output      : 
    '　Function    : 部署四角を描く
    '　Date        : 2016/06/02
    '---------------------------------------------------------------------------
    Private Sub Depart_Square()


        '部署マスタ取得
        Dim cDevDepart As ClassDepart
        ' The department master accessor; its query result and record array are read through
        ' Depart_Cnt and Back_Depart below.
        cDevDepart = New ClassDepart


        ' Repaints the diagram before the department overlay is rebuilt.
        PictureBox_Split.Refresh()

        '――――――図面CDから部署マスタ取得
        Dim KeyDepartCode As String

        ' The diagram file name set by Disp_DiagramSplit; if that has not run, the query uses
        ' whatever name was left from before.
        KeyDepartCode = R_SplitName
        With cDevDepart
            Dim DepartFontSize As Integer
            Dim DepartFont As Font

            '――― 部署マスタから　レコード取得
            Dim bret As String

            ' "NG" means the diagram has no departments. The method returns before any label,
            ' frame or font is touched.
            bret = .DepartSelect(17, "", "", KeyDepartCode)

            If bret = "NG" Then
                MsgBox("図面「" & R_SplitName & "」の部署はありません。")
                Exit Sub
            End If

            '――――― 取得レコード件数分　処理
            R_SplitDepartCnt = cDevDepart.Depart_Cnt

            '着色部署に移送部署セット
            '       移送部署する部署位置を取得
            For ii = 0 To cDevDepart.Depart_Cnt
                '―添付部署文字を付加
                If Trim(Diagram_config(0).M90_yobi43) = "" Then
                    ' With no delimiter configured, the label reads code, a space, then name, e.g.
                    ' "D01 Sales".
                    R_SplitDepart(ii) = cDevDepart.Back_Depart(ii).M10_DepartCode & " " & _
                            cDevDepart.Back_Depart(ii).M10_DepartName
                Else
                    Dim char1 As String
                    Dim char2 As String

                    ' The first two characters of the setting wrap the name, e.g. "[]" gives
                    ' "D01[Sales]". A one-character setting leaves char2 empty, so the name is
                    ' followed by nothing.
                    char1 = Mid(Diagram_config(0).M90_yobi43, 1, 1)
                    char2 = Mid(Diagram_config(0).M90_yobi43, 2, 1)
                    R_SplitDepart(ii) = cDevDepart.Back_Depart(ii).M10_DepartCode & _
                                        char1 & _
                                        cDevDepart.Back_Depart(ii).M10_DepartName & _
                                        char2
                End If

                '――― ＰictureBox生成、プロパティセット
                Dim splitBase() As String
                Dim splitIcon() As String
                ' yobi4 holds base left|top|width|height and yobi5 holds the icon offset left|top.
                ' Fewer than four or two fields raises an index error, which is not caught in this
                ' method.
                splitBase = cDevDepart.Back_Depart(ii).M10_yobi4.Split("|")            '基本横,基本縦,基本幅,基本高
                splitIcon = cDevDepart.Back_Depart(ii).M10_yobi5.Split("|")            '分割画面上のアイコン横,縦

                R_Splitleft(ii) = Val(splitIcon(0))
                R_SplitTop(ii) = Val(splitIcon(1))

                ' Frame bounds are base plus offset. For base "100|50|200|80" and offset "10|5":
                ' Left=110, Left_Wid=310, Top=55, Top_Hig=135, Width=200, Height=80.
                PicBox_DepartSquare_Left(ii) = Val(splitBase(0)) + Val(splitIcon(0))
                PicBox_DepartSquare_Width(ii) = Val(splitBase(2))
                PicBox_DepartSquare_Left_Wid(ii) = Val(splitBase(0)) + Val(splitIcon(0)) + _
                                                        Val(splitBase(2))

                PicBox_DepartSquare_Top(ii) = Val(splitBase(1)) + Val(splitIcon(1))
                PicBox_DepartSquare_Top_Hig(ii) = Val(splitBase(1)) + Val(splitIcon(1)) + _
                                                    Val(splitBase(3))
                PicBox_DepartSquare_Height(ii) = Val(splitBase(3))


                ' Label_Depart is indexed in step with the department records; Depart_Square_Main
                ' later treats any slot with non-blank text as a department.
                Label_Depart(ii).Text = R_SplitDepart(ii)
                Label_Depart(ii).AutoSize = True

            Next ii

            ' Lays out frames and labels from the arrays filled above. It does nothing unless both
            ' R_M90_yobi42 and R_M90_yobi33 are non-zero.
            Depart_Square_Main(cDevDepart.Depart_Cnt)

            '――――― マスターの非表示指定されたら、部署名は非表示
            If Not (R_M90_yobi33 = 0 Or R_M90_yobi42 = 0) Then
                ' Each department owns four consecutive edge boxes, ii*4 to ii*4+3. For Depart_Cnt
                ' = n, the range 0 to 4n+3 covers departments 0 to n.
                For ii = 0 To cDevDepart.Depart_Cnt * 4 + 3
                    PicBox_DepartSquare(ii).Visible = True
                    PictureBox_Split.Controls.Add(PicBox_DepartSquare(ii))
                Next ii

                '―――― 部署名色塗り及び名前表示処理
                For ii = 0 To cDevDepart.Depart_Cnt
                    ' Labels are brought to the front so the frame edges do not hide them.
                    Label_Depart(ii).Visible = True
                    PictureBox_Split.Controls.Add(Label_Depart(ii))
                    Label_Depart(ii).BringToFront()
                Next ii
            End If

            '   ---部署フォントの表示
            If Val(Diagram_config(0).M90_yobi40) = 0 Then
                ' A blank or zero setting gives 0 from Val, so the font falls back to 9 points.
                DepartFontSize = 9
            Else
                DepartFontSize = Val(Diagram_config(0).M90_yobi40)
            End If
            ' The font family name is taken from yobi39 after trimming.
            DepartFont = New Font(Trim(Diagram_config(0).M90_yobi39), DepartFontSize, _
                                        FontStyle.Regular)

            '___ 図面分割　回転用ラベル
            Label_Diagram.Font = DepartFont
            Label_Diagram.Text = R_SplitName
            ' Assigning the Double result to an Integer property rounds half to even, so a width
            ' of 1001 gives Left 500.
            Label_Diagram.Left = PictureBox_Split.Width / 2
            Label_Diagram.Top = 2
            Label_Diagram.AutoSize = True
            PictureBox_Split.Controls.Add(Label_Diagram)
            Label_Diagram.BringToFront()
        End With '---With cDevDepart
    End Sub

    ''' <summary>
    ''' para_XPos and para_YPos use -1 to mean "do not shift the top and left edges"; any other
    ''' value applies para_XPosZen and para_YPosZen to them. The labels, the bottom edge's Top and
    ''' the right edge's Left always add the Zen offsets.
    ''' </summary>
    Private Sub Depart_Square_Main(ByVal para_cnt As Integer, _
                                    Optional ByVal para_XPos As Integer = -1, _
                                    Optional ByVal para_YPos As Integer = -1, _
                                    Optional ByVal para_XPosZen As Integer = 0, _
                                    Optional ByVal para_YPosZen As Integer = 0)

        ' A zero font size in R_M90_yobi42 turns the whole layout into a no-op.
        If R_M90_yobi42 <> 0 Then
            Dim w_DepartFontSize As Integer
            Dim DepartFont As Font
            w_DepartFontSize = R_M90_yobi42
            '―部署フォントの表示
            DepartFont = New Font(Trim(Diagram_config(0).M90_yobi41), w_DepartFontSize, FontStyle.Regular)

            ' R_M90_yobi33 is used as the edge thickness in pixels; zero skips the layout.
            If R_M90_yobi33 <> 0 Then
                Dim Font_Height As Integer
                Font_Height = R_M90_yobi33

                ' Scans all 100 label slots and skips those with blank text, so the number of
                ' slots laid out is decided by label text alone.
                For ii = 0 To 99
                    If Trim(Label_Depart(ii).Text) <> "" Then
                        '―部署フォントの表示
                        Label_Depart(ii).Font = DepartFont
                        Label_Depart(ii).Text = R_SplitDepart(ii)

                        Label_Depart(ii).Left = PicBox_DepartSquare_Left(ii) + para_XPosZen
                        Label_Depart(ii).Top = PicBox_DepartSquare_Top(ii) + para_YPosZen
                        Label_Depart(ii).AutoSize = True

                        If para_XPos = -1 Then
                            ' Box ii*4 is the top edge: the department's left and width, with the
                            ' thickness as its height.
                            PicBox_DepartSquare(ii * 4).Left = PicBox_DepartSquare_Left(ii)
                        Else
                            PicBox_DepartSquare(ii * 4).Left = PicBox_DepartSquare_Left(ii) + para_XPosZen
                        End If
                        PicBox_DepartSquare(ii * 4).Width = PicBox_DepartSquare_Width(ii)
                        If para_YPos = -1 Then
                            PicBox_DepartSquare(ii * 4).Top = PicBox_DepartSquare_Top(ii)
                        Else
                            PicBox_DepartSquare(ii * 4).Top = PicBox_DepartSquare_Top(ii) + para_YPosZen
                        End If
                        PicBox_DepartSquare(ii * 4).Height = Font_Height

                        If para_XPos = -1 Then
                            PicBox_DepartSquare(ii * 4 + 1).Left = PicBox_DepartSquare_Left(ii)
                        Else
                            PicBox_DepartSquare(ii * 4 + 1).Left = PicBox_DepartSquare_Left(ii) + para_XPosZen
                        End If
                        PicBox_DepartSquare(ii * 4 + 1).Width = PicBox_DepartSquare_Width(ii)
                        ' Box ii*4+1 is the bottom edge, placed at Top_Hig (top plus height).
                        PicBox_DepartSquare(ii * 4 + 1).Top = PicBox_DepartSquare_Top_Hig(ii) + para_YPosZen
                        PicBox_DepartSquare(ii * 4 + 1).Height = Font_Height

                        If para_XPos = -1 Then
                            PicBox_DepartSquare(ii * 4 + 2).Left = PicBox_DepartSquare_Left(ii)
                        Else
                            PicBox_DepartSquare(ii * 4 + 2).Left = PicBox_DepartSquare_Left(ii) + para_XPosZen
                        End If
                        ' Box ii*4+2 is the left edge: thickness wide and the department's full
                        ' height.
                        PicBox_DepartSquare(ii * 4 + 2).Width = Font_Height
                        If para_YPos = -1 Then
                            PicBox_DepartSquare(ii * 4 + 2).Top = PicBox_DepartSquare_Top(ii)
                        Else
                            PicBox_DepartSquare(ii * 4 + 2).Top = PicBox_DepartSquare_Top(ii) + para_YPosZen
                        End If
                        PicBox_DepartSquare(ii * 4 + 2).Height = PicBox_DepartSquare_Height(ii)

                        ' Box ii*4+3 is the right edge at Left_Wid. With the earlier numbers and
                        ' thickness 2, the four edges are (110,55,200x2), (110,135,200x2),
                        ' (110,55,2x80) and (310,55,2x80).
                        PicBox_DepartSquare(ii * 4 + 3).Left = PicBox_DepartSquare_Left_Wid(ii) + para_XPosZen
                        PicBox_DepartSquare(ii * 4 + 3).Width = Font_Height
                        If para_YPos = -1 Then
                            PicBox_DepartSquare(ii * 4 + 3).Top = PicBox_DepartSquare_Top(ii)
                        Else
                            PicBox_DepartSquare(ii * 4 + 3).Top = PicBox_DepartSquare_Top(ii) + para_YPosZen
                        End If

                        PicBox_DepartSquare(ii * 4 + 3).Height = PicBox_DepartSquare_Height(ii)

                    End If
                Next ii
                ' Repaints the form so the moved edges and labels appear together.
                Me.Refresh()
            End If
        End If
    End Sub

    Private Sub Disp_DiagramIcon(Optional ByVal para_syori As String = "", _
                                    Optional ByVal para_XPosZen As Integer = 0, _
                                    Optional ByVal para_YPosZen As Integer = 0)
        'デバイス配置取得
        Dim cDevArrange As ClassDevArrange
        ' The device arrangement accessor; its query loads Back_DevArrange and Device_Cnt.
        cDevArrange = New ClassDevArrange

        '       ----- 表示の境界点を取得する
        Me.SuspendLayout()

        'デバイス四角非表示
        DispNot_DepartSquareSmallLabel()

        'RISVによってアイコンデザインが変わるところ。IconLabel_Dispから使用される
        'バイアスの幅や文字の場所をあらかじめ記憶しておく
        IconLabel_Clear()

        ' Hides the circle marker before the icons are rebuilt.
        PicCircle.Hide()

        '-----  部署移送機能
        Dim cntPlus As Integer
        '-----

        '       ---- コード表示
        '        ----"図面CDから選択データ取得
        Dim Bret As String

        cntPlus = 0

        ' Loads the arrangement rows for the current diagram name, filtered by R_DeviceChange;
        ' "OK" means rows were returned.
        Bret = cDevArrange.DeviceSelect(272, cDevArrange.KeyD_DevArrange, R_DeviceChange, _
                                        0, 0, 0, 0, R_SplitName)
        If Bret = "OK" Then

            '_______________― 部署ごと配置アイコン表示(PictureBox + Label(アイコンの番号)
            '________警告――――― 最大99件
            For ii = 0 To cDevArrange.Device_Cnt
                ' Icon slots are limited to indexes 0 to Dev_Count. The first record past that
                ' shows the warning and stops the loop, so later records are not drawn.
                If ii > Dev_Count Then
                    MsgBox("この部署(図面全体)の端末アイコンが、" & Dev_Count + 1 & "を超えました。")

                    Exit For
                End If

                ' The pipe-joined string becomes the icon's tag, and other methods read it back by
                ' position with GetTargetSplitData and Icon_ColIndx.
                With cDevArrange.Back_DevArrange(ii)
                    'デバイス台帳詳細表示用　Tag設定
                    Dim IconInfo As String = .M01_Assetno & "|" & .M01_yobi(15) & "|" & .M01_yobi(17) & "|" & .M01_yobi(9) & "|" & .M01_DeviceCode & "|" & .M01_yobi(5)

                    '-----
                    Dim w_Tag As String

                    w_Tag = Trim(Icon_config_bass(0).M90_yobi17)
                    ' Icons are drawn only when the icon config is "Picture"; otherwise only the
                    ' codes and positions below are recorded.
                    If w_Tag = "Picture" Then

                        '________________ ラベルで表示
                        Call Icon_Disp(ii, .M01_other, .M01_SplitIconLeft + para_XPosZen, .M01_SplitIconTop + para_YPosZen, 6, R_SplitTop_ScrollBarMoving, .M01_DepartCode, .M01_DeviceCode, IconInfo)

                        Dim Width As Single
                        Dim Height As Single

                        Width = PictureBox_DevArrange(ii).Width / 2
                        Height = PictureBox_DevArrange(ii).Height / 2
                    End If
                    '-----

                    R_DevArrangeCode(ii) = .M01_ArrangeCode
                    ' These database split positions are the base that "移動情報の更新" adds X_PosZen and
                    ' Y_PosZen to.
                    R_SplitIconleft(ii) = .M01_SplitIconLeft
                    R_SplitIconTop(ii) = .M01_SplitIconTop
                End With
            Next

            '-----  部署移送機能
            cntPlus = cntPlus + cDevArrange.Device_Cnt + 1

            ' Holds the last index rather than a count, so loops over it use an inclusive upper
            ' bound.
            R_SplitIconCnt = cDevArrange.Device_Cnt
            Call DevCode_BringToFront()
        End If

        ' Centers the target icon after every load, whether or not the query returned rows.
        Disp_TargetIconToCenter(R_ParaArrangeCode, "Load")

        ' Pairs with the SuspendLayout above so all icon placements are laid out in one pass.
        Me.ResumeLayout()
        cDevArrange = Nothing
    End Sub

    '---------------------------------------------------------------------------
    '　Module      : ContextMenuStrip1_ItemClicked
    '　Input       :　メニューバー選択
    '　Output      : ContextMenuStrip1_ItemClickedにてコントロール
    '　Function    : 部署移動モード、元に戻す、変更情報の更新のイベント処理実行
    '　Date        : 2016/06/02
    '---------------------------------------------------------------------------
    Private Sub ContextMenuStrip1_ItemClicked(ByVal sender As System.Object, _
                                              ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) _
                                              Handles ContextMenuStrip1.ItemClicked
        'コンテキストメニュー非表示
        ContextMenuStrip1.Visible = False

        ' Items are matched by their displayed text, so renaming a menu item silently disables its
        ' branch.
        Select Case e.ClickedItem.Text
            Case "部署移動モード"
                Dim errMsg As String = ""
                ' True means another input form is pending, so the mode is not entered.
                If IsInputWaiting(errMsg, True) Then  '入力フォームの表示中などはキャンセル
                    Exit Sub
                End If
                ' Wires the drag handlers to all 100 department label slots, not only the ones in
                ' use.
                For ii = 0 To 99
                    '_______ Label_Depart MouseMove、UpID
                    AddHandler Label_Depart(ii).MouseMove, AddressOf Label_Depart_MouseMove
                    AddHandler Label_Depart(ii).MouseUp, AddressOf Label_Depart_MouseUp

                Next ii
                ' Department drags are told apart from icon adjustment by Mode, and KeyPreview
                ' lets the form see key events while the mode is active.
                AdjustmentInfo.Clear()
                AdjustmentInfo.Mode = "Depart"
                KeyPreview = True
            Case "移動を元に戻す"
                ' Undo rebuilds frames, labels and icons from the master data, discarding
                ' on-screen shifts that were not saved.
                Depart_Square()
                Disp_DiagramIcon()
                KeyPreview = False
            Case "移動情報の更新"
                '　部署CD、複数 ○○○○＋○○○－○○＋○○＋○○
                '　アサットNo. ＋○－○－○
                '　デバイスCD　○－○－○－○－○－○
                For ii = 0 To R_SplitIconCnt
                    ' Saves each icon's split position as the stored value plus the accumulated
                    ' department shift, e.g. a left of 120 with X_PosZen 15 is written as 135.
                    Update_Device(R_DevArrangeCode(ii), _
                        "SplitIconLeft", R_SplitIconleft(ii) + X_PosZen, _
                        "SplitIconTop", R_SplitIconTop(ii) + Y_PosZen, _
                        "", "", "", "", "", "", "", "")

                Next ii

                ' Leaves move mode by turning key preview off; the mouse handlers added above stay
                ' attached.
                KeyPreview = False

        End Select
    End Sub

    Private Sub ContextMenuStrip3_ItemClicked(ByVal sender As System.Object, _
                                              ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) _
                                              Handles ContextMenuStrip3.ItemClicked
        ' The Tag holds the tag string of the icon that opened this menu; a missing Tag makes
        ' ToString throw.
        Dim IconInfo As String = ContextMenuStrip3.Tag.ToString
        Dim iconArrangeCode = GetTargetSplitData(Icon_ColIndx.ArrangeCode, IconInfo, "|")

        Select Case e.ClickedItem.Text
            Case "詳細入力"
                Icon_DetailInputStart(IconInfo)
            ' This item and any unlisted item do nothing.
            Case "最新の情報に更新"
            Case "微調整"
                Dim errMsg As String = ""
                ' Adjustment starts only when no input form is pending.
                If Not IsInputWaiting(errMsg, True) Then
                    Icon_AdjustmentStart(IconInfo)
                Else  '入力フォームの表示中などはキャンセル
                End If
            Case Else
        End Select
    End Sub

    '---------------------------------------------------------------------------
    '　Sub         : Icon_DetailInputStart
    '　Input       : アイコン情報(GetIconInfo)
    '　Output      : なし
    '　Function    : アイコンの詳細情報画面を表示する
    '　Date        : 2016/6/2
    '---------------------------------------------------------------------------
    Private Sub Icon_DetailInputStart(ByVal iconInfo As String)
        Dim errMsg As String = ""
        ' Opens nothing while another input form is pending.
        If IsInputWaiting(errMsg, True) Then  '入力フォームの表示中などはキャンセル
            Exit Sub
        End If

        '-----選択IconのProperty設定値取得
        Dim iconArrangeCode = GetTargetSplitData(Icon_ColIndx.ArrangeCode, iconInfo, "|")
        Dim cDev As New ClassDevArrange

        Try
            cDev.KeyD_DevArrange.M01_ArrangeCode = iconArrangeCode
            ' Re-reads the device by arrange code; any result other than "OK" returns silently
            ' with no message.
            If cDev.DeviceSelect(13, cDev.KeyD_DevArrange, "", 0, 0, 0, 0, "") <> "OK" Then
                Exit Sub
            End If

            ' PlotInfo records which icon, department and asset number the detail form is editing.
            With PlotInfo
                .Clear()
                .IconTag = iconInfo
                .ArrangeCode = iconArrangeCode
                .IconIndex = GetIconIndex(.ArrangeCode)
                .DepartCode = cDev.Back_DevArrange(0).M01_DepartCode.Trim
                .OldAssetNo = cDev.Back_DevArrange(0).M01_Assetno.Trim
            End With

            '-----
            If cDetailInput IsNot Nothing Then
                ' Closes and disposes any open detail form first, so at most one instance is
                ' referenced by cDetailInput.
                cDetailInput.Close()
                cDetailInput.Dispose()
            End If

            cDetailInput = New DetailInput
            cDetailInput.TargetDevice = iconArrangeCode

            cDetailInput.Show()
            ' The close handler updates the icon tooltip once the form is closed.
            AddHandler cDetailInput.FormClosed, AddressOf DetailInput_Pf_Close_Click

        Catch ex As Exception
            MessageBox.Show("デバイス " & iconArrangeCode & " は詳細入力できません。マスタ内容を確認してください。" _
                            & "(" & ex.Message & ")" & vbCrLf, System.Reflection.MethodBase.GetCurrentMethod().Name, _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Finally
            ' Drops the reference on every path, including the early returns.
            cDev = Nothing
        End Try
    End Sub

    Private Sub Icon_AdjustmentStart(ByVal iconInfo As String)
        Dim iconArrangeCode = GetTargetSplitData(Icon_ColIndx.ArrangeCode, iconInfo, "|")
        Dim cDev As New ClassDevArrange

        Try
            cDev.KeyD_DevArrange.M01_ArrangeCode = iconArrangeCode
            If cDev.DeviceSelect(13, cDev.KeyD_DevArrange, "", 0, 0, 0, 0, "") <> "OK" Then
                Exit Sub
            End If

            With AdjustmentInfo
                .Clear()
                .Mode = "Icon"
                .IconTag = iconInfo
                .ArrangeCode = iconArrangeCode
                .IconIndex = GetIconIndex(.ArrangeCode)

                ' Captures the start position so Icon_AdjustmentFixed can compute how far the icon
                ' moved.
                Dim pictureBoxIcon = PictureBox_DevArrange(.IconIndex)
                .StartPositionTop = pictureBoxIcon.Top
                .StartPositionLeft = pictureBoxIcon.Left

                .PicturePath = GetTargetSplitData(Icon_ColIndx.Picture, .IconTag, "|").Trim
                .DepartCode = cDev.Back_DevArrange(0).M01_DepartCode.Trim
                ' CInt throws on non-numeric stored coordinates, which lands in the Catch and
                ' shows the "cannot adjust" message.
                .DB_IconTop = CInt(cDev.Back_DevArrange(0).M01_IconTop)
                .DB_IconLeft = CInt(cDev.Back_DevArrange(0).M01_IconLeft)
                .DB_SplitIconTop = CInt(cDev.Back_DevArrange(0).M01_SplitIconTop)
                .DB_SplitIconLeft = CInt(cDev.Back_DevArrange(0).M01_SplitIconLeft)
                ' An icon that has an asset number is later restored in red.
                .IsHighlight = cDev.Back_DevArrange(0).M01_Assetno.Trim <> ""

                ' Finds the icon's department and derives its bounds with the same
                ' offset-plus-base rule used in Depart_Square.
                For i = 0 To DepartMaster.Length - 1
                    If DepartMaster(i).DepartCode = .DepartCode Then
                        '分割画面上の部署開始座標(基本横,基本縦,基本幅,基本高)取得
                        Dim splitBase() As String = DepartMaster(i).Yobi4.Split("|")
                        '減分画面上のアイコン座標(アイコン横,アイコン縦)取得
                        Dim splitIcon() As String = DepartMaster(i).Yobi5.Split("|")
                        ' The base field needs at least four entries and the icon field at least
                        ' two. Otherwise the department bounds keep their cleared values.
                        If splitBase.Length >= 4 AndAlso splitIcon.Length >= 2 Then
                            .DepartLeft = Val(splitIcon(0)) + Val(splitBase(0))
                            .DepartTop = Val(splitIcon(1)) + Val(splitBase(1))
                            .DepartWidth = Val(splitBase(2))
                            .DepartHeight = Val(splitBase(3))
                        End If
                        .RidgeCode = DepartMaster(i).RidgeCode
                        Exit For
                    End If
                Next i

                ' Marks the icon being adjusted: text icons turn blue on white, picture icons get
                ' a 3D border.
                If .PicturePath = "" Then
                    pictureBoxIcon.BackColor = Color.Blue
                    pictureBoxIcon.ForeColor = Color.White
                Else
                    pictureBoxIcon.BorderStyle = BorderStyle.Fixed3D
                End If
                ' Arrow keys reach the form only with KeyPreview on, and focusing the picture box
                ' keeps them away from other controls.
                KeyPreview = True
                PictureBox_Split.Focus()
            End With

        Catch ex As Exception
            MessageBox.Show("デバイス " & iconArrangeCode & " は微調整できません。マスタ内容を確認してください。" _
                            & "(" & ex.Message & ")" & vbCrLf, System.Reflection.MethodBase.GetCurrentMethod().Name, _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Finally
            cDev = Nothing
        End Try
    End Sub

    Private Sub Icon_AdjustmentMove(ByVal e As KeyEventArgs)
        Try
            Dim adjustmentIcon = PictureBox_DevArrange(AdjustmentInfo.IconIndex)
            Select Case e.KeyCode
                Case Keys.Up
                    '移動前と移動後のY座標が部署領域内にある場合の み移動する
                    If adjustmentIcon.Top - 1 > AdjustmentInfo.DepartTop Then
                        adjustmentIcon.Top -= 1
                    End If
                ' The lower limit is DepartTop + DepartHeight, exclusive.
                Case Keys.Down
                    '移動前と移動後のY座標が部署領域内にある場合の み移動する
                    If adjustmentIcon.Top + 1 < AdjustmentInfo.DepartTop + AdjustmentInfo.DepartHeight Then
                        adjustmentIcon.Top += 1
                    End If
                Case Keys.Left
                    '移動前と移動後のX座標が部署領域内にある場合の み移動する
                    If adjustmentIcon.Left - 1 > AdjustmentInfo.DepartLeft Then
                        adjustmentIcon.Left -= 1
                    End If
                ' The right limit is DepartLeft + DepartWidth, exclusive.
                Case Keys.Right
                    '移動前と移動後のX座標が部署領域内にある場合の み移動する
                    If adjustmentIcon.Left + 1 < AdjustmentInfo.DepartLeft + AdjustmentInfo.DepartWidth Then
                        adjustmentIcon.Left += 1
                    End If
            End Select

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Icon_AdjustmentFixed()
        Try
            Dim adjustmentIcon = PictureBox_DevArrange(AdjustmentInfo.IconIndex)
            With AdjustmentInfo
                '-----アイコン図形の背景色を設定
                If .PicturePath = "" Then
                    adjustmentIcon.BackColor = If(.IsHighlight = True, _
                                Color.Red, Color.FromName(GetTargetSplitData(Icon_ColIndx.BackColor, .IconTag, "|")))

                    '-----アイコン文字を表示
                    adjustmentIcon.ForeColor = Color.FromName(GetTargetSplitData(Icon_ColIndx.ForeColor, .IconTag, "|"))
                Else
                    adjustmentIcon.BorderStyle = BorderStyle.None
                End If

                ' The pixel delta is applied to both stored coordinate pairs. Starting at Top 200
                ' and ending at 203 gives 3, so a stored IconTop 400 becomes 403 and a
                ' SplitIconTop 210 becomes 213.
                Dim moveTopAdj As Integer = adjustmentIcon.Top - .StartPositionTop
                Dim moveLeftAdj As Integer = adjustmentIcon.Left - .StartPositionLeft
                ' An unmoved icon skips the update, but the Finally block still ends the mode.
                If moveTopAdj = 0 AndAlso moveLeftAdj = 0 Then Exit Sub

                Update_Device(.ArrangeCode, _
                              "IconLeft", .DB_IconLeft + moveLeftAdj, "IconTop", .DB_IconTop + moveTopAdj, _
                              "SplitIconLeft", .DB_SplitIconLeft + moveLeftAdj, "SplitIconTop", .DB_SplitIconTop + moveTopAdj, _
                              "", "", "", "")

            End With

            ' Puts the code label directly above the moved icon.
            Label_DevCode(AdjustmentInfo.IconIndex).Location = New Size(adjustmentIcon.Left, adjustmentIcon.Top - Label_DevCode(AdjustmentInfo.IconIndex).Height)

            ' Redraws the remark label at its current position with its text, so it follows the
            ' icon.
            If RemarksInfo(AdjustmentInfo.IconIndex).GetText <> "" Then
                Disp_Label_RemarksSetMain("Label", AdjustmentInfo.IconIndex, _
                        AdjustmentInfo.IconTag, Remarks_CrLfRemove(RemarksInfo(AdjustmentInfo.IconIndex).LblRemarks.Text), _
                        RemarksInfo(AdjustmentInfo.IconIndex).LblRemarks.Top, RemarksInfo(AdjustmentInfo.IconIndex).LblRemarks.Left)
            End If
            ' Re-centers only when the adjusted icon is the target icon.
            If AdjustmentInfo.ArrangeCode = R_ParaArrangeCode Then Disp_TargetIconToCenter(AdjustmentInfo.ArrangeCode, "Adjustment")


        Catch ex As Exception
            MessageBox.Show("微調整できません。画面を再表示してからやり直してください。" & "(" & ex.Message & ")" & vbCrLf, _
                            System.Reflection.MethodBase.GetCurrentMethod().Name, _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub

        Finally
            ' Runs on every exit, including the early Exit Sub and errors, so adjustment mode
            ' never stays on.
            KeyPreview = False
            AdjustmentInfo.Clear()
        End Try
    End Sub

    Private Sub ContextMenuStrip4_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip4.ItemClicked
        Select Case e.ClickedItem.Text
            Case "表示イメージ出力"
                ' Writes the floor image twice: the client variant with False, then the map
                ' variant with True.
                SaveFloorImageClient("Floor", False, "")
                SaveFloorImageMap("Floor", True, "")
        End Select
    End Sub

    Private Sub ContextMenuStrip5_ItemClicked(ByVal sender As System.Object, _
                                              ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) _
                                        Handles ContextMenuStrip5.ItemClicked

        Select Case e.ClickedItem.Text
            Case "アイコンコメント変更"
                ' An IconIndex of -1 means no remark target was picked.
                If PlotRemarksInfo.IconIndex <> -1 Then
                    'コントロール取得
                    With RemarksInfo(PlotRemarksInfo.IconIndex)
                        Dim remarksLabel = .LblRemarks
                        Dim pictureBoxIcon = PictureBox_DevArrange(PlotRemarksInfo.IconIndex)

                        TextBox1.Text = Remarks_CrLfRemove(remarksLabel.Text)
                        ' Keeps the label's position so it can be reused when the edited remark is
                        ' saved.
                        Lbl_RemarksTop_Reserve = remarksLabel.Top          'データ更新時の値を保持
                        Lbl_RemarksLeft_Reserve = remarksLabel.Left        'データ更新時の値を保持

                        '位置取得
                        Dim remarksTop As Integer = Panel_Base2.Top + PictureBox_Split.Top + pictureBoxIcon.Top
                        ' Puts the input form 2 pixels right of the icon by adding panel, picture
                        ' box and icon offsets, e.g. 10 + 0 + 300 + 2 = 312.
                        Dim remarksLeft As Integer = Panel_Base2.Left + PictureBox_Split.Left + pictureBoxIcon.Right + 2

                        'テキスト入力用フォーム開く
                        Input_Remarks("Remarks", remarksTop, remarksLeft, 50, FrameCount)

                        'ラベルコントロール削除
                        Label_Remarks_Clear(PlotRemarksInfo.IconIndex)

                    End With
                End If
            Case "アイコンコメント削除"
                If PlotRemarksInfo.IconIndex <> -1 Then
                    'yobi0フィールド（Remarks管理CD）の利用カウントを更新
                    Use_Remarks(PlotRemarksInfo.Yobi0)
                    'yobi0フィールドを更新
                    Dim remarksCode As String = Set_Remarks("", "", "", "")
                    ' Writes into the device's yobi0 the code that Set_Remarks returns for
                    ' all-empty inputs, after the old code's use count was updated.
                    Update_Remarks(PlotRemarksInfo.ArrangeCode, "yobi0", remarksCode, "", "", "", "")

                    'ラベルコントロール削除
                    Label_Remarks_Clear(PlotRemarksInfo.IconIndex)
                End If

        End Select
    End Sub

    Private Sub DetailInput_Pf_Close_Click(sender As Object, e As FormClosedEventArgs)
        ' The sender is the detail form that raised FormClosed.
        Dim form As DetailInput = DirectCast(sender, DetailInput)
        ' Re-enables this form once the detail form has closed.
        Me.Enabled = True
        form.Dispose()

        'ToolTip更新
        Dim iconInfo As String = ContextMenuStrip3.Tag.ToString
        ' Reads ContextMenuStrip3's Tag at close time, so the tooltip update follows whichever
        ' icon last set that Tag.
        Dim iconArrangeCode = GetTargetSplitData(Icon_ColIndx.ArrangeCode, iconInfo, "|")
        Icon_ToolTipUpdate("DetailInput", GetIconIndex(iconArrangeCode), iconArrangeCode)
    End Sub

End Class
