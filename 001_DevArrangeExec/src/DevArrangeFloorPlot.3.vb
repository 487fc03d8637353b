' Backs part of a floor-plot form by caching department rows that carry a ridge code, keeping
' per-ridge location names in M09_Name under the division "R" plus the ridge code, and building a
' two-level TreeView from the same K05 codes. A clicked location in that tree can be copied into
' the location combo. Remark labels can be dragged next to device icons; the drop point is
' converted back to stored icon coordinates and saved. Device-code labels are laid over the icons
' in one of several display modes. Form-level state such as DepartMaster, PlotRemarksInfo, Lbl_Pos
' and ptDragStart is shared between handlers, so a label's mouse-down must run before its move and
' up.
Option Explicit On
Imports ADODB
Imports System.Math
Imports DevClassLib
Imports System.Net

Partial Public Class DevArrangeFloorPlot
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Vertical offset subtracted when turning a stored split-icon top into an on-screen label top;
    ''' Cmb_DevCode_SelectedIndexChanged uses the same 76 as a literal, together with a horizontal
    ''' offset of 6, so remark and device-code labels are placed the same way.
    ''' </summary>
    Private Const R_SplitTop_ScrollBarMoving As Integer = 76

    ''' <summary>
    ''' Fills DepartMaster from department records, keeping only departments whose yobi1 (used here
    ''' as the ridge code) is non-blank; GetRidgeCodeFromDepart and GetRidgeCodeFromImage search
    ''' this array afterwards.
    ''' </summary>
    Private Sub GetDepartMaster()
        Try
            'DepartMasterの初期化
            Dim oDepart As New DevClassLib.ClassDepart
            With oDepart
                Call .DepartSelect(10)
                ' The upper bound includes GetDepart_Cnt() itself; each kept record is stored at
                ' its source index i, growing the array with ReDim Preserve.
                For i As Integer = 0 To .GetDepart_Cnt()
                    Dim wk_Depart = .Get_Back_Depart(CShort(i))
                    If wk_Depart.M10_yobi1.Trim() <> "" Then
                        ReDim Preserve DepartMaster(i)
                        DepartMaster(i).DepartCode = wk_Depart.M10_DepartCode.Trim()
                        DepartMaster(i).DepartName = wk_Depart.M10_DepartName.Trim()
                        DepartMaster(i).ShortName1 = wk_Depart.M10_shortName1.Trim
                        DepartMaster(i).RidgeCode = wk_Depart.M10_yobi1.Trim()
                        DepartMaster(i).Yobi4 = wk_Depart.M10_yobi4.Trim()
                        DepartMaster(i).Yobi5 = wk_Depart.M10_yobi5.Trim()
                        ' The floor image file name is taken from Yobi5 through GetTargetSplitData
                        ' with position 4 and the | separator, and is the value
                        ' GetRidgeCodeFromImage compares against.
                        DepartMaster(i).BaseImageFile = GetTargetSplitData(4, DepartMaster(i).Yobi5, "|").Trim()
                    End If
                Next
            End With
        Catch ex As Exception
            ' Any failure while loading leaves a one-element array, so later loops over
            ' DepartMaster.Length still have an array to run over.
            ReDim DepartMaster(0)
        End Try
    End Sub

    ''' <summary>
    ''' Linear search returning the ridge code of the first department whose code equals the trimmed
    ''' argument, or an empty string if none matches; stored codes are already trimmed by
    ''' GetDepartMaster.
    ''' </summary>
    Private Function GetRidgeCodeFromDepart(ByVal departCode As String) As String
        Dim retValue As String = ""
        For i = 0 To DepartMaster.Length - 1
            If DepartMaster(i).DepartCode = departCode.Trim Then
                retValue = DepartMaster(i).RidgeCode
                Exit For
            End If
        Next

        '### 終了 #####################################################################################
        Return retValue
    End Function

    ''' <summary>
    ''' Same search as GetRidgeCodeFromDepart but keyed on the floor image file name, so a displayed
    ''' floor image can be mapped back to its ridge code.
    ''' </summary>
    Private Function GetRidgeCodeFromImage(ByVal floorImageFile As String) As String
        Dim retValue As String = ""
        For i = 0 To DepartMaster.Length - 1
            If DepartMaster(i).BaseImageFile = floorImageFile.Trim Then
                retValue = DepartMaster(i).RidgeCode
                Exit For
            End If
        Next

        '### 終了 #####################################################################################
        Return retValue
    End Function

    ''' <summary>
    ''' Registers a location name for a ridge: if a row already exists it may raise a usage counter,
    ''' otherwise a new M09_Name row is inserted; returns False if any step throws.
    ''' </summary>
    Private Function LocationNameList_Add(ByVal ridgeCode As String, ByVal locationName As String) As Boolean
        Dim retValue As Boolean = True
        Try
            Dim oName As New DevClassLib.ClassName
            Dim recName As New DevClassLib.ClassName.TYPE_Name
            recName = New ClassName.TYPE_Name
            ' The division "R" & ridgeCode is the same key SelectionTree_Init uses to hang
            ' location names under their ridge node, e.g. ridge "03" gives "R03".
            Dim namedivision As String = "R" & ridgeCode
            oName.KeyD_Name.M09_namecode = locationName
            oName.KeyD_Name.M09_namedivision = namedivision
            ' NameSelect(13) looks up the row by the name code and division just set in KeyD_Name;
            ' "OK" means it exists.
            If oName.NameSelect(13) = "OK" Then
                ' Counting is done only when the config flag M90_yobi5 is "1"; otherwise an
                ' existing name is left unchanged.
                If DevArrangeFloor_config(0).M90_yobi5 = "1" Then
                    recName = oName.Get_Back_Name()
                    ' yobi1 holds the counter as text; Val of "4" gives 4, so the new value is 5,
                    ' and a blank value counts as 0 and becomes 1.
                    Dim WK_Line As Integer = CInt(Val(recName.M09_yobi1) + 1)
                    Dim oDB As New ClassDB
                    Call oDB.DB_Connect(cnn, HiKg, HiKan)
                    lstrSQL = "UPDATE M09_Name SET "
                    lstrSQL &= "yobi1 = '" & WK_Line.ToString() & "'"
                    lstrSQL &= ",updatedate     = '" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "'"                          '更新日
                    lstrSQL &= ",updateid       = 'MANAGER'"                                      'ログオンユーザー
                    lstrSQL &= ",updateterminal = '" & Dns.GetHostName() & "'"                                  '更新端末
                    ' Single quotes in the key values are doubled so names containing an
                    ' apostrophe still match the stored literal.
                    lstrSQL &= " Where namedivision = '" & Replace(namedivision, "'", "''") & "'"
                    lstrSQL &= " And namecode = '" & Replace(locationName, "'", "''") & "'"
                    Try
                        cnn.Execute(lstrSQL)
                    Finally
                        ' The connection is closed in Finally even when Execute throws; the
                        ' exception then reaches the outer Catch and the function returns False.
                        Call oDB.DB_Disconnect(cnn)
                    End Try
                End If
            Else
                oName.NameClear(recName)

                ' A new name uses the location text as both code and display name, starts its
                ' counter yobi1 at "1" and takes its line value from config M90_yobi4.
                recName.M09_namecode = locationName
                recName.M09_namename = recName.M09_namecode
                recName.M09_namedivision = namedivision
                recName.M09_line = DevArrangeFloor_config(0).M90_yobi4
                recName.M09_yobi1 = "1"
                oName.NameInsert(recName)
            End If
            oName = Nothing
        Catch ex As Exception
            retValue = False
        End Try
        Return retValue
    End Function

    ''' <summary>
    ''' Physically deletes the M09_Name row for this ridge division and location name; returns True
    ''' even if no row matched, and False only when an exception occurs.
    ''' </summary>
    Private Function LocationNameList_Remove(ByVal ridgeCode As String, ByVal locationName As String) As Boolean
        Dim retValue As Boolean = True
        Try
            Dim namedivision As String = "R" & ridgeCode
            'M09_nameの物理削除
            Dim oDB As New ClassDB
            Call oDB.DB_Connect(cnn, HiKg, HiKan)
            lstrSQL = "DELETE FROM M09_Name "
            lstrSQL &= " WHERE namedivision = '" & Replace(namedivision, "'", "''") & "'"
            lstrSQL &= " AND namecode = '" & Replace(locationName, "'", "''") & "'"
            Try
                cnn.Execute(lstrSQL)
            Finally
                Call oDB.DB_Disconnect(cnn)
            End Try
        Catch ex As Exception
            retValue = False
        End Try
        Return retValue
    End Function

    ''' <summary>
    ''' アイコンの微調整中かどうか
    ''' </summary>
    Public Function IsInputWaiting(Optional ByRef retMsg As String = "", Optional ByVal showMsgFlg As Boolean = False) As Boolean
        ' Checks, in priority order, the location combo, the comment text box and icon
        ' fine-adjustment mode; the first pending input wins, sets the message and, for the combo
        ' and the icon mode, moves focus back to the control being edited.
        IsInputWaiting = False

        retMsg = ""
        If CmbLocation.Enabled AndAlso CmbLocation.Visible Then
            IsInputWaiting = True
            retMsg = "設置場所の入力中です。入力を終了してください。"
            CmbLocation.Focus()
        ElseIf TextBox1.Visible Then
            IsInputWaiting = True
            retMsg = "コメントの入力中です。入力を終了してください。"
        ElseIf AdjustmentInfo.Mode = "Icon" AndAlso Me.KeyPreview Then
            IsInputWaiting = True
            retMsg = "アイコンの微調整中です。Enterで完了してください。"
            PictureBox_Split.Focus()
        End If

        ' With showMsgFlg the message is also shown in a dialog; the return value is True whenever
        ' any input is pending, with or without the dialog.
        If showMsgFlg Then
            If retMsg <> "" Then
                MessageBox.Show(retMsg, "入力中の確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If
        End If
    End Function

    ''' <summary>
    ''' 選択画面(TreeView)の初期設定、データ読込・生成
    ''' </summary>
    ''' <param name="targetList">初期表示リストの種別名称(設置場所、所属の何れか)</param>
    Private Sub SelectionTree_Init(ByVal targetList As String, Optional ByVal displayMode As String = "", Optional ByVal targetRidgeCode As String = "")
        ' Rebuilds SelectionTreeView from scratch: both list types start from the K05 name
        ' records, which become the top-level nodes, and differ only in which children are
        ' attached.
        Dim onj_Name As New ClassName
        Dim str_Name(0) As ClassName.TYPE_Name
        Dim int_Name As Integer = 0
        Me.SuspendLayout()

        'TreeViewの作成
        Dim oNode As TreeNode                                       'ノード
        Dim int_Cnt As Integer                                       'ループ
        Dim int_Cnt_2 As Integer                                       'ループ
        SelectionTreeView.Nodes.Clear()                                   'すべてのノードを削除する
        Select Case targetList
            Case "DeviceLocation", "Depart"         '設置場所 ,所属
                onj_Name.KeyD_Name.M09_namedivision = "K05"
                Call onj_Name.NameSelect(12)
                For int_Cnt = 0 To onj_Name.GetName_Cnt()
                    ' Code "00" is skipped, so it never becomes a top-level node; str_Name
                    ' collects the remaining records and int_Name counts them.
                    If Trim(onj_Name.Get_Back_Name(CShort(int_Cnt)).M09_namecode) <> "00" Then
                        ReDim Preserve str_Name(int_Name)
                        str_Name(int_Name) = onj_Name.Get_Back_Name(CShort(int_Cnt))
                        int_Name += 1
                    End If
                Next
        End Select

        Select Case targetList
            Case "DeviceLocation"         '設置場所 
                ' Builds a comma-separated list of quoted divisions, e.g. codes 01 and 02 give
                ' 'R01','R02', which is passed as the division key to NameSelect(17) to fetch
                ' location names for all ridges in one call.
                Dim strWk As String = ""
                For i = 0 To int_Name - 1
                    If i > 0 Then strWk &= ","
                    strWk &= "'R" & str_Name(i).M09_namecode.Trim & "'"
                Next
                Dim str_Name2(0) As ClassName.TYPE_Name
                Dim int_Name2 As Integer = 0
                onj_Name.KeyD_Name.M09_namedivision = strWk
                If onj_Name.NameSelect(17) = "OK" Then
                    For int_Cnt = 0 To onj_Name.GetName_Cnt()
                        ReDim Preserve str_Name2(int_Name2)
                        str_Name2(int_Name2) = onj_Name.Get_Back_Name(CShort(int_Cnt))
                        int_Name2 += 1
                    Next
                End If

                SelectionTreeView.Width = 202
                For int_Cnt = 0 To int_Name - 1
                    oNode = SelectionTreeView.Nodes.Add(str_Name(int_Cnt).M09_namename.Trim)
                    ' The K05 code is kept in Tag; the right-click menu and the "upd" expansion
                    ' below read it back.
                    oNode.Tag = str_Name(int_Cnt).M09_namecode.Trim
                    Dim nameDivision As String = "R" & str_Name(int_Cnt).M09_namecode.Trim
                    For int_Cnt_2 = 0 To int_Name2 - 1
                        ' A location name becomes a child when its division equals "R" plus this
                        ' node's code, matching how LocationNameList_Add stores it.
                        If str_Name2(int_Cnt_2).M09_namedivision.Trim = nameDivision Then
                            oNode.Nodes.Add(str_Name2(int_Cnt_2).M09_namename)        '2017.01.11 MOD
                        End If
                    Next int_Cnt_2
                Next int_Cnt

            Case "Depart"   '所属
                Dim onj_Depart As New ClassDepart
                Dim int_Depart As Integer = 0
                Dim str_Depart(0) As ClassDepart.TYPE_Depart
                Call onj_Depart.DepartSelect(10)
                For int_Cnt = 0 To onj_Depart.GetDepart_Cnt()
                    ' Only departments with a non-blank yobi1 are kept, the same filter
                    ' GetDepartMaster uses.
                    If onj_Depart.Get_Back_Depart(CShort(int_Cnt)).M10_yobi1.Trim() <> "" Then
                        ReDim Preserve str_Depart(int_Depart)
                        str_Depart(int_Depart) = onj_Depart.Get_Back_Depart(CShort(int_Cnt))
                        int_Depart += 1
                    End If
                Next int_Cnt

                SelectionTreeView.Width = 202
                For int_Cnt = 0 To int_Name - 1
                    oNode = SelectionTreeView.Nodes.Add(str_Name(int_Cnt).M09_namename.Trim)
                    For int_Cnt_2 = 0 To int_Depart - 1            'Cmb_FloorList 所属一覧
                        ' A department is placed under the K05 node whose code equals its yobi1,
                        ' shown as department code, a space and the department name.
                        If str_Name(int_Cnt).M09_namecode.Trim = str_Depart(int_Cnt_2).M10_yobi1.Trim Then   '変更
                            oNode.Nodes.Add(str_Depart(int_Cnt_2).M10_DepartCode & " " & str_Depart(int_Cnt_2).M10_DepartName)
                        End If
                    Next int_Cnt_2
                Next int_Cnt
                onj_Depart = Nothing

            Case Else
                ' Any other list name yields a single placeholder node showing the name in
                ' brackets.
                SelectionTreeView.Nodes.Add("[" & targetList & "]")
        End Select
        Me.ResumeLayout()
        SelectionTreeView.CheckBoxes = False

        onj_Name = Nothing

        '#####[選択対象ノード展開]#######################################################################
        If displayMode.ToLower() = "upd" Then
            For Each nodeSearch As TreeNode In SelectionTreeView.Nodes
                If nodeSearch.Tag.ToString = targetRidgeCode Then
                    nodeSearch.Expand()
                    Exit For
                End If
            Next
        End If
        '#################################################################################################
    End Sub

    Private Sub SelectionTreeView_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles SelectionTreeView.NodeMouseClick
        Try
            ' Only child nodes (level 1) react; clicks on ridge nodes at level 0 do nothing, and
            ' any exception is swallowed.
            Select Case e.Button
                Case Windows.Forms.MouseButtons.Right
                    Dim menuPoint As Point = Cursor.Position
                    Select Case e.Node.Level
                        Case 0
                        Case 1
                            ' The menu Tag carries parent code, parent text and child text joined
                            ' by |, e.g. "03|North|Room 1", for the menu's item handlers to read.
                            ContextMenuStrip6.Tag = e.Node.Parent.Tag.ToString & "|" & e.Node.Parent.Text & "|" & e.Node.Text
                            ContextMenuStrip6.Show(menuPoint)
                    End Select
                Case Windows.Forms.MouseButtons.Left
                    Select Case e.Node.Level
                        Case 0
                        Case 1
                            CmbLocation.Text = e.Node.Text
                            ' TabIndex is set to follow the tree and a Tab key is sent so focus
                            ' leaves the tree the usual way before the combo's text is selected
                            ' for editing.
                            CmbLocation.TabIndex = SelectionTreeView.TabIndex + 1
                            SendKeys.Send("{Tab}")
                            CmbLocation.SelectAll()
                            CmbLocation.Focus()
                    End Select
            End Select

        Catch ex As Exception
        End Try
    End Sub

    Private Sub PF_Filter_Click(sender As Object, e As EventArgs) Handles PF_Filter.Click


        ' Keeps a single DevArrangeTreeView window: a new one is created only if none exists or
        ' the old one was disposed, otherwise the existing one is shown and restored from
        ' minimized.
        If DevArrangeTreeViewInstance Is Nothing OrElse DevArrangeTreeViewInstance.IsDisposed Then
            ' The new window gets the mode "Search|FloorPlot", this form's top, right edge and
            ' height, and the selected device index; Owner = Me ties it to this form.
            DevArrangeTreeViewInstance = New DevArrangeTreeView("Search|FloorPlot", Me.Top, Me.Right, Me.Height, Cmb_DeviceChange.SelectedIndex)
            DevArrangeTreeViewInstance.Owner = Me
            DevArrangeTreeViewInstance.Show()
            DevArrangeTreeViewInstance.Refresh()
        Else
            DevArrangeTreeViewInstance.Show()
            DevArrangeTreeViewInstance.WindowState = FormWindowState.Normal
        End If
    End Sub

    ''' <summary>
    ''' Empties the remark label's text only when its control exists, then hides it.
    ''' </summary>
    Private Sub Label_Remarks_Clear(ByVal labelIndex As Integer)
        With RemarksInfo(labelIndex)
            If .HasCtrl() Then .LblRemarks.Text = ""
            .HideCtrl()
        End With
    End Sub

    ''' <summary>
    ''' Shows TextBox1 as a yellow editor with IME on at the given position and records SyoriFlg in
    ''' Remarks_Room_Flg; while the box is visible IsInputWaiting reports comment input as pending.
    ''' </summary>
    Private Sub Input_Remarks(ByVal SyoriFlg As String,
                              ByVal textTop As Integer, ByVal textLeft As Integer,
                              Optional ByVal textHeight As Integer = 50, Optional ByVal textWidth As Integer = 400)
        With TextBox1
            .BackColor = Color.Yellow
            .ImeMode = ImeMode.On
            .Top = textTop
            .Height = textHeight
            .Left = textLeft
            .Width = textWidth
            ' Keeps the box inside Panel_Base2 with a 5-pixel margin: with panel right 800, Left
            ' 500 and Width 400 the right edge is 900, so Left moves back by 105 to 395.
            If Panel_Base2.Right < .Right Then .Left -= .Right - Panel_Base2.Right + 5
            .Show()
            .SelectAll()
            .BringToFront()
            .Focus()
        End With
        Remarks_Room_Flg = SyoriFlg
    End Sub

    Private Sub Label_Remarks_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim labelRemarks As Label = CType(sender, Label)
        Select Case e.Button
            Case MouseButtons.Left
                ' Lbl_Pos is reset first so MouseUp saves nothing unless a remark label was
                ' pressed.
                Lbl_Pos = -1
                If labelRemarks.Name.StartsWith("Label_Remarks") = False Then Exit Sub
                ' The press point is label-relative and is used by MouseMove to keep the grab
                ' point under the cursor.
                ptDragStart = e.Location
                ' The label index is the numeric suffix of its name, e.g. "Label_Remarks12" gives
                ' 12, and is also the index of the matching device icon in PictureBox_DevArrange.
                Lbl_Pos = CInt(Val(labelRemarks.Name.Replace("Label_Remarks", "")))
                Cursor.Current = Cursors.Hand

                labelRemarks.BringToFront()
            Case MouseButtons.Right
                With PlotRemarksInfo
                    .Clear()
                    ' A right click loads PlotRemarksInfo from the icon with the same index, takes
                    ' the arrange code from the first |-field of its Tag, and opens the remarks
                    ' menu.
                    .IconIndex = CInt(Val(labelRemarks.Name.Replace("Label_Remarks", "")))     'Pca
                    .IconTag = PictureBox_DevArrange(.IconIndex).Tag.ToString           '番号
                    .ArrangeCode = GetTargetSplitData(0, .IconTag, "|")                    '部署コード
                    .Other = .IconTag
                    Call IsAlreadyRegist_Remarks(PlotRemarksInfo.ArrangeCode, Cmb_RemarksDisp.SelectedIndex)
                    ContextMenuStrip5.Show(Cursor.Position)
                End With
        End Select

    End Sub

    Private Sub Label_Remarks_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)

        Select Case e.Button
            Case MouseButtons.Left
                Dim labelRemarks As Label = CType(sender, Label)
                ' e.X and e.Y are relative to the label, so adding their change from ptDragStart
                ' moves the label with the cursor: a start of (5,5) and a current (15,8) shift it
                ' 10 right and 3 down.
                labelRemarks.Location = New Point(labelRemarks.Left + e.X - ptDragStart.X, labelRemarks.Top + e.Y - ptDragStart.Y)

            Case Else
                Cursor.Current = Cursors.Hand
        End Select

    End Sub

    Private Sub Label_Remarks_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' A left release after a valid press saves the label's new position relative to its icon
        ' and then redraws it.
        Cursor.Current = Cursors.Default

        If e.Button = MouseButtons.Left Then
            If Lbl_Pos >= 0 Then
                With PlotRemarksInfo
                    .Clear()
                    .IconIndex = Lbl_Pos 'Pca
                    .IconTag = PictureBox_DevArrange(.IconIndex).Tag.ToString                                 '番号
                    .ArrangeCode = GetTargetSplitData(0, .IconTag, "|")                          '部署コード
                    .Other = .IconTag
                    ' IconTop, IconLeft and the split-icon coordinates used below are read from
                    ' PlotRemarksInfo after this call.
                    Call IsAlreadyRegist_Remarks(PlotRemarksInfo.ArrangeCode, Cmb_RemarksDisp.SelectedIndex)

                    'M12_remarks登録
                    Dim intGap_Top As Integer = RemarksInfo(Lbl_Pos).LblRemarks.Top - PictureBox_DevArrange(PlotRemarksInfo.IconIndex).Top
                    Dim intGap_Left As Integer = RemarksInfo(Lbl_Pos).LblRemarks.Left - PictureBox_DevArrange(PlotRemarksInfo.IconIndex).Left
                    Dim int_Top As Integer = PlotRemarksInfo.IconTop + intGap_Top
                    Dim int_Left As Integer = PlotRemarksInfo.IconLeft + intGap_Left
                    ' Line breaks are removed before saving; the existing remarks row is then
                    ' loaded, the new top, left and text are packed by Set_Remarks and written to
                    ' column yobi0.
                    Dim strRemarks As String = Remarks_CrLfRemove(RemarksInfo(Lbl_Pos).GetText())
                    Use_Remarks(Select_DevArrangeRemarks(.ArrangeCode, ""))
                    Dim strnew_Remarks As String = Set_Remarks(int_Top, int_Left, strRemarks, "")
                    Update_Remarks(.ArrangeCode, "yobi0", strnew_Remarks, "", "", "", "")
                    ' Converts back to display space using the split-icon offset less 76 (and 6
                    ' for left): with SplitIconTop 200 and IconTop 400, 430 becomes 430 - 200 - 76
                    ' = 154.
                    Dim remarks_Top As Integer = int_Top + (PlotRemarksInfo.SplitIconTop - PlotRemarksInfo.IconTop) - R_SplitTop_ScrollBarMoving
                    Dim remarks_Left As Integer = int_Left + (PlotRemarksInfo.SplitIconLeft - PlotRemarksInfo.IconLeft) - 6
                    'RemarksのSPLITと整合する必要あり
                    Disp_Label_RemarksSetMain("Label", Lbl_Pos, .Other, strRemarks, remarks_Top, remarks_Left)
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' The first loop strips CR; in the second loop the last pass strips LF from that result, so
    ''' "a" CR LF "b" becomes "ab".
    ''' </summary>
    Private Function Remarks_CrLfRemove(ByVal w_Remarks As String) As String
        Dim wkRemarks As String = ""
        Dim strRemarks As String = ""
        For Each c As Char In vbCr
            wkRemarks = w_Remarks.Replace(c.ToString(), "")
        Next

        For Each c2 As Char In vbCrLf
            strRemarks = wkRemarks.Replace(c2.ToString(), "")
        Next

        Return strRemarks
    End Function

    Private Sub Cmb_DevCode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DevCode.SelectedIndexChanged
        ' Ignored while the form is loading (FLoad_sw "On"); otherwise the selected mode is
        ' remembered and stored in Diagram_config before the labels are redrawn.
        If FLoad_sw <> "On" Then

            '2026.01.21 画面切り替え中にコンボボックスが動かないよう追加
            R_cmb_DevCode_SelIdx = Cmb_DevCode.SelectedIndex
            Diagram_config(0).M90_yobi22 = Cmb_DevCode.Text()

            Dim oDevArrange As New DevClassLib.ClassDevArrange     '2005.07.14 Assetread追加
            Cursor.Current = Cursors.WaitCursor
            ' DeviceSelect(272, ...) loads the devices for R_DeviceChange and R_SplitName; if it
            ' does not return "OK" no label text changes, though labels are still raised
            ' afterwards.
            If oDevArrange.DeviceSelect(272, oDevArrange.KeyD_DevArrange, R_DeviceChange, 0, 0, 0, 0, R_SplitName) = "OK" Then

                '01=資産番号
                '02=端末CD
                '03=連続番号
                '04=なし
                With oDevArrange
                    Dim w_SPsetteipoint_x As Integer
                    Dim w_SPsetteipoint_y As Integer
                    For i = 0 To .Device_Cnt
                        ' Records beyond Dev_Count are not drawn even if DeviceSelect returned
                        ' more.
                        If i > Dev_Count Then
                            Exit For
                        End If
                        With .Back_DevArrange(i)
                            ' Split-icon coordinates are shifted 6 left and 76 up, the same
                            ' offsets used for remark labels.
                            w_SPsetteipoint_x = Convert.ToInt32(.M01_SplitIconLeft - 6)
                            w_SPsetteipoint_y = Convert.ToInt32(.M01_SplitIconTop - 76)
                            ' "SelectOff" keeps Disp_Label_DevCode from querying asset or serial
                            ' numbers per label, since this record already supplies them.
                            Disp_Label_DevCode(i, .M01_DepartCode.Trim(),
                                               w_SPsetteipoint_y, w_SPsetteipoint_x,
                                               .M01_DeviceCode, .M01_Assetno, .M01_serialno, "SelectOff")          '2024.05.23 縮小表示
                        End With
                    Next

                End With
            End If
            DevCode_BringToFront()    'Disp_Label_DevCodeでLabelを全件作るときは最後にBringToFront()を実行する
            Cursor.Current = Cursors.Default
            oDevArrange = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Raises every label that is not Nothing, from index 0 to Icon_Count inclusive, in index
    ''' order.
    ''' </summary>
    Private Sub DevCode_BringToFront()
        Dim i As Integer
        For i = 0 To Icon_Count
            If Not Label_DevCode(i) Is Nothing Then
                Label_DevCode(i).BringToFront()
            End If
        Next
    End Sub

    Private Sub Disp_Label_DevCode(ByVal ix As Integer,
                                   ByVal departCode As String,
                                   ByVal iconTop As Integer, ByVal iconLeft As Integer,
                                   Optional ByVal para_DeviceCode As String = "", Optional ByVal para_Assetno As String = "", Optional ByVal para_Serialno As Long = 0, Optional ByVal para_Select As String = "SelectOn")
        Dim onj_DevAdoSql As New ClassCommon
        Call Use_IconInfo(PictureBox_DevArrange(ix).Tag)
        ' The font is replaced only when name, size or style differ from ＭＳ ゴシック at R_MojiFont -
        ' 1, so repeated redraws keep the existing font object.
        If Label_DevCode(ix).Font.OriginalFontName <> "ＭＳ ゴシック" OrElse Label_DevCode(ix).Font.Size <> R_MojiFont - 1 OrElse Label_DevCode(ix).Font.Style <> FontStyle.Regular Then
            Label_DevCode(ix).Font = New Font("ＭＳ ゴシック", R_MojiFont - 1, FontStyle.Regular)  'モジ数
        End If
        ' The label text follows Cmb_DevCode: device code, formatted asset number, serial number,
        ' or empty for any other choice.
        Select Case Cmb_DevCode.Text
            Case "端末CD"
                Label_DevCode(ix).Text = para_DeviceCode
            Case "資産番号"
                ' The asset number is fetched only when none was passed and the call is in
                ' "SelectOn" mode; with "SelectOff" an empty value stays empty.
                If para_Assetno = "" AndAlso para_Select = "SelectOn" Then
                    '資産管理番号取得
                    para_Assetno = Select_DevArrangeAssetno(departCode, para_DeviceCode, "assetno")
                End If
                Label_DevCode(ix).Text = GetAssetNoDispText(para_Assetno)
            Case "連続番号"
                ' For serial numbers -1 means not supplied; only then, and only in "SelectOn"
                ' mode, is it looked up, and a non-numeric result becomes 0 through Val.
                If para_Serialno = -1 AndAlso para_Select = "SelectOn" Then
                    '連続番号取得
                    para_Serialno = CLng(Val(Select_DevArrangeAssetno(departCode, para_DeviceCode, "serialno")))
                End If
                Label_DevCode(ix).Text = para_Serialno
            Case Else
                Label_DevCode(ix).Text = ""
        End Select
        Label_DevCode(ix).BackColor = Color.FromName(R_IconBackColor)
        Label_DevCode(ix).ForeColor = Color.FromName(R_IconForeColor)
        Label_DevCode(ix).AutoSize = True
        ' AutoSize is set first so Height is final; the label then sits directly above the given
        ' point, e.g. iconTop 154 and height 12 give a top of 142.
        Label_DevCode(ix).Location = New System.Drawing.Size(iconLeft, iconTop - Label_DevCode(ix).Height)
        ' During load the label is always visible; afterwards visibility follows the icon's
        ' IsAccessible value.
        Label_DevCode(ix).Visible = (FLoad_sw = "On") OrElse PictureBox_DevArrange(ix).IsAccessible()
        Label_DevCode(ix).BringToFront()
        ' Adding to PictureBox_Split makes the coordinates above relative to that picture box.
        PictureBox_Split.Controls.Add(Label_DevCode(ix))

    End Sub

    '2026.02.13 Disp_Label_DevCodeを切り出し
    Private Function GetAssetNoDispText(ByVal assetNo As String) As String

        Dim strText As String = ""
        ' M90_yobi23 chooses which part of the asset number to show, M90_yobi24 the length and
        ' M90_yobi25 the 1-based start for "Mid": for "AB12345", "Right" with 4 gives "2345" and
        ' "Mid" with start 3 and length 2 gives "12"; any other setting gives an empty string.
        Select Case Trim(Diagram_config(0).M90_yobi23)
            Case "Right"
                strText = Strings.Right(assetNo, CInt(Val(Diagram_config(0).M90_yobi24)))
            Case "Left"
                strText = Strings.Left(assetNo, CInt(Val(Diagram_config(0).M90_yobi24)))
            Case "Mid"
                strText = Mid(assetNo, CInt(Val(Diagram_config(0).M90_yobi25)), CInt(Val(Diagram_config(0).M90_yobi24)))
        End Select

        Return strText.Trim()

    End Function

End Class
