' Partial form code for a floor preview of arranged devices. It shows or hides each device icon
' together with its code label and comment controls, and it caches the department master so ridge
' codes can be looked up by department or floor image. IsInputWaiting guards most actions against
' unfinished text entry. The file also opens the companion tree and plot windows and runs a
' comment-search palette: its entries are dragged onto an icon to start a comment, and existing
' comment labels can be dragged to a new offset that is saved. PlotRemarksInfo carries the target
' icon and device from one mouse handler to the next. Lbl_Pos, ptDragStart and Lbl_DevNewSize hold
' the drag state between MouseDown, MouseMove and MouseUp, and editing only works at R_SplitRatio
' 1.
Imports System.Drawing.Drawing2D
Imports DevClassLib
Partial Public Class DevStokFloorPreview
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows or hides the icon at iconIndex together with its code label and its comment controls,
    ''' which all share that index. When showing, the code label and comment only appear if they
    ''' have text. The z-order is then rebuilt as icon, label, comment backgrounds and comment text,
    ''' so each later control stays on top of the one before it.
    ''' </summary>
    Private Sub Icon_SetVisible(iconIndex As Integer, isShow As Boolean)
        PictureBox_DevArrange(iconIndex).Visible = isShow
        If isShow Then
            ' Accessibility follows visibility, so hidden icons are not exposed as accessible
            ' objects.
            PictureBox_DevArrange(iconIndex).IsAccessible = True
        Else
            PictureBox_DevArrange(iconIndex).IsAccessible = False
        End If
        If isShow Then
            If Label_DevCode(iconIndex).Text <> "" Then
                Label_DevCode(iconIndex).Show()
            End If
        Else
            Label_DevCode(iconIndex).Hide()
        End If
        If isShow Then
            If RemarksInfo(iconIndex).GetText <> "" Then
                RemarksInfo(iconIndex).ShowCtrl()
            End If
        Else
            RemarksInfo(iconIndex).HideCtrl()
        End If
        If isShow Then
            PictureBox_DevArrange(iconIndex).BringToFront()
            If Label_DevCode(iconIndex).Visible Then
                Label_DevCode(iconIndex).BringToFront()
            End If
            ' Each background control is raised before its matching foreground control, so the
            ' text stays drawn over its backing.
            With RemarksInfo(iconIndex)
                If .HasCtrl AndAlso .GetText <> "" Then
                    .PicTateBack.BringToFront()
                    .PicTate.BringToFront()
                    .PicYokoBack.BringToFront()
                    .PicYoko.BringToFront()
                    .LblRemarksBack.BringToFront()
                    .LblRemarks.BringToFront()
                End If
            End With
        End If
    End Sub
    Private Sub IconLabel_Clear()
        ' The loop bound is inclusive, so all Icon_Count + 1 entries are hidden, matching the 0 To
        ' Icon_Count loop in Label_Remarks_To_Device.
        For i As Integer = 0 To Icon_Count
            RemarksInfo(i).HideCtrl()
            Label_DevCode(i).Hide()
            PictureBox_DevArrange(i).Hide()             '描き直すアイコンは Icon_Disp がまた出す
        Next
    End Sub

    ''' <summary>
    ''' 部署の非表示を行う
    ''' </summary>
    ''' <param name="isHide">true:非表示、false:元に戻す</param>
    Public Sub DepartLine_Hide(Optional isHide As Boolean = True)
        ' Does nothing while the form is hidden, so the backup value is not overwritten in that
        ' state.
        If Me.Visible = False Then Return

        ' The backup holds only one value, so each call here should be paired with one
        ' DepartLine_Show; a second call would save the forced True instead of the user's setting.
        Bak_Check_Depart_Checked = Check_Depart.Checked
        If isHide Then
            Check_Depart.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' 部署の表示を行う
    ''' </summary>
    Public Sub DepartLine_Show()
        ' Restores the checkbox state saved by DepartLine_Hide; with no earlier Hide it applies
        ' whatever Bak_Check_Depart_Checked already holds.
        If Me.Visible = False Then Return
        Check_Depart.Checked = Bak_Check_Depart_Checked
    End Sub

    ''' <summary>
    ''' Fills DepartMaster from the department master. Only rows with a non-blank M10_yobi1, which
    ''' is the ridge code, are kept. Any exception resets the array to a single default entry.
    ''' </summary>
    Private Sub GetDepartMaster()
        '部署マスタ情報を取得
        Try
            Dim Class_Depart As New ClassDepart
            Class_Depart.DepartSelect(10, "", "", "")

            R_DepartReadCnt = Class_Depart.GetDepart_Cnt '部署のカウントを取得 ※常にデータを比較
            ' The loop runs from 0 to GetDepart_Cnt inclusive, and rows keep their source index. A
            ' skipped row therefore leaves a default, empty entry at its index whenever a later
            ' row qualifies.
            For i = 0 To Class_Depart.GetDepart_Cnt
                Dim backDepart = Class_Depart.Get_Back_Depart(i)
                If backDepart.M10_yobi1.Trim <> "" Then
                    ' ReDim Preserve to index i sizes the array to i + 1 and keeps earlier
                    ' entries. The array ends at the last qualifying row.
                    ReDim Preserve DepartMaster(i)
                    DepartMaster(i).DepartCode = backDepart.M10_DepartCode.Trim
                    DepartMaster(i).DepartName = backDepart.M10_DepartName.Trim
                    DepartMaster(i).ShortName1 = backDepart.M10_shortName1.Trim
                    DepartMaster(i).RidgeCode = backDepart.M10_yobi1.Trim
                    DepartMaster(i).Yobi4 = backDepart.M10_yobi4.Trim

                    DepartMaster(i).Yobi5 = backDepart.M10_yobi5.Trim
                    ' BaseImageFile is the part of Yobi5 that GetTargetSplitData picks with index
                    ' 4 when the text is split on "|". GetRidgeCodeFromImage matches floor images
                    ' against this value.
                    DepartMaster(i).BaseImageFile = GetTargetSplitData(4, DepartMaster(i).Yobi5, "|").Trim
                End If
            Next
        Catch ex As Exception
            ReDim DepartMaster(0)
        End Try
    End Sub
    ''' <summary>
    ''' Linear search that returns the ridge code of the first entry whose code equals the trimmed
    ''' argument, or "" when none matches. Stored codes were already trimmed by GetDepartMaster.
    ''' </summary>
    Private Function GetRidgeCodeFromDepart(departCode As String) As String
        Dim retRidgeCode = ""
        For i As Integer = 0 To DepartMaster.Length - 1
            If DepartMaster(i).DepartCode = departCode.Trim Then
                retRidgeCode = DepartMaster(i).RidgeCode
                Exit For
            End If
        Next
        Return retRidgeCode
    End Function
    ''' <summary>
    ''' Same first-match search as GetRidgeCodeFromDepart, but keyed on the floor image file name
    ''' taken from Yobi5. Returns "" when nothing matches.
    ''' </summary>
    Private Function GetRidgeCodeFromImage(floorImageFile As String) As String
        Dim retRidgeCode = ""
        For i As Integer = 0 To DepartMaster.Length - 1
            If DepartMaster(i).BaseImageFile = floorImageFile.Trim Then
                retRidgeCode = DepartMaster(i).RidgeCode
                Exit For
            End If
        Next
        Return retRidgeCode
    End Function

    ''' <summary>
    ''' 現在の入力待ちの項目があるか？
    ''' </summary>
    ''' <param name="retMsg">項目がある場合のエラーメッセージ</param>
    ''' <param name="showMsgFlg">項目がある場合のエラーメッセージを表示するか</param>
    ''' <returns>TRUEは入力項目あり</returns>
    Public Function IsInputWaiting(Optional ByRef retMsg As String = "", Optional showMsgFlg As Boolean = False) As Boolean
        ' The checks run in priority order and only the first pending state is reported. retMsg is
        ' reset so callers never see a stale message.
        Dim retValue As Boolean = False
        retMsg = ""

        ' A visible TextBox1 means a comment started by input_Remarks is still being typed.
        If TextBox1.Visible Then
            retValue = True
            retMsg = "コメントの入力中です。入力を終了してください。"

        ElseIf TextBox5.Top <> -100 Then
            retValue = True
            retMsg = "参照用コメントの編集中です。入力を終了してください。"

        ElseIf AdjustmentInfo.Mode = "Icon" AndAlso Me.KeyPreview = True Then
            retValue = True
            retMsg = "アイコンの微調整中です。Enterで完了してください。"
            ' Focus goes back to the split picture so the Enter that finishes the fine adjustment
            ' reaches the form's key handling.
            PictureBox_Split.Focus()

        Else
            '--------------------------------------------
            'スキャン検索をクリア
            '--------------------------------------------
            Call ShapeHandle_Init("Clear", -1)
            PnlScanInput.Hide()

        End If
        If showMsgFlg AndAlso retMsg <> "" Then
            MessageBox.Show(retMsg, "入力中の確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Return retValue
    End Function

    Private Sub PF_Filter_Click(sender As Object, e As EventArgs) Handles PF_Filter.Click
        If cDevStokIconTree Is Nothing OrElse cDevStokIconTree.IsDisposed Then
            ' Only one tree window is kept. It is rebuilt only when missing or disposed, and it
            ' opens beside this form using its top, right edge and height plus the selected device
            ' type. Setting Owner keeps it tied to this form.
            cDevStokIconTree = New DevStokIconTree("Search|Floor", Me.Top, Me.Right, Me.Height, Cmb_DeviceChange.SelectedIndex)
            cDevStokIconTree.Owner = Me
            cDevStokIconTree.Show()
            cDevStokIconTree.Refresh()
        Else
            cDevStokIconTree.Show()
            ' Restores the existing window in case it was minimised.
            cDevStokIconTree.WindowState = FormWindowState.Normal
        End If
    End Sub
    Private Sub Pf_IconPlot_Click(sender As Object, e As EventArgs) Handles Pf_IconPlot.Click
        ' Unlike the tree window, the plot window is rebuilt on every click, so it always starts
        ' from the current device selection.
        If cDevStokIconPlot IsNot Nothing Then
            cDevStokIconPlot.Close()
            cDevStokIconPlot.Dispose()
        End If
        cDevStokIconPlot = New DevStokIconPlot("Search", Me.Top, Me.Right, Me.Height, Cmb_DeviceChange.SelectedIndex)
        cDevStokIconPlot.Show()
        cDevStokIconPlot.TopMost = False
    End Sub

    '----------------------------------------------------------------------
    'コメント検索
    '----------------------------------------------------------------------
    Private Sub Pf_RemarksSearch_Click(sender As Object, e As EventArgs) Handles Pf_RemarksSearch.Click
        ' Comment search and drag-to-register only work at 100% scale, because drop positions are
        ' compared directly with icon positions.
        If R_SplitRatio <> 1 Then
            MessageBox.Show("編集モード（縮尺100%）で実行してください。", "コメント検索", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim OutErr As String = ""
        '---------- 入力中の場合エラー表示して終了
        If IsInputWaiting(OutErr, True) Then
            Exit Sub
        End If

        ' The remarks combo's selected index doubles as the comment category, so the search is not
        ' opened while that combo is hidden.
        If Not Cmb_RemarksDisp.Visible Then
            Exit Sub
        End If

        Dim clsName As New ClassName

        Cursor.Current = Cursors.WaitCursor

        ' The palette is docked to the top-right corner of Panel_Base2. The three category tabs
        ' sit in a row inside its top edge, one pixel apart.
        PictureBox_Remarks.Top = Panel_Base2.Top
        PictureBox_Remarks.Left = Panel_Base2.Right - PictureBox_Remarks.Width
        PictureBox_Remarks.Show()
        PictureBox_Remarks.BringToFront()

        '---------- コメント参照箱の表示
        Pf_Remarks1.Top = PictureBox_Remarks.Top + 1 : Pf_Remarks1.Left = PictureBox_Remarks.Left + 2
        Pf_Remarks2.Top = Pf_Remarks1.Top : Pf_Remarks2.Left = Pf_Remarks1.Right + 1
        Pf_Remarks3.Top = Pf_Remarks1.Top : Pf_Remarks3.Left = Pf_Remarks2.Right + 1
        Pf_Remarks1.Show() : Pf_Remarks1.BringToFront()
        Pf_Remarks2.Show() : Pf_Remarks2.BringToFront()
        Pf_Remarks3.Show() : Pf_Remarks3.BringToFront()

        ' Yellow marks the active tab, and inactive tabs copy Pf_Close's colour.
        ' Select_LabelSearchRemarks repaints the tabs the same way.
        Pf_Remarks1.BackColor = Color.Yellow
        Pf_Remarks2.BackColor = Pf_Close.BackColor
        Pf_Remarks3.BackColor = Pf_Close.BackColor

        Pf_RemarksClose.Top = Pf_Remarks1.Top
        Pf_RemarksClose.Left = PictureBox_Remarks.Right - Pf_RemarksClose.Width - 2
        Pf_RemarksClose.Show() : Pf_RemarksClose.BringToFront()

        Call Frm_Btnconfig("Pf_RemarksSearch", "")

        ' The combo index and the category string passed to Select_LabelSearchRemarks are kept
        ' equal: tab n sets index n and loads category "n".
        Cmb_RemarksDisp.SelectedIndex = 1

        Call Select_LabelSearchRemarks("1")

        Cursor.Current = Cursors.Default

    End Sub
    ''' <summary>
    ''' Tab handlers switch the category. The combo index set here is later passed to
    ''' IsAlreadyRegist_Remarks when a comment is dropped.
    ''' </summary>
    Private Sub Pf_Remarks1_Click(sender As Object, e As EventArgs) Handles Pf_Remarks1.Click
        Cmb_RemarksDisp.SelectedIndex = 1
        Call Select_LabelSearchRemarks("1")
    End Sub
    Private Sub Pf_Remarks2_Click(sender As Object, e As EventArgs) Handles Pf_Remarks2.Click
        Cmb_RemarksDisp.SelectedIndex = 2
        Call Select_LabelSearchRemarks("2")
    End Sub
    Private Sub Pf_Remarks3_Click(sender As Object, e As EventArgs) Handles Pf_Remarks3.Click
        Cmb_RemarksDisp.SelectedIndex = 3
        Call Select_LabelSearchRemarks("3")
    End Sub
    Private Sub Pf_RemarksClose_Click(sender As Object, e As EventArgs) Handles Pf_RemarksClose.Click
        Pf_RemarksSearch_Close()
    End Sub
    ''' <summary>
    ''' コメント参照画面を閉じる
    ''' </summary>
    Private Sub Pf_RemarksSearch_Close()
        ' Does nothing unless the palette is open. It always hides labels 0 to 99, so
        ' Label_SearchRemarks must hold at least 100 entries.
        If PictureBox_Remarks.Visible Then
            Cursor.Current = Cursors.WaitCursor
            Call Frm_Btnconfig("Pf_RemarksSearch_Close", "")
            For i = 0 To 99
                Label_SearchRemarks(i).Hide()
            Next i
            PictureBox_Remarks.Hide()
            Cursor.Current = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the palette for one category, linkDiv "1" to "3". It refuses to run while input is
    ''' pending, highlights the matching tab, hides the previous rows, and lays out the name entries
    ''' for that category as a stacked list.
    ''' </summary>
    Private Sub Select_LabelSearchRemarks(ByVal linkDiv As String)

        Dim OutErr As String = ""

        '------------------------------------------------------
        'SCAN中でないこと
        '------------------------------------------------------
        If IsInputWaiting(OutErr, True) Then
            Exit Sub
        End If

        '---------- Wordのサイズ
        Dim tgFont As New Font("Meiryo UI", 9, FontStyle.Regular)
        Dim clsName As New ClassName

        Pf_Remarks1.BackColor = Pf_Close.BackColor
        Pf_Remarks2.BackColor = Pf_Close.BackColor
        Pf_Remarks3.BackColor = Pf_Close.BackColor

        Select Case linkDiv
            Case "1" : Pf_Remarks1.BackColor = Color.Yellow
            Case "2" : Pf_Remarks2.BackColor = Color.Yellow
            Case "3" : Pf_Remarks3.BackColor = Color.Yellow
        End Select

        '---------- コメント参照サイズの表示
        Dim RCount As Integer
        Dim RTop As Integer = Pf_Remarks1.Bottom + 2
        Dim RLeft As Integer = PictureBox_Remarks.Left + 2
        ' Diagram_config(0).M90_yobi13 is both the number of rows hidden here and the cap on rows
        ' shown below.
        For RCount = 0 To Diagram_config(0).M90_yobi13 - 1
            Label_SearchRemarks(RCount).Hide()
        Next RCount

        clsName.KeyD_Name.M09_namedivision = "K04"
        clsName.KeyD_Name.M09_linkdivision1 = linkDiv
        ' Names of division "K04" with linkdivision1 equal to the category are listed only when
        ' NameSelect(14) returns "OK". Otherwise the palette stays empty.
        If clsName.NameSelect(14) = "OK" Then
            ' GetName_Cnt is used as an inclusive upper bound, and the loop stops once the row cap
            ' is reached.
            For rno = 0 To clsName.GetName_Cnt
                If rno >= Diagram_config(0).M90_yobi13 Then
                    Exit For
                End If
                With clsName.Back_Name(rno)
                    Label_SearchRemarks(rno).Top = RTop
                    ' Each row gets an equal share of the palette height above Pf_Close's height.
                    ' For example, a 530 px palette with a 30 px Pf_Close and a cap of 20 gives
                    ' rows of Fix(500 / 20) = 25 px.
                    Label_SearchRemarks(rno).Height = CInt(Fix((PictureBox_Remarks.Height - Pf_Close.Height) / Diagram_config(0).M90_yobi13))
                    Label_SearchRemarks(rno).Left = PictureBox_Remarks.Left + 2
                    Label_SearchRemarks(rno).Width = PictureBox_Remarks.Width - 6
                    Label_SearchRemarks(rno).BackColor = Color.Gold
                    Label_SearchRemarks(rno).ForeColor = Color.Blue
                    Label_SearchRemarks(rno).Text = .M09_namename
                    Label_SearchRemarks(rno).Font = tgFont
                    Label_SearchRemarks(rno).BorderStyle = BorderStyle.Fixed3D
                    ' The Tag records the row's home position and its name code as
                    ' "top|left|code|". Label_Remarks_To_Device reads the first two fields to snap
                    ' the label back after a drop.
                    Label_SearchRemarks(rno).Tag = RTop & "|" & RLeft & "|" & .M09_namecode & "|"
                    Label_SearchRemarks(rno).Show() : Label_SearchRemarks(rno).BringToFront()
                    RTop = RTop + Label_SearchRemarks(rno).Height
                End With
            Next
        End If
        clsName = Nothing
    End Sub
    ''' <summary>
    ''' The row index comes from the numeric suffix of the control name, so "Label_SearchRemarks7"
    ''' gives 7. PlotRemarksInfo is cleared first, so a new press never reuses an earlier drop
    ''' target.
    ''' </summary>
    Private Sub Label_SearchRemarks_MouseDown(sender As Object, e As MouseEventArgs)
        Dim lbl As Label = CType(sender, Label)

        If lbl.Name.StartsWith("Label_SearchRemarks") Then
            PlotRemarksInfo.Clear()
            PlotRemarksInfo.SrcRowIndex = Val(lbl.Name.Replace("Label_SearchRemarks", ""))

            Select Case e.Button
                Case MouseButtons.Left
                    If R_SplitRatio <> 1 Then
                        Exit Sub
                    End If

                    ' Saves where inside the label the mouse was pressed. MouseMove subtracts this
                    ' from the cursor position so the label keeps the same grab point under the
                    ' pointer.
                    Lbl_DevNewSize = New Size(e.X, e.Y)
                    Label_SearchRemarks(PlotRemarksInfo.SrcRowIndex).BringToFront()

                Case MouseButtons.Right
                    TextBox5.Tag = lbl.Tag
                    TextBox5.BackColor = Color.Yellow
                    TextBox5.ImeMode = ImeMode.On
                    TextBox5.Top = lbl.Top + lbl.Height
                    ' TextBox5 opens just below the label, FrameCount wide, with its right edge
                    ' lined up with the label's right edge. While it sits off -100, IsInputWaiting
                    ' reports an edit in progress.
                    TextBox5.Left = lbl.Left - (FrameCount - lbl.Width)
                    TextBox5.Width = FrameCount
                    TextBox5.Text = lbl.Text
                    TextBox5.Focus()
                    TextBox5.BringToFront()
                    TextBox5.SelectAll()
            End Select
        End If

    End Sub

    Private Sub Label_SearchRemarks_MouseMove(sender As Object, e As MouseEventArgs)
        Select Case e.Button
            Case MouseButtons.Left
                '選んだコメントをドラッグして好きな場所に移動させる
                If R_SplitRatio <> 1 Then
                    Exit Sub
                End If
                If PlotRemarksInfo.SrcRowIndex < 0 Then Exit Sub

                ' Positions are worked out in the form's client coordinates: the cursor is
                ' converted with PointToClient and then the grab offset is removed.
                Label_SearchRemarks(PlotRemarksInfo.SrcRowIndex).Location = Me.PointToClient(Cursor.Position) - Lbl_DevNewSize

            Case Else
                Cursor.Current = Cursors.Hand
        End Select
    End Sub
    Private Sub Label_SearchRemarks_MouseUp(sender As Object, e As MouseEventArgs)
        Cursor.Current = Cursors.Default

        Select Case e.Button
            Case MouseButtons.Left
                '選んだコメントをデバイスに上書きする
                If R_SplitRatio <> 1 Then
                    Exit Sub
                End If
                If PlotRemarksInfo.SrcRowIndex < 0 Then Exit Sub

                ' Dropping with the left button tries to attach the comment to whichever icon lies
                ' under the label.
                Call Label_Remarks_To_Device()

        End Select
    End Sub

    ''' <summary>
    ''' Empties the comment text only when the controls exist, but always hides them.
    ''' </summary>
    Private Sub Label_Remarks_Clear(labelIndex As Integer)
        With RemarksInfo(labelIndex)
            If .HasCtrl Then
                .LblRemarks.Text = ""
            End If
            .HideCtrl()
        End With
    End Sub
    ''' <summary>
    ''' Turns a dropped palette label into a comment edit for the icon under its top-left corner.
    ''' Every path ends by moving the label back to its home position.
    ''' </summary>
    Private Sub Label_Remarks_To_Device()
        '----------------------------------------------------------------------------------------
        '選択したコメントをドラッグ＆ドロップしデバイスの上にドロップした場合の処理
        '----------------------------------------------------------------------------------------
        '---------- 選択したコメントのIcon位置を求める
        Dim w_lblSearchRemarks As Label = Label_SearchRemarks(PlotRemarksInfo.SrcRowIndex)
        ' -1 means no target, and it stays that way when input is pending. In that case nothing is
        ' registered and the label simply snaps back.
        PlotRemarksInfo.IconIndex = -1

        Dim OutErr As String = ""
        '---------- 入力中でない場合のみ位置を求める
        If Not IsInputWaiting(OutErr, True) Then
            ';;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;;
            ';スプリットファイルのアイコン位置起点
            Dim SyabanTop As Integer = w_lblSearchRemarks.Top - PictureBox_Split.Top - Panel_Base2.Top
            ' Converts the label's form position into PictureBox_Split coordinates, where the icon
            ' picture boxes are placed, by removing the panel and split offsets.
            Dim SyabanLeft As Integer = w_lblSearchRemarks.Left - PictureBox_Split.Left - Panel_Base2.Left
            For i = 0 To Icon_Count
                ' Edges count as inside, and the first visible icon in index order wins where
                ' icons overlap. Only the label's corner is tested, not its whole area.
                If PictureBox_DevArrange(i).Visible AndAlso PictureBox_DevArrange(i).Top <= SyabanTop And PictureBox_DevArrange(i).Bottom >= SyabanTop And
                        PictureBox_DevArrange(i).Left <= SyabanLeft And PictureBox_DevArrange(i).Right >= SyabanLeft Then
                    PlotRemarksInfo.IconIndex = i
                    Exit For
                End If
            Next
        End If

        '-----------------------------------------------------
        '位置が見つかったら上書き
        '-----------------------------------------------------
        If PlotRemarksInfo.IconIndex <> -1 AndAlso PictureBox_DevArrange(PlotRemarksInfo.IconIndex).Visible Then

            With PlotRemarksInfo
                .LabelText = w_lblSearchRemarks.Text
                .LabelTag = w_lblSearchRemarks.Tag.ToString
                .IconTag = PictureBox_DevArrange(PlotRemarksInfo.IconIndex).Tag.ToString
                ' The arrange code is field 0 of the icon's "|"-separated Tag.
                .ArrangeCode = GetTargetSplitData(0, .IconTag, "|")
                .Other = .IconTag

                ' commitOK is never set to False, so an existing comment only triggers a notice
                ' and the new text then replaces it.
                Dim commitOK = True
                If IsAlreadyRegist_Remarks(PlotRemarksInfo.ArrangeCode, Cmb_RemarksDisp.SelectedIndex) Then
                    MessageBox.Show("デバイス" & PlotRemarksInfo.ArrangeCode & "（" & PlotRemarksInfo.DeviceName & "）は既にコメントが存在します。登録すると古いコメントは削除されます。", "コメント登録", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                If commitOK Then
                    TextBox1.Text = PlotRemarksInfo.LabelText
                    Dim texttop As Integer, textleft As Integer
                    ' Converts the icon position back into form coordinates and opens the editor
                    ' at the icon's top, 2 px to the right of its right edge, pre-filled with the
                    ' palette text.
                    texttop = Panel_Base2.Top + PictureBox_Split.Top + PictureBox_DevArrange(PlotRemarksInfo.IconIndex).Top
                    textleft = Panel_Base2.Left + PictureBox_Split.Left + PictureBox_DevArrange(PlotRemarksInfo.IconIndex).Right + 2
                    input_Remarks("Remarks", texttop, textleft)
                End If

            End With
        End If
        'ドロップしたコメントは本来の場所に戻す
        Try
            ' The Tag's first two fields are the home top and left stored by
            ' Select_LabelSearchRemarks. A malformed Tag is ignored and the label stays where it
            ' was dropped.
            Dim posArray() As String = w_lblSearchRemarks.Tag.Split("|")
            w_lblSearchRemarks.Top = posArray(0)
            w_lblSearchRemarks.Left = posArray(1)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens TextBox1 as the comment editor at the given position. SyoriFlg is stored in
    ''' Remarks_Room_Flg to record which kind of entry is in progress. While the box is visible,
    ''' IsInputWaiting blocks other actions.
    ''' </summary>
    Private Sub input_Remarks(SyoriFlg As String, textTop As Integer, textLeft As Integer, Optional textHeight As Integer = 50, Optional textWidth As Integer = FrameCount)
        With TextBox1
            .BackColor = Color.Yellow
            .ImeMode = ImeMode.On
            .Top = textTop
            .Height = textHeight
            .Left = textLeft
            .Width = textWidth

            ' Keeps the editor inside the panel. For example, Left 900 and Width 200 give a right
            ' edge of 1100; with the panel's right edge at 1000, Left becomes 900 - 100 - 5 = 795,
            ' so the box ends 5 px inside.
            If Panel_Base2.Right < .Right Then
                .Left = .Left - (.Right - Panel_Base2.Right) - 5
            End If

            ' The box is shown before Focus is called, because a hidden control cannot take focus.
            .Show()
            .SelectAll()

            .BringToFront()
            .Focus()
        End With

        Remarks_Room_Flg = SyoriFlg

    End Sub
    Private Sub Label_Remarks_MouseDown(sender As Object, e As MouseEventArgs)
        Dim lbl As Label = CType(sender, Label)

        Select Case e.Button
            Case MouseButtons.Left

                If R_SplitRatio <> 1 Then
                    Exit Sub
                End If

                ' Lbl_Pos is reset before the name check, so a press on an unexpected label leaves
                ' -1 and MouseUp then saves nothing.
                Lbl_Pos = -1    'クリア

                If lbl.Name.StartsWith("Label_Remarks") Then
                    ' The grab point is kept in the label's own coordinates for MouseMove. The
                    ' numeric name suffix is the icon index shared with RemarksInfo and
                    ' PictureBox_DevArrange.
                    ptDragStart = e.Location
                    Lbl_Pos = Val(lbl.Name.Replace("Label_Remarks", ""))
                    Cursor.Current = Cursors.Hand : lbl.BringToFront()
                End If
            Case MouseButtons.Right
                With PlotRemarksInfo
                    .Clear()
                    ' The right button targets the icon with the same index as this comment label
                    ' and then opens the comment context menu at the cursor.
                    .IconIndex = Val(lbl.Name.Replace("Label_Remarks", ""))
                    .IconTag = PictureBox_DevArrange(.IconIndex).Tag.ToString
                    .ArrangeCode = GetTargetSplitData(0, .IconTag, "|")
                    .Other = .IconTag

                    ' The Boolean result of this call is discarded.
                    Call IsAlreadyRegist_Remarks(PlotRemarksInfo.ArrangeCode, Cmb_RemarksDisp.SelectedIndex)
                End With
                ContextMenuStrip5.Show(Cursor.Position)
        End Select
    End Sub

    Private Sub Label_Remarks_MouseMove(sender As Object, e As MouseEventArgs)
        Select Case e.Button
            Case MouseButtons.Left
                '選んだコメントをドラッグして好きな場所に移動させる
                If R_SplitRatio <> 1 Then
                    Exit Sub
                End If

                Dim lbl As Label = CType(sender, Label)
                ' e is relative to the label, which moves with each event, so adding the offset
                ' from the grab point keeps that point under the cursor. For example, a grab at
                ' (10,5) and a cursor now at (14,7) moves the label by (4,2).
                lbl.Location = New Point(lbl.Left + (e.X - ptDragStart.X),
                                         lbl.Top + (e.Y - ptDragStart.Y))

            Case Else
                Cursor.Current = Cursors.Hand
        End Select
    End Sub
    Private Sub Label_Remarks_MouseUp(sender As Object, e As MouseEventArgs)
        Cursor.Current = Cursors.Default

        Select Case e.Button
            Case MouseButtons.Left
                '選んだコメントをデバイスに上書きする
                If R_SplitRatio <> 1 Then
                    Exit Sub
                End If
                If Lbl_Pos < 0 Then Exit Sub

                ' Saves the new offset of the comment from its icon, then redraws the label from
                ' the saved value.
                With PlotRemarksInfo
                    .Clear()
                    .IconIndex = Lbl_Pos
                    .IconTag = PictureBox_DevArrange(.IconIndex).Tag.ToString
                    .ArrangeCode = GetTargetSplitData(0, .IconTag, "|")
                    .Other = .IconTag

                    ' This call is placed before the position math below, which reads
                    ' PlotRemarksInfo's icon positions, so keep that order.
                    Call IsAlreadyRegist_Remarks(PlotRemarksInfo.ArrangeCode, Cmb_RemarksDisp.SelectedIndex)

                    Dim New_Top As Integer, New_Left As Integer
                    Dim w_Top As Integer, w_Left As Integer
                    ' The label's offset from its icon on screen is added to the icon's stored
                    ' position. For example, IconTop 100 with the label 20 px above the icon gives
                    ' New_Top 80.
                    w_Top = RemarksInfo(Lbl_Pos).LblRemarks.Top - PictureBox_DevArrange(PlotRemarksInfo.IconIndex).Top
                    w_Left = RemarksInfo(Lbl_Pos).LblRemarks.Left - PictureBox_DevArrange(PlotRemarksInfo.IconIndex).Left
                    New_Top = PlotRemarksInfo.IconTop + w_Top
                    New_Left = PlotRemarksInfo.IconLeft + w_Left

                    '-----改行は消す
                    Dim w_Hcomme As String = Remarks_CrLfRemove(RemarksInfo(Lbl_Pos).GetText)
                    ' Loads the device's current comment record first, so Set_Remarks can build
                    ' the yobi0 value with the new position and text before it is written back.
                    Call Use_Remarks(Select_DevArrangeRemarks(PlotRemarksInfo.ArrangeCode, ""))
                    Dim w_yobi0 As String = Set_Remarks(New_Top, New_Left, w_Hcomme, "")
                    Call Update_Remarks(PlotRemarksInfo.ArrangeCode, "yobi0", w_yobi0, "", "", "", "")

                    Dim New_LastTop As Integer, New_LastLeft As Integer
                    ' Maps the stored position back to the screen by adding the split-to-stored
                    ' difference and removing the scroll. With New_Top 80, SplitIconTop 300,
                    ' IconTop 100 and a scroll of 50, the label is drawn at 80 + 200 - 50 = 230.
                    New_LastTop = New_Top + (PlotRemarksInfo.SplitIconTop - PlotRemarksInfo.IconTop) - R_SplitTop_ScrollBarMoving
                    New_LastLeft = New_Left + (PlotRemarksInfo.SplitIconLeft - PlotRemarksInfo.IconLeft) - 6
                    Disp_Label_RemarksSetMain("Label", Lbl_Pos, .Other, w_Hcomme, New_LastTop, New_LastLeft)
                End With
        End Select
    End Sub
    ''' <summary>
    ''' Returns the text with all CR and LF characters removed, so "A" CR LF "B" becomes "AB".
    ''' </summary>
    Private Function Remarks_CrLfRemove(ByVal w_Remarks As String) As String
        Dim w_RTN As String = ""
        Dim w_Remarks2 As String = ""

        Dim CrHelCodes As Char() = {vbCr} '-----改行コード１
        For Each CrCd As Char In CrHelCodes
            w_Remarks2 = w_Remarks.Replace(CrCd.ToString, "")
        Next
        Dim LeHelCodes As Char() = {vbCr, vbLf} '-----改行コード２
        ' Each pass starts again from w_Remarks2, so only the last code, LF, decides w_RTN. CR is
        ' still absent because the first loop already removed it.
        For Each CrCd As Char In LeHelCodes
            w_RTN = w_Remarks2.Replace(CrCd.ToString, "")
        Next

        Return w_RTN
    End Function
End Class
