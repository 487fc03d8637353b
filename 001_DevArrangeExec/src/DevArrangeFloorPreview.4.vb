' Drives the interactive layer of the floor preview form: showing or hiding device icons with
' their code labels and comment overlays, loading the department master to map departments and
' floor images to ridge codes, a three-tab comment search panel whose entries can be dragged onto
' icons, dragging existing comment labels to new positions, and drawing rooms. Most mouse and
' panel actions work only at a split ratio of exactly 1 and call IsInputWaiting first, so they
' never start while a comment box, the reference edit box or an icon adjustment is open.
' PlotRemarksInfo holds the target of the current comment operation. A press fills it, and the
' matching release reads it.
Imports DevClassLib


Partial Public Class DevArrangeFloorPreview
    Inherits Form

    ''' <summary>
    ''' The label and comment overlay appear only when they hold text, and hiding them never changes
    ''' z-order. On show, the icon is raised first, then its label, then the six comment pieces, so
    ''' the comment ends up above the icon.
    ''' </summary>
    Private Sub Icon_SetVisible(iconIndex As Integer, isShow As Boolean)
        PictureBox_DevArrange(iconIndex).Visible = isShow
        If isShow Then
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
            If RemarksInfo(iconIndex).GetText() <> "" Then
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
            With RemarksInfo(iconIndex)
                If .HasCtrl() AndAlso .GetText() <> "" Then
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

    ''' <summary>
    ''' The loop runs 0 To Icon_Count inclusive, so both arrays need Icon_Count + 1 entries. Icons
    ''' themselves stay visible. Only their code labels and comments are hidden.
    ''' </summary>
    Private Sub IconLabel_Clear()
        For i As Integer = 0 To Icon_Count
            RemarksInfo(i).HideCtrl()
            Label_DevCode(i).Hide()
        Next
    End Sub

    'デパートLINE非表示
    Public Sub DepartLine_Hide(Optional isHide As Boolean = True)
        'フロアプレビュー
        If Me.Visible Then
            ' Saves the current check state for DepartLine_Show to restore. With isHide = False
            ' the state is saved but the checkbox is left unchanged.
            Bak_Check_Depart_Checked = Me.Check_Depart.Checked
            If (isHide = True) Then
                Me.Check_Depart.Checked = True
            End If
        End If
    End Sub

    Public Sub DepartLine_Show()
        'フロアプレビュー
        If Me.Visible Then
            ' Restores whatever DepartLine_Hide last saved, so the two calls are meant to be
            ' paired. Nothing happens while the form is hidden.
            Me.Check_Depart.Checked = Bak_Check_Depart_Checked
        End If
    End Sub

    Private Sub GetDepartMaster()
        Try
            'デパートマスタ取得（デパートコード、リッジコード）
            Dim ClassDepart As New ClassDepart

            With ClassDepart
                Call .DepartSelect(10, "", "", "")
            End With
            ' GetDepart_Cnt is used as an inclusive upper bound. Rows whose yobi1 (the ridge code)
            ' is blank are skipped.
            For i = 0 To ClassDepart.GetDepart_Cnt
                Dim DTL As ClassDepart.TYPE_Depart = ClassDepart.Get_Back_Depart(i)
                If DTL.M10_yobi1.Trim() <> "" Then
                    ' The array is sized by the source index i. Any skipped row below a kept one
                    ' therefore stays in the array as a default-valued entry.
                    ReDim Preserve DepartMaster(i)
                    With DepartMaster(i)
                        .DepartCode = DTL.M10_DepartCode.Trim()
                        .DepartName = DTL.M10_DepartName.Trim()
                        .ShortName1 = DTL.M10_shortName1.Trim()
                        .RidgeCode = DTL.M10_yobi1.Trim()
                        .Yobi4 = DTL.M10_yobi4.Trim()
                        .Yobi5 = DTL.M10_yobi5.Trim()
                        'フロアマスタの背景画像に指定されるファイル 2025-10-14
                        .BaseImageFile = GetTargetSplitData(4, .Yobi5, "|").Trim()
                    End With
                End If
            Next
        Catch ex As Exception
            ' On any failure the master becomes a single default entry, so the lookups below still
            ' have an array to loop over.
            ReDim DepartMaster(0)
        End Try

    End Sub

    '指定デパートからリッジコードを取得
    Private Function GetRidgeCodeFromDepart(departCode As String) As String

        Dim ridgeCode As String = ""

        ' Linear scan in which the first department whose trimmed code equals the trimmed argument
        ' wins. An empty string is returned when none matches.
        For i As Integer = 0 To DepartMaster.Length - 1
            If DepartMaster(i).DepartCode = departCode.Trim() Then
                ridgeCode = DepartMaster(i).RidgeCode
                Exit For
            End If
        Next

        Return ridgeCode

    End Function

    Private Function GetRidgeCodeFromImage(floorImageFile As String) As String

        Dim ridgeCode As String = ""

        ' Same first-match scan as GetRidgeCodeFromDepart, but it matches on the floor background
        ' image file taken from field 4 of yobi5.
        For i As Integer = 0 To DepartMaster.Length - 1
            If DepartMaster(i).BaseImageFile = floorImageFile.Trim() Then
                ridgeCode = DepartMaster(i).RidgeCode
                Exit For
            End If
        Next

        Return ridgeCode

    End Function

    ''' <summary>
    ''' 入力中状態（コメント入力・編集・微調整）の判定
    ''' </summary>
    ''' <param name="retMsg">判定結果のメッセージ（入力中の場合はメッセージ、正常時は空文字）</param>
    ''' <param name="showMsgFlg">True=messagebox表示する、Default=false</param>
    ''' <returns>True=入力中状態である False=入力中状態ではない</returns>
    ''' <remarks></remarks>
    Public Function IsInputWaiting(Optional ByRef retMsg As String = "", Optional showMsgFlg As Boolean = False) As Boolean
        Dim retVal As Boolean = False
        retMsg = ""
        ' The checks run in priority order and only the first matching state is reported. TextBox5
        ' parked at Top = -100 means the reference edit box is closed, so any other Top counts as
        ' editing.
        If TextBox1.Visible Then
            'コメント入力中
            retVal = True
            retMsg = "コメントの入力中です。入力を終了してください。"
        ElseIf TextBox5.Top <> -100 Then
            '参照用コメント入力中
            retVal = True
            retMsg = "参照用コメントの編集中です。入力を終了してください。"
        ElseIf AdjustmentInfo.Mode = "Icon" AndAlso KeyPreview Then
            'Enterで確定出来る状態であればアイコンの微調整中
            retVal = True
            retMsg = "アイコンの微調整中です。Enterで完了してください。"
            ' Focus goes back to the split picture so the pending Enter that finishes the icon
            ' adjustment lands there.
            PictureBox_Split.Focus()
        Else
            ' Calling this function therefore has a side effect when nothing is pending: it clears
            ' the shape handles.
            ShapeHandle_Init("Clear", -1)
        End If
        If showMsgFlg AndAlso retMsg <> "" Then
            MessageBox.Show(retMsg, "入力中の確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Return retVal
    End Function

    '部署検索
    Private Sub PF_Filter_Click(sender As Object, e As EventArgs) Handles PF_Filter.Click

        ' ツリービュー起動
        If (DevArrangeTreeViewInstance Is Nothing OrElse DevArrangeTreeViewInstance.IsDisposed = True) Then
            ' A tree view is created only when none exists or the previous one was disposed.
            ' Otherwise the same window is re-shown and un-minimized. The form's top, right edge
            ' and height are passed so the tree view can open beside it.
            DevArrangeTreeViewInstance = New DevArrangeTreeView("Search|Floor", Me.Top, Me.Right, Me.Height, Cmb_DeviceChange.SelectedIndex)
            DevArrangeTreeViewInstance.Owner = Me
            DevArrangeTreeViewInstance.Show()
            DevArrangeTreeViewInstance.Refresh()
        Else
            DevArrangeTreeViewInstance.Show()
            DevArrangeTreeViewInstance.WindowState = FormWindowState.Normal
        End If

    End Sub

    ''' <summary>
    ''' コメント検索ボタンのイベントプロシージャ
    ''' 5-2.コメント検索　 2025.9.30
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Pf_RemarksSearch_Click(sender As Object, e As EventArgs) Handles Pf_RemarksSearch.Click
        'コメント検索ビューを表示
        '編集モード時（縮尺率　R_splitRatio = 1）のみ実行
        If R_SplitRatio <> 1 Then
            MessageBox.Show("編集モード（縮尺100%）で実行してください。", "コメント検索", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim retMsg As String = ""
        ' Passing True shows the pending-input message to the user before aborting.
        If IsInputWaiting(retMsg, True) Then
            'コメント入力中
            Exit Sub
        End If

        ' The panel opens only when the comment display combo is visible.
        If Cmb_RemarksDisp.Visible Then
            Dim Name As New ClassName()
            Cursor.Current = Cursors.WaitCursor 'ここで「待機カーソル」に設定
            ' Anchors the comment panel to the top-right corner of Panel_Base2.
            PictureBox_Remarks.Top = Panel_Base2.Top
            PictureBox_Remarks.Left = Panel_Base2.Right - PictureBox_Remarks.Width

            PictureBox_Remarks.Show()
            PictureBox_Remarks.BringToFront()
            'パネル上部にタブボタン1-3を表示
            Pf_Remarks1.Top = PictureBox_Remarks.Top + 1
            ' The three tabs sit left to right with 1-pixel gaps from the panel's top-left. Tab 1
            ' starts highlighted to match the SelectedIndex = 1 set below.
            Pf_Remarks1.Left = PictureBox_Remarks.Left + 2
            Pf_Remarks2.Top = Pf_Remarks1.Top
            Pf_Remarks2.Left = Pf_Remarks1.Right + 1
            Pf_Remarks3.Top = Pf_Remarks1.Top
            Pf_Remarks3.Left = Pf_Remarks2.Right + 1
            Pf_Remarks1.Show()
            Pf_Remarks1.BringToFront()
            Pf_Remarks2.Show()
            Pf_Remarks2.BringToFront()
            Pf_Remarks3.Show()
            Pf_Remarks3.BringToFront()
            Pf_Remarks1.BackColor = Color.Yellow
            Pf_Remarks2.BackColor = Pf_Close.BackColor
            Pf_Remarks3.BackColor = Pf_Close.BackColor
            '閉じるボタン
            Pf_RemarksClose.Top = Pf_Remarks1.Top
            ' The close button is right-aligned in the panel, 2 pixels in from its right edge.
            Pf_RemarksClose.Left = PictureBox_Remarks.Right - Pf_RemarksClose.Width - 2
            Pf_RemarksClose.Show()
            Pf_RemarksClose.BringToFront()

            'コメント検索中１（※１-１）を表示する
            '【2025-10-01】改修箇所３．コメント検索枠内表示処理(新規)
            Call Frm_Btnconfig("Pf_RemarksSearch", "")
            ' The combo index is kept equal to the tab number. IsAlreadyRegist_Remarks later
            ' receives it to choose which comment slot to check.
            Cmb_RemarksDisp.SelectedIndex = 1
            'コメントパネル内にコメント１を表示する
            Call Select_LabelSearchRemarks("1")
            Cursor.Current = Cursors.Default ' ここで「通常カーソル」に戻す
        End If
    End Sub

    Private Sub Pf_Remarks1_Click(sender As Object, e As EventArgs) Handles Pf_Remarks1.Click
        ' Each tab sets the combo index to the same number as the link division it loads, so later
        ' registration checks use the matching slot.
        Cmb_RemarksDisp.SelectedIndex = 1
        'コメント１を表示する
        Call Select_LabelSearchRemarks("1")
    End Sub

    Private Sub Pf_Remarks2_Click(sender As Object, e As EventArgs) Handles Pf_Remarks2.Click
        Cmb_RemarksDisp.SelectedIndex = 2
        'コメントパネル内にコメント２を表示する
        Call Select_LabelSearchRemarks("2")
    End Sub

    Private Sub Pf_Remarks3_Click(sender As Object, e As EventArgs) Handles Pf_Remarks3.Click
        Cmb_RemarksDisp.SelectedIndex = 3
        'コメントパネル内にコメント３を表示する
        Call Select_LabelSearchRemarks("3")
    End Sub

    Private Sub Pf_RemarksClose_Click(sender As Object, e As EventArgs) Handles Pf_RemarksClose.Click
        Pf_RemarksSearch_Close()
    End Sub

    Private Sub Pf_RemarksSearch_Close()
        'コメント検索画面を閉じる（フロアプレビュー画面は閉じない）
        If PictureBox_Remarks.Visible Then
            Cursor.Current = Cursors.WaitCursor 'ここで「待機カーソル」に設定
            Call Frm_Btnconfig("Pf_RemarksSearch_Close", "")

            ' Hides a fixed 100 labels, while Select_LabelSearchRemarks uses
            ' Diagram_config(0).M90_yobi13 labels. Label_SearchRemarks must hold at least 100
            ' entries.
            For i As Integer = 0 To 99
                Label_SearchRemarks(i).Hide()
            Next
            PictureBox_Remarks.Hide()
            Cursor.Current = Cursors.Default ' ここで「通常カーソル」に戻す
        End If

    End Sub

    Private Sub Select_LabelSearchRemarks(linkDiv As String)
        '=========================================================================================================
        ' 機能         :選択されたコメント内容をコメントパネル内に表示する
        ' 引き数　     :linkdivison = 　"1"/"2"/"3" 使用するコメントデータ
        ' 戻り値       :なし
        ' 機能説明     :データモデルのコメント検索処理（K04）を呼びだし、戻ってきた内容をコメントパネル内に表示する。
        '               一時に100件以上のコメントがあった場合考慮し、２次元配列で２００個までの格納を想定する
        '   　　　　　　No,コメント内容

        '  　　　　　　(参考）関連するオリジナル処理/画面　Cc_user.mdb Form_新規コメント入力
        ' 備考         :
        '=========================================================================================================
        Dim retMsg As String = ""
        If IsInputWaiting(retMsg, True) Then
            'コメント入力中
            Exit Sub
        End If
        ' Static keeps one font object per form instance instead of creating one on every tab
        ' switch.
        Static Linefont As Font = New Font("Meiryo UI", 9, FontStyle.Regular)
        Dim Name As New ClassName()
        ' All three tabs are reset to the neutral color first, so at most one ends up yellow. A
        ' linkDiv other than "1" to "3" highlights none but still runs the query.
        Pf_Remarks1.BackColor = Pf_Close.BackColor
        Pf_Remarks2.BackColor = Pf_Close.BackColor
        Pf_Remarks3.BackColor = Pf_Close.BackColor

        Select Case linkDiv
            Case "1"
                Pf_Remarks1.BackColor = Color.Yellow
            Case "2"
                Pf_Remarks2.BackColor = Color.Yellow
            Case "3"
                Pf_Remarks3.BackColor = Color.Yellow
            Case Else
        End Select

        Dim y1 As Integer = Pf_Remarks1.Bottom + 2
        Dim x1 As Integer = PictureBox_Remarks.Left + 2

        'コメント検索内容をクリア
        For i As Integer = 0 To Diagram_config(0).M90_yobi13 - 1
            Label_SearchRemarks(i).Hide()
        Next

        Name.KeyD_Name.M09_namedivision = "K04"
        Name.KeyD_Name.M09_linkdivision1 = linkDiv 'リンク区分（1～3）
        ' Loads the "K04" name entries for the chosen link division. Labels are filled only when
        ' NameSelect reports "OK".
        If Name.NameSelect(14) = "OK" Then
            ' GetName_Cnt is an inclusive bound, and the loop is also capped at M90_yobi13 so it
            ' never indexes past the label slots in use.
            For i As Integer = 0 To Name.GetName_Cnt
                If i >= Diagram_config(0).M90_yobi13 Then
                    Exit For
                End If
                With Name.Back_Name(i)
                    Label_SearchRemarks(i).Top = y1
                    'Ver2改修SSS2025.10.14
                    Label_SearchRemarks(i).Height = (PictureBox_Remarks.Height - Pf_Close.Height) / Diagram_config(0).M90_yobi13
                    'Ver2改修EEE2025.10.14
                    Label_SearchRemarks(i).Left = PictureBox_Remarks.Left + 2
                    Label_SearchRemarks(i).Width = PictureBox_Remarks.Width - 6
                    Label_SearchRemarks(i).BackColor = Color.Gold
                    Label_SearchRemarks(i).ForeColor = Color.Blue
                    Label_SearchRemarks(i).Text = .M09_namename
                    Label_SearchRemarks(i).Font = Linefont
                    Label_SearchRemarks(i).BorderStyle = BorderStyle.Fixed3D
                    ' The tag records the label's home top and left plus the name code.
                    ' Label_Remarks_To_Device reads fields 0 and 1 to snap a dropped label back.
                    Label_SearchRemarks(i).Tag = y1 & "|" & x1 & "|" & .M09_namecode & "|"
                    Label_SearchRemarks(i).Show()
                    Label_SearchRemarks(i).BringToFront() ' 前面に表示
                    y1 = (y1 + Label_SearchRemarks(i).Height)
                End With
            Next
        End If
        Name = Nothing
    End Sub

    ''' <summary>
    ''' コメントパネル内のコメントラベルボタン押下時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Label_SearchRemarks_MouseDown(sender As Object, e As MouseEventArgs)
        ' The row index comes from the control name's numeric suffix, so "Label_SearchRemarks12"
        ' gives 12. Every press clears PlotRemarksInfo first.
        Dim SClickObj As Label = CType(sender, Label)
        If SClickObj.Name.StartsWith("Label_SearchRemarks") Then
            PlotRemarksInfo.Clear()
            PlotRemarksInfo.SrcRowIndex = Val(SClickObj.Name.Replace("Label_SearchRemarks", ""))
            Select Case (e.Button)
                Case MouseButtons.Left  'アイコンの移動
                    If R_SplitRatio <> 1 Then
                        'Ver2改修SSS2025.10.14
                        Exit Sub
                        'Ver2改修EEE2025.10.14
                    End If

                    ' Stores the grab offset inside the label. MouseMove subtracts it so the label
                    ' does not jump to put its corner under the cursor.
                    Lbl_DevNewSize = New Size(e.X, e.Y)   'クリックされたボタン上の位置を保存
                    Label_SearchRemarks(PlotRemarksInfo.SrcRowIndex).BringToFront() ' 前面に表示
                Case MouseButtons.Right   'メニューを表示

                    '別プロセス TextBox1、TextBox2以外定型入力
                    '2025.06.26　SSS
                    TextBox5.Tag = SClickObj.Tag  '定型文データを保持

                    TextBox5.BackColor = Color.Yellow
                    TextBox5.ImeMode = ImeMode.On
                    TextBox5.Top = SClickObj.Top + SClickObj.Height
                    ' Right-aligns the edit box with the label. With Left = label.Left -
                    ' (FrameCount - label.Width), the box's right edge equals the label's right
                    ' edge.
                    TextBox5.Left = SClickObj.Left - (FrameCount - SClickObj.Width)
                    TextBox5.Width = FrameCount
                    TextBox5.Text = SClickObj.Text
                    TextBox5.Focus()
                    TextBox5.BringToFront() '最前面へ
                    TextBox5.SelectAll()
                Case Else
            End Select
        End If
    End Sub


    Private Sub Label_SearchRemarks_MouseMove(sender As Object, e As MouseEventArgs)
        Select Case (e.Button)
            Case MouseButtons.Left
                'ドラッグ処理
                If R_SplitRatio = 1 Then
                    If PlotRemarksInfo.SrcRowIndex >= 0 Then
                        ' Converts the screen cursor position to form client coordinates and
                        ' subtracts the grab offset saved on MouseDown.
                        Label_SearchRemarks(PlotRemarksInfo.SrcRowIndex).Location = Me.PointToClient(Cursor.Position) - Lbl_DevNewSize  'フォームに対するマウスカーソルの座標を取得
                    End If
                End If
            Case Else
                Cursor.Current = Cursors.Hand
        End Select
    End Sub

    Private Sub Label_SearchRemarks_MouseUp(sender As Object, e As MouseEventArgs)
        Cursor.Current = Cursors.Default
        Select Case (e.Button)
            Case MouseButtons.Left
                If R_SplitRatio = 1 Then
                    If PlotRemarksInfo.SrcRowIndex >= 0 Then
                        ' The drop is processed only at a split ratio of 1 and when MouseDown
                        ' recorded a row.
                        Label_Remarks_To_Device()
                    End If
                End If
            Case Else
        End Select

    End Sub

    Private Sub Label_Remarks_Clear(labelIndex As Integer)
        With RemarksInfo(labelIndex)
            ' The text is cleared only when the overlay control exists, but HideCtrl is always
            ' called.
            If .HasCtrl() Then
                .LblRemarks.Text = ""
            End If
            .HideCtrl()
        End With
    End Sub

    Private Sub Label_Remarks_To_Device()
        '=========================================================================================================
        ' 機能         :コメントパネル内のラベルがドラッグ＆ドロップされたときデバイスへコメントを張り付ける
        ' 引き数　     :なし
        ' 戻り値       :なし
        ' 機能説明     :
        ' 備考         :
        '=========================================================================================================
        Dim SClickObj As Label = CType(Label_SearchRemarks(PlotRemarksInfo.SrcRowIndex), Label)

        PlotRemarksInfo.IconIndex = -1   'TAG情報にアイコンがあるか調査開始時は"-1"
        Dim retMsg As String = ""
        ' While input is pending, no icon is searched. IconIndex stays -1, so nothing is pasted,
        ' but the label still snaps back below.
        If Not IsInputWaiting(retMsg, True) Then
            ' Converts the dropped label's top-left corner from form coordinates into
            ' PictureBox_Split coordinates. For example, a label Top of 300 with Split.Top = 20
            ' and Base2.Top = 50 gives TopY = 230, which falls inside an icon spanning Top 200 to
            ' Bottom 240.
            Dim TopY As Integer = (SClickObj.Top - PictureBox_Split.Top - Panel_Base2.Top)
            Dim LeftX As Integer = (SClickObj.Left - PictureBox_Split.Left - Panel_Base2.Left)

            ' The hit test includes the edges, and the lowest icon index wins where icons overlap.
            ' Hidden icons are skipped here, so a visible icon beneath them can still match.
            For i As Integer = 0 To Icon_Count
                If PictureBox_DevArrange(i).Visible AndAlso (PictureBox_DevArrange(i).Top <= TopY And PictureBox_DevArrange(i).Bottom >= TopY) And
                  (PictureBox_DevArrange(i).Left <= LeftX And PictureBox_DevArrange(i).Right >= LeftX) Then
                    PlotRemarksInfo.IconIndex = i
                    Exit For
                End If
            Next
        End If

        '(1) コメントを貼り付けるデバイスが取得できた場合(「PlotRemarksInfo.IconIndex = -1」じゃない場合)　の、処理実行
        If PlotRemarksInfo.IconIndex <> -1 Then
            If PictureBox_DevArrange(PlotRemarksInfo.IconIndex).Visible = True Then
                With PlotRemarksInfo
                    'コメント内容（デフォルト値）取得
                    .LabelText = SClickObj.Text
                    .LabelTag = SClickObj.Tag.ToString
                    '指定されたアイコンの位置情報（PictureBoxのTAG）取得
                    .IconTag = PictureBox_DevArrange(PlotRemarksInfo.IconIndex).Tag.ToString()
                    '指定されたアイコンの台帳コード（※PictureBoxのTAG）取得
                    .ArrangeCode = GetTargetSplitData(0, .IconTag, "|")
                    '指定されたアイコンの名称取得
                    .Other = .IconTag
                End With
                '起動判定フラグ trueなら起動
                Dim uDgic As Boolean = True
                '初めてコメント登録（変換日付を 1800/1/1に設定）の場合　or　登録済みコメントがある場合　（管理台帳登録コード、1=検索12 2=検索13 3=検索14)
                If IsAlreadyRegist_Remarks(PlotRemarksInfo.ArrangeCode, Cmb_RemarksDisp.SelectedIndex) = True Then
                    '選択されたデバイスに既にコメントが登録済みの場合（※未登録の場合はメッセージは表示しない）
                    'Cmb_RemarksDisp.SelectedIndex →選択されているコメント検索欄の番号
                    'M21_APDevFamiliyFlg12 ；　「フロアプレビュー１」タブに表示されている管理台帳登録コード
                    'M21_APDevFamiliyFlg13 ；　「フロアプレビュー２」タブに表示されている管理台帳登録コード
                    'M21_APDevFamiliyFlg14 ；　「フロアプレビュー３」タブに表示されている管理台帳登録コード
                    MessageBox.Show("デバイス" & PlotRemarksInfo.ArrangeCode & "（" & PlotRemarksInfo.DeviceName & "）は既にコメントが存在します。登録すると古いコメントは削除されます。", "コメント登録", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                If uDgic = True Then
                    ' Pre-fills the comment box with the dragged text and places it 2 pixels right
                    ' of the target icon, in form coordinates.
                    TextBox1.Text = PlotRemarksInfo.LabelText
                    Dim TempTop As Integer = Panel_Base2.Top + PictureBox_Split.Top + PictureBox_DevArrange(PlotRemarksInfo.IconIndex).Top
                    Dim TempLeft As Integer = Panel_Base2.Left + PictureBox_Split.Left + PictureBox_DevArrange(PlotRemarksInfo.IconIndex).Right + 2
                    input_Remarks("Remarks", TempTop, TempLeft, 50, FrameCount)
                End If
            End If
        End If
        'コメントパネル内のコメントラベルボタンをもとの位置に戻す（2025.05.21）  2025.7.31 SSS
        Try
            ' Restores the label to the top and left saved in its tag. A missing or malformed tag
            ' is ignored, leaving the label where it was dropped.
            Dim TempData() As String = SClickObj.Tag.Split("|")
            SClickObj.Top = TempData(0)
            SClickObj.Left = TempData(1)
            Panel_Base2.AutoScroll = True   'スクロールバーを有効にする
        Catch ex As Exception
        End Try

    End Sub

    Private Sub input_Remarks(SyoriFlg As String, textTop As Integer, textLeft As Integer, Optional textHeight As Integer = 50, Optional textWidth As Integer = 400)

        With TextBox1
            .BackColor = Color.Yellow
            .ImeMode = ImeMode.On
            .Top = textTop
            .Height = textHeight
            .Left = textLeft
            .Width = textWidth
            ' Keeps the box inside Panel_Base2. For example, with a panel right edge of 1000 and
            ' the box at Left 800, Width 400, its right edge of 1200 moves left by 205, giving
            ' Left 595 and right edge 995.
            If Panel_Base2.Right < .Right Then
                .Left = .Left - (.Right - Panel_Base2.Right) - 5
            End If
            .Show()
            .SelectAll()
            .BringToFront() 'テキスト入力ボックスを最前面へ
            .Focus()
        End With


        ' Records which kind of input the open TextBox1 belongs to.
        Remarks_Room_Flg = SyoriFlg

    End Sub

    Private Sub Label_Remarks_MouseDown(sender As Object, e As MouseEventArgs)
        Dim SClickObj As Label = CType(sender, Label)
        Select Case (e.Button)
            Case MouseButtons.Left  'アイコンの移動
                If R_SplitRatio <> 1 Then
                    'Ver2改修SSS2025.10.14
                    Exit Sub 'Ver2改修EEE2025.10.14
                End If

                ' Reset first so a release on a non-comment label does nothing in MouseUp.
                ' ptDragStart is in label-local coordinates.
                Lbl_Pos = -1
                If SClickObj.Name.StartsWith("Label_Remarks") Then
                    ptDragStart = e.Location
                    Lbl_Pos = Val(SClickObj.Name.Replace("Label_Remarks", ""))
                    Cursor.Current = Cursors.Hand
                    SClickObj.BringToFront() '最前面にする
                End If
            Case MouseButtons.Right   'メニューを表示
                With PlotRemarksInfo
                    .Clear()
                    ' Comment label i belongs to icon i, so the name suffix is also the icon index
                    ' whose tag supplies the registration code.
                    .IconIndex = Val(SClickObj.Name.Replace("Label_Remarks", ""))
                    .IconTag = PictureBox_DevArrange(.IconIndex).Tag.ToString()
                    .ArrangeCode = GetTargetSplitData(0, .IconTag, "|")
                    .Other = .IconTag
                End With
                'メニュー表示  Ver6.02　2024.11.12
                IsAlreadyRegist_Remarks(PlotRemarksInfo.ArrangeCode, Cmb_RemarksDisp.SelectedIndex)

                ContextMenuStrip5.Show(Cursor.Position)
            Case Else
        End Select
    End Sub

    Private Sub Label_Remarks_MouseMove(sender As Object, e As MouseEventArgs)
        Select Case (e.Button)
            Case MouseButtons.Left
                If R_SplitRatio = 1 Then
                    'コントロール(label)を取得
                    Dim SClickObj As Label = CType(sender, Label)
                    'ドラッグ処理
                    SClickObj.Location = New Point(
                      SClickObj.Left + e.X - ptDragStart.X,
                      SClickObj.Top + e.Y - ptDragStart.Y)
                End If
            Case Else
                Cursor.Current = Cursors.Hand
        End Select

    End Sub

    Private Sub Label_Remarks_MouseUp(sender As Object, e As MouseEventArgs)
        Cursor.Current = Cursors.Default
        Select Case (e.Button)
            Case MouseButtons.Left  'アイコンの移動
                If R_SplitRatio = 1 Then
                    If Lbl_Pos >= 0 Then
                        With PlotRemarksInfo
                            .Clear()
                            .IconIndex = Lbl_Pos
                            .IconTag = PictureBox_DevArrange(.IconIndex).Tag.ToString()
                            .ArrangeCode = GetTargetSplitData(0, .IconTag, "|")
                            .Other = .IconTag
                        End With
                        '既に登録されているかの判定をコメントタブごとに行う
                        IsAlreadyRegist_Remarks(PlotRemarksInfo.ArrangeCode, Cmb_RemarksDisp.SelectedIndex)
                        '2025.05.09 今回の計算結果＝コメント枠内のコメント座標（頂点）　- デバイス座標　算出
                        Dim idx As Integer = Lbl_Pos
                        Dim TempData As String
                        'Ver2改修　Ｙ座標Ｘ座標をRemarksInfoから取得
                        Dim RemarksTop As Integer = RemarksInfo(idx).LblRemarks.Top - PictureBox_DevArrange(PlotRemarksInfo.IconIndex).Top
                        Dim RemarksLeft As Integer = RemarksInfo(idx).LblRemarks.Left - PictureBox_DevArrange(PlotRemarksInfo.IconIndex).Left
                        '今回の計算結果＝台帳登録　- デバイス座標　算出
                        Dim AppTop As Integer = PlotRemarksInfo.IconTop + RemarksTop
                        Dim AppLeft As Integer = PlotRemarksInfo.IconLeft + RemarksLeft

                        '対象アイコンのコメント（改行削除）を取得
                        Dim Diagram_Remarks As String = Remarks_CrLfRemove(RemarksInfo(idx).GetText())
                        '対象のコメントを台帳（管理台帳）から削除
                        Call Use_Remarks(Select_DevArrangeRemarks(PlotRemarksInfo.ArrangeCode, ""))
                        'デバイスに選択されているコメントを管理台帳に登録
                        TempData = Set_Remarks(AppTop, AppLeft, Diagram_Remarks, "")
                        Call Update_Remarks(PlotRemarksInfo.ArrangeCode, "yobi0", TempData, "", "", "", "")
                        'データモデルの検索処理に渡すX座標,Y座標算出（アイコン座標＋スプリット座標（数値がアイコンごとに異なる値）＋スプリットの移動数値）
                        Dim SortTop As Integer = AppTop + (PlotRemarksInfo.SplitIconTop - PlotRemarksInfo.IconTop) - R_SplitTop_ScrollBarMoving
                        Dim SortLeft As Integer = AppLeft + (PlotRemarksInfo.SplitIconLeft - PlotRemarksInfo.IconLeft) - 6  ' スプリットの左-枠の位置
                        Call Disp_Label_RemarksSetMain("Label", idx, PlotRemarksInfo.Other, Diagram_Remarks, SortTop, SortLeft)
                    End If
                End If
            Case Else
        End Select
    End Sub

    Private Function Remarks_CrLfRemove(w_Remarks As String) As String
        Dim TempRemarks As String = ""
        Dim TempRemarks2 As String = ""
        Dim CrLf(0) As Char
        CrLf(0) = vbCr
        'キャリッジリターンの置換
        For Each MojiCode As Char In CrLf
            ' With a single-character array, this yields the input with every CR removed.
            TempRemarks = w_Remarks.Replace(MojiCode.ToString, "")
        Next

        Dim CrLf2(1) As Char
        CrLf2(0) = vbCr
        CrLf2(1) = vbLf
        'ラインフィードの置換
        For Each MojiCode As Char In CrLf2
            TempRemarks2 = TempRemarks.Replace(MojiCode.ToString, "")
        Next
        Remarks_CrLfRemove = TempRemarks2
    End Function

    Private Sub Disp_Room(Optional mode As String = "")
        '15-9.部屋表示
        Dim i, sx, sy As Integer
        ' Redisp redraws from the cached Config_Room without querying. Entries without yobi data,
        ' or with a blank x or y, are skipped.
        If mode = "Redisp" Then
            For i = 0 To Config_Room.Length - 1
                With Config_Room(i)
                    If .M02_yobi Is Nothing Then
                        Continue For
                    End If

                    If .M02_yobi(1).Trim() <> "" AndAlso .M02_yobi(2).Trim() <> "" Then
                        ' Stored coordinates are shifted by 6 and 76 into split-picture
                        ' coordinates. For example, "106" and "176" become (100, 100).
                        sx = Val(.M02_yobi(1)) - 6
                        sy = Val(.M02_yobi(2)) - 76
                        Call Disp_Room_Main(i, sx, sy, .M02_RoomWidth, .M02_RoomHeigth, .M02_RoomCode, .M02_RoomName)
                        Label_Room(i).BringToFront()
                    End If
                End With
            Next
        Else
            Dim room As New ClassRoom()
            Dim dpList As String = ""

            ' Builds a quoted, comma-separated list of departments on the current ridge, such as
            ' "'A01','A02'", to pass as the department key.
            For i = 0 To DepartMaster.Length - 1
                If DepartMaster(i).RidgeCode = R_RidgeCode Then
                    dpList = dpList & "'" & DepartMaster(i).DepartCode & "',"
                End If
            Next
            dpList = dpList.TrimEnd(","c)

            '台帳検索
            With room
                .KeyD_Room.M02_DepartCode = dpList
                .RoomSelect(16, .KeyD_Room)
            End With

            'デバイス配置
            If room.Room_Cnt <> -1 Then
                Dim idx As Integer = 0
                For i = 0 To room.Room_Cnt
                    If i > 99 Then
                        Exit For
                    End If
                    ReDim Preserve Config_Room(idx)
                    ' Each room is cached so Redisp can redraw it later without another query.
                    Config_Room(idx) = room.Back_Room(i)
                    With room.Back_Room(i)
                        If .M02_yobi(1).Trim() <> "" AndAlso .M02_yobi(2).Trim() <> "" Then
                            sx = Val(.M02_yobi(1)) - 6
                            sy = Val(.M02_yobi(2)) - 76
                            Call Disp_Room_Main(idx, sx, sy, .M02_RoomWidth, .M02_RoomHeigth, .M02_RoomCode, .M02_RoomName)
                        End If
                        ' Each room owns four frame pictures at indices idx*4 to idx*4+3 plus one
                        ' label. All are added to the split picture even when the room has no
                        ' coordinates.
                        For z As Integer = 0 To 3
                            PictureBox_Split.Controls.Add(PictureBox_Frame(idx * 4 + z))
                        Next
                        PictureBox_Split.Controls.Add(Label_Room(idx))
                        Label_Room(idx).BringToFront()
                        idx = idx + 1
                    End With
                Next
            End If
            room = Nothing
        End If
    End Sub

End Class
