' Partial form code for the floor plan: it draws and removes coloured frames around device icons,
' builds icon tooltips from device records, and filters icons by device type and asset number. It
' also loads department and ridge master tables into DepartMaster and RidgeMaster, and it handles
' dragging and saving remark labels. The icon arrays PictureBox_DevArrange, Label_DevCode and
' RemarksInfo share one index, and each icon's Tag is a "|"-separated record. Field 0 of that
' record is the arrange code, field 1 a colour name, field 11 the device type and field 18 the
' image key. The Search filter reads asset numbers back out of the tooltip text that
' Icon_ToolTipUpdate writes, so the two must keep the same label format.
Imports DevClassLib

Partial Public Class DevArrangeFloorCircle
    Inherits System.Windows.Forms.Form

#Region "変数定義 > Form内変数関連"
    ''' <summary>
    ''' Vertical correction subtracted in Label_Remarks_MouseUp when a saved remark position is
    ''' turned back into a label top.
    ''' </summary>
    Private Const R_SplitTop_ScrollBarMoving As Integer = 76
#End Region

#Region "ファンクション定義 > DevArrangeRidgeForm.vbと同じメソッド"

    ''' <summary>
    ''' Modes "Plot" and "Load" put a frame around an icon, and "PlotCancel" and "Delete" remove it.
    ''' An icon with no image key (tag field 18 empty) has its BackColor changed instead. An index
    ''' outside the array returns at once.
    ''' </summary>
    Public Sub Icon_Highlight(ByVal highlightMode As String, ByVal iconIndex As Integer, Optional ByVal colorName As String = "Red", Optional lineSize As Integer = 1)
        If iconIndex < 0 OrElse iconIndex >= PictureBox_DevArrange.Length Then
            Return
        End If
        With PictureBox_DevArrange(iconIndex)
            Try
                Select Case highlightMode
                    Case "Plot"
                        ' An icon whose slot already holds an asset is left unchanged in Plot
                        ' mode.
                        If PlotInfo.OldAssetNo.Trim <> "" Then
                            'すでに資産設置済の場合はなにもしない
                        ElseIf GetTargetSplitData(18, .Tag.ToString, "|").Trim = "" Then
                            .BackColor = Color.Red
                        Else
                            ' The new bitmap is lineSize pixels larger on every side and is
                            ' cleared to the frame colour. The icon's current rendering is copied
                            ' into its centre. For example, a 32x32 icon with lineSize 2 gives a
                            ' 36x36 bitmap with the icon at (2,2).
                            Dim bm As New Bitmap(.Width + lineSize * 2, .Height + lineSize * 2)
                            Dim g As Graphics = Graphics.FromImage(bm)
                            g.Clear(Color.FromName(colorName))

                            Dim srcRect As New Rectangle(0, 0, bm.Width - lineSize * 2, bm.Height - lineSize * 2)
                            Dim dstRect As New Rectangle(lineSize, lineSize, srcRect.Width, srcRect.Height)

                            Dim bmp_Icon As New Bitmap(.Width, .Height)
                            .DrawToBitmap(bmp_Icon, .ClientRectangle)

                            g.DrawImage(bmp_Icon, dstRect, srcRect, GraphicsUnit.Pixel)
                            bmp_Icon.Dispose()
                            g.Dispose()

                            ' The box is hidden while it is resized and moved. It then grows by
                            ' lineSize*2 and shifts up and left by lineSize, so the icon stays
                            ' where it was and the frame shows around it.
                            .Hide()
                            .Width = bm.Width
                            .Height = bm.Height
                            .Image = bm
                            .Location = New Point(.Left - lineSize, .Top - lineSize)
                            .Show()
                        End If
                    Case "PlotCancel", "Delete"
                        If GetTargetSplitData(18, .Tag.ToString, "|").Trim = "" Then
                            ' Without an image, the original colour is restored from the colour
                            ' name in tag field 1.
                            .BackColor = Color.FromName(GetTargetSplitData(1, .Tag.ToString, "|"))
                        Else
                            ' The image is reloaded from its key. The framed bitmap is disposed
                            ' only when it is not one of the shared images in PicImageList. The
                            ' size and location changes reverse exactly what Plot or Load added,
                            ' so lineSize must match the value used then.
                            Dim oldImg As Image = .Image
                            .Image = GetPicImage(GetTargetSplitData(18, .Tag.ToString, "|"))
                            If oldImg IsNot Nothing AndAlso (PicImageList Is Nothing OrElse Array.IndexOf(PicImageList, oldImg) < 0) Then oldImg.Dispose()
                            .Width -= lineSize * 2
                            .Height -= lineSize * 2
                            .SizeMode = PictureBoxSizeMode.Zoom
                            .Location = New Point(.Left + lineSize, .Top + lineSize)
                            .Show()
                        End If
                    Case "Load"
                        If GetTargetSplitData(18, .Tag.ToString, "|").Trim = "" Then
                            .BackColor = Color.Red
                        Else
                            Dim bm As New Bitmap(.Width + lineSize * 2, .Height + lineSize * 2)
                            Dim g As Graphics = Graphics.FromImage(bm)
                            g.Clear(Color.FromName(colorName))

                            Dim srcRect As New Rectangle(0, 0, bm.Width - lineSize * 2, bm.Height - lineSize * 2)
                            Dim dstRect As New Rectangle(lineSize, lineSize, srcRect.Width, srcRect.Height)

                            Dim bmp_Icon As New Bitmap(.Width, .Height)
                            .DrawToBitmap(bmp_Icon, .ClientRectangle)

                            g.DrawImage(bmp_Icon, dstRect, srcRect, GraphicsUnit.Pixel)
                            bmp_Icon.Dispose()
                            g.Dispose()

                            .Hide()
                            .Width = bm.Width
                            .Height = bm.Height
                            .Image = bm
                            .Location = New Point(.Left - lineSize, .Top - lineSize)
                            ' While the startup filter is active, only icons that Icon_SetVisible
                            ' last marked as accessible are shown again. A filtered-out icon stays
                            ' hidden after it is framed.
                            If Flg_StartUpFilter = True Then
                                If .IsAccessible = True Then .Show()
                            Else
                                .Show()
                            End If
                        End If
                End Select
            Catch ex As Exception
                ' Load failures are ignored without a message so that bulk loading is not
                ' interrupted, and other modes report the mode and index.
                If highlightMode <> "Load" Then
                    MessageBox.Show("ハイライト表示できません。（Mode:" & highlightMode & ", Index:" & CStr(iconIndex) & "）" & vbCrLf & ex.Message,
                                System.Reflection.MethodBase.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End Try
        End With
    End Sub

    ''' <summary>
    ''' For "F5", "PlotCancel" and "DetailInput", the tooltip is rebuilt from the device record for
    ''' arrangeCode. Any other mode string is used as the tooltip text itself.
    ''' </summary>
    Public Sub Icon_ToolTipUpdate(ByVal updateMode As String, ByVal iconIndex As Integer, Optional arrangeCode As String = "")
        If iconIndex < 0 OrElse iconIndex >= PictureBox_DevArrange.Length Then
            Return
        End If
        Dim tooltipText As String = ""

        Select Case updateMode
            Case "F5", "PlotCancel", "DetailInput"
                Try
                    Dim assetNo As String = ""
                    With New ClassDevArrange
                        .KeyD_DevArrange.M01_ArrangeCode = arrangeCode
                        ' Only a result of "OK" fills the tooltip, and the first returned record
                        ' is used. The "資産番号：" and "機器区分：" labels and their order are parsed by
                        ' Icon_Filtering's Search mode.
                        If .DeviceSelect(13, .KeyD_DevArrange, "", 0, 0, 0, 0, "") = "OK" Then
                            With .Back_DevArrange(0)
                                assetNo = .M01_Assetno.Trim
                                tooltipText = "部署ＣＤ：" & .M01_DepartCode.Trim & vbCrLf _
                                & "設置場所：" & .M01_yobi(9).Trim & vbCrLf _
                                & "端末名称：" & .M01_DeviceName.Trim & vbCrLf _
                                & "資産番号：" & assetNo & vbCrLf _
                                & "機器区分：" & .M01_yobi(15).Trim & vbCrLf _
                                & "機器モデル：" & .M01_yobi(17).Trim & vbCrLf _
                                & "補足情報：" & .M01_other.Trim
                                ' The code label under the icon shows the asset number only when
                                ' the display combo is set to asset number, and an empty text
                                ' hides the label.
                                If Cmb_DevCode.Text = "資産番号" Then
                                    Label_DevCode(iconIndex).Text = GetAssetNoDispText(assetNo)
                                    Label_DevCode(iconIndex).BringToFront()
                                    Label_DevCode(iconIndex).Visible = Label_DevCode(iconIndex).Text.Trim <> ""
                                End If
                            End With
                        End If
                    End With

                    ' After detail input, the frame follows the change in asset: an asset that was
                    ' removed unframes the icon and a newly set one frames it. The colour and line
                    ' width come from the first config record.
                    If updateMode = "DetailInput" Then
                        'ここはない想定
                        If assetNo = "" AndAlso PlotInfo.OldAssetNo <> "" Then
                            'ハイライトを解除する必要あり
                            Icon_Highlight("PlotCancel", iconIndex, DevArrangeFloor_config(0).M90_yobi1.Trim, Val(DevArrangeFloor_config(0).M90_yobi2))
                        ElseIf assetNo <> "" AndAlso PlotInfo.OldAssetNo = "" Then
                            'ハイライト設定する必要あり
                            Icon_Highlight("Plot", iconIndex, DevArrangeFloor_config(0).M90_yobi1.Trim, Val(DevArrangeFloor_config(0).M90_yobi2))
                        End If
                    End If
                Catch ex As Exception
                    ' On any failure, the icon still gets a tooltip asking the user to redisplay
                    ' the screen.
                    tooltipText = "ツールチップ情報を更新できませんでした。画面を再表示してください。"
                End Try
            Case Else
                tooltipText = updateMode
        End Select

        ToolTip1.SetToolTip(PictureBox_DevArrange(iconIndex), tooltipText)
    End Sub

    Public Function GetIconIndex(ByVal arrangeCode As String) As Integer
        Dim iconIndex As Integer = -1

        ' The loop runs to Icon_Count inclusive and skips empty slots and untagged icons.
        For ii = 0 To Icon_Count
            If PictureBox_DevArrange(ii) Is Nothing = False AndAlso PictureBox_DevArrange(ii).Tag Is Nothing = False Then
                ' This is an exact match on field 0 of the tag, which is the arrange code. The
                ' first match wins, and -1 means none.
                If GetTargetSplitData(0, PictureBox_DevArrange(ii).Tag.ToString, "|") = arrangeCode Then
                    iconIndex = ii
                    Exit For
                End If
            End If
        Next

        Return iconIndex
    End Function

    ''' <summary>
    ''' Returns a count whose meaning depends on the mode. "IsFiltering" gives 1 if any tagged icon
    ''' is hidden and 0 otherwise. "Cancel", "Target" and "Search" give the number of icons left
    ''' visible, while "Refresh" and unknown modes give 0.
    ''' </summary>
    Public Function Icon_Filtering(Optional ByVal filterMode As String = "Search", Optional ByVal targetDeviceType As String = "") As Integer
        Dim retIconCount As Integer = 0
        Dim showIconCount As Integer = 0

        Select Case filterMode
            Case "IsFiltering"
                For ii = 0 To Icon_Count
                    If PictureBox_DevArrange(ii).Tag Is Nothing = False AndAlso PictureBox_DevArrange(ii).Visible = False Then
                        'タグ情報があり、非表示の場合は常に1件以上でフィルタ状態を返す
                        retIconCount = 1
                        Exit For
                    End If
                Next
            Case "Cancel"
                For ii = 0 To Icon_Count
                    If PictureBox_DevArrange(ii).Tag Is Nothing = False Then
                        ' Cancel shows every tagged icon. Untagged slots are neither touched nor
                        ' counted.
                        Icon_SetVisible(ii, True)
                        showIconCount += 1
                    End If
                Next
                retIconCount = showIconCount
            Case "Refresh"
                ' Refresh redraws the diagram icons and leaves the count at 0.
                Disp_DiagramIcon("OFF", 0, 0)
            Case "Target"
                For ii = 0 To Icon_Count
                    If PictureBox_DevArrange(ii).Tag Is Nothing = False Then
                        ' targetDeviceType is a "|"-joined list. For example, "PC|PRN" becomes
                        ' "|PC|PRN|", which contains "|PC|" but not "|P|".
                        Dim tagDevCdName As String = GetTargetSplitData(11, CStr(PictureBox_DevArrange(ii).Tag), "|")
                        ' This is a whole-entry test on the "|"-joined type list. An icon whose
                        ' field 11 is empty never matches.
                        If tagDevCdName <> "" AndAlso ("|" & targetDeviceType & "|").IndexOf("|" & tagDevCdName & "|") >= 0 Then
                            Icon_SetVisible(ii, True)
                            showIconCount += 1
                        Else
                            Icon_SetVisible(ii, False)
                        End If
                    End If
                Next
                retIconCount = showIconCount
            Case "Search"
                ' Without an open tree view window, Search changes nothing and returns 0.
                If DevArrangeTreeViewInstance Is Nothing = False AndAlso DevArrangeTreeViewInstance.IsDisposed = False Then
                    Dim assetNo As String = DevArrangeTreeViewInstance.GetAssetno.Trim

                    Dim intMaxDevTypeCount As Short = DevArrangeTreeViewInstance.GetDevicetype_Cnt()
                    ' The value returned as the count is used as an inclusive upper bound, so the
                    ' array holds count+1 entries. The joined list replaces any targetDeviceType
                    ' passed in.
                    Dim devTypeArray(0 To intMaxDevTypeCount) As String
                    For i As Integer = 0 To intMaxDevTypeCount
                        devTypeArray(i) = DevArrangeTreeViewInstance.Get_Devicetype(CShort(i))
                    Next
                    targetDeviceType = String.Join("|", devTypeArray)

                    For ii = 0 To Icon_Count
                        Dim targetIconExist As Boolean = False
                        If PictureBox_DevArrange(ii).Tag Is Nothing = False Then
                            Dim tagDevCdName As String = GetTargetSplitData(11, CStr(PictureBox_DevArrange(ii).Tag), "|")
                            ' The empty check keeps icons with no type out of the match, and a
                            ' type matches only a whole entry of the "|"-joined list.
                            If tagDevCdName <> "" AndAlso ("|" & targetDeviceType & "|").IndexOf("|" & tagDevCdName & "|") >= 0 Then
                                ' An empty asset number in the tree view means every icon of a
                                ' selected type matches.
                                If assetNo = "" Then
                                    targetIconExist = True
                                Else
                                    Try
                                        Dim toolTipValue As String = ToolTip1.GetToolTip(PictureBox_DevArrange(ii))
                                        If toolTipValue <> "" Then
                                            Dim idxStartAssetNo As Integer = toolTipValue.IndexOf("資産番号：")
                                            Dim idxEndAssetNo As Integer = toolTipValue.IndexOf("機器区分：")
                                            If idxStartAssetNo >= 0 AndAlso idxEndAssetNo >= 0 Then
                                                ' The substring skips the five-character label and
                                                ' stops one character before the next label's line.
                                                ' If the label starts at 20 and "機器区分：" at 33, it
                                                ' takes 7 characters from index 25. Any part of the
                                                ' asset number matches.
                                                Dim tgtAssetNo As String = toolTipValue.Substring(idxStartAssetNo + 5, idxEndAssetNo - 1 - (idxStartAssetNo + 5))
                                                If tgtAssetNo.IndexOf(assetNo) >= 0 Then
                                                    targetIconExist = True
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                            If targetIconExist = True Then
                                Icon_SetVisible(ii, True)
                                showIconCount += 1
                            Else
                                Icon_SetVisible(ii, False)
                            End If
                        End If
                    Next
                    retIconCount = showIconCount
                End If
            Case Else
        End Select

        Return retIconCount
    End Function

    ''' <summary>
    ''' Visible and IsAccessible are set together, and IsAccessible is what the Load highlight uses
    ''' to remember the filter state. Labels and remarks are shown only when they have text, and
    ''' they are always hidden with the icon.
    ''' </summary>
    Private Sub Icon_SetVisible(iconIndex As Integer, isShow As Boolean)
        PictureBox_DevArrange(iconIndex).Visible = isShow
        If isShow = True Then
            PictureBox_DevArrange(iconIndex).IsAccessible = True
        Else
            PictureBox_DevArrange(iconIndex).IsAccessible = False
        End If
        If isShow = True Then
            If Label_DevCode(iconIndex).Text <> "" Then Label_DevCode(iconIndex).Show()
        Else
            Label_DevCode(iconIndex).Hide()
        End If
        If isShow = True Then
            If RemarksInfo(iconIndex).GetText <> "" Then RemarksInfo(iconIndex).ShowCtrl()
        Else
            RemarksInfo(iconIndex).HideCtrl()
        End If
        ' The z-order is raised in layers: icon, then code label, then remark pieces from
        ' backgrounds to text. Overlapping icons cannot cover the shown icon's label or remark.
        If isShow = True Then
            PictureBox_DevArrange(iconIndex).BringToFront()
            If Label_DevCode(iconIndex).Visible = True Then Label_DevCode(iconIndex).BringToFront()
            With RemarksInfo(iconIndex)
                If .HasCtrl = True AndAlso .GetText <> "" Then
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
    ''' Hides every remark and code label but leaves the icons as they are.
    ''' </summary>
    Private Sub IconLabel_Clear()
        For ii As Integer = 0 To Icon_Count
            RemarksInfo(ii).HideCtrl()
            Label_DevCode(ii).Hide()
        Next
    End Sub

    ''' <summary>
    ''' Saves the department checkbox state before forcing it on, and DepartLine_Show restores it.
    ''' The calls must alternate, because a second Hide would save the forced value. Nothing happens
    ''' while the form is hidden.
    ''' </summary>
    Public Sub DepartLine_Hide(Optional ByVal isHide As Boolean = True)
        If Me.Visible = True Then
            Bak_Check_Depart_Checked = Check_Depart.Checked
            If isHide = True Then
                Check_Depart.Checked = True
            End If
            Label_Diagram.Hide()
        End If
    End Sub
    Public Sub DepartLine_Show()
        If Me.Visible = True Then
            Check_Depart.Checked = Bak_Check_Depart_Checked
            Label_Diagram.Show()
        End If
    End Sub

#End Region


#Region "ファンクション定義 マスタ情報の取得系"

    ''' <summary>
    ''' Only departments with a ridge code (yobi1) are kept. ReDim Preserve uses the source index,
    ''' so skipped rows stay as default entries inside the array. Any error leaves a single empty
    ''' entry.
    ''' </summary>
    Private Sub GetDepartMaster()
        Try
            With New ClassDepart
                Dim pBi_DispFlg As Short = 10
                Dim pLng_Key1 As String = ""
                Dim pLng_Key2 As String = ""
                Dim pLng_Key3 As String = ""
                .DepartSelect(pBi_DispFlg, pLng_Key1, pLng_Key2, pLng_Key3)

                For ii As Integer = 0 To .GetDepart_Cnt()
                    With .Get_Back_Depart(CShort(ii))
                        If .M10_yobi1.Trim <> "" Then
                            ReDim Preserve DepartMaster(ii)
                            DepartMaster(ii).DepartCode = .M10_DepartCode.Trim
                            DepartMaster(ii).DepartName = .M10_DepartName.Trim
                            DepartMaster(ii).ShortName1 = .M10_shortName1.Trim
                            DepartMaster(ii).RidgeCode = .M10_yobi1.Trim
                            DepartMaster(ii).Yobi4 = .M10_yobi4.Trim
                            DepartMaster(ii).Yobi5 = .M10_yobi5.Trim
                            ' Field 4 of yobi5 is the floor image file that GetRidgeCodeFromImage
                            ' matches against.
                            DepartMaster(ii).BaseImageFile = GetTargetSplitData(4, DepartMaster(ii).Yobi5, "|").Trim
                        End If
                    End With
                Next
            End With
        Catch ex As Exception
            ReDim DepartMaster(0)
        End Try
    End Sub

    ''' <summary>
    ''' This is a linear search that returns the first match, or an empty string when there is none.
    ''' A mode of "short1" in any case returns the short name, and any other mode returns the full
    ''' name. Stored codes were trimmed when loaded, so only the argument needs trimming.
    ''' </summary>
    Private Function GetDepartName(ByVal code As String, Optional ByVal mode As String = "") As String
        Dim departName As String = ""

        For ii As Integer = 0 To DepartMaster.Length - 1
            If DepartMaster(ii).DepartCode = code.Trim Then
                Select Case mode.ToLower
                    Case "short1"
                        departName = DepartMaster(ii).ShortName1
                    Case Else
                        departName = DepartMaster(ii).DepartName
                End Select
                Exit For
            End If
        Next

        Return departName
    End Function

    ''' <summary>
    ''' Returns the ridge code of the first department with this code, or an empty string.
    ''' </summary>
    Private Function GetRidgeCodeFromDepart(ByVal departCode As String) As String
        Dim ridgeCode As String = ""

        For ii As Integer = 0 To DepartMaster.Length - 1
            If DepartMaster(ii).DepartCode = departCode.Trim Then
                ridgeCode = DepartMaster(ii).RidgeCode
                Exit For
            End If
        Next

        Return ridgeCode
    End Function

    ''' <summary>
    ''' Maps a floor image file name to the ridge of the first department whose base image has that
    ''' name, or an empty string.
    ''' </summary>
    Private Function GetRidgeCodeFromImage(ByVal floorImageFile As String) As String
        Dim ridgeCode As String = ""

        For ii As Integer = 0 To DepartMaster.Length - 1
            If DepartMaster(ii).BaseImageFile = floorImageFile.Trim Then
                ridgeCode = DepartMaster(ii).RidgeCode
                Exit For
            End If
        Next

        Return ridgeCode
    End Function

    ''' <summary>
    ''' Loads name division K05 as the ridge list. As with departments, the source index is kept, so
    ''' the skipped "00" row leaves a default slot.
    ''' </summary>
    Private Sub GetRidgeMaster()
        Try
            With New ClassName
                .KeyD_Name.M09_namedivision = "K05"
                .NameSelect(12)

                For ii As Integer = 0 To .GetName_Cnt()
                    With .Get_Back_Name(CShort(ii))
                        If .M09_namecode.Trim <> "00" Then  '00はなしとする
                            ReDim Preserve RidgeMaster(ii)
                            RidgeMaster(ii).RidgeCode = .M09_namecode.Trim
                            RidgeMaster(ii).RidgeName = .M09_namename.Trim
                        End If
                    End With
                Next
            End With
        Catch ex As Exception
            ReDim RidgeMaster(0)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the department lookups, the argument is compared without trimming.
    ''' </summary>
    Private Function GetRidgeName(ByVal ridgeCode As String) As String
        Dim ridgeName As String = ""

        For ii As Integer = 0 To RidgeMaster.Length - 1
            If RidgeMaster(ii).RidgeCode = ridgeCode Then
                ridgeName = RidgeMaster(ii).RidgeName
                Exit For
            End If
        Next

        Return ridgeName
    End Function

#End Region

#Region "ファンクション定義 > DevArrangeFloor系のメソッド"

    ''' <summary>
    ''' Returns True while a remark is being typed or an icon is being fine-tuned. Callers pass
    ''' retMsg ByRef to get the reason text. During fine-tuning, focus is moved to PictureBox_Split
    ''' so that Enter can finish it.
    ''' </summary>
    Public Function IsInputWaiting(Optional ByRef retMsg As String = "", Optional ByVal showMsgFlg As Boolean = False) As Boolean
        Dim retFlg As Boolean = False
        retMsg = ""

        If TextBox1.Visible = True Then
            'コメント入力エリアが使用されている
            retFlg = True
            retMsg = "コメントの入力中です。入力を終了してください。"
        ElseIf AdjustmentInfo.Mode = "Icon" AndAlso Me.KeyPreview = True Then
            'TextBox1にてKeyPreviewをONにしてあるので、その状態でアイコンの編集中判定を行う
            retFlg = True
            retMsg = "アイコンの微調整中です。Enterで完了してください。"
            PictureBox_Split.Focus()
        End If

        If showMsgFlg = True AndAlso retMsg <> "" Then
            MessageBox.Show(retMsg, "入力中の確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        Return retFlg
    End Function

    ''' <summary>
    ''' Opens the search tree view beside this form's right edge on the first click or after it was
    ''' closed. Later clicks restore the existing window, which is the instance Icon_Filtering's
    ''' Search reads.
    ''' </summary>
    Private Sub PF_Filter_Click(sender As Object, e As EventArgs) Handles PF_Filter.Click
        If DevArrangeTreeViewInstance Is Nothing = True OrElse DevArrangeTreeViewInstance.IsDisposed = True Then
            DevArrangeTreeViewInstance = New DevArrangeTreeView("Search|FloorCircle", Me.Top, Me.Right, Me.Height, Cmb_DeviceChange.SelectedIndex)
            DevArrangeTreeViewInstance.Owner = Me
            DevArrangeTreeViewInstance.Show()
            DevArrangeTreeViewInstance.Refresh()
        Else
            DevArrangeTreeViewInstance.Show()
            DevArrangeTreeViewInstance.WindowState = FormWindowState.Normal
        End If
    End Sub

#End Region

#Region "ファンクション定義 > 備考入力関係"

    ''' <summary>
    ''' Clears the label text only when the remark control exists, then hides the remark.
    ''' </summary>
    Private Sub Label_Remarks_Clear(ByVal labelIndex As Integer)
        'ここでは、コメント入力やコメント用のLabelの実態はいじらない
        With RemarksInfo(labelIndex)
            If .HasCtrl Then .LblRemarks.Text = ""
            .HideCtrl()
        End With
    End Sub

    ''' <summary>
    ''' Shows the yellow input box with IME on. If the box would extend past Panel_Base2, it is
    ''' shifted left so its right edge sits 5 px inside. With a panel right of 800, a left of 600
    ''' and a width of 400, the box moves left by 205 to 395. SyoriFlg records which operation the
    ''' box is serving.
    ''' </summary>
    Private Sub Input_Remarks(ByVal SyoriFlg As String, ByVal textTop As Integer, ByVal textLeft As Integer, Optional ByVal textHeight As Integer = 50, Optional ByVal textWidth As Integer = 400)
        With TextBox1
            .BackColor = Color.Yellow
            .ImeMode = ImeMode.[On]
            .Top = textTop
            .Height = textHeight
            .Left = textLeft
            .Width = textWidth
            If Panel_Base2.Right < .Right Then
                .Left -= .Right - Panel_Base2.Right + 5
            End If
            .Show()
            .SelectAll()
            .BringToFront()
            .Focus()
        End With
        Remarks_Room_Flg = SyoriFlg
    End Sub

    Private Sub Label_Remarks_MouseDown(sender As Object, e As MouseEventArgs)
        Dim dragLabel As Label = DirectCast(sender, Label)

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                Lbl_Pos = -1
                ' The icon index is the numeric suffix of the label name, so "Label_Remarks12"
                ' gives 12. Lbl_Pos stays -1 for other labels, and MouseUp then ignores them.
                If dragLabel.Name.StartsWith("Label_Remarks") Then
                    ptDragStart = e.Location
                    Lbl_Pos = Val(dragLabel.Name.Replace("Label_Remarks", ""))
                    Cursor.Current = Cursors.Hand
                    dragLabel.BringToFront()
                End If
                Return
            Case Windows.Forms.MouseButtons.Right
            Case Else
                Return
        End Select

        'アイコン右クリックされた場合はこの後対応
        With PlotRemarksInfo
            .Clear()
            .IconIndex = Val(dragLabel.Name.Replace("Label_Remarks", ""))
            .IconTag = PictureBox_DevArrange(.IconIndex).Tag.ToString
            .ArrangeCode = GetTargetSplitData(0, .IconTag, "|")
            .Other = .IconTag
        End With

        Call IsAlreadyRegist_Remarks(PlotRemarksInfo.ArrangeCode, Cmb_RemarksDisp.SelectedIndex)
        ContextMenuStrip5.Show(Cursor.Position)
    End Sub

    Private Sub Label_Remarks_MouseMove(sender As Object, e As MouseEventArgs)
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                Dim dragLabel As Label = DirectCast(sender, Label)
                ' e is relative to the label, which moves with each event, so adding the offset
                ' from the press point keeps the grabbed point under the cursor.
                dragLabel.Location = New Point(dragLabel.Left + e.X - ptDragStart.X, dragLabel.Top + e.Y - ptDragStart.Y)
            Case Else
                Cursor.Current = Cursors.Hand
        End Select
    End Sub

    Private Sub Label_Remarks_MouseUp(sender As Object, e As MouseEventArgs)
        Cursor.Current = Cursors.Default
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
            Case Else
                Return
        End Select

        ' Only drags that started on a remarks label get saved.
        If Lbl_Pos < 0 Then Exit Sub

        With PlotRemarksInfo
            .Clear()
            .IconIndex = Lbl_Pos
            .IconTag = PictureBox_DevArrange(.IconIndex).Tag.ToString
            .ArrangeCode = GetTargetSplitData(0, .IconTag, "|")
            .Other = .IconTag
        End With
        Call IsAlreadyRegist_Remarks(PlotRemarksInfo.ArrangeCode, Cmb_RemarksDisp.SelectedIndex)

        '備考用のラベルPos、うまく出していれることできたかな？ 20140313
        Dim Remark_Top_Diff As Integer = RemarksInfo(Lbl_Pos).LblRemarks.Top - PictureBox_DevArrange(PlotRemarksInfo.IconIndex).Top
        Dim Remark_Left_Diff As Integer = RemarksInfo(Lbl_Pos).LblRemarks.Left - PictureBox_DevArrange(PlotRemarksInfo.IconIndex).Left

        Dim Remarks_Top As Integer = PlotRemarksInfo.IconTop + Remark_Top_Diff
        Dim Remarks_Left As Integer = PlotRemarksInfo.IconLeft + Remark_Left_Diff

        'TextBox1には文字をいれなくなった前提
        Dim w_Remarks As String = Remarks_CrLfRemove(RemarksInfo(Lbl_Pos).GetText)

        ' The existing remark record is loaded first, then only yobi0 is rewritten with the new
        ' position and the text without line breaks.
        Call Use_Remarks(Select_DevArrangeRemarks(PlotRemarksInfo.ArrangeCode, ""))
        Dim w_yobi0 As String = Set_Remarks(CStr(Remarks_Top), CStr(Remarks_Left), w_Remarks, "")
        Call Update_Remarks(PlotRemarksInfo.ArrangeCode, "yobi0", w_yobi0, "", "", "", "")

        'SplitIcontopと比較してうんぬん...
        Dim lbl_top As Integer = Remarks_Top + (PlotRemarksInfo.SplitIconTop - PlotRemarksInfo.IconTop) - R_SplitTop_ScrollBarMoving
        Dim lbl_left As Integer = Remarks_Left + (PlotRemarksInfo.SplitIconLeft - PlotRemarksInfo.IconLeft) - 6

        Call Disp_Label_RemarksSetMain("Label", Lbl_Pos, PlotRemarksInfo.Other, w_Remarks, lbl_top, lbl_left)
    End Sub

    ''' <summary>
    ''' The first pass removes CR. The second loop keeps only its last pass, which removes LF from
    ''' the CR-free string, so the result has neither.
    ''' </summary>
    Private Function Remarks_CrLfRemove(ByVal w_Remarks As String) As String
        Dim w_Remarks1 As String = ""
        Dim w_Remarks2 As String = ""

        For Each ch As Char In {vbCr}
            w_Remarks1 = w_Remarks.Replace(ch.ToString, "")
        Next
        For Each ch As Char In {vbCr, vbLf}
            w_Remarks2 = w_Remarks1.Replace(ch.ToString, "")
        Next
        Return w_Remarks2
    End Function

#End Region

End Class
