' Finishes dragging a device icon onto a floor diagram, offers a short list of device subtypes to
' choose from, and decides what a mouse press on the diagram itself may start. Each icon's
' description is a "|"-separated string kept in its PictureBox Tag. The mouse-up handler splits it
' into the form-wide R_ fields, fixes the position and room, saves through Update_Device and
' writes the rebuilt string back to the Tag. Dev_Pos holds the index of the icon in play. It is
' reset to -1 once a placement is saved, but stays set while the subtype labels are open so that
' Label_DeviceSub_Click can finish the same icon. DevCopy_Pos keeps the last placed icon, which
' the base mouse-down handler checks when Control is held.
Partial Public Class DevArrange
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when a dragged icon is released. With the left button and an icon selected, it does one
    ''' of three things: puts the icon back where it was saved if it was dropped outside the drawing
    ''' or department frame, opens the subtype label list and stops, or saves the new position with
    ''' its room code and arrange code. A right-button release does nothing.
    ''' </summary>
    Private Sub PictureBox_DevArrange_MouseUp(sender As Object, e As MouseEventArgs)

        Dim clsCommon As New DevClassLib.ClassCommon
        Dim clsConfig As New DevClassLib.ClassConfig
        Dim clsDB As New DevClassLib.ClassDB

        Dim Hyoji1, Hyoji2, Setti2, Setti3 As String
        Dim w_DevName, w_DevName2, w_DevSubName, w_DevSubName2 As String
        Dim w_Tag As String                 'タグ情報
        Dim w_MojiFont As Integer
        Dim w_BackColor, w_Forecolor As String
        Dim w_PicturePath As String
        Dim w_RoomCode As String
        Dim i As Integer, j As Short

        Dim result As Integer
        Dim tmp As String
        Dim w_Line As Integer
        Dim w_Val As String = ""

        Dim pt As Point
        Dim w_PosX As Integer                        'アイコンの配置先X座標
        Dim w_PosY As Integer                        'アイコンの配置先Y座標
        Dim w_MovedX As Integer                      'アイコンを動かしたときのX座標
        Dim w_MovedY As Integer                      'アイコンを動かしたときのY座標
        Dim w_MovedHeight As Integer                  'アイコンを動かしたときの高さ
        Dim w_MovedWidth As Integer                  'アイコンを動かしたときの幅
        Dim w_HyojiFlg As String = "On"      'マウス位置がベースの中にあるならfalse,外にあるならtrue

        ' Stays "" unless the icon's picture flag is "2" or "3", in which case "1" is passed on to
        ' Icon_Disp.
        Dim w_PictureFlg As String = ""              '写真フォルダー

        Cursor.Current = Cursors.Default

        Select Case e.Button
            Case MouseButtons.Left
                '正常終了
                Select Case ModifierKeys
                    'shiftキーを押しながらクリックされた場合の処理を追加
                    Case Keys.Shift
                    ' ModifierKeys is compared as a whole value. Control alone or Alt alone
                    ' cancels the drop, while Shift alone or any combination, such as
                    ' Control+Shift, falls through and is placed like a plain release.
                    Case Keys.Control
                        Exit Sub
                    Case Keys.Alt
                        Exit Sub
                End Select

                ' Cursor.Position is in screen coordinates, which is why the form and base offsets
                ' are subtracted further down.
                pt = Cursor.Position   'マウス位置取得

                '枠内にアイコンが配置される場合                        
                If Dev_Pos >= 0 Then

                    ' The six tests look only at the icon's top-left corner: it must not lie above
                    ' or left of the department frame, nor past the frame's or the base's bottom
                    ' and right edges. Example: base Top 40 and R_BaseSquareTop 100 reject an icon
                    ' Top of 130, because 140 > 130. The icon's size is not considered.
                    If PictureBox_Base.Top + R_BaseSquareTop > PictureBox_DevArrange(Dev_Pos).Top Then
                        w_HyojiFlg = "Off"
                    End If

                    If PictureBox_Base.Top + PictureBox_Base.Height < PictureBox_DevArrange(Dev_Pos).Top Then
                        w_HyojiFlg = "Off"
                    End If

                    If PictureBox_Base.Left + R_BaseSquareLeft > PictureBox_DevArrange(Dev_Pos).Left Then
                        w_HyojiFlg = "Off"
                    End If

                    If PictureBox_Base.Left + PictureBox_Base.Width < PictureBox_DevArrange(Dev_Pos).Left Then
                        w_HyojiFlg = "Off"
                    End If

                    If PictureBox_Base.Top + R_BaseSquareTop + R_BaseSquareHeight < PictureBox_DevArrange(Dev_Pos).Top Then
                        w_HyojiFlg = "Off"
                    End If

                    If PictureBox_Base.Left + R_BaseSquareLeft + R_BaseSquareWidth < PictureBox_DevArrange(Dev_Pos).Left Then
                        w_HyojiFlg = "Off"
                    End If

                    ' Rejected drop: the icon is redrawn at the top-left stored for its arrange
                    ' code, or handed to Icon_BaseReturn when no position is stored.
                    If w_HyojiFlg = "Off" Then
                        MsgBox("アイコンを図面の外、又は、部署範囲の外に" & vbCrLf & _
                               "置くことはできません。アイコンを元に戻します。")
                        IconInfo = PictureBox_DevArrange(Dev_Pos).Tag
                        Use_IconInfo(IconInfo)
                        Try
                            ' The result is read as "top|left", and a blank first part means no
                            ' saved position. A result without "|" makes split2(1) throw, which
                            ' lands in the Catch below.
                            Setti2 = Select_DevArrangeTopLeft(Set_DepartCode, R_ArrangeCode)
                            Dim split2 As String() = Split(Setti2, "|")
                            If Trim(split2(0)) <> "" Then
                                R_IconTop = Val(split2(0))
                                R_IconLeft = Val(split2(1))

                                ' The icon keeps its current size; only the position comes from
                                ' the stored values.
                                R_IconHigth = PictureBox_DevArrange(Dev_Pos).Height
                                R_IconWidth = PictureBox_DevArrange(Dev_Pos).Width

                                Select Case Trim(R_PictureFlg)
                                    Case "2", "3"
                                        w_PictureFlg = "1"
                                End Select

                                ' First argument "3" on this path (the normal drop uses "2"), with
                                ' single spaces for both subtype arguments.
                                Icon_Disp("3", Dev_Pos, R_DMoji, R_DMoji2, R_IconBackColor, R_IconForeColor, R_IconTop, R_IconLeft, _
                                                   R_IconHigth, R_IconWidth, R_MojiFont, IconInfo, R_DeviceType, R_DeviceTypeName, _
                                                   " ", " ", _
                                                   "", w_PictureFlg, R_PicturePath, "", "", 0, "SelectOn")
                                ' Top and Left are also set directly after drawing, so the control
                                ' ends up exactly at the stored position.
                                PictureBox_DevArrange(Dev_Pos).Top = R_IconTop
                                PictureBox_DevArrange(Dev_Pos).Left = R_IconLeft
                            Else
                                Icon_BaseReturn(Dev_Pos)
                            End If
                        Catch ex As Exception
                            ' Any failure while restoring, including a short split result, falls
                            ' back to Icon_Remarks_False for this icon.
                            Icon_Remarks_False("Icon", Dev_Pos)
                        End Try
                        clsCommon = Nothing

                        ' Dev_Pos is left unchanged on this path.
                        Exit Sub
                    End If

                    ' Converts the screen point to coordinates inside the base and adds the grab
                    ' offset recorded when the drag began. Example: pt.X 500, form Left 100, base
                    ' Left 20 and Grab_X_Pos -15 give 365. Window borders are not subtracted.
                    w_PosX = pt.X - Me.Left - PictureBox_Base.Left + Grab_X_Pos
                    w_PosY = pt.Y - Me.Top - PictureBox_Base.Top + Grab_Y_Pos

                    Dim Caption_h As Integer = SystemInformation.CaptionHeight

                    ' Drops near the form edges are clamped. Above the form top plus icon height
                    ' plus caption gives Y 0. Within icon height plus 20 of the bottom gives form
                    ' height minus twice the icon height minus 20; for example, form height 800
                    ' and icon height 40 give Y 700. Left of the form gives X 0, and near the
                    ' right edge gives form width minus twice the icon width.
                    If pt.Y < Me.Top + PictureBox_DevArrange(Dev_Pos).Height + Caption_h Then
                        w_PosY = 0
                    End If

                    If pt.Y > Me.Top + Me.Height - PictureBox_DevArrange(Dev_Pos).Height - 20 Then
                        w_PosY = Me.Height - PictureBox_DevArrange(Dev_Pos).Height * 2 - 20
                    End If

                    If pt.X < Me.Left Then
                        w_PosX = 0
                    End If

                    If pt.X > Me.Left + Me.Width - PictureBox_DevArrange(Dev_Pos).Width - 10 Then
                        w_PosX = Me.Width - PictureBox_DevArrange(Dev_Pos).Width * 2
                    End If

                    'アイコンを一番上に持ってくる
                    PictureBox_DevArrange(Dev_Pos).BringToFront()
                    ' The Tag is re-parsed so the R_ fields describe this icon and not one handled
                    ' earlier.
                    IconInfo = PictureBox_DevArrange(Dev_Pos).Tag
                    Use_IconInfo(IconInfo)  'アイコン情報をデータに分解
                    ' These two colors are read again when the subtype labels are colored below.
                    Config_BackColor = R_IconBackColor
                    Config_ForeColor = R_IconForeColor

                    'デバイスサブタイプ表示
                    Select Case Trim(R_ArrangeCode)
                        ' The subtype list is offered only when the icon's arrange code is blank.
                        Case ""

                            ' Erase leaves the arrays Nothing, so the IsNot Nothing test further
                            ' down is true only if the query below loads at least one row.
                            Erase Config_DeviceName
                            Erase Config_DeviceSubType
                            Erase Config_Moji1
                            Erase Config_Moji2
                            Erase Config_PictureFlg
                            Erase Config_PicturePath

                            'デバイスサブタイプの定数を探す
                            w_Line = Dev_Pos \ 100

                            ' Icon indexes are grouped by hundreds: integer division of Dev_Pos by
                            ' 100 picks the Icon_config row, so Dev_Pos 317 uses row 3.
                            Dim x As Integer = 0
                            x = w_Line
                            ' Only a row whose M90_yobi1 is "2" loads subtypes from M90_Config;
                            ' any other value leaves the arrays Nothing and the drop continues
                            ' normally.
                            Select Case Trim(Icon_config(x).M90_yobi1)
                                Case Is = "2"
                                    clsDB.DB_Connect(cnn, HiKg, HiKan)
                                    lstrSQL = "select * from M90_Config "
                                    lstrSQL = lstrSQL + " Where configname = 'DevIcon2'"
                                    ' Quotes in the device type are doubled before it is placed
                                    ' inside the SQL literal.
                                    lstrSQL = lstrSQL & " AND   value      = '" & Replace(R_DeviceType, "'", "''") & "'"
                                    lstrSQL = lstrSQL & " Order by  number"
                                    lobjConfig.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
                                    j = 0
                                    Do While lobjConfig.EOF = False
                                        ' At most ten rows are kept, matching the ten
                                        ' Label_DeviceSub controls. Later rows are skipped, but
                                        ' MoveNext still runs so the loop reaches EOF.
                                        If j <= 9 Then
                                            ' All six arrays grow by one slot per kept row, so
                                            ' they stay the same length and share index j.
                                            ReDim Preserve Config_DeviceName(j)
                                            ReDim Preserve Config_DeviceSubType(j)
                                            ReDim Preserve Config_Moji1(j)
                                            ReDim Preserve Config_Moji2(j)
                                            ReDim Preserve Config_PictureFlg(j)
                                            ReDim Preserve Config_PicturePath(j)
                                            Config_DeviceName(j) = Type_Null(lobjConfig.Fields("Remarks").Value)
                                            Config_DeviceSubType(j) = Type_Null(lobjConfig.Fields("Yobi3").Value)
                                            Config_Moji1(j) = Type_Null(lobjConfig.Fields("Yobi14").Value)
                                            Config_Moji2(j) = Type_Null(lobjConfig.Fields("Yobi15").Value)
                                            Config_PictureFlg(j) = Type_Null(lobjConfig.Fields("Yobi19").Value)
                                            Config_PicturePath(j) = Type_Null(lobjConfig.Fields("Yobi20").Value)
                                            j = j + 1
                                        End If
                                        lobjConfig.MoveNext()
                                    Loop
                                    clsDB.DB_Disconnect(cnn)
                                    clsDB = Nothing
                            End Select

                            'デバイスサブタイプがありなら
                            If Config_DeviceName IsNot Nothing Then

                                ' The list is estimated at 16 pixels per entry. If it would reach
                                ' the bottom of Panel_Base below the icon, it opens above the icon
                                ' instead. Example: 3 entries, icon Top 500 and panel bottom 530
                                ' give 548 ≥ 530, so the first label's Top is 500 − 48 − 4 = 448.
                                ' Otherwise it is the icon's Top plus its Height plus 1.
                                If Panel_Base.Top + Panel_Base.Height <= PictureBox_DevArrange(Dev_Pos).Top + ((UBound(Config_DeviceName) + 1) * 16) Then
                                    w_MovedY = PictureBox_DevArrange(Dev_Pos).Top - ((UBound(Config_DeviceName) + 1) * 16) - 4
                                Else
                                    w_MovedY = PictureBox_DevArrange(Dev_Pos).Top + PictureBox_DevArrange(Dev_Pos).Height + 1
                                End If


                                Label_DeviceSub(0).Top = w_MovedY
                                For i = 0 To UBound(Config_DeviceName)
                                    'デバイスサブタイプ名表示
                                    Label_DeviceSub(i).Text = Config_DeviceName(i)

                                    If i <> 0 Then
                                        ' Each further label is stacked 1 pixel below the previous
                                        ' one, using that label's actual height rather than the
                                        ' 16-pixel estimate.
                                        Label_DeviceSub(i).Top = Label_DeviceSub(i - 1).Top + Label_DeviceSub(i - 1).Height + 1
                                    End If
                                    Label_DeviceSub(i).Left = PictureBox_DevArrange(Dev_Pos).Left
                                    'BackGroundColor
                                    If Config_BackColor <> "White" Then
                                        Label_DeviceSub(i).BackColor = Color.FromName(Config_BackColor)
                                        Label_DeviceSub(i).ForeColor = Color.FromName(Config_ForeColor)
                                    Else
                                        Label_DeviceSub(i).BackColor = Color.FromName(Icon_config_bass(0).M90_yobi15)
                                        Label_DeviceSub(i).ForeColor = Color.FromName("Black")
                                    End If
                                    Label_DeviceSub(i).BringToFront()
                                    Label_DeviceSub(i).Visible = True
                                Next
                                ' The "DeviceSub" flag tells Label_DeviceSub_Click that the labels
                                ' form a subtype list. The handler then exits without saving and
                                ' leaves Dev_Pos set, so the label click completes this placement.
                                R_DeviceSubFlg = "DeviceSub"
                                clsCommon = Nothing
                                Exit Sub
                            End If
                    End Select

                    '写真フォルダがあればアイコン表示
                    Select Case Trim(R_PictureFlg)
                        Case "2", "3"
                            w_PictureFlg = "1"
                    End Select



                    ' The Tag string is split again here, so field positions follow the stored
                    ' layout rather than the R_ fields.
                    Dim w_Split As String() = IconInfo.Split("|")
                    'デバイスアレンジコードがある場合
                    R_ArrangeCode = w_Split(0)
                    If Trim(R_ArrangeCode) <> "" Then
                        ' Padding to Split_Su+1 entries guarantees that fields 4 and 11 exist;
                        ' added entries are Nothing and are written back as empty text.
                        ReDim Preserve w_Split(Split_Su)
                        IconInfo = ""

                        Try
                            clsDB.DB_Connect(cnn, HiKg, HiKan)
                            lstrSQL = "SELECT * "
                            lstrSQL = lstrSQL + " FROM  M01_DevArrange "
                            lstrSQL = lstrSQL & " Where ArrangeCode = '" & Replace(R_ArrangeCode, "'", "''") & "'"
                            lobjDevice.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
                            ' If several rows share the arrange code, the values from the last row
                            ' read are kept.
                            Do While lobjDevice.EOF = False
                                R_DeviceType = Type_Null(lobjDevice.Fields("devicetype").Value)
                                R_DeviceSubType = Type_Null(lobjDevice.Fields("devicesubtype").Value)
                                lobjDevice.MoveNext()
                            Loop
                            clsDB.DB_Disconnect(cnn)
                            clsDB = Nothing

                            w_Split(4) = R_DeviceSubType      'DeviceSubType
                            w_Split(11) = R_DeviceType        'DeviceType

                            ' The rebuilt string puts "|" after every field, including the last
                            ' one.
                            For i = 0 To Split_Su
                                IconInfo = IconInfo & w_Split(i) & "|"
                            Next

                        Catch ex As Exception
                            ' On failure the original Tag string is used unchanged.
                            MsgBox(ex.Message)
                            IconInfo = PictureBox_DevArrange(Dev_Pos).Tag
                        End Try
                    Else
                        ' An icon without an arrange code gets its remarks label cleared, so the
                        ' remarks step further down is skipped for it.
                        Label_Remarks(Dev_Pos).Text = ""
                    End If

                    ' Draws the icon at the clamped drop point with the possibly rebuilt IconInfo.
                    Icon_Disp("2", Dev_Pos, R_DMoji, R_DMoji2, R_IconBackColor, R_IconForeColor, w_PosY, w_PosX, _
                               R_IconHigth, R_IconWidth, R_MojiFont, IconInfo, R_DeviceType, R_DeviceTypeName, _
                               R_DeviceSubType, R_DeviceSubTypeName, _
                               "", w_PictureFlg, R_PicturePath, "", "", 0, "SelectOn")

                    ' Dev_Pos is formatted with the "9999" pattern to give the section ID passed
                    ' to Update_Device.
                    w_DevName = clsCommon.Cobol_Format(Trim(Dev_Pos), "9999")

                    'ルームコードを探して保存
                    w_RoomCode = "R99"
                    ' Picks the first Config_Room entry, from 1 to 99, that belongs to the current
                    ' department and whose rectangle contains the drop point, with inclusive
                    ' bounds. "R99" stays when nothing matches, and entry 0 is never checked.
                    For i = 1 To 99
                        If Set_DepartCode = Config_Room(i).M02_DepartCode Then
                            If w_PosY >= Config_Room(i).M02_RoomTop And w_PosY <= Config_Room(i).M02_RoomTopHig Then
                                If w_PosX >= Config_Room(i).M02_RoomLeft And w_PosX <= Config_Room(i).M02_RoomLeftWid Then
                                    w_RoomCode = Config_Room(i).M02_RoomCode
                                    Exit For
                                End If
                            End If
                        End If
                    Next

                    'アレンジコードが0の時、アレンジコードのポジショントランザクションの取り込み
                    If Trim(Mid(IconInfo, 1, 8)) = "" Then
                        ' The Mid statement overwrites the first 8 characters in place without
                        ' changing the string length, so a blank code is replaced by one from
                        ' UpdateDevArrangeCode before saving.
                        Mid(IconInfo, 1, 8) = UpdateDevArrangeCode(1)
                    End If


                    'アイコン属性データ更新
                    Update_Device(Set_DepartCode,       '部署コード
                                  w_RoomCode,           'ルームコード
                                  w_DevName,            'デバイス区画ID
                                  R_DeviceType,         'デバイスタイプ
                                  R_DeviceTypeName,     'デバイスタイプ名
                                  IconInfo,             'デバイスアレンジコード
                                  R_DeviceSubType,      'デバイスサブタイプ
                                  R_DeviceSubTypeName,  'デバイスサブタイプ名
                                  R_DeviceChange,       '変更区分
                                  R_SplitLeft_ScrollBarMoving,    'スプリット時スクロール場所
                                  R_SplitTop_ScrollBarMoving,     'スプリット時スクロール場所
                                  R_SplitName,          'スプリット時選択名
                                  -1,                   'デバイス左
                                  -1,                   'デバイス上
                                  -1,                   'デバイス幅
                                  -1                    'デバイス高さ
                                  )

                    'メンバー情報更新する
                    PictureBox_DevArrange(Dev_Pos).Tag = IconInfo
                    ' DevToolTip receives the clamped position and the same IconInfo just stored
                    ' in the Tag.
                    DevToolTip(Dev_Pos, R_DMoji, R_DMoji2, R_IconBackColor, R_IconForeColor, w_PosY, w_PosX, _
                               R_IconHigth, R_IconWidth, R_MojiFont, IconInfo, R_DeviceType, R_DeviceTypeName, _
                               R_DeviceSubType, R_DeviceSubTypeName)
                    'デバイス配置数カウントアップ
                    Icon_Count(Set_DepartCode, R_DeviceType)

                    '備考欄が存在したら
                    If Trim(Label_Remarks(Dev_Pos).Text) <> "" Then
                        ' The remarks are redrawn from the freshly written Tag, so they carry the
                        ' current arrange code; line breaks are removed first.
                        Dim Remarks As String = Remarks_CrLfRemove(Label_Remarks(Dev_Pos).Text)
                        Dim IconInfo2 As String = Me.PictureBox_DevArrange(Dev_Pos).Tag
                        Disp_Label_RemarksSetMain("Label", Dev_Pos, IconInfo2, Remarks, Label_Remarks(Dev_Pos).Top, Label_Remarks(Dev_Pos).Left)
                    End If


                    'デバイス配置情報の登録
                    R_ArrangeCode = Mid(IconInfo, 1, 8)
                    ' The arrange code is re-read from the first 8 characters, which the step
                    ' above has filled if they were blank.
                    Update_DeviceAssetInfo(R_ArrangeCode, _
                                           R_DeviceType)
                    ' DevCopy_Pos remembers this icon for a later Control-press on the base.
                    ' Dev_Pos −1 ends the drag, so the next release without a new selection skips
                    ' the whole placement block.
                    DevCopy_Pos = Dev_Pos   'コピー用の値を取得
                    Dev_Pos = -1    '初期化
                End If

            Case MouseButtons.Right
                '正常終了
        End Select

        clsCommon = Nothing
    End Sub

    ''' <summary>
    ''' Runs when one of the ten subtype labels is clicked, and R_DeviceSubFlg decides what the
    ''' click means. "DeviceSub" applies the chosen subtype to the icon at Dev_Pos and saves it,
    ''' while "Room" hides that icon and its code label. In every case all ten labels are then
    ''' cleared and hidden.
    ''' </summary>
    Private Sub Label_DeviceSub_Click(sender As Object, e As EventArgs)
        Dim clsCommon As New DevClassLib.ClassCommon
        Dim i, j As Integer
        Dim w_DevSub, w_Text As String
        Dim w_PictureFlg As String = ""
        Dim w_LabelCode As String
        Dim w_Top As Integer
        Dim w_Left As Integer

        Select Case R_DeviceSubFlg
            Case "DeviceSub"
                For i = 0 To 9
                    ' The clicked label is found by its control Name, "Label_DeviceSub" followed
                    ' by 0 to 9. Index i then reads the Config arrays filled in the mouse-up
                    ' handler, which hold as many entries as there were visible labels.
                    If CType(sender, Label).Name = "Label_DeviceSub" & Trim(i) Then

                        ' These R_ fields feed the Icon_Disp and DevToolTip calls below.
                        R_DeviceSubType = Config_DeviceSubType(i)
                        R_DeviceSubTypeName = Config_DeviceName(i)


                        Select Case Trim(Config_PictureFlg(i))
                            Case "2", "3"
                                w_PictureFlg = "1"
                        End Select
                        ' The icon stays where it was dropped; only its text, subtype and picture
                        ' change.
                        w_Top = PictureBox_DevArrange(Dev_Pos).Top
                        w_Left = PictureBox_DevArrange(Dev_Pos).Left

                        ' The text lines come from the chosen subtype's Moji1 and Moji2, not from
                        ' the icon's previous text.
                        Icon_Disp("2", Dev_Pos, Config_Moji1(i), Config_Moji2(i), R_IconBackColor, R_IconForeColor, w_Top, w_Left, _
                                       R_IconHigth, R_IconWidth, R_MojiFont, IconInfo, R_DeviceType, R_DeviceTypeName, _
                                       R_DeviceSubType, R_DeviceSubTypeName, _
                                       "", w_PictureFlg, Config_PicturePath(i), "", "", 0, "SelectOn")

                        w_DevSub = clsCommon.Cobol_Format(Trim(Dev_Pos), "9999")

                        'ルームコードを探して保存
                        w_LabelCode = "R99"
                        ' Same room search as in the mouse-up handler, with the same "R99"
                        ' default, using the icon's current Top and Left.
                        For j = 1 To 99
                            If Set_DepartCode = Config_Room(j).M02_DepartCode AndAlso (w_Top >= Config_Room(j).M02_RoomTop And w_Top <= Config_Room(j).M02_RoomTopHig) Then
                                If w_Left >= Config_Room(j).M02_RoomLeft And w_Left <= Config_Room(j).M02_RoomLeftWid Then
                                    w_LabelCode = Config_Room(j).M02_RoomCode
                                    Exit For
                                End If
                            End If
                        Next

                        ' Overwrites the first 8 characters with a new code from
                        ' UpdateDevArrangeCode(1) without checking them first. The mouse-up
                        ' handler opens this list only for icons whose arrange code was blank.
                        Mid(IconInfo, 1, 8) = UpdateDevArrangeCode(1)

                        Dim Split As String() = IconInfo.Split("|")
                        ' Padding ensures that indexes 4 to 7, 17 and Split_Su can be written even
                        ' when the Tag held fewer fields.
                        ReDim Preserve Split(Split_Su)
                        IconInfo = ""
                        Try
                            Split(4) = Config_DeviceSubType(i)      'DeviceSubType
                            Split(5) = Config_DeviceName(i)      'DeviceSubTypeName
                            Split(6) = Config_Moji1(i)      'Moji1
                            Split(7) = Config_Moji2(i)      'Moji2
                            Split(17) = Config_PictureFlg(i)      'PictureFlg
                            ' The picture path goes into the last field, index Split_Su.
                            Split(Split_Su) = Config_PicturePath(i)      'PicturePath

                            For j = 0 To Split_Su
                                IconInfo = IconInfo & Split(j) & "|"
                            Next

                        Catch ex As Exception
                            ' The message is shown and the save below still runs with whatever
                            ' IconInfo holds at that point.
                            MsgBox("PicturePathがありませんが、続行できます。")
                        End Try

                        'アイコン属性データ更新
                        Update_Device(Set_DepartCode,       '部署コード
                              w_LabelCode,           'ルームコード
                              w_DevSub,            'デバイス区画ID
                              R_DeviceType,         'デバイスタイプ
                              R_DeviceTypeName,     'デバイスタイプ名
                              IconInfo,             'デバイスアレンジコード
                              Config_DeviceSubType(i),      'デバイスサブタイプ
                              Config_DeviceName(i),  'デバイスサブタイプ名
                              R_DeviceChange,       '変更区分
                              R_SplitLeft_ScrollBarMoving,    'スプリット時スクロール場所
                              R_SplitTop_ScrollBarMoving,     'スプリット時スクロール場所
                              R_SplitName,          'スプリット時選択名
                              -1,                   'デバイス左
                              -1,                   'デバイス上
                              -1,                   'デバイス幅
                              -1                    'デバイス高さ
                              )

                        ' The Tag now carries the subtype fields, so a later drag of this icon
                        ' re-parses them.
                        PictureBox_DevArrange(Dev_Pos).Tag = IconInfo
                        'デバイス配置数カウントアップ
                        Icon_Count(Set_DepartCode, R_DeviceType)
                        ' The tooltip text uses fields 6 and 7, which hold the subtype's Moji1 and
                        ' Moji2.
                        DevToolTip(Dev_Pos, Split(6), Split(7), R_IconBackColor, R_IconForeColor, w_Top, w_Left, _
                                   R_IconHigth, R_IconWidth, R_MojiFont, IconInfo, R_DeviceType, R_DeviceTypeName, _
                                   R_DeviceSubType, R_DeviceSubTypeName)
                        DevCopy_Pos = Dev_Pos   'コピー用の値を取得
                        Dev_Pos = -1    '初期化

                        ' Field 0 of the rebuilt string is the arrange code assigned above.
                        Update_DeviceAssetInfo(GetTargetSplitData(0, IconInfo, "|"), R_DeviceType)
                        ' Only one label can match, so the search stops after the clicked one.
                        Exit For
                    End If
                Next

            ' In "Room" mode a click hides the selected icon and its code label and clears
            ' Dev_Pos; nothing is saved.
            Case "Room"

                For i = 0 To 9
                    If CType(sender, Label).Name = "Label_DeviceSub" & Trim(i) Then
                        Dim Disp_Code As String = Mid(Label_DeviceSub(i).Text, 2, 2)    '見出し表示

                        PictureBox_DevArrange(Dev_Pos).Visible = False
                        Label_DevCode(Dev_Pos).Visible = False

                        Dev_Pos = -1
                    End If
                Next
        End Select

        ' Runs for every flag value, so the list always closes after a click.
        For x As Integer = 0 To 9
            Label_DeviceSub(x).Text = ""
            Label_DeviceSub(x).Visible = False
        Next
        clsCommon = Nothing
    End Sub


    'ベースのどこかをクリックした時
    Private Sub PictureBox_Base_Click(sender As Object, e As EventArgs) Handles PictureBox_Base.Click

        ' Acts only while the department grid is hidden. A Shift-press on the base sets
        ' r_ShiftMouseUp to "On", which skips the next repaint. The flag is then reset, so later
        ' clicks repaint again.
        If Dep_GridView.Visible = False Then
            If r_ShiftMouseUp = "Off" Then
                PictureBox_Base.Refresh()
            End If
            r_ShiftMouseUp = "Off"

            Dep_GridView.Visible = False

        End If
    End Sub
    ''' <summary>
    ''' Records the press, then decides from mode, state and keys whether the press may go on. Tweak
    ''' modes, DeviceSub_Select returning "NG", a visible grid and lending mode all end it early.
    ''' The left button only sets the cursor or runs a side action, chosen by the exact key
    ''' combination; the right button with Alt hides the circle marks.
    ''' </summary>
    Private Sub PictureBox_Base_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox_Base.MouseDown

        Dim pt As Point

        ' sPos and ePos both start as this press, and the four x/y values are reset to -1 on every
        ' press, before any of the early exits.
        sPos = e
        ePos = e
        x_sPos = -1
        x_ePos = -1
        y_sPos = -1
        y_ePos = -1

        ' In "Icon" mode a press on the base finishes the tweak through Icon_Tweak_Result; in
        ' "RoomFrame" mode the press is ignored.
        Select Case R_TweakFlg
            Case "Icon"
                Icon_Tweak_Result()
                Exit Sub
            Case "RoomFrame"
                Exit Sub
        End Select

        If DeviceSub_Select() = "NG" Then
            Exit Sub
        End If


        'デバイスサブタイプ・吹き出し表示中なら、選択しないでおきます
        If Dep_GridView.Visible = True Then
            Exit Sub
        End If

        '貸出・返却時は要注意事項の文字列欄を書かせない
        If StartProcess = "DevLending" Then
            ' In lending mode the press is refused with a message before any mouse button is
            ' examined.
            MsgBox("貸出・返却の場合、" & vbCrLf & _
                   "マウスでルームを描く事はできません。")
            Exit Sub

        End If

        pt = Cursor.Position   'マウス位置取得
        Select Case e.Button
            Case MouseButtons.Left
                ' ModifierKeys is matched as one exact value. Shift+Control does nothing and
                ' leaves the handler normally, and combinations not listed fall to Case Else with
                ' the cross cursor.
                Select Case ModifierKeys
                    'shiftキーを押しながらクリックされた場合の処理を追加
                    Case Keys.Shift + Keys.Control
                    Case Keys.Control
                        ' Control changes the cursor only when DevCopy_Pos was set by an earlier
                        ' placement; otherwise it drops out of the Select with no change.
                        If DevCopy_Pos <> -1 Then
                            Cursor.Current = Cursors.NoMove2D
                            Exit Sub
                        End If
                    Case Keys.Alt
                        Label5.Text = ""
                        ' Alt clears Label5 and opens the "Diagram" configuration with an empty
                        ' second argument.
                        Select_Config("Diagram", "")
                        Exit Sub
                    Case Keys.Shift
                        Cursor.Current = Cursors.SizeAll
                        Pf_RemarksSearch_Close()
                        ' Tells PictureBox_Base_Click to skip its repaint for this press.
                        r_ShiftMouseUp = "On"
                        Exit Sub
                    Case Else
                        Cursor.Current = Cursors.Cross
                        Exit Sub
                End Select
            Case MouseButtons.Right
                Select Case ModifierKeys
                    Case Keys.Alt
                        ' Hides all 361 circle controls, indexes 0 to 360.
                        For i As Integer = 0 To 360
                            PictureBox_Circle(i).Visible = False
                        Next
                End Select

                ' Any right-button press ends here, with or without Alt.
                Exit Sub
        End Select

    End Sub

End Class
