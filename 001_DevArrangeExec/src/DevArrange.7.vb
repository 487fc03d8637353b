' Handles the device-layout form's icon interactions: mouse presses and drags on device icons,
' pop-up boxes for a circle radius and for an even-spacing distance, the department tree, and a
' side panel that lists remark names as labels. A distance-to-pixel ratio in Diagram_config(0),
' M90_yobi31 over M90_yobi32, is shared by the circle and spacing code, and a zero M90_yobi32
' stops both conversions. An Alt right-click on an icon sets R_Icon_Circle to "Icon" and shows
' TextBox7, whose Enter handler then draws and stores the radius; with any other R_Icon_Circle
' value the same Enter records the ratio itself. Dev_Pos, Grab_X_Pos, Grab_Y_Pos and Pic_端末NewSize
' are set on mouse down and read on mouse move, so a drag depends on that order.
Imports DevClassLib

Partial Public Class DevArrange
    Inherits System.Windows.Forms.Form

    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown

        Select Case e.KeyCode
            Case Keys.Enter
                ' Moving the box and its caption far above the visible area hides them without
                ' changing Visible; both key branches do this first.
                TextBox7.Top = -100
                Label5.Top = -500

                ' Focus returns to the panel so later keystrokes no longer reach TextBox7, and the
                ' refresh repaints the base picture before any new circle is drawn.
                Panel_Base.Focus()
                PictureBox_Base.Refresh()
                ' R_Icon_Circle is "Icon" only after an Alt right-click on an icon, so the entered
                ' number is that icon's radius in metres rather than a calibration distance.
                If R_Icon_Circle = "Icon" Then
                    Use_IconInfo(PictureBox_DevArrange(Dev_Pos).Tag)
                    Dim W_Circle As Double = 0
                    ' Converts metres to pixels with the stored ratio: with M90_yobi31 = 200 and
                    ' M90_yobi32 = 10, an entry of 3 gives 3 * 200 / 10 = 60. A zero M90_yobi32
                    ' leaves the radius at 0 instead of dividing by zero.
                    If Val(Diagram_config(0).M90_yobi32) <> 0 Then
                        W_Circle = Val(TextBox7.Text) * Val(Diagram_config(0).M90_yobi31) / Val(Diagram_config(0).M90_yobi32)
                    End If
                    ' The brackets around W_Circle make VB pass it by value.
                    Icon_Circle(X_IconPos, Y_IconPos, (W_Circle))
                    ' The radius is saved in the arrangement's "yobi4" field under R_ArrangeCode;
                    ' the Alt left-click path later reads it back from RDevice(0).M01_yobi(4) to
                    ' draw the circle again.
                    Update_DevArrange(Set_DepartCode, "", Me.R_ArrangeCode, "yobi4", Val(TextBox7.Text))
                Else
                    ' Calibration branch: Label5's text becomes M90_yobi31 and TextBox7's text
                    ' becomes M90_yobi32.
                    Dim W_Cancel As Boolean = False
                    If Val(Diagram_config(0).M90_yobi32) <> 0 Then
                        ' An entry equal to the stored distance passes through with no prompt and
                        ' no config write.
                        If Val(Diagram_config(0).M90_yobi32) <> Val(TextBox7.Text) Then
                            '入力された距離数が、設定されているものと異なる為警告する。
                            Dim MSG_box As MsgBoxResult = MsgBox("入力された距離数が、登録されている距離数と異なります。" & vbCrLf & _
                                 "設定値を初期化します。宜しいですか。", MsgBoxStyle.OkCancel)
                            If MSG_box = MsgBoxResult.Ok Then
                                ' Answering OK passes an empty value for yobi31 and no value for
                                ' yobi32 to Update_Config, clearing the saved pair.
                                Update_Config("Diagram", 0, "yobi31", "", "yobi32")
                            Else
                                W_Cancel = True
                            End If
                        End If
                    Else
                        ' With no distance stored yet, the pair is written to "Diagram" config
                        ' record 0 without asking.
                        Update_Config("Diagram", 0, "yobi31", Me.Label5.Text, "yobi32", TextBox7.Text)
                    End If
                    ' These in-memory values are set on every path through this branch, except
                    ' when the user answers Cancel.
                    If Not W_Cancel Then
                        Diagram_config(0).M90_yobi31 = Me.Label5.Text
                        Diagram_config(0).M90_yobi32 = TextBox7.Text
                    End If
                End If
                ' Cleared on every Enter, so the next TextBox7 entry is treated as calibration
                ' unless another Alt right-click sets it again.
                Me.R_Icon_Circle = ""

            Case Keys.Escape
                TextBox7.Top = -100
                Label5.Top = -500
                ' Icon_Circle is called with a zero centre and zero radius in place of a real
                ' circle; R_Icon_Circle is left unchanged.
                Icon_Circle(0, 0, 0)
                Panel_Base.Focus()
                PictureBox_Base.Refresh()
        End Select
    End Sub

    Private Sub TextBox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                Cursor = Cursors.WaitCursor
                Dim W_SplitIconLeft As Integer = 0
                Dim W_SplitIconTop As Integer = 0
                Dim WW_Dot As Decimal
                ' WW_Dot is the spacing in pixels, computed as distance / M90_yobi32 * M90_yobi31;
                ' for example, 5 / 10 * 200 = 100. It stays 0 when M90_yobi32 is 0, and the check
                ' below then refuses the run.
                If Val(Diagram_config(0).M90_yobi32) <> 0 Then
                    WW_Dot = Val(TextBox8.Text) / Val(Diagram_config(0).M90_yobi32) * Val(Diagram_config(0).M90_yobi31)
                End If

                Dim W_OK_NG As String = "OK"
                ' Either half of the ratio being zero marks the run "NG" silently, with no
                ' message.
                If Val(Diagram_config(0).M90_yobi32) = 0 Or _
                    Val(Diagram_config(0).M90_yobi31) = 0 Then
                    W_OK_NG = "NG"
                Else
                    '距離数から左右・上下に並べられるか計算する
                    Select Case RContextMenuStrip6_Text
                        Case "左右整列"   '左右
                            '入力した距離数を画素に変換する。
                            Dim W_Left As Integer = (Back_DevArrange(0).M01_IconLeft) + WW_Dot * R_DevArrange_Cnt
                            ' Predicts where the last icon would land: the first record's position
                            ' plus R_DevArrange_Cnt steps. With IconLeft 100, WW_Dot 100 and a
                            ' count of 5, that is 600, and the run is refused if it reaches
                            ' Panel_Base's right edge.
                            If Panel_Base.Left + Panel_Base.Width <= W_Left Then
                                W_OK_NG = "NG"
                                MsgBox("入力された距離数で左右整列すると図面より外に設定されるアイコンがあります。" & vbCrLf & _
                                        "そのためこの左右整列は実行されません。")
                            End If
                        Case "上下整列"    '上下
                            '入力した距離数を画素に変換する。
                            Dim W_Top As Integer = (Back_DevArrange(0).M01_IconTop) + WW_Dot * R_DevArrange_Cnt
                            ' Same test vertically, against Panel_Base's bottom edge.
                            If Panel_Base.Top + Panel_Base.Height <= W_Top Then
                                W_OK_NG = "NG"
                                MsgBox("入力された距離数で上下整列すると図面より外に設定されるアイコンがあります。" & vbCrLf & _
                                        "そのためこの上下整列は実行されません。")
                            End If
                    End Select
                End If
                ' R_LeftTop must hold at least four "|"-separated fields: left, left plus width,
                ' top, and top plus height. Indexes 0 to 3 are read only when an icon is actually
                ' updated.
                Dim W_SplitPos() As String = Split(Me.R_LeftTop, "|")
                If W_OK_NG = "OK" Then
                    For I = 0 To R_DevArrange_Cnt


                        With Back_DevArrange(I)
                            Select Case RContextMenuStrip6_Text
                                Case "左右整列"   '左右
                                    '入力した距離数はすでに画素に変換しているので
                                    'そのデータを見て並べる。
                                    If WW_Dot > 0 Then
                                        ' The base is taken from the first record with a non-zero
                                        ' M01_SplitIconLeft and then kept for the rest of the
                                        ' loop.
                                        If W_SplitIconLeft = 0 Then
                                            W_SplitIconLeft = .M01_SplitIconLeft
                                        End If
                                        ' Three fields move by the same offset, so the left edge,
                                        ' the left-plus-width value and the split position stay
                                        ' consistent. R_DeviceChange is passed through as the last
                                        ' argument.
                                        Update_DevArrange(Set_DepartCode, "", .M01_ArrangeCode _
                                                          , "iconleft", Val(W_SplitPos(0)) + (I * (Fix(WW_Dot))) _
                                                          , "iconleftwid", Val(W_SplitPos(1)) + (I * (Fix(WW_Dot))) _
                                                          , "SplitIconLeft", W_SplitIconLeft + (I * (Fix(WW_Dot))), , , , , , , R_DeviceChange)
                                    End If
                                ' Mirrors the left-right case, using fields 2 and 3 of R_LeftTop
                                ' and M01_SplitIconTop.
                                Case "上下整列"    '上下
                                    If WW_Dot > 0 Then
                                        If W_SplitIconTop = 0 Then
                                            W_SplitIconTop = .M01_SplitIconTop
                                        End If
                                        Update_DevArrange(Set_DepartCode, "", .M01_ArrangeCode _
                                                          , "icontop", Val(W_SplitPos(2)) + (I * (Fix(WW_Dot))) _
                                                          , "icontophig", Val(W_SplitPos(3)) + (I * (Fix(WW_Dot))) _
                                                          , "SplitIconTop", W_SplitIconTop + (I * (Fix(WW_Dot))), , , , , , , R_DeviceChange)
                                    End If
                            End Select
                        End With
                    Next
                End If

                ' The redraw and tidy-up run whether or not the arrangement was carried out, so a
                ' refused run still closes the input box and restores the cursor.
                Disp_DiagramRoomIcon("Off", "ContextMenuStrip6")
                Disp_Remarks_Init("On")
                TextBox8.Top = -100
                Label5.Top = -500
                Label5.BorderStyle = Windows.Forms.BorderStyle.None
                Panel_Base.Focus()
                PictureBox_Base.Refresh()
                Cursor = Cursors.Default

            ' Escape hides the box without touching any record or the config.
            Case Keys.Escape
                TextBox8.Top = -100
                Label5.Top = -500
                Panel_Base.Focus()
                PictureBox_Base.Refresh()
        End Select
    End Sub

    Private Sub DepartTreeView_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DepartTreeView.AfterCheck
        '親ノードのチェック状態に、子ノードを同期させる
        Dim chd As System.Windows.Forms.TreeNode
        ' Setting a child's Checked raises AfterCheck for that child as well, so the state
        ' cascades through every descendant, not only the direct children.
        For Each chd In e.Node.Nodes
            chd.Checked = e.Node.Checked
        Next chd
    End Sub

    Private Sub DepartTreeView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DepartTreeView.DoubleClick
        ' Mid is 1-based, so this copies the first four characters of the node text, and shorter
        ' text is copied whole. The text is selected and focused so the user can confirm or
        ' overwrite it.
        TextBox6.Text = Mid(DepartTreeView.SelectedNode.Text, 1, 4)
        TextBox6.SelectAll()
        TextBox6.Focus()
    End Sub

    Private Sub Disp_LabelDepartRemarks(ByVal w_syori As String, ByVal w_DepartPos As Integer, ByVal w_DepartRemarks As String, _
                                        ByVal w_Top As Integer, ByVal w_Left As Integer)
        'ラベルを表示

        Dim Cls_Common As New ClassCommon

        Dim W_Char_Length As Integer = Len(w_DepartRemarks)
        Dim w_getsuu As Integer
        w_getsuu = W_Char_Length / 25

        '部門の摘要を表示する。
        Label_DepartRemarks(w_DepartPos).Text = w_DepartRemarks
        Dim TextBox_font As New Font("ＭＳ ゴシック", 9, FontStyle.Regular)
        Label_DepartRemarks(w_DepartPos).Font = TextBox_font
        Label_DepartRemarks(w_DepartPos).Top = w_Top
        Label_DepartRemarks(w_DepartPos).Left = w_Left
        Label_DepartRemarks(w_DepartPos).BackColor = Color.Yellow
        Label_DepartRemarks(w_DepartPos).ForeColor = Color.Blue
        Label_DepartRemarks(w_DepartPos).BorderStyle = BorderStyle.Fixed3D
        Label_DepartRemarks(w_DepartPos).AutoSize = True
        ' The tag records where the label was placed and which slot it fills: top and left, each
        ' passed through Cobol_Format with the "9999" pattern, then the position, all joined by
        ' "|".
        Label_DepartRemarks(w_DepartPos).Tag = Cls_Common.Cobol_Format(w_Top, "9999") _
            & "|" & Cls_Common.Cobol_Format(w_Left, "9999") _
            & "|" & Trim(w_DepartPos)
        Label_DepartRemarks(w_DepartPos).Visible = True
        Label_DepartRemarks(w_DepartPos).BringToFront()
        Cls_Common = Nothing
    End Sub

    Private Sub Pf_RemarksSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pf_RemarksSearch.Click
        'キーボード操作に変更した為、このルーチンは不要かもしれない。
        If DeviceSub_Select() = "NG" Then Exit Sub
        Dim Cls_Name As New ClassName
        Cursor.Current = Cursors.WaitCursor

        PictureBox_Remarks.Top = Panel_Base.Top
        PictureBox_Remarks.Left = Panel_Base.Left + Panel_Base.Width

        ' The form width before any widening is kept in set_RemarksSearchMewidth.
        set_RemarksSearchMewidth = Me.Width
        ' The form is widened only when the panel plus a 20-pixel margin would not fit; it is
        ' never narrowed here.
        If Me.Width <= Panel_Base.Left + Panel_Base.Width + PictureBox_Remarks.Width + 20 Then
            Me.Width = Panel_Base.Left + Panel_Base.Width + PictureBox_Remarks.Width + 20
        End If

        PictureBox_Remarks.Visible = True
        PictureBox_Remarks.BringToFront()
        Pf_Close.BringToFront()

        ' An M90_yobi6 of 200 or more lays the three remark buttons in one row level with
        ' Pf_Close. Below 200, Pf_Close moves to the top, Remarks1 sits on its row at the panel's
        ' left, Remarks2 goes below it, and Remarks3 goes under Pf_Close's right edge.
        If Val(Diagram_config(0).M90_yobi6) >= 200 Then
            Pf_Remarks1.Top = Me.Pf_Close.Top
            Pf_Remarks1.Left = PictureBox_Remarks.Left + 2
            Pf_Remarks2.Top = Me.Pf_Close.Top
            Pf_Remarks2.Left = Pf_Remarks1.Left + Pf_Remarks1.Width + 1
            Pf_Remarks3.Top = Me.Pf_Close.Top
            Pf_Remarks3.Left = Pf_Remarks2.Left + Pf_Remarks2.Width + 1
        Else
            Pf_Close.Top = 4
            Pf_Remarks1.Top = Me.Pf_Close.Top
            Pf_Remarks1.Left = PictureBox_Remarks.Left + 2
            Pf_Remarks2.Top = Me.Pf_Close.Top + Me.Pf_Close.Height + 5
            Pf_Remarks2.Left = Pf_Remarks1.Left
            Pf_Remarks3.Top = Pf_Remarks2.Top
            ' Pf_Close.Left is read here, before Pf_Close is moved at the end of this method, so
            ' Remarks3 lines up with Pf_Close's earlier position.
            Pf_Remarks3.Left = Me.Pf_Close.Left + Me.Pf_Close.Width - Pf_Remarks3.Width
        End If
        Pf_Remarks1.Visible = True
        Pf_Remarks1.BringToFront()
        Pf_Remarks2.Visible = True
        Pf_Remarks2.BringToFront()
        Pf_Remarks3.Visible = True
        Pf_Remarks3.BringToFront()

        ' The colours are first reset to match Pf_Close, then Remarks1 is highlighted as the
        ' default set.
        Pf_Remarks1.BackColor = Pf_Close.BackColor
        Pf_Remarks2.BackColor = Pf_Close.BackColor
        Pf_Remarks3.BackColor = Pf_Close.BackColor
        Pf_Remarks1.BackColor = Color.Yellow

        Call Frm_Btnconfig("Pf_RemarksSearch")

        ' Index 1 corresponds to remarks set "1", matching the three button handlers below.
        Me.Cmb_RemarksDisp.SelectedIndex = 1

        '摘要1にて検索 ファンクションキーで表示できる。
        Call Select_LabelSearchRemarks("1")

        ' Pf_Close is placed at the remarks panel's right edge with a 10-pixel inset, after the
        ' labels have been laid out.
        Pf_Close.Left = PictureBox_Remarks.Left + PictureBox_Remarks.Width - Pf_Close.Width - 10
        Pf_Close.Text = "－"

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub Pf_Remarks1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pf_Remarks1.Click
        ' Each remarks button sets the combo index equal to its set number and then lists that
        ' set.
        Me.Cmb_RemarksDisp.SelectedIndex = 1
        '摘要1にて検索 ファンクションキーで表示できる。
        Call Select_LabelSearchRemarks("1")
    End Sub

    Private Sub Pf_Remarks2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pf_Remarks2.Click
        Me.Cmb_RemarksDisp.SelectedIndex = 2
        '摘要2にて検索 ファンクションキーで表示できる。
        Call Select_LabelSearchRemarks("2")
    End Sub

    Private Sub Pf_Remarks3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pf_Remarks3.Click
        Me.Cmb_RemarksDisp.SelectedIndex = 3
        '摘要3にて検索 ファンクションキーで表示できる。
        Call Select_LabelSearchRemarks("3")
    End Sub

    Private Sub Select_LabelSearchRemarks(ByVal w_linkdivision1 As String)
        ' The DeviceSub_Select check runs only while TextBox5 is hidden at Top -100; while
        ' TextBox5 is on screen, the list is refreshed without it.
        If TextBox5.Top = -100 AndAlso DeviceSub_Select() = "NG" Then Exit Sub
        Dim Cls_Name As New ClassName
        '色の設定
        Pf_Remarks1.BackColor = Pf_Close.BackColor
        Pf_Remarks2.BackColor = Pf_Close.BackColor
        Pf_Remarks3.BackColor = Pf_Close.BackColor

        Select Case w_linkdivision1
            Case "1"
                Pf_Remarks1.BackColor = Color.Yellow
            Case "2"
                Pf_Remarks2.BackColor = Color.Yellow
            Case "3"
                Pf_Remarks3.BackColor = Color.Yellow
        End Select


        'ラベル表示数をラベルをクリア
        Dim W_Top As Integer = 0
        If Val(Diagram_config(0).M90_yobi6) >= 200 Then
            W_Top = Pf_Close.Top + Pf_Close.Height + 2
        Else
            W_Top = PictureBox_Remarks.Top
        End If

        Dim W_Left As Integer = PictureBox_Remarks.Left + 2
        ' All M90_yobi13 label slots are hidden first, so entries from an earlier, longer list do
        ' not remain visible.
        For I As Integer = 0 To (Diagram_config(0).M90_yobi13) - 1
            Label_SearchRemarks(I).Visible = False
        Next
        '登録されている名称を配列にセット
        Cls_Name.KeyD_Name.M09_namedivision = "K04"
        Cls_Name.KeyD_Name.M09_linkdivision1 = w_linkdivision1
        Select Case Cls_Name.NameSelect(14)
            Case "OK"
                ' GetName_Cnt is used as an inclusive upper bound, and the loop stops at
                ' M90_yobi13 labels whatever the count.
                For I = 0 To Cls_Name.GetName_Cnt()
                    If I >= (Diagram_config(0).M90_yobi13) Then Exit For
                    With Cls_Name.Back_Name(I)
                        Label_SearchRemarks(I).Top = W_Top
                        ' The panel height minus the button height is shared equally: (500 - 30) /
                        ' 10 slots gives 47 pixels per label after Fix.
                        Label_SearchRemarks(I).Height = Fix((PictureBox_Remarks.Height - Pf_Close.Height) / (Diagram_config(0).M90_yobi13))
                        Label_SearchRemarks(I).Left = PictureBox_Remarks.Left + 2
                        Label_SearchRemarks(I).Width = PictureBox_Remarks.Width - 6
                        Label_SearchRemarks(I).BackColor = Color.Gold
                        Label_SearchRemarks(I).ForeColor = Color.Blue
                        Label_SearchRemarks(I).Text = .M09_namename
                        Dim TextBox_font As New Font("ＭＳ ゴシック", 9, FontStyle.Regular)
                        Label_SearchRemarks(I).Font = TextBox_font
                        Label_SearchRemarks(I).BorderStyle = BorderStyle.Fixed3D
                        ' The tag holds the top, the fixed left and the name code, each followed
                        ' by "|".
                        Label_SearchRemarks(I).Tag = W_Top & "|" & W_Left & "|" & .M09_namecode & "|"
                        Label_SearchRemarks(I).Visible = True
                        Label_SearchRemarks(I).BringToFront()
                        ' Labels are stacked by advancing W_Top by each label's height.
                        W_Top = W_Top + Label_SearchRemarks(I).Height
                    End With
                Next
        End Select
        Cls_Name = Nothing

    End Sub

    Private Sub PictureBox_DevArrange_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim Cls_Common As New ClassCommon
        Dim Cls_DevArrange As New ClassDevArrange
        ' -1 marks the centre as unset; only the Alt paths and the context-menu path set it again.
        Y_IconPos = -1 'その時点の中心のｙ座標
        X_IconPos = -1 'その時点の中心のｘ座標

        ' A pending Ctrl fine-adjust ("Icon") is finished before the new press is handled;
        ' "RoomFrame" does nothing here.
        Select Case R_TweakFlg
            Case "Icon"
                Icon_Tweak_Result()
            Case "RoomFrame"

        End Select

        If DeviceSub_Select() = "NG" Then Exit Sub

        ' In lending mode, icons cannot be moved with the mouse, so the press ends with a message.
        If StartProcess = "DevLending" Then
            MsgBox("貸出・返却の場合、" & vbCrLf & _
                   "マウスでアイコンを動かすことはできません。")
            Exit Sub
        End If

        Dim w_MousePos As System.Drawing.Point
        w_MousePos = Cursor.Position

        ' Stores the click point inside the icon; MouseMove subtracts it so the same point of the
        ' icon stays under the cursor while dragging.
        Pic_端末NewSize = New Size(e.X, e.Y)


        ' Icon controls are named "PictureBox" followed by their index, so removing the prefix
        ' gives the index into PictureBox_DevArrange. Any other name would make CInt throw.
        Dev_Pos = CInt(CType(sender, PictureBox).Name.Replace("PictureBox", "")) '端末の番号取得
        Call Use_IconInfo(PictureBox_DevArrange(Dev_Pos).Tag)
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left

                Call Pf_RemarksSearch_Close()
                'カーソルの形を変更
                Select Case Control.ModifierKeys
                    Case Windows.Forms.Keys.Alt
                        Cursor.Current = Cursors.IBeam
                    Case Else
                        Cursor.Current = Cursors.Hand
                End Select

                Select Case Control.ModifierKeys
                    Case Windows.Forms.Keys.Control
                        ' With no background picture the highlight is blue, and with one it is
                        ' white with a border.
                        If R_PicturePath = "" Then
                            PictureBox_DevArrange(Dev_Pos).BackColor = Color.Blue
                            PictureBox_DevArrange(Dev_Pos).ForeColor = Color.White
                        Else
                            PictureBox_DevArrange(Dev_Pos).BackColor = Color.White
                            PictureBox_DevArrange(Dev_Pos).ForeColor = Color.Black
                            PictureBox_DevArrange(Dev_Pos).BorderStyle = BorderStyle.FixedSingle
                        End If
                        ' Tweak mode disables the department combo, and KeyPreview lets the form
                        ' see key presses first while TextBox2 has focus. The next mouse press
                        ' ends the mode through Icon_Tweak_Result.
                        R_TweakFlg = "Icon"
                        Cmb_Dep.Enabled = False
                        TextBox2.Focus()
                        Me.KeyPreview = True

                    Case Windows.Forms.Keys.Shift
                        PictureBox_DevArrange(Dev_Pos).BackColor = Color.Blue

                    Case Windows.Forms.Keys.Alt
                        '端末から円を出す。
                        Me.R_Icon_Circle = "Icon"
                        'まずアイコンの中心座標を取得する
                        '機器配置画面で設置した端末(アイコン)の中心座標を表す。

                        X_IconPos = PictureBox_DevArrange(Dev_Pos).Left + PictureBox_DevArrange(Dev_Pos).Width / 2
                        Y_IconPos = PictureBox_DevArrange(Dev_Pos).Top + PictureBox_DevArrange(Dev_Pos).Height / 2
                        'レイアウトマスタのクラスの配列へレイアウトコードのデータを移送する
                        Select_DevArrange(R_ArrangeCode)
                        Dim W_Circle As Double = 0
                        If Val(Diagram_config(0).M90_yobi32) <> 0 Then
                            W_Circle = Val(RDevice(0).M01_yobi(4)) * Val(Diagram_config(0).M90_yobi31) / Val(Diagram_config(0).M90_yobi32)
                        End If
                        Icon_Circle(X_IconPos, Y_IconPos, W_Circle)

                    Case Else
                        ' Starting a drag clears the image and resets the size to R_IconWidth by
                        ' R_IconHigth, so the icon moves as a plain blue block.
                        PictureBox_DevArrange(Dev_Pos).Image = Nothing
                        PictureBox_DevArrange(Dev_Pos).Width = R_IconWidth
                        PictureBox_DevArrange(Dev_Pos).Height = R_IconHigth
                        PictureBox_DevArrange(Dev_Pos).BackColor = Color.Blue
                        PictureBox_DevArrange(Dev_Pos).BringToFront()

                        'PictureBoxコントロールのクリックされた位置の座標を取得
                        Dim W_Pos As Integer
                        ' Grab_X_Pos and Grab_Y_Pos are the icon's position measured from the
                        ' form's left and top, minus the mouse's screen position; MouseMove adds
                        ' Grab_X_Pos back to predict the new left.
                        W_Pos = Me.Left + PictureBox_Base.Left + PictureBox_DevArrange(Dev_Pos).Left
                        Grab_X_Pos = W_Pos - w_MousePos.X
                        W_Pos = Me.Top + PictureBox_Base.Top + PictureBox_DevArrange(Dev_Pos).Top
                        Grab_Y_Pos = W_Pos - w_MousePos.Y
                End Select

            Case Windows.Forms.MouseButtons.Right

                Select Case Control.ModifierKeys

                    Case Windows.Forms.Keys.Control
                        ' Ctrl with the right button only reports the icon's size.
                        MsgBox("設置後、アイコンの幅：" & PictureBox_DevArrange(Dev_Pos).Width & "にし、アイコンの高さ：" & PictureBox_DevArrange(Dev_Pos).Height & "です。")

                        Exit Sub
                    Case Windows.Forms.Keys.Alt
                        '端末から円を出す。
                        Me.R_Icon_Circle = "Icon"
                        'まずアイコンの中心座標を取得する
                        '機器配置画面で設置した端末(アイコン)の中心座標を表す。

                        X_IconPos = PictureBox_DevArrange(Dev_Pos).Left + PictureBox_DevArrange(Dev_Pos).Width / 2
                        Y_IconPos = PictureBox_DevArrange(Dev_Pos).Top + PictureBox_DevArrange(Dev_Pos).Height / 2
                        Dim W_Left As Integer = PictureBox_DevArrange(Dev_Pos).Left
                        Dim W_Top As Integer = PictureBox_DevArrange(Dev_Pos).Top + PictureBox_DevArrange(Dev_Pos).Height
                        ' Places the radius prompt under the icon with TextBox7 beside it; Enter
                        ' in TextBox7 while R_Icon_Circle is "Icon" then draws and stores the
                        ' radius.
                        Me.Label5.Text = "円の半径(m)"
                        Me.Label5.Left = W_Left
                        Me.Label5.Top = W_Top
                        Me.Label5.BringToFront()

                        Me.TextBox7.Text = ""
                        Me.TextBox7.Left = Label5.Left + Label5.Width + 2
                        Me.TextBox7.Top = Label5.Top
                        Me.TextBox7.BackColor = Color.Yellow
                        Me.TextBox7.SelectAll()
                        Me.TextBox7.BringToFront()
                        Me.TextBox7.Focus()

                        Exit Sub

                End Select
                ' Dev_Pos is -1 while the menu position is checked, so a press outside the base
                ' picture leaves no icon selected.
                Dev_Pos = -1

                'サイズ可変や位置調整オブジェクトの規定位置を設定する。
                'PictureBox_Sizeableコントロールのクリックされた位置の座標を取得
                Dim CapH As Integer = SystemInformation.CaptionHeight

                Dim W_Pos As Integer
                W_Pos = Me.Left + PictureBox_Base.Left
                Grab_X_Pos = w_MousePos.X - W_Pos
                ' The caption height is added to the vertical offset. Unlike a left drag, these
                ' offsets are the mouse position minus the base position, not the icon position
                ' minus the mouse.
                W_Pos = Me.Top + PictureBox_Base.Top + CapH
                Grab_Y_Pos = w_MousePos.Y - W_Pos

                ' A negative offset means the press was above or to the left of the base picture,
                ' and no menu is shown.
                If Grab_X_Pos < 0 Or Grab_Y_Pos < 0 Then

                Else

                    ContextMenuStrip1.Show(w_MousePos)
                    Dev_Pos = CInt(CType(sender, PictureBox).Name.Replace("PictureBox", "")) '端末の番号取得
                    DevCopy_Pos = Dev_Pos
                    ' The first eight characters of the icon's Tag are its arrangement code and
                    ' the key for DeviceSelect mode 13. On "OK", its remarks fill TextBox1 and its
                    ' centre is recorded.
                    Cls_DevArrange.KeyD_DevArrange.M01_ArrangeCode = Mid(PictureBox_DevArrange(Dev_Pos).Tag, 1, 8)
                    Select Case Cls_DevArrange.DeviceSelect(13, Cls_DevArrange.KeyD_DevArrange, _
                                    "")
                        Case "OK"
                            TextBox1.Text = Cls_DevArrange.Back_DevArrange(0).M01_remarks
                            Y_IconPos = PictureBox_DevArrange(Dev_Pos).Top + PictureBox_DevArrange(Dev_Pos).Height / 2        'その時点の中心のｙ座標
                            X_IconPos = PictureBox_DevArrange(Dev_Pos).Left + PictureBox_DevArrange(Dev_Pos).Width / 2        'その時点の中心のｘ座標
                            Use_IconInfo(PictureBox_DevArrange(Dev_Pos).Tag)
                    End Select

                End If
        End Select

        Cls_Common = Nothing
        Cls_DevArrange = Nothing
    End Sub

    Private Sub PictureBox_DevArrange_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only left-button movement moves an icon; the right button does nothing, and moving with
        ' no button shows the hand cursor.
        Select Case e.Button()
            Case Windows.Forms.MouseButtons.Left
                Select Case Control.ModifierKeys
                    Case Windows.Forms.Keys.Control

                    Case Windows.Forms.Keys.Alt
                        Cursor.Current = Cursors.IBeam
                    Case Else
                        '端末のスクロールBoxの移動の場合
                        If Dev_Pos >= 0 Then
                            If (Control.ModifierKeys And Windows.Forms.Keys.Control) <> Windows.Forms.Keys.Control Then

                                Dim w_MousePos As System.Drawing.Point
                                w_MousePos = Cursor.Position
                                Dim w_IconPos As System.Drawing.Point
                                w_IconPos = PictureBox_DevArrange(Dev_Pos).Location
                                ' Wp_X works out to the icon's left at press time plus the
                                ' horizontal mouse travel. When it equals the current X the move
                                ' is skipped, so only horizontal change is compared.
                                Dim Wp_X As Integer = w_MousePos.X - Me.Left - PictureBox_Base.Left + Grab_X_Pos
                                If w_IconPos.X = Wp_X Then Exit Sub

                                ' The new location is the cursor in form client coordinates minus
                                ' the click offset inside the icon.
                                PictureBox_DevArrange(Dev_Pos).Location = Me.PointToClient(Cursor.Position) - Pic_端末NewSize
                            End If
                        End If
                End Select
            Case Windows.Forms.MouseButtons.Right
            Case Else
                Cursor.Current = Cursors.Hand
        End Select
    End Sub

End Class
