' Handles the per-icon actions of the device arrangement form: moving a device to another
' department under a newly numbered code, logically deleting it, refreshing per-type counts,
' hiding or restoring icons and their remark labels, drawing a radius ring of dots, and refreshing
' tooltips and asset-number labels. Several routines first copy an icon's Tag string into IconInfo
' and pass it to Use_IconInfo, then read the R_ fields and the Icon_config table to redraw or
' update that icon. Controls live in parallel arrays that share one index, so an icon, its code
' label and its remark label are found by the same position, and the first eight characters of an
' icon's Tag serve as its device code. The remark and search-label mouse handlers keep drag state
' in shared fields (Lbl_Pos, Lbl_SearchPos, Lbl_DevNewSize) that MouseDown sets, MouseMove uses
' and MouseUp commits. Database work goes through the shared connection cnn and recordset
' lobjDevice, which are opened and closed around each query.
Option Strict Off
Option Explicit On

Imports System
Imports ADODB
Imports DevClassLib
Imports System.Drawing.Printing

Partial Public Class DevArrange
    Inherits System.Windows.Forms.Form
#Region " "
#Region "ダイアグラム指定色用 デバイスMove"
#Region "    Icon_Move"
	''' <summary>デバイスの移動（複製）</summary>
	''' <remarks></remarks>
    Private Function Icon_Move(w_Dev_Pos As Integer, w_DepartCode As String) As String
        ' Finds the first unused device code in the icon type's range for the target department,
        ' reassigns the arrangement record to that department and code, then hides the icon at its
        ' old position. Returns "OK" on success and "NG" when the range is full.
        Dim CmnClass As New DevClassLib.ClassCommon
        Dim Class_Arr As New DevClassLib.ClassDevArrange
        Dim RetCode As String = "NG"
        Dim w_DeviceCode As String = ""

        ' Slot table indexed by numeric device code, 0 to 9999. A non-empty entry marks a code
        ' already taken in the target department, so every code handled here must fit in four
        ' digits.
        Dim w_DevCodeWork() As String
        ReDim w_DevCodeWork(9999)
        '------------------------------------------------------------------
        '対象に使用している情報を移送する
        '------------------------------------------------------------------
        IconInfo = CStr(PictureBox_DevArrange(w_Dev_Pos).Tag)
        ' Use_IconInfo receives the tag string before R_DeviceType, R_IconStartCode, R_IconEndCode
        ' and R_ArrangeCode are read below, so those values belong to the icon being moved.
        Use_IconInfo(IconInfo)
        '------------------------------------------------------------------
        '同一部署配下のデバイスコードを採番する
        '(範囲内でコードが重なる場合は異常終了する)
        '------------------------------------------------------------------
        Class_Arr.KeyD_DevArrange.M01_DepartCode = w_DepartCode
        Class_Arr.KeyD_DevArrange.M01_DeviceType = R_DeviceType
        ' Query mode 28 is given the target department and this icon's device type. The loop runs
        ' to Device_Cnt inclusive and marks each returned code as taken.
        If Class_Arr.DeviceSelect(28, Class_Arr.KeyD_DevArrange, "", 0, 0, 0, 0, "") = "OK" Then
            For w_Cnt As Integer = 0 To Class_Arr.Device_Cnt
                With Class_Arr.Back_DevArrange(w_Cnt)
                    w_DevCodeWork(Val(.M01_DeviceCode)) = "1"
                End With
            Next
        End If
        ' Takes the lowest free code in the range. Example: with range 1 to 10 and 0001, 0002 and
        ' 0004 taken, the loop stops at 3, which Cobol_Format with "9999" turns into "0003".
        For w_Cnt As Integer = CInt(Val(R_IconStartCode)) To CInt(Val(R_IconEndCode))
            If w_DevCodeWork(w_Cnt) = "" Then
                w_DeviceCode = CmnClass.Cobol_Format(CStr(w_Cnt), "9999")
                Exit For
            End If
        Next
        ' An empty code means every slot in the range was taken. The message box is placed just
        ' right of TextBox6, where the department is entered, and the result stays "NG" with
        ' nothing updated.
        If w_DeviceCode = "" Then
            SetMsgBoxReturn = "Err"
            SetMsgBox(TextBox6.Left + TextBox6.Width + 2, TextBox6.Top, "部署コード「" + w_DepartCode + "」の" + vbCrLf + "端末コードに、空きがない" + vbCrLf + "ため移動できません。", "OkOnly")
        Else
            '------------------------------------------------------------------
            'デバイス配置データを更新する
            '------------------------------------------------------------------
            Update_DevArrange("", "", R_ArrangeCode, "DepartCode", w_DepartCode, "DeviceCode", w_DeviceCode, "RoomCode", "R00", "", "", "", "", "", "", "")
            '------------------------------------------------------------------
            'コメントを削除する
            '------------------------------------------------------------------
            Icon_Remarks_False("Remarks", w_Dev_Pos)
            ' By this point the record keyed by R_ArrangeCode has been rewritten with the new
            ' department, the new code and room R00. The old position then loses its remark label
            ' and its icon, and the "Icon" call also blanks the code at the start of the tag.
            Icon_Remarks_False("Icon", w_Dev_Pos)

            RetCode = "OK"
        End If
        '
        CmnClass = Nothing
        Class_Arr = Nothing

        Return RetCode
    End Function
#End Region
#End Region
#Region "    Icon_Delete"
	''' <summary>削除を行う</summary>
	''' <remarks></remarks>
    Private Sub Icon_Delete(w_Dev_Pos As Integer)
        ' Logically deletes the device shown at the position by setting delflg to "9", then
        ' redraws and hides its icon. Nothing happens when no Icon_config entry matches the device
        ' type or when the update does not return "OK".
        Dim CmnClass As New DevClassLib.ClassCommon
        IconInfo = CStr(PictureBox_DevArrange(w_Dev_Pos).Tag)
        Use_IconInfo(IconInfo)
        '------------------------------------------------------------------
        '対象のデバイス情報を設定する
        '------------------------------------------------------------------
        For w_Cnt As Integer = 0 To Icon_config_Cnt
            ' Only the first Icon_config entry whose trimmed yobi3 matches the device type is used
            ' (see Exit For below). Its yobi fields supply the label text, font, size, colours and
            ' picture settings passed to Icon_Disp.
            If Trim(Icon_config(w_Cnt).M90_yobi3) = Trim(R_DeviceType) Then
                R_DMoji = Icon_config(w_Cnt).M90_yobi4
                R_DMoji2 = Icon_config(w_Cnt).M90_yobi5
                R_MojiFont = Val(Icon_config(w_Cnt).M90_yobi6)
                R_IconHigth = Val(Icon_config(w_Cnt).M90_yobi7)
                R_IconWidth = Val(Icon_config(w_Cnt).M90_yobi8)
                R_IconBackColor = Icon_config(w_Cnt).M90_yobi12
                R_IconForeColor = Icon_config(w_Cnt).M90_yobi13
                R_PictureFlg = Icon_config(w_Cnt).M90_yobi19
                R_PicturePath = Icon_config(w_Cnt).M90_yobi20
                '
                Dim S_DevCode As String = Mid(CStr(PictureBox_DevArrange(Dev_Pos).Tag), 1, 8)
                Dim S_Pict As String = ""
                ' Picture flags "1" and "3" are treated alike and pass "1" to Icon_Disp.
                Select Case Trim(R_PictureFlg)
                    Case "1", "3"
                        S_Pict = "1"
                End Select
                ' The key is the first eight characters of the tag of the icon at Dev_Pos within
                ' Set_DepartCode. The redraw and hiding only follow a successful update.
                If Update_DevArrange(Set_DepartCode, "", S_DevCode, "delflg", "9", "", "", "", "", "", "", "", "", "", "", "") = "OK" Then
                    Call Icon_Disp("1", w_Dev_Pos, R_DMoji, R_DMoji2, R_IconBackColor, R_IconForeColor, R_IconTop, R_IconLeft, _
                                    R_IconHigth, R_IconWidth, R_MojiFont, IconInfo, _
                                   R_DeviceType, R_DeviceTypeName, " ", " ", "", S_Pict, R_PicturePath, "", "", 0, "SelectOn")
                    '------------------------------------------------------------------
                    'コメントを削除する
                    '------------------------------------------------------------------
                    Icon_Remarks_False("Remarks", w_Dev_Pos)
                    Icon_Remarks_False("Icon", w_Dev_Pos)
                End If
                Exit For
            End If
        Next

        CmnClass = Nothing
    End Sub
#End Region
#Region "    Icon_Count"
	''' <summary>数量を更新</summary>
	''' <remarks></remarks>
    Private Sub Icon_Count(para_DepartCode As String, para_DeviceType As String)
        ' Shows "count / limit" for one device type in one department. It counts non-deleted rows
        ' of M01_DevArrange and writes the result into the count label tied to the type's
        ' Icon_config entry.
        Dim CmnClass As New DevClassLib.ClassCommon
        Dim CmnDB As New DevClassLib.ClassDB


        ' The connection stays open across the loop and is closed once after it. The recordset is
        ' opened and closed inside the matching branch only.
        CmnDB.DB_Connect(cnn, HiKg, HiKan)
        '------------------------------------------------------------------
        'デバイス分類配置情報を検索(更新) 
        '------------------------------------------------------------------
        For w_Cnt As Integer = 0 To Icon_config_Cnt
            If Trim(Icon_config(w_Cnt).M90_yobi3) = Trim(para_DeviceType) Then
                lstrSQL = "select "
                lstrSQL += "  departcode "
                lstrSQL += ", devicetype "
                lstrSQL += ", Count(devicecode) AS 件数 "
                lstrSQL += " from M01_DevArrange "
                lstrSQL += " Where delflg = '0'"
                ' Single quotes are doubled so that a quote inside a code stays inside the SQL
                ' string literal.
                lstrSQL = lstrSQL & " AND   departcode = '" & Replace(para_DepartCode, "'", "''") & "'"
                lstrSQL = lstrSQL & " AND   devicetype = '" & Replace(para_DeviceType, "'", "''") & "'"
                ' Filtering on one department and one type with this grouping yields at most one
                ' row.
                lstrSQL = lstrSQL & " Group by  departcode,devicetype "

                lobjDevice.Open(lstrSQL, cnn, CursorTypeEnum.adOpenForwardOnly, _
                               LockTypeEnum.adLockOptimistic)
                Dim Cnt As String = ""
                '
                Do Until lobjDevice.EOF
                    Cnt = CStr(lobjDevice.Fields("件数").Value)
                    lobjDevice.MoveNext()
                Loop
                ' M90_number is one-based while Label_DevCount is zero-based. Example: number 3, a
                ' count of 5 and yobi2 "20" write "5", a line break and "/20" into
                ' Label_DevCount(2).
                Dim Pos As Integer = CInt(Icon_config(w_Cnt).M90_number - 1)
                Label_DevCount(Pos).Text = Trim(Cnt) & vbCrLf & "/" & Val(Icon_config(w_Cnt).M90_yobi2)
                lobjDevice.Close()
                Exit For
            End If
        Next
        CmnDB.DB_Disconnect(cnn)

        '
        CmnClass = Nothing
        CmnDB = Nothing
    End Sub
#End Region
#Region "    Icon_Remarks_False"
	''' <summary>コメントのオンオフMode</summary>
	''' <param name="SyoriFlg"></param>
	''' <param name="para_Dev_Pos"></param>
	''' <remarks></remarks>
    Private Sub Icon_Remarks_False(ByVal SyoriFlg As String, ByVal para_Dev_Pos As Integer)
        ' "Remarks" clears and hides the remark label together with its vertical and horizontal
        ' connector pictures and their background copies. A position of -1 means no target and
        ' skips both branches.
        If SyoriFlg = "Remarks" And para_Dev_Pos <> -1 Then
            Label_Remarks(para_Dev_Pos).Text = ""
            Label_Remarks(para_Dev_Pos).Visible = False
            PictureBox_Tate(para_Dev_Pos).Visible = False
            PictureBox_Yoko(para_Dev_Pos).Visible = False

            Label_RemarksBack(para_Dev_Pos).Visible = False
            PictureBox_TateBack(para_Dev_Pos).Visible = False
            PictureBox_YokoBack(para_Dev_Pos).Visible = False
        End If
        If SyoriFlg = "Icon" And para_Dev_Pos <> -1 Then
            With PictureBox_DevArrange(para_Dev_Pos)
                ' The Mid statement overwrites the first eight tag characters in place, so the
                ' device code reads as eight spaces while the rest of the tag keeps its positions.
                ' Code that slices Mid(Tag, 1, 8) then gets blanks.
                Mid(.Tag, 1, 8) = Space(8)
            End With

            Label_DevCode(para_Dev_Pos).Visible = False
            PictureBox_DevArrange(para_Dev_Pos).Visible = False
        End If
    End Sub
#End Region
#Region "    Icon_BaseReturn"
	''' <summary>図形を戻す</summary>
	''' <param name="para_Dev_Pos"></param>
	''' <remarks></remarks>
    Private Sub Icon_BaseReturn(ByVal para_Dev_Pos As Integer)
        '最初の姿に戻す
        Dim S_Pict As String = ""
        ' Rebuilds the icon from its own tag data, then moves it back to the stored R_IconTop and
        ' R_IconLeft, visible and on top.
        IconInfo = CStr(PictureBox_DevArrange(para_Dev_Pos).Tag)
        Use_IconInfo(IconInfo)
        Select Case Trim(R_PictureFlg)
            Case "1", "3"
                S_Pict = "1"
        End Select
        '
        Dim w_FilePath As String = ""
        ' When a subtype is set, the picture path comes from the first Icon_config entry, among
        ' the first 100, that matches the main device type. With no subtype, the tag's own
        ' R_PicturePath is used.
        If Trim(R_DeviceSubType) <> "" Then
            For w_Cnt As Integer = 0 To 99
                If Icon_config(w_Cnt).M90_yobi3 = R_DeviceType Then
                    w_FilePath = Icon_config(w_Cnt).M90_yobi20
                    Exit For
                End If
            Next
        Else
            w_FilePath = R_PicturePath
        End If


        Icon_Disp("1", para_Dev_Pos, R_DMoji, R_DMoji2, R_IconBackColor, R_IconForeColor, R_IconTop, R_IconLeft, _
                       R_IconHigth, R_IconWidth, R_MojiFont, IconInfo, _
                       R_DeviceType, R_DeviceTypeName, " ", " ", "", S_Pict, w_FilePath, "", "", 0, _
                       "SelectOn")

        With PictureBox_DevArrange(para_Dev_Pos)
            .Top = R_IconTop
            .Left = R_IconLeft
            .Visible = True
            .BringToFront()
        End With

    End Sub
#End Region
#Region "    Icon_Circle"
	'''<summary>半径を表示</summary> 
	''' <remarks></remarks>
    Private Sub Icon_Circle(ByVal para_x1 As Double, ByVal para_y1 As Double, ByVal para_distance As Double)
        ' Draws a radius ring of dot controls around a point. Every dot from 0 to 360 is first
        ' parked at (-100, -100), so a distance of 0 just clears the ring.
        Dim Circle_ang As Integer
        For Circle_ang = 0 To 360
            PictureBox_Circle(Circle_ang).Location = New Point(-100, -100)
        Next
        If para_distance = 0 Then Exit Sub
        '
        Dim x1 As Double = X_IconPos
        Dim y1 As Double = Y_IconPos
        ' Dot 0 marks the centre as a 4 by 4 blue square around the X_IconPos / Y_IconPos fields,
        ' while the ring itself is centred on para_x1 / para_y1.
        PictureBox_Circle(0).BackColor = Color.Blue
        PictureBox_Circle(0).Location = New Point(CInt(x1 - 2), CInt(y1 - 2))
        PictureBox_Circle(0).Height = 4
        PictureBox_Circle(0).Width = 4
        PictureBox_Circle(0).BringToFront()
        PictureBox_Circle(0).Visible = True
        Dim w_Distance As Double = para_distance

        '移動できるエリアを算出
        Dim wLeft_Pos As Double = PictureBox_Base.Left
        Dim wRight_Pos As Double = PictureBox_Base.Left + PictureBox_Base.Width
        Dim wTop_Pos As Double = PictureBox_Base.Top
        Dim wBottom_Pos As Double = PictureBox_Base.Top + PictureBox_Base.Height
        Dim NewX_IconPos As Double
        Dim NewY_IconPos As Double
        ' Sine drives X and cosine drives Y, so with Y growing downward the ring starts directly
        ' below the centre. Example: with a distance of 100, angle 90 lands at (x1 + 100, y1) and
        ' angle 180 at (x1, y1 - 100).
        For Circle_ang = 1 To 360
            ' Each degree is converted to radians. A dot is moved only when its point falls inside
            ' PictureBox_Base's rectangle; otherwise it stays parked off-screen.
            Dim radian As Double = CDbl(Circle_ang * System.Math.PI / 180)
            NewX_IconPos = Math.Sin(radian) * w_Distance + para_x1
            NewY_IconPos = Math.Cos(radian) * w_Distance + para_y1
            '移動範囲内ならば
            If NewX_IconPos >= wLeft_Pos And NewX_IconPos <= wRight_Pos And NewY_IconPos >= wTop_Pos And NewY_IconPos <= wBottom_Pos Then
                '
                PictureBox_Circle(Circle_ang).Location = New Point(CInt(NewX_IconPos), CInt(NewY_IconPos))
                PictureBox_Circle(Circle_ang).BringToFront()
            End If
        Next

    End Sub
#End Region

#Region "    Icon_ToolTipUpdate"
    ''' <summary>ツールチップを更新する。</summary>
    ''' <param name="updateMode">"F5"：端末配置一覧で使用しているヘルプ文字を再表示</param>
    ''' <param name="iconIndex">アイコンindex</param>
    Public Sub Icon_ToolTipUpdate(updateMode As String, iconIndex As Integer, Optional arrangeCode As String = "")

        ' Indexes outside the icon array are ignored, and the tooltip is left unchanged.
        If (iconIndex >= 0 AndAlso iconIndex < PictureBox_DevArrange.Length()) Then
            Dim toolTipMessage As String = ""

            Select Case updateMode
                Case "F5", "DetailInput"
                    Dim Class_Dev As New DevClassLib.ClassDevArrange
                    Try
                        Class_Dev.KeyD_DevArrange.M01_ArrangeCode = arrangeCode

                        ' Query mode 13 is keyed by arrangeCode alone, and only the first returned
                        ' row is read. If the result is not "OK", toolTipMessage stays empty and
                        ' the tooltip is set to empty text.
                        Dim sRetCode = Class_Dev.DeviceSelect(13, Class_Dev.KeyD_DevArrange, "", 0, 0, 0, 0, "")
                        If sRetCode = "OK" Then
                            With Class_Dev.Back_DevArrange(0)
                                ' The subtype is shown when it is non-blank, otherwise the type.
                                ' The terminal code shown is the icon index formatted to four
                                ' digits, so index 7 shows as "0007".
                                toolTipMessage = "端末種別：" & If(.M01_DeviceSubtype.Trim() <> "", .M01_DeviceSubtype.Trim(), .M01_DeviceType.Trim()) &
                                               vbCrLf & "端末ＣＤ：" & iconIndex.ToString("0000") &
                                               vbCrLf & "端末名称：" & .M01_DeviceName.Trim() &
                                               vbCrLf & "部署ＣＤ：" & .M01_DepartCode.Trim() &
                                               vbCrLf & "補足情報：" & .M01_other.Trim()

                                ' 資産番号の表示を更新
                                If Cmb_DevCode.Text = "資産番号" Then
                                    ' When the code combo is set to 資産番号, the code label shows the
                                    ' cut asset number and is hidden when that text is blank.
                                    Label_DevCode(iconIndex).Text = GetAssetNoDispText(.M01_Assetno.Trim())
                                    Label_DevCode(iconIndex).BringToFront()
                                    Label_DevCode(iconIndex).Visible = Label_DevCode(iconIndex).Text.Trim() <> ""
                                End If

                                ' Exit Select leaves the Select directly. The Finally block still
                                ' runs before the tooltip is set.
                                Exit Select
                            End With
                        End If
                    Catch ex As Exception
                        ' Any exception while querying or building the text replaces the tooltip
                        ' with a message asking for a redisplay, and the exception does not
                        ' propagate.
                        toolTipMessage = "ツールチップ情報を更新できませんでした。画面を再表示してください。"
                    Finally
                        Class_Dev = Nothing
                    End Try
                Case Else
                    ' For any other mode, the mode argument itself becomes the tooltip text.
                    toolTipMessage = updateMode
            End Select

            ToolTip1.SetToolTip(PictureBox_DevArrange(iconIndex), toolTipMessage)
        End If
    End Sub
#End Region

#Region "    GetAssetNoDispText"
    ''' <summary>資産番号から表示する文字列を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetAssetNoDispText(assetNo As String) As String
        Dim sDispText As String = ""

        ' yobi23 of the first Diagram_config entry picks the cut, yobi24 gives the length and
        ' yobi25 the start for "Mid". Example: asset "AB123456" with length 4 gives "3456" for
        ' "Right" and "AB12" for "Left", and "Mid" with start 3 gives "1234". Any other setting
        ' returns an empty string.
        Select Case Trim(Diagram_config(0).M90_yobi23)      ' 資産番号表示位置設定
            Case "Right"
                sDispText = Microsoft.VisualBasic.Right(assetNo, Val(Diagram_config(0).M90_yobi24))
            Case "Left"
                sDispText = Microsoft.VisualBasic.Left(assetNo, Val(Diagram_config(0).M90_yobi24))
            Case "Mid"
                sDispText = Microsoft.VisualBasic.Mid(assetNo, Val(Diagram_config(0).M90_yobi25), Val(Diagram_config(0).M90_yobi24))
            Case Else

        End Select

        Return sDispText.Trim()
    End Function
#End Region

#Region "    入力を使用可能にする"
	Private Sub input_Remarks(ByVal SyoriFlg As String, _
                             ByVal Top_Pos As Integer, ByVal Left_Pos As Integer, _
                             Optional ByVal Heigth_len As Integer = 50, _
                             Optional ByVal Width_len As Integer = 400)
        ' Opens the yellow, IME-on TextBox1 editor at the given place and size, then gives it
        ' focus with its text selected.
        TextBox1.Visible = True
        TextBox1.BackColor = Color.Yellow
        TextBox1.ImeMode = Windows.Forms.ImeMode.[On]
        TextBox1.Top = Top_Pos
        TextBox1.Height = Heigth_len
        TextBox1.Left = Left_Pos
        TextBox1.Width = Width_len
        '
        Dim wRight As Integer = Panel_Base.Left + Panel_Base.Width
        Dim wRightRemarks As Integer = TextBox1.Left + TextBox1.Width
        ' Pulls the box back so its right edge sits 5 pixels inside Panel_Base's right edge.
        ' Example: panel right 800, box left 500 and width 400 give a right edge of 900, so the
        ' left moves to 500 - 100 - 5 = 395.
        If wRight < wRightRemarks Then
            TextBox1.Left = TextBox1.Left - (wRightRemarks - wRight) - 5
        End If
        '
        Remarks_Room_Flg = SyoriFlg   '部屋かコメント入力かの判断
        TextBox1.SelectAll()
        TextBox1.BringToFront()
        TextBox1.Focus()
    End Sub
    Private Sub input_Room(ByVal SyoriFlg As String, _
                           ByVal Top_Pos As Integer, ByVal Left_Pos As Integer, _
                           Optional ByVal Heigth_len As Integer = 50, _
                           Optional ByVal Width_len As Integer = 400)
        ' Uses the same placement, clamping and focus rules as input_Remarks but for TextBox3, and
        ' it does not change Visible. Remarks_Room_Flg again records which kind of input is open.
        TextBox3.BackColor = Color.Yellow
        TextBox3.ImeMode = Windows.Forms.ImeMode.[On]
        TextBox3.Top = Top_Pos
        TextBox3.Height = Heigth_len
        TextBox3.Left = Left_Pos
        TextBox3.Width = Width_len
        '
        Dim wRight As Integer = Panel_Base.Left + Panel_Base.Width
        Dim wRightRemarks As Integer = TextBox3.Left + TextBox3.Width
        If wRight < wRightRemarks Then
            TextBox3.Left = TextBox3.Left - (wRightRemarks - wRight) - 5
        End If
        '
        Remarks_Room_Flg = SyoriFlg   '部屋かコメント入力かの判断
        TextBox3.SelectAll()
        TextBox3.BringToFront()
        TextBox3.Focus()
    End Sub

    Private Sub input_MoveDepert(ByVal Top_Pos As Integer, ByVal Left_Pos As Integer, _
                                 Optional ByVal Heigth_len As Integer = 45, _
                                 Optional ByVal Width_len As Integer = 50)
        ' Opens TextBox6 for the destination department and docks DepartTreeView one pixel to its
        ' right, 202 pixels wide and as tall as Panel_Base.
        TextBox6.BackColor = Color.Yellow
        TextBox6.ImeMode = Windows.Forms.ImeMode.[On]
        TextBox6.Top = Top_Pos
        TextBox6.Height = Heigth_len
        TextBox6.Left = Left_Pos
        TextBox6.Width = Width_len
        '
        TextBox6.SelectAll()
        TextBox6.BringToFront()
        TextBox6.Focus()

        DepartTreeView.Left = TextBox6.Left + TextBox6.Width + 1
        DepartTreeView.Top = Panel_Base.Top
        DepartTreeView.Height = Panel_Base.Height
        DepartTreeView.Width = 202
        DepartTreeView.Visible = True
        DepartTreeView.BringToFront()
        '
        SetDepartTreeViewMewidth = Me.Width
        ' The form width from before the tree appeared is kept in SetDepartTreeViewMewidth. The
        ' form only grows, and only enough to leave 20 pixels past the tree's right edge.
        If Me.Width <= DepartTreeView.Left + DepartTreeView.Width + 20 Then
            Me.Width = DepartTreeView.Left + DepartTreeView.Width + 20
        End If
    End Sub
#End Region
#End Region
#Region " "
#Region " ショートカットメニュー"
#Region " ショートカットメニュー　コメント移動"
    ''' <summary>
    ''' A left click starts a drag of a remark label, and a right click opens the remark context
    ''' menu. The label's index comes from its name, so "Label_Remarks12" gives 12.
    ''' </summary>
    Private Sub Label_Remarks_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        '本来の座標にコントロールの座標を変換
        Dim myCursor As New System.Drawing.Point(0, 0)
        myCursor = System.Windows.Forms.Cursor.Position

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                ' The press point inside the label is kept as a Size so that MouseMove can
                ' subtract it and keep the same point under the cursor.
                Lbl_DevNewSize = New Size(e.X, e.Y)
                Lbl_Pos = CInt(CType(sender, Control).Name.Replace("Label_Remarks", ""))
                System.Windows.Forms.Cursor.Current = Cursors.Hand
                If Dev_Pos <> -1 Then
                    Dim X_IconPos As Integer = Me.Left + Label_Remarks(Lbl_Pos).Left - myCursor.X
                    Dim Y_IconPos As Integer = Me.Top + Label_Remarks(Lbl_Pos).Top - myCursor.Y
                    Label_Remarks(Lbl_Pos).BringToFront()

                End If
            Case Windows.Forms.MouseButtons.Right
                Lbl_Pos = -1
                ' ContextMenuStrip.Show returns without waiting for a choice, so the index set
                ' after it is ready when a menu item handler runs. Dev_Pos is set too, since
                ' remark labels and icons share an index.
                ContextMenuStrip5.Show(myCursor)
                Lbl_Pos = CInt(CType(sender, Control).Name.Replace("Label_Remarks", ""))
                Dev_Pos = Lbl_Pos
            Case Else
        End Select
    End Sub
    Private Sub Label_Remarks_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                ' Example: a label grabbed at (10, 5), with the cursor at client point (300, 200),
                ' moves to (290, 195). Without the left button, only the hand cursor is shown.
                Label_Remarks(Lbl_Pos).Location = _
                                        Me.PointToClient(System.Windows.Forms.Cursor.Position) - Lbl_DevNewSize
            Case Else
                System.Windows.Forms.Cursor.Current = Cursors.Hand
        End Select
    End Sub
    Private Sub Label_Remarks_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Dim CmnClass As New DevClassLib.ClassCommon

        System.Windows.Forms.Cursor.Current = Cursors.Default
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                ' On release, the dropped label position is saved. A value of -1 means no label
                ' was captured on MouseDown.
                If Lbl_Pos = -1 Then Exit Sub
                Dim myCursor As New System.Drawing.Point(0, 0)
                myCursor = System.Windows.Forms.Cursor.Position
                Dim wTop As Integer = Label_Remarks(Lbl_Pos).Top
                Dim wLeft As Integer = Label_Remarks(Lbl_Pos).Left
                ' Line breaks are stripped from the comment before it is stored.
                Dim w_Comment As String = Remarks_CrLfRemove(Label_Remarks(Lbl_Pos).Text)

                ' The remark is keyed by the device code in the first eight tag characters of the
                ' icon that shares the label's index. The existing remark record is loaded through
                ' Use_Remarks, Set_Remarks merges in the new top, left and text, and
                ' Update_Remarks writes the result into yobi0.
                Dim w_DevCode As String = Mid(CStr(PictureBox_DevArrange(Lbl_Pos).Tag), 1, 8)
                '------------------------------------------------------------------------------
                'コメントの情報を取得する
                '------------------------------------------------------------------------------
                Use_Remarks(Select_DevArrangeRemarks(Set_DepartCode, w_DevCode))
                '------------------------------------------------------------------------------
                'コメント変更処理
                '------------------------------------------------------------------------------
                Dim wDeviceName As String = _
                    Set_Remarks(CStr(wTop), CStr(wLeft), w_Comment)
                '------------------------------------------------------------------------------
                'コメント情報を更新する
                '------------------------------------------------------------------------------
                Call Update_Remarks(w_DevCode, "yobi0", wDeviceName, "", "", "", "")
                '------------------------------------------------------------------------------
                'コメント画面の表示
                '------------------------------------------------------------------------------
                Dim laststr As String = CStr(PictureBox_DevArrange(Lbl_Pos).Tag)
                ' The label is redrawn from the saved top, left and comment together with the
                ' icon's tag.
                Disp_Label_RemarksSetMain("Label", Lbl_Pos, laststr, w_Comment, CInt(Val(wTop)), CInt(Val(wLeft)))
        End Select
        '
        CmnClass = Nothing
    End Sub
#End Region
#End Region
#Region " ショートカットメニュー　コメント検索"
    ''' <summary>
    ''' A left click starts dragging a search-result label, and a right click opens TextBox5 beneath
    ''' it to edit its text.
    ''' </summary>
    Private Sub Label_SearchRemarks_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        '本来の座標にコントロールの座標を変換
        Dim myCursor As New System.Drawing.Point(0, 0)
        myCursor = Control.MousePosition
        '
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                Lbl_DevNewSize = New Size(e.X, e.Y)
                ' The index is found by comparing the sender's name with "Label_SearchRemarks0"
                ' through "Label_SearchRemarks99".
                For Index As Integer = 0 To 99
                    If CType(sender, Label).Name = "Label_SearchRemarks" & Trim(CStr(Index)) Then
                        Lbl_SearchPos = Index
                        System.Windows.Forms.Cursor.Current = Cursors.Hand
                    End If
                Next

                If Lbl_SearchPos <> -1 Then
                    Dim X_IconPos As Integer = Me.Left + Label_SearchRemarks(Lbl_SearchPos).Left
                    Dim Y_IconPos As Integer = Me.Top + Label_SearchRemarks(Lbl_SearchPos).Top
                    Label_SearchRemarks(Lbl_SearchPos).BringToFront()
                End If
            Case Windows.Forms.MouseButtons.Right
                ' Only the first yobi13 search labels of Diagram_config(0) are matched here. The
                ' label Tag holds pipe-separated fields: elements 0 and 1 are the original top and
                ' left, which MouseUp restores, and element 2 goes to Set_NameCode.
                For Index As Integer = 0 To Diagram_config(0).M90_yobi13 - 1
                    If CType(sender, Label).Name = "Label_SearchRemarks" & Trim(CStr(Index)) Then
                        Dim w_SearchWords() As String = Label_SearchRemarks(Index).Tag.Split("|")

                        Set_NameCode = w_SearchWords(2)
                        '
                        TextBox5.BackColor = Color.Yellow
                        TextBox5.ImeMode = Windows.Forms.ImeMode.[On]
                        TextBox5.Top = Label_SearchRemarks(Index).Top + _
                                       Label_SearchRemarks(Index).Height
                        ' TextBox5 is FrameCount wide and right-aligned with the label. Example: a
                        ' label with left 300 and width 80, and a FrameCount of 200, gives a left
                        ' of 180, so both right edges sit at 380.
                        TextBox5.Left = Label_SearchRemarks(Index).Left - (FrameCount - Label_SearchRemarks(Index).Width)
                        TextBox5.Width = FrameCount
                        TextBox5.Text = Label_SearchRemarks(Index).Text
                        TextBox5.Focus()
                        TextBox5.BringToFront()
                        TextBox5.SelectAll()
                        Exit Sub
                    End If

                Next
            Case Else
        End Select
    End Sub
    Private Sub Label_SearchRemarks_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                ' Follows the same drag rule as the remark labels, using Lbl_SearchPos.
                Label_SearchRemarks(Lbl_SearchPos).Location = _
                        Me.PointToClient(System.Windows.Forms.Cursor.Position) - Lbl_DevNewSize
            Case Else
                System.Windows.Forms.Cursor.Current = Cursors.Hand
        End Select
    End Sub
    Private Sub Label_SearchRemarks_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Dim CmnClass As New DevClassLib.ClassCommon
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                ' Dropping a search label onto a device icon opens the comment editor for that
                ' device. The label's top-left corner is matched against stored icon rectangles,
                ' and the label snaps back to where it started.
                If Lbl_SearchPos = -1 Then Exit Sub
                '
                Dim CmnDB As New DevClassLib.ClassDB
                Dim myCursor As New System.Drawing.Point(0, 0)
                Dim wTop As Integer
                Dim wLeft As Integer
                '
                Dev_Pos = -1
                myCursor = Control.MousePosition
                wTop = Label_SearchRemarks(Lbl_SearchPos).Top
                wLeft = Label_SearchRemarks(Lbl_SearchPos).Left
                '-----------------------------------------------------------------------------------------------------
                'データ更新
                '-----------------------------------------------------------------------------------------------------
                CmnDB.DB_Connect(cnn, HiKg, HiKan)
                '------------------------------------------------------------------
                '端末配置情報を検索(更新) 
                '------------------------------------------------------------------
                lstrSQL = "select * from M01_DevArrange"
                lstrSQL += " Where delflg = '0'"
                lstrSQL = lstrSQL & " AND DepartCode   = '" & Replace(Set_DepartCode, "'", "''") & "'"
                ' A row matches when the drop point lies within IconTop..IconTopHig and
                ' IconLeft..IconLeftWid, with both ends included.
                lstrSQL = lstrSQL & " AND IconTop     <= " & wTop
                lstrSQL = lstrSQL & " AND IconTopHig  >= " & wTop
                lstrSQL = lstrSQL & " AND IconLeft    <= " & wLeft
                lstrSQL = lstrSQL & " AND IconLeftWid >= " & wLeft
                '
                lobjDevice.Open(lstrSQL, cnn, CursorTypeEnum.adOpenForwardOnly, _
                               LockTypeEnum.adLockOptimistic)
                Do Until lobjDevice.EOF
                    ' When several rectangles contain the point, the last row read wins. The
                    ' device code number is used as the icon index and is also copied to
                    ' DevCopy_Pos.
                    Dev_Pos = Type_Null_Su(lobjDevice.Fields("DeviceCode").Value)    '
                    DevCopy_Pos = Dev_Pos
                    lobjDevice.MoveNext()
                Loop
                CmnDB.DB_Disconnect(cnn)
                CmnDB = Nothing
                '-----------------------------------------------------------------------------------------------------
                'コメント情報元に戻す
                '-----------------------------------------------------------------------------------------------------
                Dim w_SearchWords() As String = Label_SearchRemarks(Lbl_SearchPos).Tag.Split("|")
                ' The Tag's first two fields return the label to its starting place, whether or
                ' not a device was hit.
                Label_SearchRemarks(Lbl_SearchPos).Top = w_SearchWords(0)
                Label_SearchRemarks(Lbl_SearchPos).Left = w_SearchWords(1)
                If Dev_Pos <> -1 Then
                    '-----------------------------------------------------------------------------------------------------
                    'コメントの設定を表示
                    '-----------------------------------------------------------------------------------------------------
                    TextBox1.Text = Label_SearchRemarks(Lbl_SearchPos).Text
                    ' TextBox1 is prefilled with the label text and opens one pixel below the hit
                    ' icon, aligned with its left edge, 50 high and FrameCount wide.
                    input_Remarks("Remarks", _
                                  PictureBox_DevArrange(Dev_Pos).Top + PictureBox_DevArrange(Dev_Pos).Height + 1, _
                                  PictureBox_DevArrange(Dev_Pos).Left, 50, FrameCount)
                End If

            Case Else
        End Select
        '
        CmnClass = Nothing
    End Sub
#End Region
#Region " ショートカットメニュー　コメント部門用"
    Private Sub Label_DepartRemarks_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        '本来の座標にコントロールの座標を変換
        Dim myCursor As New System.Drawing.Point(0, 0)
        myCursor = System.Windows.Forms.Cursor.Position
        '
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                Lbl_DevNewSize = New Size(e.X, e.Y)
                ' A left click records the grab offset and finds the label index among names
                ' ending in 0 to 99, leaving -1 when none matches.
                Lbl_DepartRemarks_Pos = -1
                For Index As Integer = 0 To 99
                    If CType(sender, Label).Name = "Label_DepartRemarks" & Trim(CStr(Index)) Then
                        Lbl_DepartRemarks_Pos = Index
                        System.Windows.Forms.Cursor.Current = Cursors.Hand
                    End If
                Next
            Case Windows.Forms.MouseButtons.Right
                Lbl_DepartRemarks_Pos = -1
                ' A right click accepts only indexes 0 to 2. Any other label exits without showing
                ' ContextMenuStrip4.
                For Index As Integer = 0 To 2
                    If CType(sender, Label).Name = "Label_DepartRemarks" & Trim(CStr(Index)) Then
                        Lbl_DepartRemarks_Pos = Index
                        Exit For
                    End If
                Next
                If Lbl_DepartRemarks_Pos = -1 Then Exit Sub
                ContextMenuStrip4.Show(myCursor)
            Case Else
        End Select

    End Sub


#End Region
#End Region



End Class
