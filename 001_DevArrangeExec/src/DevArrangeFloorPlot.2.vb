' Matches a floating data label to the device icon beneath it on a floor plan, confirms any
' overwrite, then opens a location combo box beside that icon; pressing Enter there sends the
' update and refreshes the icon's highlight, tooltip and any open list form. Icons live in
' parallel arrays (PictureBox_DevArrange, Label_DevCode, RemarksInfo) indexed 0 through
' Icon_Count, and each icon's Tag is a "|"-delimited string read by field position. PlotInfo
' carries state from Label_GenData_To_Device through InputDeviceLocationName to
' CmbLocation_KeyDown, so those steps must run in that order. Filtering shows and hides icons
' together with their labels and remarks through Icon_SetVisible.
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports DevClassLib

Partial Public Class DevArrangeFloorPlot
    Inherits System.Windows.Forms.Form

#Region " フロアプラン Windows のコードは、フォーム デザイナで必要です。 "

    ''' <summary>
    ''' Holds the highest icon index, not a count: every loop here runs 0 To Icon_Count inclusive.
    ''' </summary>
    Dim Icon_Count%                                                     ' プロットアイコン数

    '// 部署・補足情報更新用情報 >>>>>
    '// <<<<<

#End Region

    '--- フロアプラン：アイコン間ネットワーク取得 -------------------------------------------------------
    ''' <summary>
    ''' フロアプラン：アイコン間ネットワーク取得
    ''' </summary>
    Private Sub Label_GenData_To_Device()

        Dim classComm As ClassCommon = New ClassCommon
        '--- フロアプラン情報取得 --- ***
        PlotInfo.IconIndex = -1
        Dim topPosit%, leftPosit%, i%, j%, k%, l%
        ' Converts the label's top-left corner into icon coordinates by removing the split
        ' picture's offset and the panel's offset. For example, a label Top of 150 with
        ' PictureBox_Split.Top 20 and Panel_Base2.Top 30 gives 100, so an icon spanning 90 to 120
        ' contains it. Only this single corner point is tested, not the label's whole area.
        topPosit = Label_GenData.Top - PictureBox_Split.Top - Panel_Base2.Top
        leftPosit = Label_GenData.Left - PictureBox_Split.Left - Panel_Base2.Left
        ' Loops run 0 To Icon_Count inclusive, so the icon arrays hold Icon_Count+1 entries. The
        ' first visible hit wins, and the edges count as inside.
        For j = 0 To Icon_Count         'プロットアイコン検索                                                              
            If PictureBox_DevArrange(j).Visible AndAlso PictureBox_DevArrange(j).Top <= topPosit And _
               PictureBox_DevArrange(j).Bottom >= topPosit And _
               PictureBox_DevArrange(j).Left <= leftPosit And _
               PictureBox_DevArrange(j).Right >= leftPosit Then
                PlotInfo.IconIndex = j
                Exit For
            End If
        Next

        '--- 取り込み確認 --- ***
        If PlotInfo.IconIndex <> -1 Then         '○目的アイコンあり
            ' A single-pass Do block: any rejection or "No" answer uses Exit Do to skip to the
            ' end, and the final Exit Do ends the pass once the work is done.
            Do
                If Not PictureBox_DevArrange(PlotInfo.IconIndex).Visible Then Exit Do       ' 非表示なら対象外

                '// デバイス種別がPCでない場合は更新しない
                Dim targetDeviceType As String = GetTargetSplitData(4, PictureBox_DevArrange(PlotInfo.IconIndex).Tag.ToString, "|")
                If PlotInfo.DevicesubCount > 0 AndAlso Array.IndexOf(PlotInfo.DevicesubType, targetDeviceType) = -1 Then
                    MessageBox.Show("端末種別がパソコンでないためプロットできません。（端末種別:" & targetDeviceType & "）", "プロット確認",
                       MessageBoxButtons.OK,
                       MessageBoxIcon.Error)
                    Exit Do
                End If
                With PlotInfo
                    .LabelText = Label_GenData.Text
                    .LabelTag = Label_GenData.Tag.ToString
                    .UpdateList = PlotInfo.LabelTag.Split("|"c)
                    ' This second assignment replaces the first one. It splits the label tag by
                    ' PlotInfo.Delimiter, falling back to "|" when Delimiter is blank.
                    .UpdateList = Split(PlotInfo.LabelTag, If(.Delimiter = "", "|", .Delimiter))
                    .IconTag = PictureBox_DevArrange(PlotInfo.IconIndex).Tag.ToString
                    ' The arrange code is positional field 0 of the icon tag. The next three
                    ' values are looked up by key in the label tag, which is read as alternating
                    ' key|value pairs.
                    .ArrangeCode = GetTargetSplitData(0, PictureBox_DevArrange(PlotInfo.IconIndex).Tag.ToString, "|")
                    .AssetNo = GetTargetSplitData("assetno", .LabelTag, "|")
                    .DeviceType = GetTargetSplitData("yobi15", .LabelTag, "|")
                    .DeviceModel = GetTargetSplitData("yobi17", .LabelTag, "|")
                    .Other = .IconTag
                End With

                ' ret decides whether the location input opens. Each confirmation prompt first
                ' sets it False, and only a "Yes" answer sets it back.
                Dim ret As Boolean = True
                ' A repeat of an identical update, as judged by IsAlreadyUpdate for this arrange
                ' code and update list, is asked about first. Otherwise an existing asset number
                ' is checked instead.
                If IsAlreadyUpdate(PlotInfo.ArrangeCode, PlotInfo.UpdateList) Then
                    ret = False
                    Dim result As DialogResult =
                    MessageBox.Show("デバイス" & PlotInfo.ArrangeCode & "（" & PlotInfo.DeviceName & "）は同一内容で既に更新済みです。もう一度更新しますか？",
                        "デバイス情報取込",
                        MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question)
                    Select Case result
                        Case DialogResult.Yes
                            ret = True
                        Case DialogResult.No
                            Exit Do
                    End Select
                Else
                    Dim strBuf As String = ""
                    ' CaptureIndex 1, 2 or 3 selects the matching stored asset number to test; any
                    ' other value falls back to OldAssetNo. The same choice is repeated in
                    ' Icon_Highlight and in the Enter handler, so all three must stay aligned.
                    Select Case PlotInfo.CaptureIndex
                        Case 1
                            strBuf = PlotInfo.OldAssetNoPRT
                        Case 2
                            strBuf = PlotInfo.OldAssetNoLBLP
                        Case 3
                            strBuf = PlotInfo.OldAssetNoSCN
                        Case Else
                            strBuf = PlotInfo.OldAssetNo
                    End Select
                    If strBuf <> "" Then
                        ret = False
                        Dim result As DialogResult =
                        MessageBox.Show("デバイス" & PlotInfo.ArrangeCode & "（" & PlotInfo.DeviceName & "）は既に資産番号[" & strBuf & "]が登録済みです。上書き更新しますか？",
                                        "デバイス情報取込",
                                        MessageBoxButtons.YesNo,
                                        MessageBoxIcon.Question)
                        Select Case result
                            Case DialogResult.Yes
                                ret = True
                            Case DialogResult.No
                                Exit Do
                        End Select
                    End If
                End If
                ' Nothing is written yet. The combo box is prefilled with the old location name,
                ' and the update only happens when Enter is pressed in CmbLocation_KeyDown.
                If ret Then                 'LOC
                    CmbLocation.Text = PlotInfo.OldLocationName
                    InputDeviceLocationName(PlotInfo.IconIndex)
                End If
                Exit Do
            Loop
        End If
    End Sub

    ''' <summary>
    ''' 指定のキーによる分割データを取得する
    ''' </summary>
    ''' <param name="targetKey"> 取得したいデータのキー
    ''' <param name="srcString"> 分割対象の文字列
    ''' <param name="delimiter"> 区切り文字（省略時：縦棒）
    Private Function GetTargetSplitData(ByVal targetKey As String, ByVal srcString As String, Optional delimiter As String = "|") As String
        ' Returns "" when the key is absent.
        Dim ret As String = ""
        ' Only the first character of delimiter is used. The source is read as key|value pairs, so
        ' only even positions are compared as keys, case-insensitively, and the first match wins.
        Dim arrayData As String() = srcString.Split(CChar(delimiter))
        ' Integer division drops an unpaired trailing item. For example, "assetno|A1|yobi15|X"
        ' gives 2 pairs and key "YOBI15" returns "X", while "a|1|b" gives 1 pair and "b" is never
        ' checked.
        Dim arrayDataSize As Integer = arrayData.Length \ 2
        If arrayDataSize > 0 Then
            For i As Integer = 0 To arrayDataSize - 1
                If (arrayData(i * 2).ToLower = targetKey.ToLower) Then
                    ret = arrayData(i * 2 + 1)
                    Exit For
                End If
            Next
        End If
        Return ret
    End Function

    ''' <summary>
    ''' 指定のインデックス位置のデータを取得する
    ''' </summary>
    ''' <param name="targetIndex"> 取得したいデータのインデックス(0始まり）
    ''' <param name="srcString"> 分割対象の文字列
    ''' <param name="delimiter"> 区切り文字（省略時：縦棒）
    Private Function GetTargetSplitData(targetIndex As Integer, ByVal srcString As String, Optional delimiter As String = "|") As String
        ' Returns field targetIndex (0-based) or "". Any failure, such as a negative index or a
        ' Nothing source, is swallowed and also yields "". For example, "A01|Blue|x" with index 1
        ' gives "Blue", and with index 5 gives "".
        Dim ret As String = ""
        Try
            Dim arrayData As String() = srcString.Split(CChar(delimiter))
            Dim arrayDataSize As Integer = arrayData.Length
            If targetIndex < arrayDataSize Then
                ret = arrayData(targetIndex)
            End If
        Catch ex As Exception

        End Try
        Return ret
    End Function

    ''' <summary>
    ''' フロアプラン：アイコンのハイライト表示(ﾌﾟﾛｯﾄ時)
    ''' </summary>
    Public Sub Icon_Highlight(ByVal highlightMode As String, ByVal iconIndex As Integer,
                              Optional ByVal colorName As String = "Red", Optional ByVal lineSize As Integer = 1)

        ' Out-of-range indexes are ignored silently.
        If iconIndex < 0 OrElse iconIndex >= PictureBox_DevArrange.Length Then Exit Sub

        Dim targetPictureBox As PictureBox = PictureBox_DevArrange(iconIndex)
        Try
            Select Case highlightMode
                Case "Plot"
                    ' In Plot mode, any non-blank previous asset number, whether the general one
                    ' or the one chosen by CaptureIndex, leaves the icon untouched.
                    If PlotInfo.OldAssetNo.Trim <> "" Then Exit Sub
                    Select Case PlotInfo.CaptureIndex
                        Case 1
                            If PlotInfo.OldAssetNoPRT <> "" Then Exit Sub
                        Case 2
                            If PlotInfo.OldAssetNoLBLP <> "" Then Exit Sub
                        Case 3
                            If PlotInfo.OldAssetNoSCN <> "" Then Exit Sub
                    End Select
                    ' Icons with no field 18 in the tag get only a red background, and their size
                    ' does not change.
                    If GetTargetSplitData(18, targetPictureBox.Tag.ToString, "|").Trim = "" Then
                        ' 部署パターンが未定義の場合は従来動作
                        targetPictureBox.BackColor = System.Drawing.Color.Red
                        Exit Select
                    End If
                    ' Builds a bitmap lineSize pixels larger on every side, fills it with
                    ' colorName, and copies the icon's current rendering into the middle, leaving
                    ' a coloured frame. For example, a 32x24 icon with lineSize 2 gives a 36x28
                    ' bitmap with the icon copied at (2,2).
                    Dim NewImg As New Bitmap(targetPictureBox.Width + lineSize * 2, targetPictureBox.Height + lineSize * 2)
                    Dim g As Graphics = Graphics.FromImage(NewImg)
                    g.Clear(System.Drawing.Color.FromName(colorName))
                    Dim rect1 As New Rectangle(0, 0, NewImg.Width - lineSize * 2, NewImg.Height - lineSize * 2)
                    Dim rect2 As New Rectangle(lineSize, lineSize, rect1.Width, rect1.Height)
                    Dim tempImg As New Bitmap(targetPictureBox.Width, targetPictureBox.Height)
                    targetPictureBox.DrawToBitmap(tempImg, targetPictureBox.ClientRectangle)
                    g.DrawImage(tempImg, rect2, rect1, GraphicsUnit.Pixel)
                    tempImg.Dispose()
                    g.Dispose()
                    ' The icon is hidden while it is resized. It then moves up and left by
                    ' lineSize so the framed image stays centred on the same spot.
                    targetPictureBox.Hide()
                    targetPictureBox.Width = NewImg.Width
                    targetPictureBox.Height = NewImg.Height
                    Dim oldImg As Image = targetPictureBox.Image
                    targetPictureBox.Image = NewImg
                    ' Images found in PicImageList are kept. Only an image not held in that list
                    ' is disposed when it is replaced.
                    If oldImg IsNot Nothing AndAlso (PicImageList Is Nothing OrElse Array.IndexOf(PicImageList, oldImg) < 0) Then oldImg.Dispose()
                    targetPictureBox.Location = New Point(targetPictureBox.Left - lineSize, targetPictureBox.Top - lineSize)
                    targetPictureBox.Show()

                ' Undoes Plot or Load. Icons without field 18 get back the colour named in tag
                ' field 1. Otherwise the pattern image is reloaded and the size and position are
                ' reversed by lineSize, which assumes an earlier enlargement made with the same
                ' lineSize.
                Case "PlotCancel", "Delete"
                    If GetTargetSplitData(18, targetPictureBox.Tag.ToString, "|").Trim = "" Then
                        ' 部署パターンが未定義の場合は従来動作
                        targetPictureBox.BackColor = System.Drawing.Color.FromName(GetTargetSplitData(1, targetPictureBox.Tag.ToString, "|"))
                        Exit Select
                    End If
                    Dim oldImg As Image = targetPictureBox.Image
                    targetPictureBox.Image = GetPicImage(GetTargetSplitData(18, targetPictureBox.Tag.ToString, "|"))
                    If oldImg IsNot Nothing AndAlso (PicImageList Is Nothing OrElse Array.IndexOf(PicImageList, oldImg) < 0) Then oldImg.Dispose()
                    targetPictureBox.Width -= lineSize * 2
                    targetPictureBox.Height -= lineSize * 2
                    targetPictureBox.SizeMode = PictureBoxSizeMode.Zoom
                    targetPictureBox.Location = New Point(targetPictureBox.Left + lineSize, targetPictureBox.Top + lineSize)
                    targetPictureBox.Show()


                ' Identical to Plot except that it skips the asset-number checks, so it frames the
                ' icon unconditionally.
                Case "Load"
                    If GetTargetSplitData(18, targetPictureBox.Tag.ToString, "|").Trim = "" Then
                        ' 部署パターンが未定義の場合は従来動作
                        targetPictureBox.BackColor = System.Drawing.Color.Red
                        Exit Select
                    End If
                    Dim NewImg As New Bitmap(targetPictureBox.Width + lineSize * 2, targetPictureBox.Height + lineSize * 2)
                    Dim g As Graphics = Graphics.FromImage(NewImg)
                    g.Clear(System.Drawing.Color.FromName(colorName))
                    Dim rect1 As New Rectangle(0, 0, NewImg.Width - lineSize * 2, NewImg.Height - lineSize * 2)
                    Dim rect2 As New Rectangle(lineSize, lineSize, rect1.Width, rect1.Height)
                    Dim tempImg As New Bitmap(targetPictureBox.Width, targetPictureBox.Height)
                    targetPictureBox.DrawToBitmap(tempImg, targetPictureBox.ClientRectangle)
                    g.DrawImage(tempImg, rect2, rect1, GraphicsUnit.Pixel)
                    tempImg.Dispose()
                    g.Dispose()
                    targetPictureBox.Hide()
                    targetPictureBox.Width = NewImg.Width
                    targetPictureBox.Height = NewImg.Height
                    Dim oldImg As Image = targetPictureBox.Image
                    targetPictureBox.Image = NewImg
                    If oldImg IsNot Nothing AndAlso (PicImageList Is Nothing OrElse Array.IndexOf(PicImageList, oldImg) < 0) Then oldImg.Dispose()
                    targetPictureBox.Location = New Point(targetPictureBox.Left - lineSize, targetPictureBox.Top - lineSize)
                    targetPictureBox.Show()
            End Select
        Catch ex As Exception
            ' Failures in Load mode are silent. Other modes report the mode and index.
            If highlightMode <> "Load" Then
                MessageBox.Show("ハイライト表示できません。（Mode:" & highlightMode & ", Index:" & iconIndex & "）" & vbCrLf & ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' ツールチップ情報を更新する
    ''' </summary>
    Public Sub Icon_ToolTipUpdate(ByVal updateMode As String, ByVal iconIndex As Integer, Optional ByVal arrangeCode As String = "")

        ' Each branch below only builds toolTipText, and it is applied to the icon once at the
        ' end.
        If iconIndex < 0 OrElse iconIndex >= PictureBox_DevArrange.Length Then
            Exit Sub        ' 配列の範囲外ならやらない（ありえない）
        End If

        Dim toolTipText As String = ""
        ' Plot builds the tooltip from in-memory PlotInfo. F5, PlotCancel and DetailInput reload
        ' the record for arrangeCode first. Any other mode uses the mode string itself as the
        ' tooltip text.
        Select Case (updateMode)
            Case "Plot"        ' 配置確定時（選択ﾂﾘｰﾋﾞｭｰ表示時）
                '--- ToolTip の設定 --- ***
                ' ツールチップに、デバイス一覧ビューに表示されている情報と同じものを（セパレータの縦線は除いて）表示するようにする
                With PlotInfo
                    ' The order "資産番号：" followed by "機器区分：" is parsed back by Icon_Filtering's
                    ' Search mode, so these labels and their order must not change.
                    toolTipText = "部署ＣＤ：" & .DepartCode &
                                    vbCrLf & "設置場所：" & .LocationName &
                                    vbCrLf & "端末名称：" & .DeviceName &
                                    vbCrLf & "資産番号：" & .AssetNo &
                                    vbCrLf & "機器区分：" & .DeviceType &
                                    vbCrLf & "機器モデル：" & .DeviceModel &
                                    vbCrLf & "補足情報：" & .Other
                    ' The asset number label changes only while Cmb_DevCode shows the asset number
                    ' view.
                    If Cmb_DevCode.Text = "資産番号" Then           ' 資産番号表示
                        Label_DevCode(iconIndex).Text =                                 '// プラン名表示
                            GetAssetNoDispText(.AssetNo)
                        Label_DevCode(iconIndex).BringToFront()
                        Label_DevCode(iconIndex).Show()
                    End If
                End With

            Case "F5",
                 "PlotCancel",                 ' プロット取消時（部署は更新しない）
                 "DetailInput"      '// 詳細画面からの更新
                Try
                    Dim strAssetNo As String = ""
                    Dim clsConfArr As DevClassLib.ClassDevArrange = New DevClassLib.ClassDevArrange
                    clsConfArr.KeyD_DevArrange.M01_ArrangeCode = arrangeCode
                    ' If DeviceSelect does not return "OK", toolTipText stays "" and the tooltip
                    ' is cleared. strAssetNo also stays "", which the DetailInput branch below
                    ' then treats as having no asset.
                    If clsConfArr.DeviceSelect(13, clsConfArr.KeyD_DevArrange, "", 0, 0, 0, 0, "") = "OK" Then
                        With clsConfArr.Back_DevArrange(0)
                            strAssetNo = .M01_Assetno.Trim
                            toolTipText = "部署ＣＤ：" & .M01_DepartCode.Trim &
                                       vbCrLf & "設置場所：" & .M01_yobi(9).Trim &
                                       vbCrLf & "端末名称：" & .M01_DeviceName.Trim &
                                       vbCrLf & "資産番号：" & strAssetNo &
                                       vbCrLf & "機器区分：" & .M01_yobi(15).Trim &
                                       vbCrLf & "機器モデル：" & .M01_yobi(17).Trim &
                                       vbCrLf & "補足情報：" & .M01_other.Trim
                            If Cmb_DevCode.Text = "資産番号" Then           ' 資産番号表示
                                Label_DevCode(iconIndex).Text =                                 '// プラン名表示
                                    GetAssetNoDispText(strAssetNo)
                                Label_DevCode(iconIndex).BringToFront()
                                ' Unlike Plot, a blank asset number hides the label here.
                                Label_DevCode(iconIndex).Visible = (Label_DevCode(iconIndex).Text.Trim <> "")               ' ""なら非表示
                            End If
                        End With
                    End If
                    clsConfArr = Nothing

                    ' ハイライト更新
                    If updateMode = "DetailInput" Then
                        ' Flips the highlight only when the asset number changes state compared
                        ' with PlotInfo.OldAssetNo: losing it cancels the frame, gaining it draws
                        ' the frame, and any other change leaves it alone. Colour and width come
                        ' from configuration, and Val turns a non-numeric width into 0.
                        If strAssetNo = "" AndAlso PlotInfo.OldAssetNo <> "" Then
                            ' プロットから資産なしに
                            Call Icon_Highlight("PlotCancel", iconIndex, DevArrangeFloor_config(0).M90_yobi1.Trim, Val(DevArrangeFloor_config(0).M90_yobi2))
                        ElseIf strAssetNo <> "" AndAlso PlotInfo.OldAssetNo = "" Then
                            Call Icon_Highlight("Plot", iconIndex, DevArrangeFloor_config(0).M90_yobi1.Trim, Val(DevArrangeFloor_config(0).M90_yobi2))
                        End If
                    End If

                Catch ex As Exception
                    ' On any failure the tooltip becomes a message asking the user to redisplay
                    ' the screen.
                    toolTipText = "ツールチップ情報を更新できませんでした。画面を再表示してください。"
                End Try
            Case Else
                toolTipText = updateMode
        End Select
        ToolTip1.SetToolTip(PictureBox_DevArrange(iconIndex), toolTipText)
    End Sub

    ''' <summary>
    ''' 指定された配置コードのアイコンインデックスを取得する
    ''' </summary>
    ''' <returns>見つからない場合は-1</returns>
    Public Function GetIconIndex(ByVal arrangeCode As String) As Integer
        ' Returns -1 when no icon matches.
        Dim ret As Integer = -1
        For iconIndex As Integer = 0 To Icon_Count
            ' Empty array slots and icons without a tag are skipped, not treated as matches.
            If PictureBox_DevArrange(iconIndex) Is Nothing Then Continue For
            If PictureBox_DevArrange(iconIndex).Tag Is Nothing Then Continue For
            ' This is an exact match on field 0 of the tag, which is the arrange code. The first
            ' icon in index order wins.
            If GetTargetSplitData(0, PictureBox_DevArrange(iconIndex).Tag.ToString, "|") = arrangeCode Then
                ret = iconIndex
                Exit For
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' デバイス情報絞り込みフィルタ処理
    ''' </summary>
    ''' <param name="filterMode">動作モード<br>
    ''' ・"Search"         : デフォルトデータを元に表示状態を判断する（デフォルト）<br>
    ''' ・"IsFiltering"    : フィルタが適用されているかどうかを返す（すべて非表示のアイコンが存在する時にTrueを返す）<br>
    ''' ・"Cancel"         : フィルタを解除する<br>
    ''' ・"Refresh"        : 画面を更新する（基本、途中で正常終了した回数分だけRefreshする必要がある）<br>
    ''' </param>
    ''' <param name="targetDeviceType">" | "区切りのデバイス種別文字列</param>
    ''' <returns>処理文字列</returns>
    Public Function Icon_Filtering(Optional filterMode As String = "Search", Optional targetDeviceType As String = "") As Integer
        ' The meaning of ret depends on the mode. Cancel, Target and Search return the number of
        ' icons left visible, IsFiltering returns 1 or 0, and Refresh returns 0. Only icons with a
        ' tag take part.
        Dim ret As Integer = 0
        Dim totalVisibleCount As Integer = 0
        Dim index As Integer
        Select Case filterMode
            Case "IsFiltering"  ' すべて非表示のアイコンが存在する時にTrueを返す
                ' Stops at the first hidden icon that has a tag and returns 1.
                For index = 0 To Icon_Count
                    If PictureBox_DevArrange(index).Tag Is Nothing Then Continue For
                    If Not PictureBox_DevArrange(index).Visible Then
                        ret = 1
                        Exit Select
                    End If
                Next
            Case "Cancel"
                For index = 0 To Icon_Count
                    If PictureBox_DevArrange(index).Tag Is Nothing Then Continue For
                    Icon_SetVisible(index, True)
                    totalVisibleCount += 1
                Next
                ret = totalVisibleCount
            Case "Refresh"      ' 画面を更新する（基本、途中で正常終了した回数分だけRefreshする必要がある）
                ' Only turns the diagram icon panel off; no icon visibility changes.
                Disp_DiagramIcon("OFF", 0, 0)         ' アイコンのパネル表示OFF

            Case "Target"       ' 指定された種別のデバイスが表示対象
                For index = 0 To Icon_Count
                    If PictureBox_DevArrange(index).Tag Is Nothing Then Continue For
                    ' Tag field 11 holds the type compared here. For example, with "PC|PRT" and
                    ' type "PC", "|PC|PRT|" contains "|PC|", so the icon is shown, while type "P"
                    ' is hidden.
                    Dim strdev_type As String = GetTargetSplitData(11, PictureBox_DevArrange(index).Tag, "|")
                    ' A type matches only a whole entry of the "|"-joined list, and an empty type
                    ' never matches.
                    If strdev_type <> "" AndAlso ("|" & targetDeviceType & "|").IndexOf("|" & strdev_type & "|") >= 0 Then
                        Icon_SetVisible(index, True)
                        totalVisibleCount += 1
                    Else
                        Icon_SetVisible(index, False)
                    End If
                Next
                ret = totalVisibleCount
            Case "Search"      ' デフォルトデータを元に表示状態を判断する
                ' With no live tree view, Search changes nothing and returns 0.
                If DevArrangeTreeViewInstance Is Nothing Then Exit Select
                If DevArrangeTreeViewInstance.IsDisposed() Then Exit Select
                Dim strdev_assetno As String = DevArrangeTreeViewInstance.GetAssetno().Trim
                ' itemMax is treated as the last index, so itemMax+1 types are read and joined
                ' into the filter.
                Dim itemMax As Int16 = DevArrangeTreeViewInstance.GetDevicetype_Cnt()
                Dim strArrDevice(itemMax) As String
                For index = 0 To itemMax
                    strArrDevice(index) = DevArrangeTreeViewInstance.Get_Devicetype(index)
                Next
                targetDeviceType = String.Join("|", strArrDevice)
                For index = 0 To Icon_Count
                    Dim assetnoFind As Boolean = False
                    If PictureBox_DevArrange(index).Tag Is Nothing Then Continue For
                    Dim strdev_type As String = GetTargetSplitData(11, PictureBox_DevArrange(index).Tag, "|")
                    If strdev_type <> "" AndAlso ("|" & targetDeviceType & "|").IndexOf("|" & strdev_type & "|") >= 0 Then
                        ' A blank asset search shows every icon of a matching type.
                        If strdev_assetno = "" Then
                            assetnoFind = True
                        Else
                            Try
                                Dim tooltipText As String = ToolTip1.GetToolTip(PictureBox_DevArrange(index))
                                If tooltipText <> "" Then
                                    Dim assetnoStrFrom As Integer = tooltipText.IndexOf("資産番号：")
                                    Dim assetnoStrTo As Integer = tooltipText.IndexOf("機器区分：")
                                    If assetnoStrFrom >= 0 AndAlso assetnoStrTo >= 0 Then
                                        ' Cuts the text between the 5-character "資産番号：" and the
                                        ' character before "機器区分：". For a value "A123" followed by
                                        ' a line break, this gives "A123" plus its carriage
                                        ' return. A partial match counts, so "12" finds "A123".
                                        ' Parse errors are ignored, and the icon is then hidden.
                                        If tooltipText.Substring(assetnoStrFrom + 5, assetnoStrTo - 1 - (assetnoStrFrom + 5)).IndexOf(strdev_assetno) >= 0 Then
                                            assetnoFind = True
                                        End If
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                    If assetnoFind Then
                        Icon_SetVisible(index, True)
                        totalVisibleCount += 1
                    Else
                        Icon_SetVisible(index, False)
                    End If
                Next

                ret = totalVisibleCount
        End Select
        Return ret
    End Function

    ''' <summary>
    ''' フロアプラン：アイコンの表示制御
    ''' </summary>
    Private Sub Icon_SetVisible(ByVal iconIndex As Integer, ByVal isShow As Boolean)

        '// PCアイコン
        PictureBox_DevArrange(iconIndex).Visible = isShow
        ' Accessibility follows visibility, so hidden icons are not exposed to accessibility
        ' clients.
        If isShow Then
            PictureBox_DevArrange(iconIndex).IsAccessible = True
        Else
            PictureBox_DevArrange(iconIndex).IsAccessible = False
        End If

        '// プラン名
        If isShow Then
            ' Showing never reveals an empty plan-name label or empty remarks, but hiding always
            ' hides both.
            If Label_DevCode(iconIndex).Text <> "" Then
                Label_DevCode(iconIndex).Show()
            End If
        Else
            Label_DevCode(iconIndex).Hide()
        End If

        '// ﾂｲﾝ補足部分
        If isShow Then
            If RemarksInfo(iconIndex).GetText() <> "" Then
                RemarksInfo(iconIndex).ShowCtrl()
            End If
        Else
            RemarksInfo(iconIndex).HideCtrl()
        End If

        If isShow Then
            ' Brought to front in the order icon, label, then remarks parts, so the remarks end up
            ' on top, with each back picture placed under its foreground part.
            PictureBox_DevArrange(iconIndex).BringToFront()                 'アイコンプラン
            If Label_DevCode(iconIndex).Visible Then                                        '// プラン名
                Label_DevCode(iconIndex).BringToFront()
            End If
            With RemarksInfo(iconIndex)
                If .HasCtrl() = True Then
                    If .GetText() <> "" Then                                '// 補足情報
                        .PicTateBack.BringToFront()
                        .PicTate.BringToFront()
                        .PicYokoBack.BringToFront()
                        .PicYoko.BringToFront()
                        .LblRemarksBack.BringToFront()
                        .LblRemarks.BringToFront()
                    End If
                End If
            End With
        End If
    End Sub

    '--- フロアプラン：アイコンラベル非表示(全数) --------------------------------------------------------
    ''' <summary>
    ''' フロアプラン：アイコンラベル非表示(全数)
    ''' </summary>
    Private Sub IconLabel_Clear()
        ' Hides the label and remarks of every icon but leaves the icons themselves visible.
        For j As Integer = 0 To Me.Icon_Count
            RemarksInfo(j).HideCtrl()                                               '// 補足情報
            Label_DevCode(j).Hide()                                                 ' プラン名称表示
        Next
    End Sub

    ''' <summary>
    ''' フロアプラン：ラベルデータ参照表示
    ''' </summary>
    Public Sub Label_GenData_Show(ByVal lblText As String, ByVal lblTag As String, Optional ByVal MouseY As Integer = -1)

        If Me.Visible = False Then Exit Sub         ' フォーム非表示なら何もしない

        With Label_GenData
            .Text = lblText
            .Tag = lblTag
            ' Places the label 20 px inside the panel's right edge. MouseY is a screen coordinate,
            ' converted to form coordinates before use.
            .Left = Panel_Base2.Right - .Width - 20
            If MouseY = -1 Then
                .Top = Panel_Base2.Top + 5
            Else
                Dim pos As Point = Me.PointToClient(New Point(0, MouseY))
                Dim y As Integer = pos.Y
                ' Clamped to the panel top. A value past the panel height moves the label to 5 px
                ' above the panel bottom.
                If y < Panel_Base2.Top Then y = Panel_Base2.Top
                If y > Panel_Base2.Height Then y = Panel_Base2.Bottom - Label_GenData.Height - 5
                .Top = y
            End If
            .Show()
            .BringToFront()
        End With
        Me.BringToFront()
        Me.KeyPreview = True                                    ' キーは親フォームにて受け取り
    End Sub

    ''' <summary>
    ''' フロアプラン：ラベルデータ非表示
    ''' </summary>
    Public Sub Label_GenData_Hide(Optional ByVal mode As String = "")

        ' フォーム非表示ならLabel_GenDataが非表示状態とみなす
        ' 画面を閉じたあとにタイマーが動いて移動ワークが処理実行してしまう不具合の対応。
        If Me.Visible = False Then Exit Sub

        ' Hiding the label here does not clear its Text or Tag.
        Label_GenData.Hide()
        Me.KeyPreview = False                                   ' キーは自身で受け取り

        Select Case mode
            Case "AllCancel"
                ' AllCancel also parks the location input off screen.
                Call LocationName_DispCtrl(False)
        End Select

    End Sub

    ''' <summary>
    ''' 部署枠を非表示にする
    ''' </summary>
    Public Sub DepartLine_Hide(Optional ByVal isHide As Boolean = True)
        If Me.Visible = False Then Exit Sub
        ' Saves the checkbox state before forcing it, so DepartLine_Show can restore it. Show must
        ' follow Hide, or it restores whatever value was last saved.
        Bak_Check_Depart_Checked = Check_Depart.Checked
        If isHide Then
            Check_Depart.Checked = True
        End If
        Call Label_Diagram.Hide()                                               ' 部署枠非表示
    End Sub

    ''' <summary>
    ''' フロアプラン：部署枠表示切替
    ''' </summary>
    Public Sub DepartLine_Show()
        If Me.Visible = False Then Exit Sub
        ' Also hides the data label, ending any pending placement display.
        Check_Depart.Checked = Bak_Check_Depart_Checked
        Call Label_Diagram.Show()         ' 部署枠表示
        Call Label_GenData.Hide()
    End Sub

    ''' <summary>
    ''' デバイスコンボボックス更新
    ''' </summary>
    ''' <param name="iconIndex">アイコンインデックス</param>
    ''' <param name="textHeight">表示高さ</param>
    ''' <param name="textWidth">表示幅</param>
    Private Sub InputDeviceLocationName(ByVal iconIndex As Integer, Optional textHeight As Integer = 45, Optional textWidth As Integer = 160)
        ' Positions are built in form coordinates by adding the panel and split offsets to the
        ' icon's own position.
        Dim topPosit As Integer = Panel_Base2.Top + PictureBox_Split.Top + PictureBox_DevArrange(iconIndex).Top
        Dim leftPosit As Integer = Panel_Base2.Left + PictureBox_Split.Left + PictureBox_DevArrange(iconIndex).Right + 2
        Dim treeViewPosit As Integer = leftPosit + CmbLocation.Width + 1
        ' The combo box goes 2 px right of the icon, with the tree view just after it. If the tree
        ' view would pass the panel width, both flip to the left of the icon. For example, with
        ' offsets of 10, an icon Right of 500, a combo width of 160 and a tree width of 300, 673 +
        ' 300 exceeds a 900 panel, so they flip.
        If treeViewPosit + SelectionTreeView.Width > Panel_Base2.Width Then
            leftPosit = Panel_Base2.Left + PictureBox_Split.Left + PictureBox_DevArrange(iconIndex).Left - 2 - textWidth
            treeViewPosit = leftPosit - 1 - SelectionTreeView.Width
        End If
        LocationName_DispCtrl(True)
        With CmbLocation
            .BackColor = System.Drawing.Color.Yellow    '黄色に表示
            .ImeMode = Windows.Forms.ImeMode.[On]
            .Top = topPosit
            .Height = textHeight
            .Left = leftPosit
            .Width = textWidth
            .SelectAll()
            .BringToFront()
            ' Focus goes to the combo box so that its KeyDown handler receives Enter and Escape.
            .Focus()                          ' フォーカス設定
        End With

        With SelectionTreeView       ' ツリービュー設定
            .Left = treeViewPosit
            .Top = Panel_Base2.Top + 2
            .Height = Panel_Base2.ClientSize.Height - 4
            .BringToFront()
            ' Expands only the first root node whose Tag equals RidgeCode.
            For Each node As TreeNode In .Nodes
                If node.Tag.ToString() = PlotInfo.RidgeCode Then
                    node.Expand()
                    Exit For
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' 設置場所名入力コントロールの表示制御
    ''' </summary>
    Private Sub LocationName_DispCtrl(ByVal flgShow As Boolean)
        ' Showing only re-enables the controls; the caller sets their positions. Hiding both
        ' disables them and parks them at Left -1000.
        If flgShow Then
            CmbLocation.Enabled = True
            SelectionTreeView.Enabled = True
        Else
            CmbLocation.Enabled = False
            CmbLocation.Left = -1000
            SelectionTreeView.Enabled = False
            SelectionTreeView.Left = -1000
        End If
    End Sub

    Private Sub CmbLocation_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles CmbLocation.KeyDown
        Dim label As String
        Select Case e.KeyCode
            Case Keys.Escape
                '' 取り消し
                Call LocationName_DispCtrl(False)
            ' Enter closes the input, then appends a configured "yobi" key and the trimmed
            ' location as a final pair of the update list.
            Case Keys.Enter
                '' 値の更新
                Call LocationName_DispCtrl(False)
                label = "yobi" & DevArrangeFloor_config(0).M90_yobi3
                PlotInfo.LocationName = CmbLocation.Text.Trim

                ' ReDim Preserve allocates a new array, so PlotInfo.UpdateList keeps its original
                ' contents and repeated Enter presses do not pile up pairs.
                Dim temp_array As String() = PlotInfo.UpdateList
                ' With 2 or more items, two slots are added at the end; for example,
                ' ["assetno","A1"] becomes 4 items. A list of 0 or 1 items is resized to 2, so its
                ' only item is overwritten by the key.
                Select Case temp_array.Length
                    Case Is >= 2
                        ReDim Preserve temp_array(temp_array.Length + 1)
                    Case Else
                        ReDim Preserve temp_array(1)
                End Select
                temp_array(UBound(temp_array) - 1) = label
                temp_array(UBound(temp_array)) = PlotInfo.LocationName
                ' The highlight, tooltip and list feedback run only when Update_Device returns
                ' True.
                If Update_Device(PlotInfo.ArrangeCode, temp_array) Then               ' DB更新依頼(唯一番号,書き換え内容)
                    Icon_Highlight("Plot", PlotInfo.IconIndex, DevArrangeFloor_config(0).M90_yobi1.Trim, Val(DevArrangeFloor_config(0).M90_yobi2))
                    '// ツールチップを更新する
                    Icon_ToolTipUpdate("Plot", PlotInfo.IconIndex)
                    Dim strVal As String = "assetno" & "|" & PlotInfo.OldAssetNo
                    ' The feedback goes to whichever list form matches AllListPlotType, and only
                    ' if that form exists and is not disposed. The second form gets the asset
                    ' number chosen by CaptureIndex.
                    If PlotInfo.AllListPlotType <> 1 Then
                        If MainProc.cDevArrangeAllListPlot IsNot Nothing AndAlso
                       Not MainProc.cDevArrangeAllListPlot.IsDisposed Then       '210729 0000302 OCまたはTCの場合はそのままフィードバック
                            MainProc.cDevArrangeAllListPlot.MeisaiGridView_Feedback("DevArrangeFloor", "Merged", PlotInfo.SrcRowIndex,
                                                                                    PlotInfo.LabelTag, PlotInfo.ArrangeCode, strVal)
                        End If
                    Else
                        '210729
                        '0000302：LANPORTとSCNNRそれぞれの場合は資産番号の決定が必要
                        If MainProc.cDevArrangeAllListPlot2 IsNot Nothing AndAlso
                           Not MainProc.cDevArrangeAllListPlot2.IsDisposed Then
                            Select Case PlotInfo.CaptureIndex
                                Case 1
                                    strVal = "assetno" & "|" & PlotInfo.OldAssetNoPRT
                                Case 2
                                    strVal = "assetno" & "|" & PlotInfo.OldAssetNoLBLP
                                Case 3
                                    strVal = "assetno" & "|" & PlotInfo.OldAssetNoSCN
                                Case Else
                                    strVal = "assetno" & "|" & PlotInfo.OldAssetNo
                            End Select
                            MainProc.cDevArrangeAllListPlot2.MeisaiGridView_Feedback("DevArrangeFloor", "Merged", PlotInfo.SrcRowIndex,
                                                                                     PlotInfo.LabelTag, PlotInfo.ArrangeCode, strVal)
                        End If
                        '210729
                    End If
                End If
            ' F5 opens the location selection tree for the current ridge code.
            Case Keys.F5
                '' アイコンのツリー表示開始
                Call SelectionTree_Init("DeviceLocation", "upd", PlotInfo.RidgeCode)
            Case Keys.F3
        End Select
    End Sub

    ''' <summary>
    ''' Moves itemText to the top of the combo list, first removing any existing copy so each text
    ''' appears once, most recent first. For example, adding "B" to A,B,C gives B,A,C.
    ''' </summary>
    Private Sub CmbLocation_AddHistory(ByVal itemText As String)
        If CmbLocation.Items.Contains(itemText) Then
            CmbLocation.Items.Remove(itemText)
        End If
        CmbLocation.Items.Insert(0, itemText)
    End Sub

End Class
