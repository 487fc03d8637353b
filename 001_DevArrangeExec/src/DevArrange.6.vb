' Handles the device-layout form's right-click menus and the small in-place text boxes used to
' edit icon comments, department comments, room names, names and a department jump. Menu handlers
' act on the icon at Dev_Pos or on the icons inside the selection rectangle held in the
' R_ArrangeSquare fields. They write changes through Update_* calls and then redraw. Commands that
' need typed input instead position and focus a text box and return, and that box's KeyDown
' handler does the save on Enter or abandons the edit on Escape. Shared fields such as
' Lbl_RemarksTop_Reserve, Lbl_DepartRemarks_Pos and Remarks_Room_Flg carry context between the
' code that opens a box and the handler that closes it.
Imports System.Data.SqlClient

Imports System.IO.Directory
Imports Microsoft.Win32



Partial Public Class DevArrange
    Inherits Form

    ''' <summary>
    ''' Icon-comment menu. "Change" moves the current comment into TextBox1 for editing, and
    ''' "delete" clears the stored comment at once; both act on the icon at Dev_Pos.
    ''' </summary>
    Private Sub ContextMenuStrip5_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip5.ItemClicked
        Dim CommonClass As New DevClassLib.ClassCommon
        ContextMenuStrip5.Visible = False
        Select Case e.ClickedItem.Text
            '①アイコンコメント変更'②アイコンコメント削除
            Case "アイコンコメント変更"
                ' Line breaks are stripped so the comment can be edited as one line;
                ' TextBox1_KeyDown later cuts it to R_iconCommenMoji characters and saves it.
                TextBox1.Text = Remarks_CrLfRemove(Label_Remarks(Dev_Pos).Text)
                '変更するコメント文字列を、コメントテキストに設定する。
                Lbl_RemarksTop_Reserve = Label_Remarks(Dev_Pos).Top
                ' The label's current position is kept so that Enter in TextBox1 saves the comment
                ' where it already was, and Escape can redraw it there; -9999 in the top field
                ' means no position is reserved.
                Lbl_RemarksLeft_Reserve = Label_Remarks(Dev_Pos).Left

                ' The edit box opens one pixel below the icon, aligned to the icon's left edge.
                input_Remarks("Remarks", PictureBox_DevArrange(Dev_Pos).Top + PictureBox_DevArrange(Dev_Pos).Height + 1, PictureBox_DevArrange(Dev_Pos).Left, 50, FrameCount)
                Icon_Remarks_False("Remarks", Dev_Pos)
            Case "アイコンコメント削除"
                Dim Kbn As String
                Dim Order As String
                ' The first eight characters of the icon's Tag are the key under which its comment
                ' is stored.
                Kbn = Strings.Mid(PictureBox_DevArrange(Dev_Pos).Tag, 1, 8)
                '区分
                Use_Remarks(Select_DevArrangeRemarks(Set_DepartCode, Kbn))
                ' Set_Remarks with three empty parts builds an empty entry, and writing it to
                ' yobi0 clears the comment; Use_Remarks must first load the icon's current remark
                ' record.
                Order = Set_Remarks("", "", "")
                Update_Remarks(Kbn, "yobi0", Order, "", "", "", "")
                Icon_Remarks_False("Remarks", Dev_Pos)
        End Select
    End Sub
    '-----------------------------------------------------------------------------
    Private Sub ContextMenuStrip6_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip6.ItemClicked
        ' Alignment and serial-number menu, applied to the icons inside the dragged selection
        ' rectangle. DeviceSub_Select must succeed first. Select_DevArrangeLineLeftTop then
        ' returns the reference position as a pipe-delimited string, or an empty string when no
        ' icon lies in the rectangle. Alignment and numbering are written immediately, while the
        ' two spacing commands only open TextBox8 for a distance in metres and return.
        Dim CommonClass As New DevClassLib.ClassCommon
        Dim Msg As String
        Dim Direction As String
        Dim Move As Integer
        Dim SerialNo As Integer
        ContextMenuStrip6.Visible = False
        Direction = ""
        Msg = "OK"
        Move = 0
        ' The clicked item text is kept in a form field, so code that runs after this handler
        ' returns can tell which command was chosen.
        RContextMenuStrip6_Text = e.ClickedItem.Text
        Cursor = Cursors.WaitCursor
        ' If the device selection step reports "NG", nothing is changed and the wait cursor is
        ' cleared.
        If DeviceSub_Select() = "NG" Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        Select Case Trim(Diagram_config(0).M90_yobi22)
            Case "端末CD"
            Case "資産番号"
            Case "ｼﾘｱﾙNo"
            Case "空白"
        End Select
        '①左揃え'②上揃え'③左右整列'④上下整列'⑤連番設定'⑥連番初期化
        Select Case e.ClickedItem.Text
            ' Direction tells Select_DevArrangeLineLeftTop which coordinate to compute; "連番初期化"
            ' matches no case here, so Direction stays empty.
            Case "左揃え"
                Direction = "Top"
            Case "上揃え"
                Direction = "Left"
            Case "左右整列"
                Direction = "Left"
            Case "上下整列"
                Direction = "Top"
            Case "連番設定"
                Direction = "Left+Top"
        End Select
        R_LeftTop = Select_DevArrangeLineLeftTop(Set_DepartCode,
                                                      R_DeviceChange,
                                                      Direction,
                                                      R_ArrangeSquareLeft,
                                                      R_ArrangeSquareLeftWid,
                                                      R_ArrangeSquareTop,
                                                      R_ArrangeSquareTopHig)
        ' An empty result means no icon was found in the rectangle. Msg becomes "NG", so the
        ' update block is skipped, but the cursor is still reset and the form is refreshed.
        If R_LeftTop = "" Then '選択範囲にアイコンがみつからない場合
            MsgBox("指定された範囲にアイコンがありません。")
            Msg = "NG"
        End If
        If Msg = "OK" Then
            Select Case e.ClickedItem.Text
                Case "左右整列"
                    Label5.Text = "左右幅を" & vbCrLf & "ﾒｰﾄﾙ(M)で設定："
                    ' Spacing prompt: for horizontal spacing the label is right-aligned to the
                    ' rectangle's right edge, and for vertical spacing it is left-aligned to the
                    ' rectangle's left edge; in both cases it sits 2 pixels below the rectangle.
                    Label5.Left = R_ArrangeSquareLeftWid - Label5.Width
                Case "上下整列"
                    Label5.Text = "上下高さを" & vbCrLf & "ﾒｰﾄﾙ(M)で設定："
                    Label5.Left = R_ArrangeSquareLeft
                    '----
            End Select
            '----
            Select Case e.ClickedItem.Text
                Case "左右整列", "上下整列"
                    Label5.Top = R_ArrangeSquareTopHig + 2
                    Label5.BorderStyle = BorderStyle.FixedSingle
                    Label5.BringToFront()
                    ' The handler ends here with TextBox8 cleared, highlighted and focused; no
                    ' icon is updated until a value is entered there.
                    Cursor = Cursors.Default
                    TextBox8.Text = ""
                    TextBox8.Left = Label5.Left + Label5.Width
                    TextBox8.Top = (Label5.Top + Label5.Height) - TextBox8.Height
                    TextBox8.BackColor = Color.Yellow
                    TextBox8.SelectAll()
                    TextBox8.BringToFront()
                    TextBox8.Focus()
                    Exit Sub
                Case "連番設定"
                    ' Numbering continues from the department's current highest serial number. For
                    ' example, with a maximum of 7 and three icons, they get 8, 9 and 10 in array
                    ' order.
                    SerialNo = Get_SerialNo_Max(Set_DepartCode)
            End Select
            '----
            Try
                Dim LeftTopVal() As String
                'R_LeftTopを「|」で分割します
                'iconleft|iconlefwid|icontop|icontophig
                LeftTopVal = Split(R_LeftTop, "|")
                ' The loop bound is inclusive, so R_DevArrange_Cnt acts as the last index of
                ' Back_DevArrange.
                For R_DevArrange_Idx As Integer = 0 To R_DevArrange_Cnt
                    With Back_DevArrange(R_DevArrange_Idx)
                        Select Case e.ClickedItem.Text
                            Case "左揃え"
                                ' Move is the shift each icon makes, held in an Integer, so
                                ' fractions are rounded. A reference left of 120 and an icon left
                                ' of 100 give 20, so a SplitIconLeft of 35 becomes 55 and the
                                ' split icon keeps its offset from the main icon.
                                Move = CDbl(Val(LeftTopVal(0))) - .M01_IconLeft
                                Update_DevArrange(Set_DepartCode,
                                                        "",
                                                        .M01_ArrangeCode,
                                                        "iconleft",
                                                        CDbl(Val(LeftTopVal(0))),
                                                        "iconleftwid",
                                                        CDbl(Val(LeftTopVal(1))),
                                                        "SplitIconLeft",
                                                        .M01_SplitIconLeft + Move,
                                                        "",
                                                        "",
                                                        "",
                                                        "",
                                                        "",
                                                        "",
                                                        R_DeviceChange)
                            Case "上揃え"
                                ' The same shift logic is applied on the vertical axis, using
                                ' fields 2 and 3 and SplitIconTop.
                                Move = CDbl(Val(LeftTopVal(2))) - .M01_IconTop
                                Update_DevArrange(Set_DepartCode,
                                                        "",
                                                        .M01_ArrangeCode,
                                                        "icontop",
                                                        CDbl(Val(LeftTopVal(2))),
                                                        "icontophig",
                                                        CDbl(Val(LeftTopVal(3))),
                                                        "SplitIconTop",
                                                        .M01_SplitIconTop + Move,
                                                        "",
                                                        "",
                                                        "",
                                                        "",
                                                        "",
                                                        "",
                                                        R_DeviceChange)
                            Case "連番設定"
                                ' The number is incremented before writing, so the first icon gets
                                ' the maximum plus one.
                                SerialNo = SerialNo + 1
                                Update_DevArrange(Set_DepartCode,
                                                        "",
                                                        .M01_ArrangeCode,
                                                        "serialno",
                                                        SerialNo,
                                                        "", "", "", "", "", "", "", "", "", "",
                                                        R_DeviceChange)
                            Case "連番初期化"
                                ' The reset writes 0 as the serial number of each icon in the
                                ' loop.
                                Update_DevArrange(Set_DepartCode,
                                                        "",
                                                        .M01_ArrangeCode,
                                                        "serialno",
                                                        0,
                                                        "", "", "", "", "", "", "", "", "", "",
                                                        R_DeviceChange)
                        End Select
                    End With
                Next
                ' After all updates the icons are redrawn first, then the comment labels.
                Disp_DiagramRoomIcon("Off", "ContextMenuStrip6")
                '----
                Disp_Remarks_Init("On")
            Catch ex As Exception
                ' An error in parsing or updating ends the loop at that icon; icons already
                ' updated keep their new values.
                MsgBox(ex.Message)
            End Try
        End If
        '----
        Cursor = Cursors.Default
        Me.Refresh()
    End Sub
    '-----------------------------------------------------------------------------
    Private Sub ContextMenuStrip8_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip8.ItemClicked
        ' Drawing menu. Colour, transparency and undo forward to the matching buttons, while
        ' "設定マスタ登録" saves the four matrix combo values as the diagram defaults and redraws.
        ContextMenuStrip8.Visible = False
        '①図面色設定'②透過率設定
        Select Case e.ClickedItem.Text
            Case "図面色設定"
                Pf_Color.PerformClick()
            Case "透過率設定"
                Pf_MatrixOnly.PerformClick()
                Exit Sub
            Case "設定を戻す"
                Pf_SetBack.PerformClick()
                Exit Sub
            Case "設定マスタ登録"
                Dim Depart As New DevClassLib.ClassDepart
                Dim Canvas1 As String
                Dim Canvas2 As String
                ' The four MATRIX combo values go into Diagram config fields yobi34 to yobi37.
                ' They are then read back with Select_Config and copied into the R_MATRIX fields,
                ' so the redraw uses the stored values.
                Update_Config("Diagram", 0,
                              "yobi34", Cmb_MATRIX00.Text,
                              "yobi35", Cmb_MATRIX11.Text,
                              "yobi36", Cmb_MATRIX22.Text,
                              "yobi37", Cmb_MATRIX33.Text,
                              "", "", "", "", "", "", "", "", "", "", "", "")
                Select_Config("Diagram", "")
                R_MATRIX00 = Diagram_config(0).M90_yobi34
                R_MATRIX11 = Diagram_config(0).M90_yobi35
                R_MATRIX22 = Diagram_config(0).M90_yobi36
                R_MATRIX33 = Diagram_config(0).M90_yobi37

                Canvas1 = ""
                Canvas2 = ""

                ' The diagram is redrawn only when the department's diagram-address lookup returns
                ' "OK"; Canvas1 is filled by that call and passed on to Disp_Diagram.
                If Depart.diagramaddressGet(Set_DepartCode,
                                            DepartLock,
                                            R_DiagramAddress,
                                            "",
                                            "",
                                            "",
                                            DepartExclusive,
                                            Departoperation,
                                            Updateterminal,
                                            Canvas1, Canvas2) = "OK" Then
                    Disp_Diagram(R_DiagramAddress, Canvas1, "")
                End If
        End Select

    End Sub
    '------------------------------------------------------------------------------
    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        ' Commits or cancels an icon comment typed in TextBox1; Enter saves only while
        ' Remarks_Room_Flg is "Remarks".
        Dim CommonClass As New DevClassLib.ClassCommon
        Dim RoomClass As New DevClassLib.ClassRoom
        Select Case e.KeyCode
            Case Keys.Enter
                Select Case Remarks_Room_Flg
                    Case "Remarks"
                        ' A Dev_Pos of -1 means no icon is selected, so the handler returns with
                        ' the box still open.
                        If Dev_Pos = -1 Then Exit Sub
                        Dim CTop As String
                        Dim CLeft As String
                        ' A reserved position, set when an existing comment is being changed, is
                        ' reused. Otherwise the comment is placed two icon-heights below the
                        ' icon's top and two icon-widths right of its left; for example, an icon
                        ' at top 100 with height 32 gives a top of 164.
                        If Lbl_RemarksTop_Reserve <> -9999 Then
                            CTop = Lbl_RemarksTop_Reserve
                            CLeft = Lbl_RemarksLeft_Reserve
                        Else
                            CTop = Trim(PictureBox_DevArrange(Dev_Pos).Top + PictureBox_DevArrange(Dev_Pos).Height * 2)
                            CLeft = Trim(PictureBox_DevArrange(Dev_Pos).Left + PictureBox_DevArrange(Dev_Pos).Width * 2)
                        End If
                        ' The reserve is cleared so the next new comment does not inherit this
                        ' position.
                        Lbl_RemarksTop_Reserve = -9999

                        Dim Kbn As String
                        Dim Order As String
                        Kbn = Strings.Mid(PictureBox_DevArrange(Dev_Pos).Tag, 1, 8)
                        '区分
                        Use_Remarks(Select_DevArrangeRemarks(Set_DepartCode, Kbn))
                        ' The text is cut to R_iconCommenMoji characters before saving; the
                        ' warning below only informs the user and does not stop the save.
                        Order = Set_Remarks(CTop, CLeft, Strings.Mid(TextBox1.Text, 1, R_iconCommenMoji))
                        Dim Sort As String
                        Sort = PictureBox_DevArrange(Dev_Pos).Tag
                        If Len(TextBox1.Text) > R_iconCommenMoji Then
                            MsgBox("アイコンコメントの入力文字数が'" & R_iconCommenMoji & "'を超えました。" & vbCrLf & _
                                   "入力文字数を'" & R_iconCommenMoji & "'以下にして下さい。")
                        End If
                        ' Blank text saves an empty entry, which removes the comment rather than
                        ' storing spaces; non-blank text is saved and its label is drawn at CTop
                        ' and CLeft.
                        If Trim(TextBox1.Text) <> "" Then
                            Update_Remarks(Kbn, "yobi0", Order, "", "", "", "")
                            Disp_Label_RemarksSetMain("Label", Dev_Pos, Sort, Strings.Mid(TextBox1.Text, 1, R_iconCommenMoji), Val(CTop), Val(CLeft))
                        Else
                            Order = Set_Remarks("", "", "")
                            Update_Remarks(Kbn, "yobi0", Order, "", "", "", "")
                        End If
                End Select
                TextBox1.Visible = False
                Panel_Base.Focus()
            Case Keys.Escape
                If Remarks_Room_Flg = "Remarks" Then
                    If Dev_Pos >= 0 Then
                        ' Escape after "change" redraws the label at its reserved position with
                        ' the box text cut to R_iconCommenMoji characters; nothing is written to
                        ' storage.
                        If Lbl_RemarksTop_Reserve <> -9999 Then
                            Disp_Label_RemarksSetMain("Label", Dev_Pos, PictureBox_DevArrange(Dev_Pos).Tag, Strings.Mid(TextBox1.Text, 1, R_iconCommenMoji), Val(Lbl_RemarksTop_Reserve), Val(Lbl_RemarksLeft_Reserve))
                        End If
                        Lbl_RemarksTop_Reserve = -9999
                    End If
                End If
                TextBox1.Visible = False
                Panel_Base.Focus()
        End Select
    End Sub
    '------------------------------------------------------------------------------
    Private Sub TextBox2_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox2.MouseClick
        ' Clicking the box flattens inserted line breaks so the text can be edited as one line.
        TextBox2.Text = Remarks_CrLfRemove(TextBox2.Text)
    End Sub
    ''' <summary>
    ''' Department comments. A department has at most three, stored in fields yobi6, yobi7 and yobi8
    ''' as a "TTTT|LLLL|" position prefix followed by the text. Lbl_DepartRemarks_Pos is -1 when
    ''' adding a new comment and 0 to 2 when editing that slot.
    ''' </summary>
    Private Sub TextBox2_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox2.KeyDown
        Dim CommonClass As New DevClassLib.ClassCommon

        Select Case e.KeyCode
            Case Keys.Enter
                Dim DepartClass As New DevClassLib.ClassDepart
                Dim CTop As Integer
                Dim CLeft As Integer
                ' New comments start 2 pixels inside the top-left corner of Panel_Base.
                CTop = Panel_Base.Top + 2
                CLeft = Panel_Base.Left + 2
                ' Blank text saves nothing; both branches are skipped and the state is reset
                ' below.
                If Trim(Remarks_CrLfRemove(TextBox2.Text)) <> "" Then
                    If Lbl_DepartRemarks_Pos = -1 Then
                        '追加
                        With DepartClass
                            .KeyD_Depart.M10_DepartCode = Set_DepartCode
                            ' The department is read again to find the first empty slot among
                            ' yobi6, yobi7 and yobi8; if all three are filled, Pos stays -1 and
                            ' the limit message is shown.
                            If .DepartSelect(12, "", "", "") = "NG" Then
                                MsgBox("部署コード「" & Set_DepartCode & "」がありません。")
                                Exit Sub
                            End If
                            With .Back_Depart(0)
                                If Trim(.M10_yobi6) = "" Then
                                    Lbl_DepartRemarks_Pos = 0
                                ElseIf Trim(.M10_yobi7) = "" Then
                                    Lbl_DepartRemarks_Pos = 1
                                ElseIf Trim(.M10_yobi8) = "" Then
                                    Lbl_DepartRemarks_Pos = 2
                                End If
                            End With
                        End With
                        If Lbl_DepartRemarks_Pos <> -1 Then
                            Disp_LabelDepartRemarks("input", Lbl_DepartRemarks_Pos, Remarks_CrLfAdd(TextBox2.Text, 25, 10), CTop, CLeft)
                            ' The Tag holds the label's top, left and slot joined by "|",
                            ' formatted to four characters each, so the edit branch can read them
                            ' back at fixed offsets.
                            Label_DepartRemarks(Lbl_DepartRemarks_Pos).Tag = _
                                CommonClass.Cobol_Format(CTop, "9999") & "|" & _
                                CommonClass.Cobol_Format(CLeft, "9999") & "|" & _
                                Trim(Str(Lbl_DepartRemarks_Pos))
                            Dim Item As String
                            Dim itemText As String
                            ' Slot 0, 1 or 2 maps to field yobi6, yobi7 or yobi8; Trim removes the
                            ' leading space that Str puts before positive numbers.
                            Item = "yobi" & Trim(Str(Lbl_DepartRemarks_Pos + 6))
                            ' The first ten Tag characters are the "TTTT|LLLL|" prefix, for
                            ' example "0012|0034|", which is stored before the comment text.
                            itemText = Strings.Mid(Label_DepartRemarks(Lbl_DepartRemarks_Pos).Tag, 1, 10) & _
                                        Label_DepartRemarks(Lbl_DepartRemarks_Pos).Text
                            Update_Depart(Set_DepartCode, Item, Remarks_CrLfRemove(itemText), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
                        Else
                            MsgBox("部署ごとのコメント(200文字)は、３つまでです。")
                        End If
                    ElseIf Trim(Label_DepartRemarks(Lbl_DepartRemarks_Pos).Tag) <> "" Then
                        Dim CTop2 As Integer
                        Dim CLeft2 As Integer
                        ' Characters 1 to 4 are the top and characters 6 to 9 the left, so
                        ' "0012|0034|1" gives a top of 12 and a left of 34.
                        CTop2 = Val(Strings.Mid(Label_DepartRemarks(Lbl_DepartRemarks_Pos).Tag, 1, 4))
                        CLeft2 = Val(Strings.Mid(Label_DepartRemarks(Lbl_DepartRemarks_Pos).Tag, 6, 4))
                        Disp_LabelDepartRemarks("input", Lbl_DepartRemarks_Pos, Remarks_CrLfAdd(TextBox2.Text, 25, 10), CTop2, CLeft2)
                        Dim Item As String
                        Dim itemText As String
                        Item = "yobi" & Trim(Str(Lbl_DepartRemarks_Pos + 6))
                        itemText = Strings.Mid(Label_DepartRemarks(Lbl_DepartRemarks_Pos).Tag, 1, 10) & _
                                        Remarks_CrLfRemove(TextBox2.Text)
                        Update_Depart(Set_DepartCode, Item, Remarks_CrLfRemove(itemText), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
                        Label_DepartRemarks(Lbl_DepartRemarks_Pos).Text = Remarks_CrLfAdd(TextBox2.Text, 25, 10)
                    End If
                End If
                ' The slot is reset so the next Enter is treated as a new comment unless a slot is
                ' chosen again.
                Lbl_DepartRemarks_Pos = -1
                TextBox2.Text = ""
                DepartClass = Nothing
                Panel_Base.Focus()
            Case Keys.Escape
                TextBox2.Text = ""
                Panel_Base.Focus()
        End Select
        CommonClass = Nothing
    End Sub
    '------------------------------------------------------------------------------
    Private Sub TextBox3_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox3.KeyDown
        ' Saves a room name typed in TextBox3 or, on Escape, deletes the room being named.
        Dim CommonClass As New DevClassLib.ClassCommon
        Dim RoomClass As New DevClassLib.ClassRoom
        Dim RoomPos As Integer
        Select Case e.KeyCode
            Case Keys.Enter
                Select Case Remarks_Room_Flg
                    Case "Room"
                        ' A Sam_Pos of 0 stops the save and leaves the box where it is.
                        If Sam_Pos = 0 Then Exit Sub
                        RoomInfoUpdate(Set_DepartCode, Set_RoomCode, "RoomName", TextBox3.Text, "", "", "", "", "", "", "", "", "", "", "", "", "", "")
                        ' The label shows the room code followed by the new name and resizes to
                        ' fit.
                        Label_Room(Sam_Pos).Text = Set_RoomCode & TextBox3.Text
                        Label_Room(Sam_Pos).AutoSize = True
                        RoomClass.KeyD_Room.M02_DepartCode = Set_DepartCode
                        RoomClass.KeyD_Room.M02_RoomCode = Set_RoomCode
                        ' The room is read again after the update so that Config_Room for this
                        ' slot holds the stored values; a count of -1 means no record was found,
                        ' and Config_Room is left unchanged.
                        RoomClass.RoomSelect(11, RoomClass.KeyD_Room)
                        If RoomClass.Room_Cnt = -1 Then
                            MsgBox("ルーム設定の情報はありません。")
                            RoomClass = Nothing
                            Exit Sub
                        Else
                            Config_Room(Sam_Pos) = RoomClass.Back_Room(0)
                        End If
                End Select
                TextBox3.Top = -100
                Panel_Base.Focus()
            Case Keys.Escape
                TextBox3.Top = -100
                ' Escape deletes the room record keyed by the first three characters of the room
                ' code, then hides its label and frames.
                uDelete_DepartRoom(Set_DepartCode, Strings.Mid(Set_RoomCode, 1, 3))
                ' Characters 2 and 3 of the room code give the room's index. Each room owns four
                ' frame boxes, so index 5 hides PictureBox_Frame 20 to 23.
                RoomPos = Val(Strings.Mid(Set_RoomCode, 2, 2))
                Label_Room(RoomPos).Visible = False
                For I As Integer = RoomPos * 4 To RoomPos * 4 + 3
                    PictureBox_Frame(I).Visible = False
                Next
                '-----
                Cursor = System.Windows.Forms.Cursors.Default
                '-----
                Panel_Base.Focus()
        End Select
        RoomClass = Nothing
    End Sub
    '------------------------------------------------------------------------------
    Private Sub TextBox4_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox4.KeyDown
        ' Renames the entry at Set_NameCode, writing the same text to both the name and the
        ' short-name fields, then rebuilds the tabs with Set_TabCont.
        Dim CommonClass As New DevClassLib.ClassCommon
        Select Case e.KeyCode
            Case Keys.Enter
                Update_Name(Set_NameCode, "namename", TextBox4.Text, "shortname1", TextBox4.Text, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
                Set_TabCont()
                TextBox4.Top = -100
                Panel_Base.Focus()
            Case Keys.Escape
                TextBox4.Top = -100
                Panel_Base.Focus()
        End Select
    End Sub
    '------------------------------------------------------------------------------
    Private Sub TextBox5_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox5.KeyDown
        ' Saves the name typed in TextBox5, cut to R_iconCommenMoji characters even after the
        ' warning, then reruns the comment list for the current display choice.
        Dim CommonClass As New DevClassLib.ClassCommon
        Select Case e.KeyCode
            Case Keys.Enter
                If Len(TextBox5.Text) > R_iconCommenMoji Then
                    MsgBox("アイコンコメントの入力文字数が'" & R_iconCommenMoji & "'を超えました。" & vbCrLf & _
                           "入力文字数を'" & R_iconCommenMoji & "'以下にして下さい。")
                End If
                Update_Name(Set_NameCode, "namename", Strings.Mid(TextBox5.Text, 1, R_iconCommenMoji), "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "")
                '検索もしくは全件
                Select_LabelSearchRemarks(Cmb_RemarksDisp.SelectedIndex)
                TextBox5.Top = -100
                Panel_Base.Focus()
            Case Keys.Escape
                TextBox5.Top = -100
                Panel_Base.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' Department jump box. Escape hides the prompt controls by moving them off-screen and restores
    ''' the form width, and Enter checks the typed code.
    ''' </summary>
    Private Sub TextBox6_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox6.KeyDown
        Dim CommonClass As New DevClassLib.ClassCommon
        Dim DepartClass As New DevClassLib.ClassDepart
        Select Case e.KeyCode
            Case Keys.Escape
                TextBox6.Top = -100
                Label6.Top = -500
                Pf_Ok.Top = -500
                Pf_Cancel.Top = -500
                DepartTreeView.Visible = False
                Panel_Base.Focus()
                Me.Width = SetDepartTreeViewMewidth
            Case Keys.Enter
                DepartTreeView.Visible = 0
                ' The current department and an unknown code both set SetMsgBoxReturn to "Err" and
                ' show an OK-only box, while any other valid code sets "Ok" with an OK/Cancel box;
                ' this handler does not change Set_DepartCode itself.
                If Set_DepartCode = TextBox6.Text Then
                    '選択中の部署の場合
                    SetMsgBoxReturn = "Err"
                    SetMsgBox(TextBox6.Left + TextBox6.Width + 2, TextBox6.Top, vbCrLf & "部署コード「" & TextBox6.Text & "」は、" & vbCrLf & "現在、選択されている部署です｡", "OkOnly")
                    Exit Sub
                End If
                With DepartClass
                    .KeyD_Depart.M10_DepartCode = TextBox6.Text
                    If .DepartSelect(12, "", "", "") = "NG" Then
                        SetMsgBoxReturn = "Err"
                        SetMsgBox(TextBox6.Left + TextBox6.Width + 2, TextBox6.Top, vbCrLf & "部署コード「" & TextBox6.Text & "」は、" & vbCrLf & "ありません。", "OkOnly")
                    Else
                        SetMsgBoxReturn = "Ok"
                        SetMsgBox(TextBox6.Left + TextBox6.Width + 2, TextBox6.Top, vbCrLf & "部署コード「" & TextBox6.Text & "」に、" & vbCrLf & "移動します。", "OkCancel")
                    End If
                End With
        End Select
        DepartClass = Nothing
    End Sub
End Class
