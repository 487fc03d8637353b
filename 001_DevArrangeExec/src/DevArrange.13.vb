Imports System.Net
Imports DevClassLib

' 端末配置：つながっていなかった画面の操作（部署・フロア・表示・出力・RFID・タスクトレイ）
Partial Public Class DevArrange
    Inherits System.Windows.Forms.Form

#Region "部署・フロアの選択"
    Private Sub Cmb_Dep_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_Dep.SelectedIndexChanged
        ' FLoad_sw "On" mutes this handler while the form is loading. A negative index (an empty
        ' combo or a cleared selection) also exits before any state changes, so Set_DepartCode
        ' keeps the previous department.
        If FLoad_sw = "On" OrElse Cmb_Dep.SelectedIndex < 0 Then Exit Sub
        ' DeviceSub_Select runs before the department variables are overwritten. When it returns
        ' "NG", Set_DepartCode and Set_DepartName still describe the department shown before the
        ' change.
        If DeviceSub_Select() = "NG" Then Exit Sub
        ' R_DepartCode is indexed by combo position, so it must stay in the same order as Cmb_Dep.
        ' Cmb_DepartSet fills both in one call.
        Set_DepartCode = R_DepartCode(Cmb_Dep.SelectedIndex)
        Set_DepartName = Cmb_Dep.Text
        Call Pf_RemarksSearch_Close()
        ' Icons are reset first, then the diagram, rooms and icons of the new department are
        ' drawn, and the remarks come last.
        Call IconInit("On")
        Call DispNot_DepartSquareSmallLabel()     '前の部署の小ラベルを消す（Disp_DiagramRoomIcon は "Cmb_Dep" では消さない）
        Call Disp_DiagramRoomIcon("On", "Cmb_Dep")
        Call Disp_Remarks_Init("On")
    End Sub

    Private Sub Pf_FrontDep_Click(sender As Object, e As EventArgs) Handles Pf_FrontDep.Click
        ' Stops at the first department and does not wrap around. Changing SelectedIndex raises
        ' Cmb_Dep_SelectedIndexChanged, which does the actual reload.
        If Cmb_Dep.SelectedIndex > 0 Then Cmb_Dep.SelectedIndex -= 1
    End Sub

    Private Sub Pf_NextDep_Click(sender As Object, e As EventArgs) Handles Pf_NextDep.Click
        ' Stops at the last item, so with 5 departments index 4 stays 4. The reload again happens
        ' in the combo's SelectedIndexChanged handler.
        If Cmb_Dep.SelectedIndex < Cmb_Dep.Items.Count - 1 Then Cmb_Dep.SelectedIndex += 1
    End Sub

    ''' <summary>部署の一覧（Dep_GridView）を開く・閉じる</summary>
    Private Sub Pf_DepSearch_Click(sender As Object, e As EventArgs) Handles Pf_DepSearch.Click
        ' The switch follows the grid's actual visibility: a visible grid becomes "Off" and is
        ' hidden, a hidden one becomes "On" and is shown. BringToFront keeps it above the diagram
        ' and icons.
        Pf_DepSearch_Sw = If(Dep_GridView.Visible, "Off", "On")
        Dep_GridView.Visible = (Pf_DepSearch_Sw = "On")
        Dep_GridView.BringToFront()
    End Sub

    Private Sub Dep_GridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles Dep_GridView.CellEnter
        ' Keeps the grid's current row in R_Row whenever a cell gains focus.
        R_Row = e.RowIndex
    End Sub

    ''' <summary>右クリックで部署の行メニュー（ContextMenuStrip3）</summary>
    Private Sub Dep_GridView_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Dep_GridView.CellMouseClick
        ' Only a right click on a data row opens the menu. Header clicks arrive with RowIndex -1
        ' and are ignored.
        If e.Button <> MouseButtons.Right OrElse e.RowIndex < 0 Then Exit Sub
        R_Row = e.RowIndex
        Cmb_Dep.SelectedIndex = e.RowIndex     '一覧と Cmb_Dep は同じ順：右クリックした行の部署を開き、メニューはその部署に働く
        ContextMenuStrip3.Show(Cursor.Position)
    End Sub

    ''' <summary>行の部署を開く（一覧と Cmb_Dep は同じ順）</summary>
    Private Sub Dep_GridView_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles Dep_GridView.CellDoubleClick
        ' A double click on the column header (row -1) does nothing.
        If e.RowIndex < 0 Then Exit Sub
        Dep_GridView.Visible = False
        ' The switch is reset with the visibility, so the next Pf_DepSearch click opens the list
        ' again instead of toggling it twice.
        Pf_DepSearch_Sw = "Off"
        Cmb_Dep.SelectedIndex = e.RowIndex
    End Sub

    Private Sub Dep_GridView_KeyDown(sender As Object, e As KeyEventArgs) Handles Dep_GridView.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                e.Handled = True
                ' Enter reuses the double-click path with the current row, and Handled stops the
                ' grid's own Enter behaviour of moving to the next row. With no current row, Enter
                ' does nothing.
                If Dep_GridView.CurrentRow IsNot Nothing Then Dep_GridView_CellDoubleClick(sender, New DataGridViewCellEventArgs(0, Dep_GridView.CurrentRow.Index))
            Case Keys.Escape
                Dep_GridView.Visible = False
                Pf_DepSearch_Sw = "Off"
        End Select
    End Sub

    ''' <summary>部署の行に落とした図面ファイルを図面フォルダに写し、その部署の図面にする</summary>
    Private Sub Dep_GridView_DragDrop(sender As Object, e As DragEventArgs) Handles Dep_GridView.DragDrop
        Dim f() As String = e.Data.GetData(DataFormats.FileDrop, False)
        ' DragEventArgs X and Y are screen coordinates, so they are converted to grid client
        ' coordinates before HitTest finds the row under the drop point.
        Dim w_Hit = Dep_GridView.HitTest(Dep_GridView.PointToClient(New Point(e.X, e.Y)).X, Dep_GridView.PointToClient(New Point(e.X, e.Y)).Y)
        ' Exactly one dropped file, landing on a data row, is required. Several files or a drop on
        ' empty grid space exit without changes.
        If f.Length <> 1 OrElse w_Hit.RowIndex < 0 Then Exit Sub
        ' The value documentIn returns for the dropped file is stored in the DiagramAddress field
        ' of the department whose code sits in that row's P_DepartCode cell.
        Update_Depart(Dep_GridView.Rows(w_Hit.RowIndex).Cells(P_DepartCode).Value, "DiagramAddress", documentIn(f(0)))
        ' Reloads the department list and combo, passing Set_DepartCode so the department being
        ' shown stays selected.
        Call (New ClassDepart).Cmb_DepartSet(Cmb_Dep, Dep_GridView, R_DepartCode, Set_DepartCode, "")
    End Sub

    ''' <summary>行見出しに行番号を描く</summary>
    Private Sub Dep_GridView_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs) Handles Dep_GridView.RowPostPaint
        ' RowIndex is zero-based, so the first row is labelled "1". The text is drawn inside the
        ' row-header strip of the row's bounds.
        TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), Dep_GridView.Font,
                              New Rectangle(e.RowBounds.Left, e.RowBounds.Top, Dep_GridView.RowHeadersWidth, e.RowBounds.Height), Color.Black)
    End Sub

    ''' <summary>フロアのタブ：そのフロアの部署を一覧にする</summary>
    Private Sub TabControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl.SelectedIndexChanged
        ' sw_TabControl "Off" lets other code change tabs without triggering a reload. The loading
        ' guard and a negative index exit the same way.
        If FLoad_sw = "On" OrElse sw_TabControl = "Off" OrElse TabControl.SelectedIndex < 0 Then Exit Sub
        TabControl_SelIdx = TabControl.SelectedIndex
        Set_FloorName = TabControl.SelectedTab.Text
        ' The selected tab's Tag, with two spaces appended, selects which departments
        ' Cmb_DepartSet loads into the combo and the grid.
        Call (New ClassDepart).Cmb_DepartSet(Cmb_Dep, Dep_GridView, R_DepartCode, TabControl.SelectedTab.Tag & "  ", "")
        ' If the reload leaves nothing selected, the first department is chosen, which fires
        ' Cmb_Dep_SelectedIndexChanged and draws it. A floor with no departments leaves the combo
        ' empty.
        If Cmb_Dep.Items.Count > 0 AndAlso Cmb_Dep.SelectedIndex < 0 Then Cmb_Dep.SelectedIndex = 0
    End Sub

    ''' <summary>タブの右クリック：次の棟（K05 の linkdivision1、1～BuildingSuu）のフロアにする</summary>
    Private Sub TabControl_MouseDown(sender As Object, e As MouseEventArgs) Handles TabControl.MouseDown
        ' With one building or fewer there is nothing to cycle to, so a right click on a tab does
        ' nothing.
        If e.Button <> MouseButtons.Right OrElse R_BuildingSuu <= 1 Then Exit Sub
        ' Mod binds tighter than +, so the value cycles from 1 to R_BuildingSuu. With 3 buildings:
        ' 1→2, 2→3, then 3 Mod 3 + 1 = 1.
        R_linkdivision1 = R_linkdivision1 Mod R_BuildingSuu + 1
        ' The new building's floor tabs are rebuilt from the first tab, because the old tab index
        ' may not exist there.
        TabControl_SelIdx = 0
        Call Set_TabCont()
    End Sub
#End Region

#Region "アイコン・ルームの削除、ロック、部署移動の確認"
    ''' <summary>表示中の配置の全アイコンを削除する（削除フラグ '9'、[元に戻す]で1つずつ戻せる）</summary>
    Private Sub Pf_IconDel_Click(sender As Object, e As EventArgs) Handles Pf_IconDel.Click
        If DeviceSub_Select() = "NG" Then Exit Sub
        ' Cancel leaves the database untouched. The prompt names both the department and the
        ' layout (R_DeviceChange) that will be cleared.
        If MsgBox("部署「" & Set_DepartName & "」の配置" & R_DeviceChange & "の全てのアイコンを削除します。", vbOKCancel) <> MsgBoxResult.Ok Then Exit Sub
        ' Only live rows (delflg '0') of this department and this layout are flagged, so other
        ' layouts of the same department keep their icons. The "?" parameters are filled
        ' positionally in the order given.
        Exec_Sql("UPDATE M01_DevArrange SET delflg = '9', updatedate = ?, updateid = ? WHERE delflg = '0' AND departcode = ? AND devicechange = ?",
                 Format(Now, "yyyy/MM/dd HH:mm:ss"), UserCode, Set_DepartCode, R_DeviceChange)
        ' Icons, diagram and remarks are redrawn so the now-empty layout shows at once.
        Call IconInit("On")
        Call Disp_DiagramRoomIcon("On", "")
        Call Disp_Remarks_Init("On")
    End Sub

    ''' <summary>部署の全ルームを削除する（端末はルーム無し R99 になる）</summary>
    Private Sub Pf_roomDel_Click(sender As Object, e As EventArgs) Handles Pf_roomDel.Click
        If DeviceSub_Select() = "NG" Then Exit Sub
        If MsgBox("部署「" & Set_DepartName & "」の全てのルームを削除します。", vbOKCancel) <> MsgBoxResult.Ok Then Exit Sub
        ' Rooms are removed first, then every device of the department is reassigned to room code
        ' R99.
        uDelete_DepartRoom(Set_DepartCode, "")
        Update_DeviceRoom(Set_DepartCode, "roomcode", "R99", "", "", "", "", "", "", "", "", "", "", "", "")
        Call Disp_DiagramRoomIcon("On", "")
        Call Disp_Remarks_Init("On")
    End Sub

    ''' <summary>部署をロックする（解除は部署一覧の[Lock解除]）</summary>
    Private Sub Pf_IconLock_Click(sender As Object, e As EventArgs) Handles Pf_IconLock.Click
        If DeviceSub_Select() = "NG" Then Exit Sub
        ' Writes "Lock" into the department's DepartLock field.
        Update_Depart(Set_DepartCode, "DepartLock", "Lock")
        ' 部署一覧を読み直すと Cmb_Dep の選び直しで画面も読み直す
        Call (New ClassDepart).Cmb_DepartSet(Cmb_Dep, Dep_GridView, R_DepartCode, Set_DepartCode, "")
    End Sub

    ''' <summary>部署移動の確認：OK なら TextBox6 の部署へ移す</summary>
    Private Sub Pf_Ok_Click(sender As Object, e As EventArgs) Handles Pf_Ok.Click
        ' SetMsgBoxReturn chooses the path. "Ok" attempts the move. Anything else moves Label6 and
        ' Pf_Ok off-screen to Top -500 and returns focus to TextBox6 for new input.
        If SetMsgBoxReturn = "Ok" Then
            ' 移動できなければ Icon_Move が理由を出す（次の OK で入力に戻る）
            If Icon_Move(Dev_Pos, TextBox6.Text) = "OK" Then
                ' Counts are recalculated only after a successful move, then the confirmation is
                ' closed through the same route as Cancel.
                Call Icon_Count(Set_DepartCode, R_DeviceType)
                Pf_Cancel_Click(sender, e)
            End If
        Else
            Label6.Top = -500 : Pf_Ok.Top = -500
            TextBox6.Focus()
        End If
    End Sub

    Private Sub Pf_Cancel_Click(sender As Object, e As EventArgs) Handles Pf_Cancel.Click
        ' Cancel sends a synthetic Escape to TextBox6_KeyDown, so both buttons share the one
        ' close-and-reset path kept in that handler.
        TextBox6_KeyDown(TextBox6, New KeyEventArgs(Keys.Escape))
    End Sub
#End Region

#Region "キー・マウス（微調整、画面）"
    ''' <summary>微調整中（R_TweakFlg "Icon"）は矢印キーでアイコンを1ドット動かし、Enter で確定する</summary>
    Private Sub Me_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Arrow keys act only in icon-tweak mode and only when an icon is selected (Dev_Pos >= 0).
        ' Otherwise the keys pass through untouched.
        If R_TweakFlg <> "Icon" OrElse Dev_Pos < 0 Then Exit Sub
        Dim w_Move As Point
        Select Case e.KeyCode
            ' Screen Y grows downward, so Up is -1 in Y and Down is +1.
            Case Keys.Up : w_Move = New Point(0, -1)
            Case Keys.Down : w_Move = New Point(0, 1)
            Case Keys.Left : w_Move = New Point(-1, 0)
            Case Keys.Right : w_Move = New Point(1, 0)
            Case Else : Exit Sub
        End Select
        ' The Point is cast to Size so it can be added to Location. An icon at (120,80) moves to
        ' (119,80) on Left. Only the control moves here; Icon_Tweak_Result commits the new
        ' position on Enter or on a click.
        PictureBox_DevArrange(Dev_Pos).Location += CType(w_Move, Size)
        ' Marking the key handled keeps the arrow from also doing its default job, such as moving
        ' focus.
        e.Handled = True
    End Sub

    Private Sub Me_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ' The tweak is committed on key release, so holding Enter does not commit repeatedly.
        If R_TweakFlg = "Icon" AndAlso e.KeyCode = Keys.Enter Then Icon_Tweak_Result()
    End Sub

    Private Sub Me_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        ' A click anywhere on the form ends a pending tweak and also closes the department list.
        If R_TweakFlg = "Icon" Then Icon_Tweak_Result()
        Dep_GridView.Visible = False
    End Sub

    ''' <summary>大きさを変えたら画面の状態を保存する</summary>
    Private Sub Me_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        ' State is saved only after loading has finished (FLoad_sw "Off"), so sizing done while
        ' the form opens is not written back.
        If FLoad_sw = "Off" Then Call Local_Unload()
    End Sub

    ''' <summary>範囲選択（左ドラッグ）の枠を描く</summary>
    Private Sub PictureBox_Base_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Base.MouseMove
        ' The frame is drawn only for a plain left drag with a start point already recorded in
        ' sPos, and only outside any tweak mode.
        If e.Button <> MouseButtons.Left OrElse sPos Is Nothing OrElse ModifierKeys <> Keys.None OrElse R_TweakFlg <> "" Then Exit Sub
        ePos = e
        ' Refresh erases the previous frame. CreateGraphics drawing is not kept, so each move
        ' repaints and then draws the current rectangle.
        PictureBox_Base.Refresh()
        Using g As Graphics = PictureBox_Base.CreateGraphics()
            ' Min and Abs let the drag run in any direction. Start (50,40) and current (20,10)
            ' give a frame at (20,10) that is 30 by 30.
            g.DrawRectangle(Pens.Red, Math.Min(sPos.X, e.X), Math.Min(sPos.Y, e.Y), Math.Abs(e.X - sPos.X), Math.Abs(e.Y - sPos.Y))
        End Using
    End Sub

    ''' <summary>
    ''' 左ドラッグの範囲（R_ArrangeSquare～、フォームの座標）を決めて整列・連番のメニュー（ContextMenuStrip6）を出す。
    ''' </summary>
    Private Sub PictureBox_Base_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox_Base.MouseUp
        If e.Button <> MouseButtons.Left OrElse sPos Is Nothing OrElse R_TweakFlg <> "" Then Exit Sub
        ' A click without movement, or without a recorded end point, opens no menu. Holding a
        ' modifier key also skips it.
        If ModifierKeys = Keys.None AndAlso ePos IsNot Nothing AndAlso (ePos.X <> sPos.X OrElse ePos.Y <> sPos.Y) Then
            ' Picture-box coordinates are shifted to form coordinates by adding
            ' PictureBox_Base.Left and Top. With the box at Left 200, a drag from X 20 to 70
            ' stores 220 and 270.
            R_ArrangeSquareLeft = Math.Min(sPos.X, ePos.X) + PictureBox_Base.Left : R_ArrangeSquareLeftWid = Math.Max(sPos.X, ePos.X) + PictureBox_Base.Left
            R_ArrangeSquareTop = Math.Min(sPos.Y, ePos.Y) + PictureBox_Base.Top : R_ArrangeSquareTopHig = Math.Max(sPos.Y, ePos.Y) + PictureBox_Base.Top
            ContextMenuStrip6.Show(Cursor.Position)
        End If
    End Sub
#End Region

#Region "図面の表示（倍率・色・透過率・切出し画面）"
    ''' <summary>切出し画面のフロア図面の表示倍率</summary>
    Private Sub Cmb_DispScaling_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DispScaling.SelectedIndexChanged
        ' Scaling applies only while the split view is shown and a floor diagram path (strRetPath)
        ' is set.
        If FLoad_sw = "On" OrElse Not PictureBox_Split.Visible OrElse strRetPath = "" Then Exit Sub
        ' Val reads the leading number of the text, so "150%" becomes 150, giving a factor of 1.5.
        ' The split frame is then re-placed for the new scale.
        Call Disp_DiagramSplit(strRetPath, Val(Cmb_DispScaling.Text) / 100)
        Call Split_BaseSquare()
    End Sub

    Private Sub Panel_DispScaling_MouseDown(sender As Object, e As MouseEventArgs) Handles Panel_DispScaling.MouseDown
        ' Stores where inside the panel the mouse grabbed it, as a Size offset.
        Panel_DispScalingNewSize = New Size(e.X, e.Y)
    End Sub

    Private Sub Panel_DispScaling_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel_DispScaling.MouseMove
        ' Subtracting the grab offset keeps the same point of the panel under the cursor while it
        ' is dragged.
        If e.Button = MouseButtons.Left Then Panel_DispScaling.Location = Me.PointToClient(Cursor.Position) - Panel_DispScalingNewSize
    End Sub

    Private Sub Panel_DispScaling_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel_DispScaling.MouseUp
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Pf_Color_Click(sender As Object, e As EventArgs) Handles Pf_Color.Click
        ' This ColorDialog is built with five arguments and reports its result through
        ' Ret_BackColor and Ret_Status. Both are read before Close.
        Dim C_ColorDialog As New ColorDialog("", "", Color.Transparent, Color.Transparent, True)
        C_ColorDialog.ShowDialog()
        Dim F_Color As Color = C_ColorDialog.Ret_BackColor
        Dim F_Status As String = C_ColorDialog.Ret_Status
        C_ColorDialog.Close()
        ' Any status other than "OK" leaves the colour settings unchanged.
        If F_Status <> "OK" Then Exit Sub
        ' Each channel is scaled to 0–1 with one decimal, so red 204 gives "0.8". The red, green
        ' and blue values go to R_MATRIX00, 11 and 22.
        R_MATRIX00 = (F_Color.R / 255).ToString("0.0")
        R_MATRIX11 = (F_Color.G / 255).ToString("0.0")
        R_MATRIX22 = (F_Color.B / 255).ToString("0.0")
        Call Disp_Matrix()
    End Sub

    Private Sub Pf_MatrixOnly_Click(sender As Object, e As EventArgs) Handles Pf_MatrixOnly.Click
        ' Opens the transparency list and arms the flag, so the next selection is treated as the
        ' user's choice.
        Cmb_MATRIX33.DroppedDown = True
        FLoad_Cmb_MATRIX33 = "Off"
    End Sub

    Private Sub Pf_SetBack_Click(sender As Object, e As EventArgs) Handles Pf_SetBack.Click
        ' Restores the four values stored in the first Diagram_config entry.
        R_MATRIX00 = Diagram_config(0).M90_yobi34
        R_MATRIX11 = Diagram_config(0).M90_yobi35
        R_MATRIX22 = Diagram_config(0).M90_yobi36
        R_MATRIX33 = Diagram_config(0).M90_yobi37
        Call Disp_Matrix()
    End Sub

    Private Sub Cmb_MATRIX33_MouseClick(sender As Object, e As MouseEventArgs) Handles Cmb_MATRIX33.MouseClick
        ' A click on the combo arms the flag, just as Pf_MatrixOnly does.
        FLoad_Cmb_MATRIX33 = "Off"
    End Sub

    ''' <summary>利用者が選んだ透過率（と色）で図面を描き直す</summary>
    Private Sub Cmb_MATRIX33_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_MATRIX33.SelectedIndexChanged
        ' The handler acts only when armed. It disarms itself before Disp_Matrix writes the combo
        ' texts, so the change event this may raise does not re-enter.
        If FLoad_Cmb_MATRIX33 <> "Off" Then Exit Sub
        FLoad_Cmb_MATRIX33 = "On"
        R_MATRIX00 = Cmb_MATRIX00.Text
        R_MATRIX11 = Cmb_MATRIX11.Text
        R_MATRIX22 = Cmb_MATRIX22.Text
        R_MATRIX33 = Cmb_MATRIX33.Text
        Call Disp_Matrix()
    End Sub

    ''' <summary>R_MATRIX00～33 をコンボに出し、図面を描き直して保存する</summary>
    Private Sub Disp_Matrix()
        ' The flag is set before the combo texts are written, so any SelectedIndexChanged that
        ' follows is ignored.
        FLoad_Cmb_MATRIX33 = "On"
        Cmb_MATRIX00.Text = R_MATRIX00 : Cmb_MATRIX11.Text = R_MATRIX11 : Cmb_MATRIX22.Text = R_MATRIX22 : Cmb_MATRIX33.Text = R_MATRIX33
        ' With a blank diagram address the redraw is skipped, but Local_Unload still saves the
        ' values.
        If Trim(R_DiagramAddress) <> "" Then Call Disp_Diagram(R_DiagramAddress, "", "")
        Call Local_Unload()
    End Sub

    Private Sub Cmb_RemarksDisp_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_RemarksDisp.SelectedIndexChanged
        ' Remarks are redrawn only after loading has finished.
        If FLoad_sw = "Off" Then Call Disp_Remarks_Init("On")
    End Sub

    ''' <summary>切出し画面：フロア図面をドラッグで動かし、クリックした所に切出し枠を置く</summary>
    Private Sub PictureBox_Split_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseDown
        If e.Button <> MouseButtons.Left Then Exit Sub
        bDrag = True
        ptDrag = e.Location
        ' sw_Click is cleared at each press, so a later Click can tell a plain click from a drag.
        sw_Click = ""
    End Sub

    Private Sub PictureBox_Split_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseMove
        ' MouseMove can fire without any real movement. Ignoring an unchanged location keeps a
        ' plain click from being marked "Move".
        If Not bDrag OrElse e.Location = ptDrag Then Exit Sub
        ' ptDrag stays the grab point inside the picture. Shifting the box by the offset from it
        ' keeps that point under the cursor.
        PictureBox_Split.Location = New Point(PictureBox_Split.Left + e.X - ptDrag.X, PictureBox_Split.Top + e.Y - ptDrag.Y)
        sw_Click = "Move"
    End Sub

    Private Sub PictureBox_Split_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseUp
        bDrag = False
    End Sub

    Private Sub PictureBox_Split_Click(sender As Object, e As EventArgs) Handles PictureBox_Split.Click
        ' A drag also ends in a Click. The "Move" mark stops it from placing the split frame.
        If sw_Click = "Move" Then Exit Sub
        ' The frame position is taken in Panel_Base2 coordinates from the cursor, not from the
        ' picture's own coordinates.
        Dim w_Pt As Point = Panel_Base2.PointToClient(Cursor.Position)
        R_SplitBaseSquareLeft = w_Pt.X : R_SplitBaseSquareTop = w_Pt.Y
        Split_SquareMove(w_Pt.X, w_Pt.Y)
    End Sub
#End Region

#Region "出力（棟の画像・印刷、コピー、Excel、一覧）"
    ''' <summary>フロアの全部署の配置図を画像出力フォルダに保存する</summary>
    Private Sub Pf_BuilJpegOutput_Click(sender As Object, e As EventArgs) Handles Pf_BuilJpegOutput.Click
        Dim w_Common As New ClassCommon
        ' The two configured paths are joined and normalised into one full path.
        SelectPath = System.IO.Path.GetFullPath(w_Common.Get_Default("資料先Path") & w_Common.Get_Default("JpegOutPath"))
        For i As Integer = 0 To Cmb_Dep.Items.Count - 1
            ' Each index change fires Cmb_Dep_SelectedIndexChanged, which loads that department
            ' before the single-department export runs. The last department stays selected
            ' afterwards.
            Cmb_Dep.SelectedIndex = i
            Pf_JpegOutput_Click(sender, e)
        Next
        ' The count reported is the number of combo items, not the number of files written.
        MsgBox(Cmb_Dep.Items.Count & "部署の配置図を「" & SelectPath & "」に出力しました。")
        SelectPath = ""
    End Sub

    ''' <summary>フロアの全部署の配置図を印刷する</summary>
    Private Sub Pf_BuilPrint_Click(sender As Object, e As EventArgs) Handles Pf_BuilPrint.Click
        For i As Integer = 0 To Cmb_Dep.Items.Count - 1
            ' Same loop as the image export: select each department, then print it.
            Cmb_Dep.SelectedIndex = i
            Pf_Print_Click(sender, e)
        Next
    End Sub

    ''' <summary>画面をクリップボードに写す</summary>
    Private Sub Pf_Clipboard_Click(sender As Object, e As EventArgs) Handles Pf_Clipboard.Click
        ' Screen_Caputure fills MyImage before it is copied to the clipboard.
        Call Screen_Caputure(MyImage)
        Clipboard.SetImage(MyImage)
    End Sub

    Private Sub Pf_Excel_Click(sender As Object, e As EventArgs) Handles Pf_Excel.Click
        ' "Meisai" and "Input" differ only in the w_Proc mode passed on to Excel_Print.
        Call Excel_Output("Meisai", "")
    End Sub

    Private Sub Pf_Input_Click(sender As Object, e As EventArgs) Handles Pf_Input.Click
        Call Excel_Output("Input", "")
    End Sub

    ''' <summary>配置図（画像）付きの一覧表：配置図を Excel 出力フォルダに "部署-配置.jpg" で保存して一覧表に貼る</summary>
    Private Sub Pf_DevPlotExcelOutput_Click(sender As Object, e As EventArgs) Handles Pf_DevPlotExcelOutput.Click
        Dim w_Common As New ClassCommon
        ' R_OutputMode is set only for the duration of the JPEG export and cleared before the
        ' Excel step.
        R_OutputMode = "DevPlotExcelOutput"
        SelectPath = System.IO.Path.GetFullPath(w_Common.Get_Default("資料先Path") & w_Common.Get_Default("XslOutPath"))
        Pf_JpegOutput_Click(sender, e)
        ' The expected image name is built as departmentcode-layout.jpg inside SelectPath, then
        ' passed to Excel_Output as the picture to paste.
        Dim w_Jpeg As String = SelectPath & "\" & Set_DepartCode & "-" & R_DeviceChange & ".jpg"
        R_OutputMode = ""
        SelectPath = ""
        Call Excel_Output("Meisai", w_Jpeg)
    End Sub

    ''' <summary>部署の端末（表示中の配置）を一覧の項目（設定マスタ DevArrangeName）で ClassExcel に渡す</summary>
    Private Sub Excel_Output(ByVal w_Proc As String, ByVal w_Path As String)
        If DeviceSub_Select() = "NG" Then Exit Sub
        Dim cConfig As New ClassConfig, cDev As New ClassDevArrange
        ' AllowUserToAddRows False keeps the grid's blank new-row placeholder out of the exported
        ' rows.
        Dim w_Grid As New DataGridView With {.AllowUserToAddRows = False}
        cConfig.KeyD_Config.M90_configname = "DevArrangeName"
        If cConfig.ConfigSelect(14, cConfig.KeyD_Config) = "OK" Then
            ' The loop runs from 0 to GetConfig_Cnt inclusive, so GetConfig_Cnt is used as the
            ' last index.
            For i As Integer = 0 To cConfig.GetConfig_Cnt
                With cConfig.Get_Back_Config(i)
                    ' Only entries with a positive number and a non-blank value become columns.
                    ' The value is the column name, yobi1 the header, and yobi2 the width with a
                    ' floor of 50: "30" gives 50, "120" gives 120.
                    If .M90_number > 0 AndAlso Trim(.M90_value) <> "" Then w_Grid.Columns(w_Grid.Columns.Add(.M90_value, .M90_yobi1)).Width = Math.Max(50, Val(.M90_yobi2))
                End With
            Next
        End If
        cDev.KeyD_DevArrange.M01_DepartCode = Set_DepartCode
        ' Without any configured columns no rows are fetched, and Excel_Print receives an empty
        ' grid.
        If w_Grid.ColumnCount > 0 AndAlso cDev.DeviceGetRows(102, cDev.KeyD_DevArrange, R_DeviceChange) = "OK" Then
            For r As Integer = 0 To cDev.Device_Cnt
                Dim w_Rec As ClassDevArrange.Type_DevArrange = cDev.Back_DevArrange(r)
                ' Each cell is looked up by its column name through DataGridView_DataGet, so the
                ' column order follows the configuration order.
                w_Grid.Rows.Add(w_Grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) CObj(cDev.DataGridView_DataGet(c.Name, w_Rec))).ToArray)
            Next
        End If
        Call (New ClassExcel).Excel_Print(w_Proc, "XslPath", "ＭＳ ゴシック", 9, Set_FloorName, Set_DepartName, w_Grid, 3, 1, w_Path, R_DeviceChange,
                                          1, 0, 0, Icon_config, Icon_config_Cnt, Set_DepartCode)
    End Sub

    ''' <summary>表示中のフロアの端末一覧</summary>
    Private Sub Pf_List_Click(sender As Object, e As EventArgs) Handles Pf_List.Click
        ' Any list window still open is closed first, so only one instance is shown.
        If cDevArrangeAllList2 IsNot Nothing AndAlso Not cDevArrangeAllList2.IsDisposed Then cDevArrangeAllList2.Close()
        cDevArrangeAllList2 = New DevArrangeAllList2(0, "Ridge", Trim(TabControl.SelectedTab.Tag))
        cDevArrangeAllList2.Show()
    End Sub
#End Region

#Region "RFID・貸出"
    ''' <summary>接続した RFID リーダーでタグを1枚読み、番号を Lbl_RFIDNumber に出す</summary>
    Private Sub Pf_RFIDRead_Click(sender As Object, e As EventArgs) Handles Pf_RFIDRead.Click
        Dim w_Uii As String = ""
        ' A comm number of zero or less counts as no reader connected.
        If m_iCommNo <= 0 Then
            Lbl_Situation.Text = "RFIDリーダーに接続されていません。"
        ElseIf spapi.URWSPAPI.so_ReadUII(m_iCommNo, vibrator, buzzer, w_Uii) <> 0 OrElse w_Uii = "" Then
            Lbl_Situation.Text = "タグを読み取れませんでした。"
        Else
            Lbl_Situation.Text = "読取りました。番号をアイコンへドラッグしてください。"
            ' The label changes only on a successful read, so a failed read keeps the previous
            ' number.
            Lbl_RFIDNumber.Text = w_Uii
        End If
    End Sub

    ''' <summary>読み取った番号をアイコンに落とすと、その端末の資産番号にする</summary>
    Private Sub Lbl_RFIDNumber_MouseDown(sender As Object, e As MouseEventArgs) Handles Lbl_RFIDNumber.MouseDown
        ' An empty label cannot be dragged.
        If e.Button <> MouseButtons.Left OrElse Lbl_RFIDNumber.Text = "" Then Exit Sub
        Lbl_DevNewSize = New Size(e.X, e.Y)
        ' The label's screen position is turned into form coordinates before it is re-parented, so
        ' it does not jump when it moves to the form.
        Lbl_RFIDNumber.Location = Me.PointToClient(Lbl_RFIDNumber.PointToScreen(Point.Empty))
        ' Moving the label from groupBox_information to the form lets it float above the diagram
        ' icons.
        Me.Controls.Add(Lbl_RFIDNumber)
        Lbl_RFIDNumber.BringToFront()
        ' Mono では移したラベルがマウスを離す（Capture は True のまま）ので、つかみ直す
        If Type.GetType("Mono.Runtime") IsNot Nothing Then Lbl_RFIDNumber.Capture = False : Lbl_RFIDNumber.Capture = True
    End Sub

    Private Sub Lbl_RFIDNumber_MouseMove(sender As Object, e As MouseEventArgs) Handles Lbl_RFIDNumber.MouseMove
        ' The label follows the cursor only while it belongs to the form, keeping the grab offset.
        If e.Button = MouseButtons.Left AndAlso Lbl_RFIDNumber.Parent Is Me Then Lbl_RFIDNumber.Location = Me.PointToClient(Cursor.Position) - Lbl_DevNewSize
    End Sub

    Private Sub Lbl_RFIDNumber_MouseUp(sender As Object, e As MouseEventArgs) Handles Lbl_RFIDNumber.MouseUp
        ' Runs only if a drag actually moved the label onto the form.
        If Lbl_RFIDNumber.Parent IsNot Me Then Exit Sub
        For Each w_Icon As PictureBox In PictureBox_DevArrange
            ' The hit test uses the label's top-left corner, not the cursor. Icons whose Tag
            ' starts with eight blank characters are skipped, and only the first match is used.
            If w_Icon IsNot Nothing AndAlso w_Icon.Visible AndAlso w_Icon.Bounds.Contains(Lbl_RFIDNumber.Location) AndAlso Mid(w_Icon.Tag, 1, 8).Trim <> "" Then
                ' The number is written to the assetno field of the device keyed by the icon Tag's
                ' first eight characters.
                If Update_DevArrange(Set_DepartCode, "", Mid(w_Icon.Tag, 1, 8), "assetno", Lbl_RFIDNumber.Text) = "OK" Then
                    Lbl_Situation.Text = "資産番号を登録しました。"
                    ' Re-running the device combo handler refreshes the displayed details.
                    Call Cmb_DevCode_SelectedIndexChanged(Cmb_DevCode, EventArgs.Empty)
                End If
                Exit For
            End If
        Next
        ' The label always goes back into the group box at (6,44), whether or not the drop hit an
        ' icon.
        groupBox_information.Controls.Add(Lbl_RFIDNumber)
        Lbl_RFIDNumber.Location = New Point(6, 44)
    End Sub

    ''' <summary>選んでいるアイコンの端末の貸出・返却</summary>
    Private Sub Pf_Lending_Click(sender As Object, e As EventArgs) Handles Pf_Lending.Click, Pf_Repayment.Click
        ' 左クリックの MouseUp は Dev_Pos を戻すので、最後にクリックしたアイコン（DevCopy_Pos）
        Dim w_Arrange As String = If(DevCopy_Pos >= 0 AndAlso PictureBox_DevArrange(DevCopy_Pos) IsNot Nothing, Mid(PictureBox_DevArrange(DevCopy_Pos).Tag, 1, 8).Trim, "")
        ' Pf_Lending and Pf_Repayment share this handler. When no icon was clicked before, a blank
        ' device key is passed, and the window opens modeless.
        Call (New MeRentReturn("MeRentReturn", w_Arrange)).Show()
    End Sub
#End Region

#Region "タスクトレイのメニュー"
    Private Sub Menu_Open_Click(sender As Object, e As EventArgs) Handles Menu_Open.Click
        Me.Show()
        ' Activate brings the restored window to the foreground, not just to a visible state.
        Me.Activate()
    End Sub

    Private Sub Menu_Close_Click(sender As Object, e As EventArgs) Handles Menu_Close.Click
        ' Only hides the form, so it can be reopened from Menu_Open.
        Me.Hide()
    End Sub

    Private Sub Menu_End_Click(sender As Object, e As EventArgs) Handles Menu_End.Click
        ' State is saved first, and the tray icon is hidden before exiting so it does not linger
        ' in the notification area.
        Call Local_Unload()
        NotifyIcon1.Visible = False
        Application.Exit()
    End Sub
#End Region

End Class
