' Mouse and checkbox handlers on the DevArrange form let the user drag room labels and room frame
' edges over PictureBox_Base, then write the new coordinates back through RoomInfoUpdate and
' Update_DeviceRoom. Each drag is a three-step sequence: MouseDown records which control was hit
' (Lbl_Pos or Frame_Pos) and the grab offset in Lbl_DevNewSize, MouseMove moves the control with
' the cursor, and MouseUp checks the result against PictureBox_Base and saves it. Room frames come
' in groups of four PictureBox_Frame entries per room, where index mod 4 picks the top, bottom,
' left or right edge and index \ 4 picks the room label. The two small-icon checkboxes rebuild
' small device labels for the own department and for other departments, and a helper splits remark
' text into fixed-width lines.
Imports DevClassLib

Partial Public Class DevArrange
    Inherits System.Windows.Forms.Form

    Private Sub Label_Room_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Room positions cannot be edited when the form was started for lending and return. The
        ' check comes before the button test, so the right-click menu is blocked as well.
        If StartProcess = "DevLending" Then
            MsgBox("貸出・返却の場合、" & vbCrLf & "ルーム情報の変更はできません。")
            Exit Sub
        End If
        Dim Targetpos As Point
        ' Cursor.Position is in screen coordinates, which is what ContextMenuStrip.Show expects
        ' for the right-click case below.
        Targetpos = Cursor.Position
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                Pf_RemarksSearch_Close()
                ' Lbl_Pos stays -1 unless the sender's name matches one of Label_Room0 to
                ' Label_Room99. MouseMove and MouseUp both exit early on -1, so an unmatched label
                ' is never dragged or saved.
                Lbl_Pos = -1
                ' The click offset inside the label is kept so MouseMove can subtract it. Without
                ' it, the label's corner would jump to the cursor.
                Lbl_DevNewSize = New Size(e.X, e.Y)
                For iX = 0 To 99
                    ' Trim(iX) turns the loop integer into text, so the names compared are
                    ' Label_Room0, Label_Room1 and so on.
                    If CType(sender, Label).Name = "Label_Room" & Trim(iX) Then
                        Lbl_Pos = iX
                        ' The starting top-left is saved so MouseUp can work out how far the label
                        ' moved.
                        R_RoomTop = Label_Room(Lbl_Pos).Top
                        R_RoomLeft = Label_Room(Lbl_Pos).Left
                        Cursor.Current = Cursors.Hand
                    End If
                Next iX
            Case MouseButtons.Right 'コンテキストメニュー
                ' The first three characters of the label text are taken as the room code and
                ' stored in Set_RoomCode before the menu opens.
                Set_RoomCode = Mid(CType(sender, Label).Text, 1, 3)
                ContextMenuStrip2.Show(Targetpos)
            Case Else
                Exit Sub
        End Select
    End Sub

    Private Sub Label_Room_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Select Case e.Button
            Case MouseButtons.Left
                If Lbl_Pos = -1 Then Exit Sub
                ' PointToClient turns the screen cursor into form coordinates, and subtracting the
                ' grab offset keeps the same point of the label under the cursor. For example, a
                ' grab at (10, 5) inside the label with the cursor at form point (300, 200) puts
                ' the label at (290, 195).
                Label_Room(Lbl_Pos).Location = Me.PointToClient(Cursor.Position) - Lbl_DevNewSize
            Case Else
                ' With no button held, the hand cursor is shown while hovering over a room label.
                Cursor.Current = Cursors.Hand
        End Select
    End Sub


    Private Sub Label_Room_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim optMode As Boolean = True
        Dim AsClassRoom As New ClassRoom
        Dim AsClassDevArrange As New ClassDevArrange
        Dim AsClassCommon As New ClassCommon
        Dim w_ArrangeCode As String
        Cursor.Current = Cursors.Default
        Dim IconTop As Integer       'ラベルのと外枠の差分
        Dim IconLeft As Integer

        Select Case e.Button
            Case MouseButtons.Left
                If Lbl_Pos = -1 Then Exit Sub
                ' This is how far the dropped label moved from where MouseDown found it. For
                ' example, a label taken at Top 120 and dropped at Top 150 gives IconTop 30. If
                ' both values are zero, it was a plain click and nothing is written.
                IconTop = Label_Room(Lbl_Pos).Top - R_RoomTop
                IconLeft = Label_Room(Lbl_Pos).Left - R_RoomLeft
                ' These are the edges of PictureBox_Base in form coordinates. The shifted room
                ' rectangle must stay inside them.
                R_X_Left = PictureBox_Base.Left
                R_X_LeftWid = PictureBox_Base.Left + PictureBox_Base.Width
                R_Y_Top = PictureBox_Base.Top
                R_Y_TopHig = PictureBox_Base.Top + PictureBox_Base.Height
                If IconTop = 0 And IconLeft = 0 Then
                    '   位置変更なし　
                Else
                    AsClassRoom.KeyD_Room.M02_DepartCode = Set_DepartCode
                    AsClassRoom.KeyD_Room.M02_RoomCode = Mid(Label_Room(Lbl_Pos).Text, 1, 3)
                    Set_RoomCode = AsClassRoom.KeyD_Room.M02_RoomCode
                    ' Reads the stored room record for this department and room code. The code
                    ' below uses Back_Room(0) as that record.
                    AsClassRoom.RoomSelect(11, AsClassRoom.KeyD_Room)    'ルーム情報の取得
                    With AsClassRoom.Back_Room(0)
                        ' All four stored edges shift by the label's displacement, so the room's
                        ' width and height stay the same.
                        .M02_RoomLeft = .M02_RoomLeft + IconLeft
                        .M02_RoomLeftWid = .M02_RoomLeftWid + IconLeft
                        .M02_RoomTop = .M02_RoomTop + IconTop
                        .M02_RoomTopHig = .M02_RoomTopHig + IconTop
                        ' If any edge leaves the base picture box, the move is rejected. Nothing
                        ' has been saved at this point, and the screen is redrawn with the same
                        ' three calls used after a successful save.
                        If .M02_RoomLeft < R_X_Left Or .M02_RoomLeftWid > R_X_LeftWid Or .M02_RoomTop < R_Y_Top Or .M02_RoomTopHig > R_Y_TopHig Then
                            MsgBox("選択された位置を見直して下さい。" & vbCrLf & _
                                   "有効な範囲を再選択して下さい。")
                            Call Disp_DiagramRoomIcon("Off", "")
                            Call Disp_Remarks_Init("On")
                            Call Base_DepertSquare()
                            Exit Sub
                        End If
                        ' Saves the shifted rectangle. Yobi1 and Yobi2 also get the left and top
                        ' plus the current split scroll offsets.
                        Call RoomInfoUpdate(Set_DepartCode, Set_RoomCode, "RoomLeft", .M02_RoomLeft, "RoomLeftWid", .M02_RoomLeftWid, _
                                            "RoomTop", .M02_RoomTop, "RoomTopHig", .M02_RoomTopHig, "Yobi1", .M02_RoomLeft + R_SplitLeft_ScrollBarMoving, _
                                             "Yobi2", .M02_RoomTop + R_SplitTop_ScrollBarMoving, "", "", "", "")
                        AsClassDevArrange.KeyD_DevArrange.M01_DepartCode = Set_DepartCode
                        AsClassDevArrange.KeyD_DevArrange.M01_RoomCode = Set_RoomCode
                        ' Reset before the query so a count left over from an earlier call is not
                        ' reused if the query sets nothing.
                        RDevice_Cnt = -1
                        ' optMode is True. A checked small-icon box therefore runs query mode 20,
                        ' and an unchecked one runs mode 201 with R_DeviceChange set on the key.
                        Select Case Check_Smallicon1.Checked
                            Case optMode
                                Call AsClassDevArrange.DeviceSelect(20, AsClassDevArrange.KeyD_DevArrange, "", 0, 0, 0, 0, "")
                            Case Else
                                AsClassDevArrange.KeyD_DevArrange.M01_DeviceChange = R_DeviceChange
                                Call AsClassDevArrange.DeviceSelect(201, AsClassDevArrange.KeyD_DevArrange, "", 0, 0, 0, 0, "")
                        End Select
                        ' The value is used as the inclusive upper bound of the loop below, so it
                        ' is the last index. A value of -1 makes the loop run zero times.
                        RDevice_Cnt = AsClassDevArrange.GetDevice_Cnt
                        '指定された部の対象ルームのアイコンを移動に合わせて移動する
                        For i = 0 To RDevice_Cnt
                            With AsClassDevArrange.Back_DevArrange(i)
                                w_ArrangeCode = .M01_ArrangeCode
                                ' Every device icon in the room moves by the room's displacement,
                                ' including its split-view position, so the icons keep their place
                                ' relative to the room.
                                Dim Set_M01_IconTop As Integer = .M01_IconTop + IconTop
                                Dim Set_M01_IconTopHig As Integer = .M01_IconTopHig + IconTop
                                Dim Set_M01_SplitIconTop As Integer = .M01_SplitIconTop + IconTop
                                Dim Set_M01_IconLeft As Integer = .M01_IconLeft + IconLeft
                                Dim Set_M01_IconLeftWid As Integer = .M01_IconLeftWid + IconLeft
                                Dim Set_M01_SplitIconLeft As Integer = .M01_SplitIconLeft + IconLeft
                                ' Each device row is addressed by department, room code and its
                                ' arrangement code, and its six position fields are written in one
                                ' call.
                                Call Update_DeviceRoom(Set_DepartCode, "IconTop", Set_M01_IconTop, "IconTophig", Set_M01_IconTopHig, "IconLeft", _
                                              Set_M01_IconLeft, _
                                              "IconLeftwid", Set_M01_IconLeftWid, "SplitIconTop", Set_M01_SplitIconTop, "SplitIconLeft", _
                                              Set_M01_SplitIconLeft, Set_RoomCode, w_ArrangeCode)
                            End With
                        Next
                    End With
                    ' Redraws the room icons, remarks and department squares after the save.
                    Call Disp_DiagramRoomIcon("Off", "")
                    Call Disp_Remarks_Init("On")
                    Call Base_DepertSquare()
                End If

        End Select
        AsClassRoom = Nothing
        AsClassDevArrange = Nothing
    End Sub

    Private Sub PictureBox_Frame_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim AsClassCommon As New ClassCommon
        Dim AsClassRoom As New ClassRoom
        Dim Targetpos As Point
        Targetpos = Cursor.Position
        Select Case e.Button
            Case MouseButtons.Left
                ' While a frame is selected for keyboard tweaking (R_TweakFlg = RoomFrame),
                ' left-button presses on frames are ignored.
                If R_TweakFlg = "RoomFrame" Then Exit Sub
                Pf_RemarksSearch_Close()
                Dim Pos_Mod As Integer
                Frame_Pos = -1
                Lbl_DevNewSize = New Size(e.X, e.Y)
                ' Finds the frame by name among 0 to FrameCount. Edges with index mod 4 equal to 0
                ' or 1 move up and down and get the north-south cursor. Edges with 2 or 3 move
                ' sideways and get the east-west cursor.
                For iX = 0 To FrameCount
                    If CType(sender, PictureBox).Name = "PictureBox_Frame" & Trim(iX) Then
                        Frame_Pos = iX
                        Pos_Mod = iX Mod 4
                        Select Case Pos_Mod
                            Case 0, 1
                                Cursor.Current = Cursors.SizeNS
                            Case 2, 3
                                Cursor.Current = Cursors.SizeWE
                        End Select
                        ' The frame's original rectangle is saved. RoomFrame_PosMove and
                        ' RoomFrame_PosDecision reset the fixed axis from it, so an edge slides in
                        ' one direction only.
                        R_FrameTop = PictureBox_Frame(Frame_Pos).Top
                        R_FrameHeight = PictureBox_Frame(Frame_Pos).Height
                        R_FrameLeft = PictureBox_Frame(Frame_Pos).Left
                        R_FrameWidth = PictureBox_Frame(Frame_Pos).Width
                    End If
                Next iX
                ' Stores the frame's original top and left in its Tag as two fields, each
                ' formatted by Cobol_Format with the picture 9999 and followed by a bar.
                PictureBox_Frame(Frame_Pos).Tag = AsClassCommon.Cobol_Format(PictureBox_Frame(Frame_Pos).Top, "9999") & "|" & _
                                                  AsClassCommon.Cobol_Format(PictureBox_Frame(Frame_Pos).Left, "9999") & "|"
                ' There are four frames per room, so integer division gives the room index. For
                ' example, frame 9 (9 mod 4 = 1, a bottom edge) belongs to room label 2.
                Dim iy As Integer = Frame_Pos \ 4
                Set_RoomCode = Mid(Label_Room(iy).Text, 1, 3)
                AsClassRoom.KeyD_Room.M02_DepartCode = Set_DepartCode
                AsClassRoom.KeyD_Room.M02_RoomCode = Set_RoomCode
                ' Before the drag begins, Update_DeviceRoom is called for the grabbed room with
                ' field roomcode and value R99.
                Call Update_DeviceRoom(Set_DepartCode, "roomcode", "R99", "", "", "", "", "", "", "", "", "", "", Set_RoomCode, "")
                R_TweakFlg = ""
                ' Holding Control while clicking selects this frame for tweaking. The earlier
                ' selection turns back to red, this frame turns blue, the department combo is
                ' locked, and KeyPreview lets the form receive the keys. Shift does nothing here.
                Select Case Control.ModifierKeys
                    Case Keys.Shift
                    Case Keys.Control
                        If BackFrame_Pos <> -1 Then PictureBox_Frame(BackFrame_Pos).BackColor = System.Drawing.Color.Red
                        PictureBox_Frame(Frame_Pos).BackColor = System.Drawing.Color.Blue
                        BackFrame_Pos = Frame_Pos
                        R_TweakFlg = "RoomFrame"
                        Cmb_Dep.Enabled = False
                        TextBox2.Focus()
                        Me.KeyPreview = True
                End Select
        End Select
        AsClassCommon = Nothing
        AsClassRoom = Nothing
    End Sub

    Private Sub PictureBox_Frame_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim Pos_Mod As Integer
        Select Case e.Button

            Case MouseButtons.Left
                If R_TweakFlg = "RoomFrame" Then Exit Sub
                ' Each move also calls RoomFrame_PosMove so the other edges of the same room
                ' follow the dragged one.
                If Frame_Pos <> -1 Then
                    PictureBox_Frame(Frame_Pos).Location = Me.PointToClient(Cursor.Position) - Lbl_DevNewSize
                    Call RoomFrame_PosMove()
                End If
        End Select
        ' The cursor shape depends on the modifier key, whatever button is pressed. Control shows
        ' the resize cursor for the frame's edge kind, Shift leaves the cursor alone, and anything
        ' else shows the hand.
        Select Case Control.ModifierKeys
            Case Keys.Shift
                Exit Sub
            Case Keys.Control
                For iX = 0 To FrameCount
                    If CType(sender, PictureBox).Name = "PictureBox_Frame" & Trim(iX) Then
                        Pos_Mod = iX Mod 4
                        Exit For
                    End If
                Next iX
                Select Case Pos_Mod
                    Case 0, 1
                        Cursor.Current = Cursors.SizeNS
                    Case 2, 3
                        Cursor.Current = Cursors.SizeWE
                    Case Else
                        Exit Sub
                End Select
            Case Else
                Cursor.Current = Cursors.Hand
                Exit Sub
        End Select
    End Sub

    Private Sub PictureBox_Frame_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim Targetpos As Point
        Cursor.Current = Cursors.Default
        Select Case e.Button
            Case MouseButtons.Left
                If R_TweakFlg = "RoomFrame" Then Exit Sub
                Targetpos = Cursor.Position
                If Frame_Pos = -1 Then Exit Sub
                ' Places the frame at the final cursor position. RoomFrame_PosDecision then either
                ' saves the new rectangle or redraws the room at its old one.
                PictureBox_Frame(Frame_Pos).Location = Me.PointToClient(Cursor.Position) - Lbl_DevNewSize
                Call RoomFrame_PosDecision()
                ' Characters 2 and 3 of the room code are read as the Config_Room index. For
                ' example, R05 gives 5.
                Dim w_SetpRoom As Integer = Val(Mid(Set_RoomCode, 2, 2))
                With Config_Room(w_SetpRoom)
                    ' On success, RoomFrame_PosDecision has just updated Config_Room, so the
                    ' room's devices are updated for the new rectangle. On the out-of-range path,
                    ' Config_Room still holds the old rectangle.
                    Call Update_DeviceAfterRoom(Set_DepartCode, Set_RoomCode, CInt(.M02_RoomTop), _
                                           CInt(.M02_RoomTopHig), CInt(.M02_RoomLeft), CInt(.M02_RoomLeftWid))
                End With
        End Select
    End Sub

    Private Sub Panel_button_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_button.MouseDown
        Dim Targetpos As Point
        Targetpos = Cursor.Position
        Select Case e.Button
            Case MouseButtons.Left
                Cursor.Current = Cursors.Hand
            Case MouseButtons.Right 'コンテキストメニュー
                ' Right-clicking the button panel opens ContextMenuStrip8 at the cursor's screen
                ' position.
                ContextMenuStrip8.Show(Targetpos)
        End Select
    End Sub

    Private Sub Panel_button_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_button.MouseMove
        Select Case e.Button
            Case MouseButtons.Left
                ' The panel follows the cursor, offset by Panel_button_NewSize.
                Panel_button.Location = Me.PointToClient(Cursor.Position) - Panel_button_NewSize
            Case Else
                Cursor.Current = Cursors.Hand
        End Select
    End Sub

    Private Sub Panel_button_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_button.MouseUp
        Dim AsClassCommon As New ClassCommon
        Select Case e.Button
            Case MouseButtons.Left
                ' Releasing the left button on the panel, whether after a click or a drag, calls
                ' Local_Unload.
                Call Local_Unload()
        End Select
    End Sub

    Private Sub Cmb_DevCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmb_DevCode.SelectedIndexChanged
        Dim AsClassDevArrange As New ClassDevArrange
        Dim Dev_Pos_2 As Integer
        Cursor.Current = Cursors.WaitCursor
        ' The chosen code is stored before the flag check, so it is recorded even for the skipped
        ' event.
        Diagram_config(0).M90_yobi22 = Cmb_DevCode.Text
        ' When Cmb_DevCodeFlg is Off, one change event only switches it to On and returns without
        ' redrawing.
        If Cmb_DevCodeFlg = "Off" Then
            Cmb_DevCodeFlg = "On"
            Exit Sub
        End If
        AsClassDevArrange.KeyD_DevArrange.M01_DepartCode = Set_DepartCode
        ' Mode 14 is queried for the department. Each returned device label is redrawn at its
        ' stored icon position, with the numeric value of the device code as the label index.
        If AsClassDevArrange.DeviceSelect(14, AsClassDevArrange.KeyD_DevArrange, R_DeviceChange, 0, 0, 0, 0, "") = "OK" Then
            For i = 0 To AsClassDevArrange.Device_Cnt
                With AsClassDevArrange.Back_DevArrange(i)
                    Dev_Pos_2 = Val(.M01_DeviceCode)
                    Call Disp_Label_DevCode(Dev_Pos_2, .M01_IconTop, .M01_IconLeft, Trim(.M01_yobi(10)), .M01_Assetno, .M01_serialno, "SelectOff")
                End With
            Next
        End If
        Cursor.Current = Cursors.Default
        AsClassDevArrange = Nothing
    End Sub

    Private Sub Check_Smallicon1_CheckedChanged(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) Handles Check_Smallicon1.CheckedChanged
        Dim AsClassDepart As New ClassDepart
        Dim AsClassDevArrange As New ClassDevArrange
        ' Layout is suspended while many labels are hidden and shown, and resumed at the end of
        ' the handler.
        Me.SuspendLayout()
        ' Every own-department small label and its back label is hidden first. Unchecking the box
        ' leaves them hidden, and checking it rebuilds them from scratch.
        For i = 0 To Label_Small_Count
            Label_Small_DevArrange(i).Visible = False
            Label_Small_DevArrangeBack(i).Visible = False
        Next

        If R_Check_Smallicon1Flg = "Off" Then
            R_Check_Smallicon1Flg = "On"
        End If

        ' OKの場合、一覧表示をしたあと、全理アイコンをBringToFont()する。　2015/03/01
        If Check_Smallicon1.Checked Then
            '自部署
            AsClassDevArrange.KeyD_DevArrange.M01_DepartCode = Set_DepartCode
            ' Mode 27 gets the visible window of the base picture. Left and right are the
            ' horizontal split scroll offset and that offset plus the width. Top and bottom are
            ' the vertical offset and that offset plus the height.
            If AsClassDevArrange.DeviceSelect(27, AsClassDevArrange.KeyD_DevArrange, _
                                         R_DeviceChange, R_SplitLeft_ScrollBarMoving, R_SplitLeft_ScrollBarMoving + PictureBox_Base.Width, _
                                         R_SplitTop_ScrollBarMoving, R_SplitTop_ScrollBarMoving + PictureBox_Base.Height, R_SplitName) = "OK" Then
                '分割された部のアイコン表示
                For i = 0 To AsClassDevArrange.Device_Cnt
                    With AsClassDevArrange.Back_DevArrange(i)
                        Call Disp_SmallLabel(i, .M01_other, CInt(.M01_SplitIconLeft), CInt(.M01_SplitIconTop), _
                                         R_SplitLeft_ScrollBarMoving, R_SplitTop_ScrollBarMoving, _
                                         .M01_DeviceCode, "", "", "", .M01_ArrangeCode, "自部署")
                        ' Stops after filling index Label_Small_Count, the last label slot, so no
                        ' more rows are drawn than there are labels.
                        If i > Label_Small_Count - 1 Then Exit For
                    End With
                Next
            End If
        End If
        With AsClassDevArrange.KeyD_DevArrange
            .M01_DepartCode = Set_DepartCode
            ' Whether or not the box is checked, every device picture of the department is then
            ' brought in front of the other controls, including the small labels just shown.
            If AsClassDevArrange.DeviceSelect(14, AsClassDevArrange.KeyD_DevArrange, _
                                         R_DeviceChange, 0, 0, 0, 0, "") = "OK" Then
                '指定された者のデバイス、配置をTopToZEROに行う。
                For i = 0 To AsClassDevArrange.Device_Cnt
                    With AsClassDevArrange.Back_DevArrange(i)
                        PictureBox_DevArrange(Val(.M01_DeviceCode)).BringToFront()
                    End With

                Next
            End If
        End With
        Me.ResumeLayout()
        AsClassDevArrange = Nothing
    End Sub

    Private Sub Check_Smallicon2_CheckedChanged(ByVal sender As System.Object, _
                                           ByVal e As System.EventArgs) Handles Check_Smallicon2.CheckedChanged
        Dim AsClassDepart As New ClassDepart
        Dim AsClassDevArrange As New ClassDevArrange
        Dim R_DepartCode As String
        Dim DepartName As String
        Dim conf_Number As String
        Me.SuspendLayout()
        For i = 0 To Label_Small_Count
            Label_Small_DevArrangeOther(i).Visible = False
            Label_Small_DevArrangeOtherBack(i).Visible = False
        Next

        If R_Check_Smallicon2Flg = "Off" Then
            R_Check_Smallicon2Flg = "On"
        End If

        ' OKの場合、一覧表示をしたあと、全理アイコンをBringToFont()する。　2015/03/01
        If Check_Smallicon2.Checked Then
            ' R_DepartCode holds the department of the previous row. DepartSelect runs only when a
            ' row's department differs from it, and conf_Number is reused until then.
            R_DepartCode = ""
            DepartName = ""
            conf_Number = ""
            AsClassDevArrange.KeyD_DevArrange.M01_DepartCode = Set_DepartCode
            If AsClassDevArrange.DeviceSelect(271, AsClassDevArrange.KeyD_DevArrange, _
                                         R_DeviceChange, 0, 0, 0, 0, R_SplitName) = "OK" Then
                '分割された部のアイコン表示
                '他部データを表示する
                For i = 0 To AsClassDevArrange.Device_Cnt
                    With AsClassDevArrange.Back_DevArrange(i)
                        '部が違ったら他部情報を表示する
                        If .M01_DepartCode <> R_DepartCode Then
                            R_DepartCode = .M01_DepartCode
                            Call AsClassDepart.DepartSelect(16, R_DepartCode, DepartName, conf_Number)
                        End If

                        ' 他部の場合に、DEVICE_SPLIT_YOBIをチェックして表示・非表示を決める。
                        If conf_Number.Split("|"c).Length > 2 Then
                            ' A small label is drawn only when conf_Number splits into at least
                            ' three bar-separated fields. For example, a|b|c qualifies and a|b
                            ' does not. The index i still advances for skipped rows, so their
                            ' slots stay hidden.
                            Call Disp_SmallLabel(i, .M01_other, CInt(.M01_SplitIconLeft), CInt(.M01_SplitIconTop), _
                                         R_SplitLeft_ScrollBarMoving, R_SplitTop_ScrollBarMoving, _
                                         .M01_DeviceCode, "", "", R_DepartCode, .M01_ArrangeCode, "他部署")
                        End If
                        If i > Label_Small_Count - 1 Then Exit For
                    End With
                Next
            End If
        End If
        Me.ResumeLayout()
        AsClassDepart = Nothing
        AsClassDevArrange = Nothing
    End Sub

    ' Frameを移動する。
    Private Sub RoomFrame_PosMove()
        ' Keeps the room's other three edges attached to the dragged one. The fixed axis is reset
        ' from R_FrameLeft or R_FrameTop, so each edge moves only at right angles to itself.
        Dim PosHensa As Integer
        R_FramePos_Mod = Frame_Pos Mod 4
        Select Case R_FramePos_Mod
            Case 0           ' 上
                ' Top edge: the left and right edges (+2, +3) start at the new top and stretch
                ' down to the bottom edge (+1), and the room label follows the top.
                PosHensa = PictureBox_Frame(Frame_Pos).Top - PictureBox_Frame(Frame_Pos + 1).Top
                PictureBox_Frame(Frame_Pos).Left = R_FrameLeft
                PictureBox_Frame(Frame_Pos + 2).Top = PictureBox_Frame(Frame_Pos).Top
                PictureBox_Frame(Frame_Pos + 3).Top = PictureBox_Frame(Frame_Pos).Top
                PictureBox_Frame(Frame_Pos + 2).Height = PictureBox_Frame(Frame_Pos + 1).Top - PictureBox_Frame(Frame_Pos).Top
                PictureBox_Frame(Frame_Pos + 3).Height = PictureBox_Frame(Frame_Pos + 1).Top - PictureBox_Frame(Frame_Pos).Top
                Dim iy As Integer = Frame_Pos \ 4
                Label_Room(iy).Top = PictureBox_Frame(Frame_Pos).Top
            Case 1           ' 下
                ' Bottom edge: here +1 is the left edge and +2 the right edge. Their height
                ' becomes the bottom edge's top minus the left edge's top. For example, 180 - 100
                ' gives 80.
                PosHensa = PictureBox_Frame(Frame_Pos).Top - PictureBox_Frame(Frame_Pos + 1).Top
                PictureBox_Frame(Frame_Pos).Left = R_FrameLeft
                PictureBox_Frame(Frame_Pos + 1).Height = PosHensa
                PictureBox_Frame(Frame_Pos + 2).Height = PosHensa
            Case 2           ' 左
                ' Left edge: the top (-2) and bottom (-1) edges start at the new left and stretch
                ' to the right edge (+1), and the room label follows the left.
                PosHensa = PictureBox_Frame(Frame_Pos - 2).Left - PictureBox_Frame(Frame_Pos).Left
                PictureBox_Frame(Frame_Pos).Top = R_FrameTop
                PictureBox_Frame(Frame_Pos - 1).Left = PictureBox_Frame(Frame_Pos).Left
                PictureBox_Frame(Frame_Pos - 2).Left = PictureBox_Frame(Frame_Pos).Left
                PictureBox_Frame(Frame_Pos - 1).Width = PictureBox_Frame(Frame_Pos + 1).Left - PictureBox_Frame(Frame_Pos).Left
                PictureBox_Frame(Frame_Pos - 2).Width = PictureBox_Frame(Frame_Pos + 1).Left - PictureBox_Frame(Frame_Pos).Left
                Dim iy As Integer = Frame_Pos \ 4
                Label_Room(iy).Left = PictureBox_Frame(Frame_Pos).Left
            Case 3           ' 右
                ' Right edge: -2 is the bottom edge and -3 the top edge. Their width becomes the
                ' right edge's left minus theirs. For example, 260 - 100 gives 160.
                PosHensa = PictureBox_Frame(Frame_Pos).Left - PictureBox_Frame(Frame_Pos - 2).Left
                PictureBox_Frame(Frame_Pos).Top = R_FrameTop
                PictureBox_Frame(Frame_Pos - 2).Width = PosHensa
                PictureBox_Frame(Frame_Pos - 3).Width = PosHensa
        End Select
    End Sub

    ''' <summary>
    ''' Saves the dragged frame's room rectangle, or redraws the room from Config_Room when the edge
    ''' leaves PictureBox_Base. On success, the database record and the Config_Room cache are both
    ''' updated.
    ''' </summary>
    Private Sub RoomFrame_PosDecision()
        Dim AsClassCommon As New ClassCommon
        Dim AsClassRoom As New ClassRoom
        Dim l_Frame_Top As Integer      ' single → integer , 2015/03/20
        Dim l_Frame_TopHig As Integer
        Dim l_Frame_Left As Integer
        Dim l_Frame_LeftWid As Integer
        Dim w_Set_RoomCode As String
        Dim w_SetpRoom As Integer
        Dim w_Kbn As String
        w_Kbn = ""
        If Frame_Pos = -1 Then Exit Sub
        '対象となった部屋をSetする。
        ' 座標を確定する。　＆　ルームｍM02_を更新する
        ' ルーム範囲とDVMを確認し、範囲内なら登録　範囲外ならアラートメッセージを出し元の位置に戻す。
        w_Set_RoomCode = Mid(Label_Room(Frame_Pos \ 4).Text, 1, 3)
        ' The edge kind decides which axis is checked below. The room code comes from the label
        ' this frame belongs to.
        R_FramePos_Mod = Frame_Pos Mod 4
        w_SetpRoom = Val(Mid(w_Set_RoomCode, 2, 2))
        l_Frame_Top = PictureBox_Frame(Frame_Pos).Top
        l_Frame_TopHig = PictureBox_Frame(Frame_Pos).Top + PictureBox_Frame(Frame_Pos).Height
        l_Frame_Left = PictureBox_Frame(Frame_Pos).Left
        l_Frame_LeftWid = PictureBox_Frame(Frame_Pos).Left + PictureBox_Frame(Frame_Pos).Width
        '範囲チェック
        w_Kbn = ""
        ' Only the axis the edge moves along is checked. Horizontal edges are tested against the
        ' base's top and bottom, and vertical edges against its left and right.
        Select Case R_FramePos_Mod
            Case 0, 1           ' 上
                If PictureBox_Base.Top > l_Frame_Top Then w_Kbn = "NG"
                If PictureBox_Base.Top + PictureBox_Base.Height < l_Frame_TopHig Then w_Kbn = "NG"
            Case 2, 3           ' 右
                If PictureBox_Base.Left > l_Frame_Left Then w_Kbn = "NG"
                If PictureBox_Base.Left + PictureBox_Base.Width < l_Frame_LeftWid Then w_Kbn = "NG"
        End Select

        ' 範囲をチェックしあふれていたら元の位置に戻す。
        If w_Kbn = "NG" Then
            MsgBox("設定範囲の外に設定されました。" & vbCrLf & "設定位置を元の位置に戻します。")
            With Config_Room(w_SetpRoom)
                ' Redraws the room square from the rectangle still held in Config_Room, which puts
                ' the edges back where they were.
                Call Base_RoomSquare(w_SetpRoom, CInt(.M02_RoomLeft), CInt(.M02_RoomTop), CInt(.M02_RoomWidth), CInt(.M02_RoomHeigth), w_Set_RoomCode)
            End With
            Exit Sub
        End If
        R_FramePos_Mod = Frame_Pos Mod 4
        ' The rectangle is rebuilt from edges that span the whole room. For horizontal edges, the
        ' vertical span comes from the vertical edge at +2. For vertical edges, the horizontal
        ' span comes from the horizontal edge at -2.
        Select Case R_FramePos_Mod
            Case 0, 1           ' 上
                PictureBox_Frame(Frame_Pos).Left = R_FrameLeft
                l_Frame_Top = PictureBox_Frame(Frame_Pos + 2).Top
                l_Frame_TopHig = PictureBox_Frame(Frame_Pos + 2).Top + PictureBox_Frame(Frame_Pos + 2).Height
                l_Frame_Left = PictureBox_Frame(Frame_Pos).Left
                l_Frame_LeftWid = PictureBox_Frame(Frame_Pos).Left + PictureBox_Frame(Frame_Pos).Width
            Case 2, 3           ' 右
                PictureBox_Frame(Frame_Pos).Top = R_FrameTop
                l_Frame_Top = PictureBox_Frame(Frame_Pos).Top
                l_Frame_TopHig = PictureBox_Frame(Frame_Pos).Top + PictureBox_Frame(Frame_Pos).Height
                l_Frame_Left = PictureBox_Frame(Frame_Pos - 2).Left
                l_Frame_LeftWid = PictureBox_Frame(Frame_Pos - 2).Left + PictureBox_Frame(Frame_Pos - 2).Width
        End Select
        ' Width and height are derived from the edges. For example, left 100 and right 260 give
        ' roomwidth 160.
        Call RoomInfoUpdate(Set_DepartCode, w_Set_RoomCode, "roomleft", l_Frame_Left, "roomleftwid", l_Frame_LeftWid, _
                            "roomwidth", l_Frame_LeftWid - l_Frame_Left, "roomtop", l_Frame_Top, "roomtophig", l_Frame_TopHig, _
                            "roomheigth", l_Frame_TopHig - l_Frame_Top, "Yobi1", l_Frame_Left + R_SplitLeft_ScrollBarMoving, _
                            "Yobi2", l_Frame_Top + R_SplitTop_ScrollBarMoving)

        ' Config_Room is updated to match the saved record, because PictureBox_Frame_MouseUp reads
        ' it right after this returns.
        With Config_Room(w_SetpRoom)
            .M02_RoomTop = CSng(l_Frame_Top)
            .M02_RoomHeigth = l_Frame_TopHig - l_Frame_Top
            .M02_RoomTopHig = CSng(l_Frame_TopHig)
            .M02_RoomLeft = l_Frame_Left
            .M02_RoomWidth = l_Frame_LeftWid - l_Frame_Left
            .M02_RoomLeftWid = l_Frame_LeftWid
        End With
    End Sub

    ''' <summary>
    ''' Cuts the trimmed text into w_LineSuu pieces of w_Length characters, each ending in CrLf.
    ''' Blank pieces are left out, and text past w_LineSuu * w_Length is dropped. For example,
    ''' "ABCDEFG" with 3 and 3 gives "ABC", "DEF" and "G" on separate lines.
    ''' </summary>
    Private Function Remarks_CrLfAdd(ByVal w_Remarks As String, ByVal w_Length As Integer, ByVal w_LineSuu As Integer) As String
        Dim work As String
        work = ""
        For i = 1 To w_LineSuu
            ' Piece i starts at (i - 1) * w_Length + 1. With a length of 3, the pieces start at
            ' characters 1, 4 and 7.
            If Trim(Mid(Trim(w_Remarks), (i - 1) * w_Length + 1, (i) * w_Length)) = "" Then
            Else
                work = work & Mid(Trim(w_Remarks), (i - 1) * w_Length + 1, w_Length) & vbCrLf
            End If
        Next
        Remarks_CrLfAdd = work
    End Function

End Class
