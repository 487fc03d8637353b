' Handles the mouse and context-menu events of the device layout form: dragging department remark
' labels and saving their position, plus the menus for a placed device icon, a room, a department
' grid row and a department remark. Shared form fields carry the selection into each handler.
' Dev_Pos names the icon, Set_DepartCode and Set_RoomCode name the department and room, and
' Lbl_DepartRemarks_Pos names the remark label; the mouse-up and remark-menu handlers reset that
' index to -1 when done. Changes are written through Update_Depart and the uDelete_ routines, and
' then the on-screen controls are hidden, returned to base or recounted to match. A department
' remark label is saved as one string, a "top|left|" prefix followed by its text, in a yobi column
' chosen by the label index.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports DevClassLib

Partial Public Class DevArrange
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' While the left button is held, the selected remark label follows the cursor: the screen
    ''' position is converted to form coordinates and offset by Lbl_DevNewSize. With no button down,
    ''' the handler only shows the hand cursor.
    ''' </summary>
    Private Sub Label_DepartRemarks_MouseMove(sender As Object, e As MouseEventArgs)          '移動中処理
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                Label_DepartRemarks(Lbl_DepartRemarks_Pos).Location = PointToClient(Cursor.Position) - Lbl_DevNewSize
            Case Else
                Cursor.Current = Cursors.Hand
        End Select
    End Sub

    Private Sub Label_DepartRemarks_MouseUp(sender As Object, e As MouseEventArgs)           '移動後処理
        Dim cCommon As New ClassCommon

        Cursor.Current = Cursors.Default
        Select Case e.Button                                  '左クリック以外の場合は処理を中断する
            Case Windows.Forms.MouseButtons.Left
            Case Else
                Exit Sub
        End Select
        ' A release with no remark label picked does nothing.
        If Lbl_DepartRemarks_Pos = -1 Then Exit Sub
        Dim POS As Point = Cursor.Position             'カーソル現在位置
        Dim NewTop, NewLeft, WK_TOP, WK_Left As Integer
        Dim NgFlg As String = "OK"
        WK_TOP = Label_DepartRemarks(Lbl_DepartRemarks_Pos).Top
        WK_Left = Label_DepartRemarks(Lbl_DepartRemarks_Pos).Left

        '表示範囲外の場合はメッセージBOX表示後、移動した位置を初期位置に戻す。
        If Panel_Base.Top > WK_TOP Then NgFlg = "NG" '上
        ' Only the label's top-left corner is tested against Panel_Base, so a label whose corner
        ' stays inside may still reach past the panel's right or bottom edge.
        If Panel_Base.Left > WK_Left Then '左
            NgFlg = "NG"
        End If
        If (Panel_Base.Top + Panel_Base.Height) < WK_TOP Then '下
            NgFlg = "NG"
        End If
        If (Panel_Base.Left + Panel_Base.Width) < WK_Left Then  '右
            NgFlg = "NG"
        End If
        If NgFlg = "NG" Then
            MsgBox("表示範囲の外に設定されました。" & vbCrLf & "表示位置を初期位置に戻します。")
            ' The last saved position comes from the Tag: characters 1-4 are the top and 6-9 the
            ' left, so a Tag of "0037|0120|" restores Top 37 and Left 120. An empty Tag falls back
            ' to two pixels inside the panel's corner.
            If Trim(Label_DepartRemarks(Lbl_DepartRemarks_Pos).Tag) <> "" Then
                WK_TOP = Val(Mid(Label_DepartRemarks(Lbl_DepartRemarks_Pos).Tag, 1, 4))
                WK_Left = Val(Mid(Label_DepartRemarks(Lbl_DepartRemarks_Pos).Tag, 6, 4))
            Else
                WK_TOP = Panel_Base.Top + 2
                WK_Left = Panel_Base.Left + 2
            End If
            Label_DepartRemarks(Lbl_DepartRemarks_Pos).Top = WK_TOP
            Label_DepartRemarks(Lbl_DepartRemarks_Pos).Left = WK_Left
        End If

        ' The Tag is rewritten with the final position on every drop, so the next out-of-range
        ' drop returns here; the reading code above expects each field to be four characters wide.
        Label_DepartRemarks(Lbl_DepartRemarks_Pos).Tag = cCommon.Cobol_Format(CStr(WK_TOP), "9999") & "|" & cCommon.Cobol_Format(CStr(WK_Left), "9999") & "|"
        ' Remark label index n is stored in column yobi(n+6), so index 0 goes to yobi6 and index 2
        ' to yobi8; the remark-delete menu uses the same mapping.
        Dim yobiName As String = "yobi" & Trim(CStr(Lbl_DepartRemarks_Pos + 6))

        Dim WK_Label As String = Label_DepartRemarks(Lbl_DepartRemarks_Pos).Tag & Label_DepartRemarks(Lbl_DepartRemarks_Pos).Text
        ' After the department code, Update_Depart takes column name/value pairs; only the first
        ' pair is filled here, and the stored value has its line breaks removed.
        Update_Depart(Set_DepartCode, yobiName, Remarks_CrLfRemove(WK_Label),
                      "", "", "", "", "", "", "", "", "", "", "", "", "",
                      "", "", "", "", "", "", "", "", "", "", "", "", "")
        ' Dropping the first ten characters strips the "TTTT|LLLL|" prefix, so the label shows
        ' only its text again.
        Label_DepartRemarks(Lbl_DepartRemarks_Pos).Text = Mid(WK_Label, 11)
        ' -1 marks that no remark label is selected any more.
        Lbl_DepartRemarks_Pos = -1
        cCommon = Nothing
    End Sub

    '【処理概要】ルーム内のアイコン・ツールチップ・ボタンメニュー制御
    Private Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        Dim cCommon As New ClassCommon
        Dim WK_DelResult As String = ""

        ContextMenuStrip1.Visible = False
        Select Case e.ClickedItem.Text
            Case "コメント入力"
                TextBox1.Text = ""
                ' The remark input box opens one pixel below the icon, left-aligned with it, and
                ' the icon's current remark display is then cleared through Icon_Remarks_False.
                input_Remarks("Remarks", PictureBox_DevArrange(Dev_Pos).Top + PictureBox_DevArrange(Dev_Pos).Height + 1, PictureBox_DevArrange(Dev_Pos).Left, 50, FrameCount)
                Icon_Remarks_False("Remarks", Dev_Pos)
            Case "詳細入力"
                ' The first "|"-separated field of the icon's Tag is the arrange code handed to
                ' the detail dialog.
                Dim tmpBoxAry As String() = PictureBox_DevArrange(Dev_Pos).Tag.Split("|")
                ' Only one detail dialog is kept: an open one is closed and disposed first. The
                ' new dialog is modeless, and its FormClosed event passes the result to
                ' DetailInput_Pf_Close_Click.
                If Not cDetailInput Is Nothing Then
                    cDetailInput.Close()
                    cDetailInput.Dispose()
                End If
                cDetailInput = New DetailInput()
                cDetailInput.TargetDevice = tmpBoxAry(0)
                cDetailInput.Show()
                AddHandler cDetailInput.FormClosed, AddressOf DetailInput_Pf_Close_Click
            Case "微調整"
                If Dev_Pos = -1 Then Exit Sub
                ' Tweak mode gives the icon a blue background when Use_IconInfo leaves
                ' R_PicturePath empty, and otherwise white with a 3D border. R_TweakFlg and
                ' KeyPreview route keys to the form, and the department combo is disabled while
                ' tweaking.
                Use_IconInfo(PictureBox_DevArrange(Dev_Pos).Tag)       '微調整のため図大画像読む
                If R_PicturePath = "" Then
                    PictureBox_DevArrange(Dev_Pos).BackColor = Color.Blue
                    PictureBox_DevArrange(Dev_Pos).ForeColor = Color.White
                Else
                    PictureBox_DevArrange(Dev_Pos).BackColor = Color.White
                    PictureBox_DevArrange(Dev_Pos).ForeColor = Color.Black
                    PictureBox_DevArrange(Dev_Pos).BorderStyle = BorderStyle.Fixed3D
                End If
                R_TweakFlg = "Icon"
                KeyPreview = True
                Cmb_Dep.Enabled = False
                TextBox2.Focus()
                PictureBox_Base.Focus()
            Case "複写"
                If Dev_Pos = -1 Then Exit Sub
                Icon_Copy(Dev_Pos, Y_IconPos, X_IconPos)
                Icon_Count(Set_DepartCode, R_DeviceType)       'R_DeviceTypeのicon数表示（private_sub)
            Case "フロア図面"
                If Dev_Pos = -1 Then Exit Sub
                Dim Arrange_Code As String
                ' The index becomes a code by prefixing "0" and keeping the last four characters:
                ' Dev_Pos 5 gives "05", 123 gives "0123" and 12345 gives "2345".
                Dim mDev_Code As String = Microsoft.VisualBasic.Right("0" & Trim(CStr(Dev_Pos)), 4)
                Arrange_Code = Get_ArrangeCode(Set_DepartCode, mDev_Code)
                If Arrange_Code = "" Then Exit Sub
                ' An open floor window is first closed through its own close button; the reference
                ' is tested again before Close and Dispose.
                If cDevArrangeFloorCircle IsNot Nothing Then
                    cDevArrangeFloorCircle.Pf_Close.PerformClick()
                    If Not cDevArrangeFloorCircle Is Nothing Then
                        cDevArrangeFloorCircle.Close()
                        cDevArrangeFloorCircle.Dispose()
                    End If
                End If
                cDevArrangeFloorCircle = New DevArrangeFloorCircle(Arrange_Code, R_DeviceChange, "", "", "")
                ' Setting TopMost and then clearing it brings the new window to the front without
                ' keeping it above other windows.
                cDevArrangeFloorCircle.TopMost = True
                cDevArrangeFloorCircle.Show()
                cDevArrangeFloorCircle.TopMost = False
            Case "移動"
                If Dev_Pos = -1 Then Exit Sub
                TextBox6.Text = ""
                ' The move input box opens beside the icon, two pixels right of its right edge.
                input_MoveDepert(PictureBox_DevArrange(Dev_Pos).Top, PictureBox_DevArrange(Dev_Pos).Left + PictureBox_DevArrange(Dev_Pos).Width + 2, 45, 50)
            Case "削除"
                If Dev_Pos = -1 Then Exit Sub
                Icon_Delete(Dev_Pos)                      'PictureIcon消去(Devid=Dev_PosのPicBOX,X,Y軸クリア。
                Icon_Count(Set_DepartCode, R_DeviceType)       'R_DeviceTypeのicon数表示（private_sub)
            Case "ラベル印刷"
                Dim cExcel As New ClassExcel
                ' Label printing first checks that the arrangement master has a record for the
                ' Tag's arrange code, then prints through Excel with RDevice(0); GC.Collect
                ' follows the Excel work.
                Dim wkTagary As String() = PictureBox_DevArrange(Dev_Pos).Tag.Split("|")
                Dim wk_destination As String = wkTagary(0)
                'デバイスマスタに該当レコードがあるか検索を行う
                '引数には配置コードが入り検索してください
                If Select_DevArrange(wk_destination) = "NG" Then
                    MsgBox("端末配置マスタに該当レコードがありません。配置コード：" & wk_destination & vbCrLf & "印刷を中止します。",, "配置コードエラー")
                    Exit Sub
                End If
                If cExcel.Excel_LabelPrint("", RDevice(0), Me) = "NG" Then MsgBox("ラベル印刷を中止します。",, "印刷エラー")
                GC.Collect()
                cExcel = Nothing
            Case "完全削除"
                If Dev_Pos <> -1 Then
                    ' Full delete takes the first eight Tag characters as the device code. The
                    ' remark and icon displays are cleared and the type count refreshed only when
                    ' the delete returns "OK".
                    Dim WK_DevCode As String = Mid(PictureBox_DevArrange(Dev_Pos).Tag, 1, 8)
                    WK_DelResult = uDelete_DepartIcon(Set_DepartCode, "", WK_DevCode, "")
                    If WK_DelResult = "OK" Then
                        Icon_Remarks_False("Remarks", Dev_Pos)       'Devid=Dev_PosがTrueならPicBOXと配列クリア。
                        Icon_Remarks_False("Icon", Dev_Pos)          'Devid=Dev_PosがTrueならPicBOXと配列クリア。
                        Icon_Count(Set_DepartCode, R_DeviceType)       'R_DeviceTypeのicon数表示（private_sub)
                    End If
                End If
        End Select

        ' Both delete items return the icon to base and blank its code after the Select. For 完全削除
        ' this runs only when uDelete_DepartIcon returned "OK".
        If e.ClickedItem.Text = "削除" OrElse (e.ClickedItem.Text = "完全削除" AndAlso WK_DelResult = "OK") Then
            If Dev_Pos <> -1 Then
                Icon_BaseReturn(Dev_Pos)
                ' The Mid statement overwrites the first eight Tag characters with spaces,
                ' blanking the icon's code while keeping the rest of the Tag and its length.
                Mid(PictureBox_DevArrange(Dev_Pos).Tag, 1, 8) = Microsoft.VisualBasic.Space(8)
            End If
        End If

        cCommon = Nothing
    End Sub

    ''' <summary>
    ''' Runs when the detail dialog closes, and only an "Update" result refreshes a tooltip. wIdx
    ''' stays -1 when no icon's first Tag field matches the target, and -1 is then passed on to
    ''' Icon_ToolTipUpdate.
    ''' </summary>
    Private Sub DetailInput_Pf_Close_Click(ByVal sender As Object, e As FormClosedEventArgs)
        Dim strResult As String = cDetailInput.ResultMode
        Dim strTarget As String = cDetailInput.TargetDevice
        If strResult = "Update" Then
            ' The icon is found by its arrange code, as another icon or department may have been
            ' picked while the dialog was open.
            Dim wIdx As Integer = -1
            For i As Integer = 0 To PictureBox_DevArrange.Length - 1
                If PictureBox_DevArrange(i) IsNot Nothing AndAlso GetTargetSplitData(0, CStr(PictureBox_DevArrange(i).Tag), "|") = strTarget Then
                    wIdx = i
                    Exit For
                End If
            Next
            Icon_ToolTipUpdate("DetailInput", wIdx, strTarget)
        End If
    End Sub

    Private Sub ContextMenuStrip2_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip2.ItemClicked
        Dim flg = True
        Dim cRoom As New ClassRoom
        Dim cDevArrange As New ClassDevArrange
        Dim cCommon As New ClassCommon
        Dim cConfig As New ClassConfig                         '項目サイズ変更
        Dim WK_LabelName As String

        ContextMenuStrip2.Visible = False

        Select Case e.ClickedItem.Text
            Case "ルーム変更"              'ルームマスタ　→部署コード配下のルームを変更する
                ' Room change needs a "RoomMaintenance" config row; without it the handler jumps
                ' to Add_Exit and only refreshes.
                cConfig.KeyD_Config.M90_configname = "RoomMaintenance"
                If cConfig.ConfigSelect(14, cConfig.KeyD_Config, "") = "NG" Then
                    MsgBox("ルームマスタの設定データがありません。",, "設定データエラー")
                    GoTo Add_Exit
                End If
                Dim Room As New RoomDialog(Set_DepartCode, Set_RoomCode, "")
                Room.ShowDialog()
                Room.Close()
                Room.Dispose()
                Dim LabelNo As Integer
                ' The room label index is the two digits after the first character, minus one, so
                ' room "R05" gives label 4. Results outside 0-99 skip the screen update.
                LabelNo = Val(Mid(Set_RoomCode, 2, 2)) - 1
                If LabelNo < 0 Or LabelNo > 99 Then GoTo Add_Exit
                cRoom.KeyD_Room.M02_DepartCode = Set_DepartCode
                cRoom.KeyD_Room.M02_RoomCode = Set_RoomCode
                cRoom.RoomSelect(11, cRoom.KeyD_Room)                       '画面に取込
                Label_Room(LabelNo).Text = Set_RoomCode & cRoom.Back_Room(0).M02_RoomName                       '変更されたルームを表示
                Label_Room(LabelNo).AutoSize = True

                With cRoom.Back_Room(0)
                    ' The room's devices are updated with the room's top, height, left and width
                    ' as read back, and then icons and remarks are redrawn.
                    Update_DeviceAfterRoom(Set_DepartCode, Set_RoomCode,
                                           .M02_RoomTop, .M02_RoomTopHig, .M02_RoomLeft, .M02_RoomLeftWid)

                End With

                Disp_DiagramRoomIcon("On", "")
                Disp_Remarks_Init("On")

                cRoomDialog = Nothing
            Case "ルーム複写"
                ' Room copy only records the source department and room; the icons are copied
                ' later, on Ctrl+Shift+click.
                Set_DepartCodeCopy = Set_DepartCode
                Set_RoomCodeCopy = Set_RoomCode
                MsgBox("選択されたルーム内の全てのアイコンが複写されます。" & vbCrLf & "同部署又は他の部署に移動し、図面上の任意の場所で、" & vbCrLf & "Ctrl+ShiftとマウスClickで複写されます。")
            Case "ルーム削除"
                Cursor = Cursors.WaitCursor
                ' The room is deleted by the first three characters of its code, and its devices
                ' are moved to room code "R99".
                uDelete_DepartRoom(Set_DepartCode, Mid(Set_RoomCode, 1, 3))
                Update_DeviceRoom(Set_DepartCode, "roomcode", "R99", "", "", "", "", "", "", "", "", "", "", Mid(Set_RoomCode, 1, 3), "")
                Dim LabelNo As Integer = Val(Mid(Set_RoomCode, 2, 2))
                Label_Room(LabelNo).Visible = False
                ' Each room owns four frame boxes, from label number times four up to three more,
                ' so label 3 hides frames 12-15. Clearing the copy source afterwards stops a
                ' deleted room from being pasted.
                For clearObj As Integer = (LabelNo * 4) To (LabelNo * 4) + 3
                    PictureBox_Frame(clearObj).Visible = False
                Next
                Cursor = Cursors.Default
                Set_DepartCodeCopy = ""
                Set_RoomCodeCopy = ""
            Case "ルーム・アイコン削除"     '確認ダイアログ
                Cursor = Cursors.WaitCursor
                ' The wait cursor is already set while the confirmation is shown; Cancel skips
                ' every delete but still runs the count loop and restores the cursor.
                If MsgBox("ルーム・アイコン削除を行うとアイコンは復活できません。" & vbCrLf & "また、ルーム内の全てのアイコンが完全削除されます。", vbOKCancel) = MsgBoxResult.Ok Then
                    uDelete_DepartRoom(Set_DepartCode, Mid(Set_RoomCode, 1, 3))
                    Dim LabelNo As Integer = Val(Mid(Set_RoomCode, 2, 2))
                    Label_Room(LabelNo).Visible = False
                    For clearObj As Integer = (LabelNo * 4) To (LabelNo * 4) + 3
                        PictureBox_Frame(clearObj).Visible = False
                    Next
                    cDevArrange.KeyD_DevArrange.M01_DepartCode = Set_DepartCode
                    cDevArrange.KeyD_DevArrange.M01_RoomCode = Set_RoomCode
                    ' Starting RDevice_Cnt at -1 makes the loops below run zero times when the
                    ' select finds no devices.
                    RDevice_Cnt = -1
                    If cDevArrange.DeviceSelect(202, cDevArrange.KeyD_DevArrange, "", 0, 0, 0, 0, "") <> "NG" Then      'Room内のIcon
                        RDevice_Cnt = cDevArrange.GetDevice_Cnt
                        Erase RDevice
                        ' RDevice_Cnt is used as the upper bound, so RDevice holds RDevice_Cnt+1
                        ' entries, matching Back_DevArrange indexes 0 through RDevice_Cnt.
                        ReDim RDevice(RDevice_Cnt)
                        For i1 As Integer = 0 To RDevice_Cnt
                            With cDevArrange.Back_DevArrange(i1)
                                RDevice(i1) = cDevArrange.Back_DevArrange(i1)                                              'Iconのすべて読む(変更デバイス)
                                ' Devices with the current change flag are full icons: every
                                ' control at the index given by their device code is hidden, and
                                ' the icon is returned to base with its code blanked. Other
                                ' devices appear only as small labels, found by matching the
                                ' arrange code to the label Tag.
                                If R_DeviceChange = .M01_DeviceChange Then                                              '変更フラグ一致
                                    PictureBox_DevArrange(CInt(.M01_DeviceCode)).Visible = False
                                    Label_DevCode(CInt(.M01_DeviceCode)).Visible = False
                                    Label_Remarks(CInt(.M01_DeviceCode)).Text = ""
                                    Label_Remarks(CInt(.M01_DeviceCode)).Visible = False
                                    Label_RemarksBack(CInt(.M01_DeviceCode)).Visible = False
                                    PictureBox_Tate(CInt(.M01_DeviceCode)).Visible = False
                                    PictureBox_Yoko(CInt(.M01_DeviceCode)).Visible = False
                                    PictureBox_TateBack(CInt(.M01_DeviceCode)).Visible = False
                                    PictureBox_YokoBack(CInt(.M01_DeviceCode)).Visible = False
                                    Icon_BaseReturn(CInt(.M01_DeviceCode))
                                    Mid(PictureBox_DevArrange(CInt(.M01_DeviceCode)).Tag, 1, 8) = Microsoft.VisualBasic.Space(8)
                                Else
                                    For seq As Integer = 0 To Label_Small_Count
                                        If .M01_ArrangeCode = Label_Small_DevArrange(seq).Tag Then
                                            Label_Small_DevArrange(seq).Visible = False
                                            Label_Small_DevArrangeBack(seq).Visible = False
                                            Exit For
                                        End If
                                    Next
                                End If
                            End With
                        Next
                    End If
                    ' With the small-icon box checked, the room's icons are deleted whatever their
                    ' change flag; otherwise only those matching R_DeviceChange are deleted.
                    Select Case Check_Smallicon1.Checked
                        Case = flg
                            Call uDelete_DepartIcon(Set_DepartCode, Mid(Set_RoomCode, 1, 3), "", "")
                        Case Else
                            Call uDelete_DepartIcon(Set_DepartCode, Mid(Set_RoomCode, 1, 3), "", R_DeviceChange)
                    End Select
                    Panel_Base.Focus()
                End If
                ' Counts are refreshed once per device read, by that device's type, so one type
                ' can be recounted several times.
                For i1 As Integer = 0 To RDevice_Cnt
                    Icon_Count(Set_DepartCode, RDevice(i1).M01_DeviceType)       'R_DeviceTypeのicon数表示（private_sub)
                Next
                Set_DepartCodeCopy = ""
                Set_RoomCodeCopy = ""
                Cursor = Cursors.Default
        End Select

' Reached by GoTo on a missing config row or an out-of-range room label, as well as after every
' menu item.
Add_Exit:
        Refresh()
        cRoom = Nothing
        cConfig = Nothing
    End Sub

    '【処理概要】部署選択 コンテクストメニュー処理
    Private Sub ContextMenuStrip3_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip3.ItemClicked
        Dim cConfig As New ClassConfig
        Dim cDepart As ClassDepart
        Dim i As Integer

        ContextMenuStrip3.Visible = False
        Select Case e.ClickedItem.Text
            Case "部署変更"
                ' Department change needs a "departMaintenance" config row; without it the handler
                ' jumps to LabelEnd and skips the combo reload.
                cConfig.KeyD_Config.M90_configname = "departMaintenance"
                If cConfig.ConfigSelect(14, cConfig.KeyD_Config, "") = "NG" Then
                    MsgBox("部署マスタの設定データがありません。",, "設定データエラー")
                    GoTo LabelEnd
                End If

                Dim Depart As New RoomDialog(Set_DepartCode, "", "")
                Depart.ShowDialog()
                Depart.Close()
                Depart.Dispose()

            Case "Lock解除"
                ' Lock and ReadOnly release first check the selected grid row, and a blank cell
                ' shows a message and exits without reloading. A release writes an empty value to
                ' DepartLock, or to Yobi3 for ReadOnly.
                If Trim(Dep_GridView.Rows(R_Row).Cells(P_DepartLock).Value) = "" Then
                    MsgBox("Lockされていません。",)
                    Exit Sub
                End If
                Dim wkDepCode As String = Dep_GridView.Rows(R_Row).Cells(P_DepartCode).Value
                Update_Depart(wkDepCode, "DepartLock",
                              "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                              "", "", "", "", "", "", "", "", "", "", "", "", "")
            Case "ReadOnly解除"
                If Trim(Dep_GridView.Rows(R_Row).Cells(P_ReadOnly).Value) = "" Then
                    MsgBox("ReadOnlyではありません。",)
                    Exit Sub
                End If
                Dim wkDepCode As String = Dep_GridView.Rows(R_Row).Cells(P_DepartCode).Value
                Update_Depart(wkDepCode, "Yobi3",
                              "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                              "", "", "", "", "", "", "", "", "", "", "", "", "")
            Case "行クリア"
                Dim wkDepCode As String = Dep_GridView.Rows(R_Row).Cells(P_DepartCode).Value
                If MsgBox("部署マスタの部署コード：[" & wkDepCode & "]" & vbCrLf _
                          & "の部署名、図面格納場所の情報をクリアします。",
                          MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    ' After confirmation, row clear blanks every named column, passed as
                    ' name/value pairs.
                    Update_Depart(wkDepCode, "DepartName", "", "ShortName1", "", "ShortName2", "", "ShortName3", "", "DiagramAddress", "",
                                  "Remarks", "", "yobi2", "", "yobi3", "", "yobi4", "", "yobi5", "", "yobi6", "", "yobi7", "", "yobi8", "", "", "")
                End If
        End Select
        ' Unless an item exited early, the department combo and grid are reloaded.
        cDepart = New ClassDepart
        i = TabControl.SelectedIndex
        ' The department on screen (Set_DepartCode) is selected again in the reloaded combo.
        cDepart.Cmb_DepartSet(Cmb_Dep, Dep_GridView, R_DepartCode, Set_DepartCode, "")
LabelEnd:
        cConfig = Nothing
    End Sub

    Private Sub ContextMenuStrip4_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip4.ItemClicked
        ContextMenuStrip4.Visible = False
        Select Case e.ClickedItem.Text
            Case "部署コメント変更"
                ' Change loads the text into TextBox2 without line breaks and exits early, leaving
                ' Lbl_DepartRemarks_Pos set so it still names the label being edited.
                TextBox2.Text = Remarks_CrLfRemove(Label_DepartRemarks(Lbl_DepartRemarks_Pos).Text)
                TextBox2.Focus()
                Exit Sub
            Case "部署コメント削除"
                ' Delete blanks the label's column (index plus six, as when saving), clears its
                ' saved position and hides it.
                Dim yobiName As String = "yobi" & Trim(CStr(Lbl_DepartRemarks_Pos + 6))
                Update_Depart(Set_DepartCode, yobiName,
                              "", "", "", "", "", "", "", "", "", "", "", "", "", "",
                              "", "", "", "", "", "", "", "", "", "", "", "", "")
                Label_DepartRemarks(Lbl_DepartRemarks_Pos).Tag = ""
                Label_DepartRemarks(Lbl_DepartRemarks_Pos).Visible = False
            ' Any other item leaves the selected index unchanged.
            Case Else
                Exit Sub
        End Select
        Lbl_DepartRemarks_Pos = -1
    End Sub

End Class
