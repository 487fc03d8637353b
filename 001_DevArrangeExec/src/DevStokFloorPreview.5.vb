' Handles a label dragged onto the floor diagram. The drop point is tested against the existing
' icons and then against department rectangles. The result is either a new M01_DevArrange row with
' its icon, or scan input reopened for the icon that was hit. Device codes come from existing rows
' or from config, the scan grid is filled, and the scan panel's OK button writes grid and text-box
' values back through an UPDATE built from name/value pairs. Form state such as PlotInfo,
' ScanInfo, R_BtnScanOkFg and the Floor/Depart position fields carries data from the drop handler
' to the OK handler, so the drop must be processed first.
Imports System.Net
Imports DevClassLib
Partial Public Class DevStokFloorPreview
    Inherits System.Windows.Forms.Form

    'GenDataに紐付けてあるポイントを隠す
    Private Sub Label_GenData_To_Device()

        Dim cmnApp = New ClassCommon()


        ' Reset to -1 so that, if no icon rectangle contains the drop point, the branch below
        ' treats the drop as a new placement.
        PlotInfo.IconIndex = -1
        ' Converts the label's position into the split picture's coordinate space by subtracting
        ' the picture and panel offsets. For example, label Left 300, picture Left 20 and panel
        ' Left 10 give X 270. Icon bounds and department rectangles are compared in this same
        ' space.
        Dim TopLeft_X = (Me.Label_GenData.Left - Me.PictureBox_Split.Left - Me.Panel_Base2.Left)
        Dim TopLeft_Y = (Me.Label_GenData.Top - Me.PictureBox_Split.Top - Me.Panel_Base2.Top)

        '-----------------------------------------------------------
        'デバイス表示場所をアイコン配置主体の配列をループさせて調べる
        '-----------------------------------------------------------
        For ix = 0 To Icon_Count '部屋番号の枚数
            ' The hit test includes all four edges. The loop runs from 0 to Icon_Count inclusive,
            ' and the first icon containing the point wins.
            If PictureBox_DevArrange(ix).Top <= TopLeft_Y And
                PictureBox_DevArrange(ix).Bottom >= TopLeft_Y And
                PictureBox_DevArrange(ix).Left <= TopLeft_X And
                PictureBox_DevArrange(ix).Right >= TopLeft_X Then

                PlotInfo.IconIndex = ix
                Exit For
            End If
        Next

        Dim hold_deviceCode = ""
        Dim hold_deviceType = ""

        'ドラッグされてきた値は devicev2|11|情報除く|契約外|1|15
        Dim staff1 = GetTargetSplitData(0, Me.Label_GenData.Text, "|") 'staff1|11|TypeCode|Name|?|?
        Dim staff2 = GetTargetSplitData(1, Me.Label_GenData.Text, "|") 'staff1|11|TypeCode|Name|?|?

        'コンフィグ「DevArrange」を読み込みDeviceデータを絞り込む
        '-----------------------------------------------------------

        For ix = 0 To Icon_config_Cnt2
            ' The first Icon_config2 entry whose M90_yobi3 equals field 0 supplies the device type
            ' from M90_value.
            With Icon_config2(ix)
                If .M90_yobi3 = staff1 Then
                    hold_deviceType = .M90_value         '名称３にデバイスタイプを設定している。　

                    Exit For
                End If
            End With

        Next

        ' With no matching config entry, field 0 itself becomes the device type and the subtype is
        ' emptied. For example, "X|Y" with no match gives type "X", subtype "" and name "Y".
        If hold_deviceType = "" Then
            hold_deviceType = staff1
            staff1 = ""
        End If
        '-----------------------------------------------------------
        '☆ここから( PlotInfo.IconIndex = -1 の場合にNEWでデータ書き込み
        '-----------------------------------------------------------
        If (PlotInfo.IconIndex = -1) Then
            '--------------------------
            '部署マスタの存在する場所にドロップされた場合に、部署コードを拾う
            '--------------------------
            Dim cmnDepart = New ClassDepart()

            ' Four spaces trim to empty in the check below, so this starting value means no
            ' department has been found.
            Dim hold_Department As String = "    "
            For ix = 0 To Me.R_DepartReadCnt
                ' Department rows without Yobi5 have no floor placement and cannot be hit.
                If Me.DepartMaster(ix).Yobi5 = Nothing Then Continue For
                ' Field 4 of Yobi5 is compared with R_SplitName, so only departments on the
                ' diagram currently shown are tested.
                Dim hold_deviceMaster As String = GetTargetSplitData(4, Me.DepartMaster(ix).Yobi5, "|")
                ' The diagram's file name is compared with field 4 of Yobi5.
                Dim hold_PlotDiagramname As String = Me.R_SplitName
                If hold_deviceMaster = hold_PlotDiagramname Then
                    ' The floor offset comes from Yobi5 fields 0–1, and the department offset and
                    ' size from Yobi4 fields 0–3. The right edge is floor left + department left +
                    ' width: floor 100, department 50 and width 200 give X 150..350. After Exit
                    ' For these form fields hold the matched department's values, which are later
                    ' passed to Insert_NewPlotDevice.
                    Me.Floor_LeftPos = Val(GetTargetSplitData(0, Me.DepartMaster(ix).Yobi5, "|")) 'フロア位置 Left
                    Me.Floor_TopPos = Val(GetTargetSplitData(1, Me.DepartMaster(ix).Yobi5, "|"))  'フロア位置 Top
                    Me.Depart_LeftPos = Val(GetTargetSplitData(0, Me.DepartMaster(ix).Yobi4, "|")) 'フロア位置 Left
                    Me.Depart_TopPos = Val(GetTargetSplitData(1, Me.DepartMaster(ix).Yobi4, "|"))  'フロア位置 Top
                    Me.Depart_RightPos = Me.Floor_LeftPos + Me.Depart_LeftPos + Val(GetTargetSplitData(2, Me.DepartMaster(ix).Yobi4, "|"))
                    Me.Depart_BottomPos = Me.Floor_TopPos + Me.Depart_TopPos + Val(GetTargetSplitData(3, Me.DepartMaster(ix).Yobi4, "|"))

                    '部署印刷位置情報   Left|Top|幅|高さ
                    If Not (Me.Floor_TopPos + Me.Depart_TopPos <= TopLeft_Y And
                                          Me.Depart_BottomPos >= TopLeft_Y And
                                          Me.Floor_LeftPos + Me.Depart_LeftPos <= TopLeft_X And
                                          Me.Depart_RightPos >= TopLeft_X) Then Continue For

                    ' The first department on this diagram whose rectangle contains the point
                    ' decides the code. The code is stored in the local, the form field and the
                    ' label.
                    hold_Department = Me.DepartMaster(ix).DepartCode
                    Me.R_DepartCode = Me.DepartMaster(ix).DepartCode
                    Me.Lbl_DepartCode.Text = Me.DepartMaster(ix).DepartCode
                    Exit For
                End If
            Next
            '部署が取得できない場合

            If hold_Department.Trim = "" Then
                ' No department was found. The dragged label is hidden and moved off-screen, and
                ' nothing is written.
                MsgBox("アイコンが部署外にセットされました。" & vbCrLf & "部署に所属しないアイコンになるため取り消します。")

                Me.Label_GenData.Visible = False
                Me.Label_GenData.Top = -100
                Exit Sub
            End If

            '------------------------------
            ' Arrangeコードを読み込む
            '------------------------------
            Dim GetArrangeCode = ""
            ' The new arrange code also starts the "other" string. Other_set appends fields, and
            ' Insert_NewPlotDevice later reads fields 9 and 10 of that string as the icon's height
            ' and width.
            GetArrangeCode = cmnDepart.GetNewArrangeCode()
            Dim hold_other = GetArrangeCode & Other_set(hold_deviceType, staff1)

            ' The combo index plus one is stored as text. Index 0 gives "1", and no selection (-1)
            ' gives "0".
            Me.R_ParaDevChange = Trim(CStr(Me.Cmb_DeviceChange.SelectedIndex + 1)) 'デバイス配置区分のComboBox y

            '****deviceCodeの取得処理
            hold_deviceCode = Me.DeviceCodeSet(hold_Department, hold_deviceType, staff1, staff2)
            ' "-1" is the value DeviceCodeSet returns from its Catch. The label is hidden and no
            ' row is inserted.
            If hold_deviceCode = "-1" Then
                Me.Label_GenData.Visible = False
                Me.Label_GenData.Top = -100
                Exit Sub
            End If
            '****Gridへの表示処理
            Me.GridSet(hold_Department, hold_deviceCode, hold_deviceType, staff1, staff2, GetArrangeCode, "NewPlot")

            'DB登録処理
            If Me.Insert_NewPlotDevice(TopLeft_X, TopLeft_Y, GetArrangeCode, hold_Department, hold_deviceCode, hold_deviceType, staff1, staff2, hold_other, Me.Floor_LeftPos, Me.Floor_TopPos, Me.Depart_LeftPos, Me.Depart_TopPos, Me.R_ParaDevChange) = "" Then
                '最終チェックが全てファイン&処理続行命令の場合PlotInfo.IconIndex の値を＋１する。
                '(新規追加した枚数を認識させる)
                PlotInfo.IconIndex = Me.Icon_Count + 1
                ' The new icon goes into slot Icon_Count+1, and the count is raised to match. For
                ' example, a count of 9 gives IconIndex 10, and Icon_Disp fills slot 10.
                Me.Icon_Count += 1 'カウンタを一つ戻す　そうしないとリターンワードがNEWPLOT以外　が返ってくる
                ' The tooltip built below is pipe-separated with blank padding; only the fifth
                ' field, the device code, carries a value.
                Dim hold_TOOLtip As String '"部署コード  |デバイスタイプ|デバイスサブタイプ|デバイス名     |　　　　    |      |    " '１０桁

                '-ツールチップ形成
                hold_TOOLtip = "        |        |        |        |" & hold_deviceCode & "|      |"
                'deviceCode
                '-アイコンの情報を追加
                Me.Icon_Disp(Me.Icon_Count, hold_other, TopLeft_X, TopLeft_Y, 0, 0, hold_Department, hold_deviceCode, hold_TOOLtip)

                'フラッグセット
                Me.R_BtnScanOkFg = "NewPlot"

                'スキャン入力開始
                Me.Icon_AssetNoInputStart(Me.PictureBox_DevArrange(PlotInfo.IconIndex).Tag.ToString, "NewPlot")
                cmnDepart = Nothing
            End If
        Else

            '○○○○○○○○○○○PlotInfo.IconIndex <> -1の処理○○○○○○○○○○○
            '○○○Arrangeコードの入ったアイコンがドロップされた場合○○○

            If Me.PictureBox_DevArrange(PlotInfo.IconIndex).Visible Then
                ' The "IconChange" flag routes the OK button to Update_IconChangeDevice. Scan
                ' input opens with the icon's Tag in "Change" mode.
                Me.R_BtnScanOkFg = "IconChange"
                Me.Icon_AssetNoInputStart(Me.PictureBox_DevArrange(PlotInfo.IconIndex).Tag.ToString, "Change")

                ' The department is taken from PlotInfo rather than from hit-testing departments
                ' at the drop location.
                Dim hold_DeptCodeFromIcon = PlotInfo.DepartCode
                Me.Lbl_DepartCode.Text = hold_DeptCodeFromIcon
                'NewタイプのArrangeCodeにdivaceTypeも含まれているので判別可能。
                hold_deviceCode = Me.DeviceCodeSet(hold_DeptCodeFromIcon, hold_deviceType, staff1, staff2)
                ' The grid is refreshed only when the code lookup did not fail.
                If hold_deviceCode <> "-1" Then
                    Me.GridSet(hold_DeptCodeFromIcon, hold_deviceCode, hold_deviceType, staff1, staff2)
                End If
            End If
        End If
    End Sub

    'カレントレコードをサーチ　なければ仮の名前をセット
    'Gridから情報を拾ってセットしている（カレントレコードから取得してよくないか？）
    'つまり、2回呼ばれるがカレント取得は共通部に移動させて良いのでは。。。
    Private Function DeviceCodeSet(ByVal para_DepartCode As String, ByVal para_DeviceType As String, ByVal para_DeviceSubType As String, ByVal para_DeviceName As String) As String
        ' Starts as empty. It stays empty if neither the database nor config yields a code.
        DeviceCodeSet = ""

        Dim cmnApp = New ClassCommon()
        Dim cmnConfig = New ClassConfig()

        Dim hold_deviceCode = ""

        '--------------------
        '同一部署、同一デバイス識別のデバイスコードを探す
        '--------------------
        Dim cmnDevArrange = New ClassDevArrange()

        Try

            hold_deviceCode = ""
            ' Looks up rows with the same department, type and subtype. On "OK", the first
            ' returned row's device code plus one becomes the next code. For example, "0012" gives
            ' Val 12 + 1 = 13, formatted with the "9999" pattern.
            cmnDevArrange.KeyD_DevArrange.M01_DepartCode = para_DepartCode
            cmnDevArrange.KeyD_DevArrange.M01_DeviceType = para_DeviceType
            cmnDevArrange.KeyD_DevArrange.M01_DeviceSubtype = para_DeviceSubType

            If cmnDevArrange.DeviceSelect(351, cmnDevArrange.KeyD_DevArrange, "", 0, 0, 0, 0, "") = "OK" Then
                ' ScanInfo.RecCnt and ScanInfo.DevArrangeRec are overwritten here as a side
                ' effect, and both are shared with the other handlers.
                ScanInfo.RecCnt = cmnDevArrange.GetRecordCount()
                ScanInfo.DevArrangeRec = cmnDevArrange.Get_Back_DevArrange(0)

                With ScanInfo.DevArrangeRec
                    hold_deviceCode = cmnApp.Cobol_Format(Val(.M01_DeviceCode) + 1, "9999")
                End With
            Else
                ' If no row matches, the code is built from the first Icon_config entry whose
                ' M90_yobi3 equals the type: its M90_value with "00" appended. This searches
                ' Icon_config, not Icon_config2.
                For ix = 0 To Icon_config_Cnt
                    With Icon_config(ix)
                        If .M90_yobi3 = para_DeviceType Then
                            hold_deviceCode = .M90_value & "00"
                            Exit For
                        End If
                    End With
                Next
            End If

            DeviceCodeSet = hold_deviceCode
        Catch ex As Exception
            ' The integer -1 converts to the string "-1", which is the value both callers test
            ' for.
            DeviceCodeSet = -1
            MessageBox.Show("デバイスコードを取得できませんでした。" & ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            cmnDevArrange = Nothing
        End Try

        cmnApp = Nothing
    End Function

    'Gridへの更新
    'カレントレコードがあれば取得処理
    Private Sub GridSet(ByVal para_DepartCode As String, ByVal para_DeviceCode As String, ByVal para_DeviceType As String, ByVal para_DeviceSubType As String, ByVal para_DeviceName As String, Optional ByVal para_ArrangeCode As String = "", Optional ByVal para_Mode As String = "")

        Dim cmnApp = New ClassCommon()
        Dim cmnConfig = New ClassConfig()

        '--------------------
        '機器識別、設置場所が一致した部品を探す
        '--------------------
        Dim cmnDevArrange = New ClassDevArrange()

        ' For a new placement, the grid is cleared first so that no values from a previously
        ' selected device remain.
        If para_Mode = "NewPlot" Then
            'ちょっと整地してやろう
            'この後機器番号、配置部署を書き換え・登録する
            Me.GridScan_Init("Clear")

        End If

        Try

            ' Only the device type is keyed. On "OK", the first row's yobi 15–17 fill grid rows
            ' 1–3 and its arrange code fills row 6. A non-empty para_ArrangeCode, such as the new
            ' code passed for a new placement, replaces that code.
            cmnDevArrange.KeyD_DevArrange.M01_DeviceType = para_DeviceType

            If cmnDevArrange.DeviceSelect(35, cmnDevArrange.KeyD_DevArrange, "", 0, 0, 0, 0, "") = "OK" Then
                ScanInfo.RecCnt = cmnDevArrange.GetRecordCount()
                ScanInfo.DevArrangeRec = cmnDevArrange.Get_Back_DevArrange(0)

                With ScanInfo.DevArrangeRec
                    ScanInfo.ArrangeCode = .M01_ArrangeCode.Trim
                    Me.GridScan.Rows(1).Cells(1).Value = .M01_yobi(15).Trim '機能１
                    Me.GridScan.Rows(2).Cells(1).Value = .M01_yobi(16).Trim '機能２
                    Me.GridScan.Rows(3).Cells(1).Value = .M01_yobi(17).Trim '機能２

                    Me.GridScan.Rows(6).Cells(1).Value = ScanInfo.ArrangeCode 'Arrange_code

                    If para_ArrangeCode <> "" Then
                        Me.GridScan.Rows(6).Cells(1).Value = para_ArrangeCode 'Arrange_code
                    End If
                End With
            Else

                ' When nothing matches, ScanInfo.DevArrangeRec is still reloaded from the select's
                ' first record slot.
                ScanInfo.DevArrangeRec = cmnDevArrange.Get_Back_DevArrange(0)

            End If

            ' Row 0 holds "code |type |subtype |name". BtnScanOK_Click and Update_IconChangeDevice
            ' split it on "|" and trim fields 0–3, so this order must be kept.
            Me.GridScan.Rows(0).Cells(1).Value = para_DeviceCode & " |" & para_DeviceType.Trim & " |" & para_DeviceSubType.Trim & " |" & para_DeviceName.Trim

        Catch ex As Exception
        Finally
            cmnDevArrange = Nothing
        End Try

        cmnApp = Nothing
        cmnConfig = Nothing
    End Sub

    '編集ウィンドウ割り込みOKボタン
    Private Sub BtnScanOK_Click(sender As Object, e As System.EventArgs) Handles BtnScanOK.Click
        '-------------------------------------------------------
        'アイコン入れ替え、仮登録、確定登録処理_真ん中
        '-------------------------------------------------------

        '------------------------------
        'IconChange時の処理
        'DevArrange の変更はアセットNo.のみ
        '------------------------------

        If Me.R_BtnScanOkFg = "IconChange" Then
            ' In icon-change mode, the grid values are written to the row of the icon now being
            ' edited.
            Call Update_IconChangeDevice()

            '------------------------------
            'Program工事情報の更新処理もコンバートデバイスにしないとダメでしょっ！
            'ScanInfoに既存情報があるので利用します。
            '------------------------------
            If ScanInfo.DevArrangeRec.M01_Assetno = Me.TxtScanInput.Text Then
                Try
                    Dim UpdateItems As String()
                    ' Two pairs that set assetno and Yobi5 to empty strings. They run only when
                    ' the scanned number equals the asset number already in ScanInfo's record, and
                    ' they apply to the row identified by ScanInfo.ArrangeCode.
                    UpdateItems = {"assetno", "", "Yobi5", ""}
                    '------------------------------
                    'Program工事情報の更新処理
                    '------------------------------
                    If Me.Update_Device(ScanInfo.ArrangeCode, UpdateItems) Then

                        ' GetIconIndex returns -1 when no icon on the diagram carries that arrange
                        ' code. In that case the highlight and tooltip refresh are skipped.
                        Dim hoge = Me.GetIconIndex(ScanInfo.ArrangeCode)
                        If hoge <> -1 Then
                            ' has already been registered
                            Icon_Highlight("ScanInput", hoge, Me.DevArrangeFloor_config(0).M90_yobi1.Trim, Val(Me.DevArrangeFloor_config(0).M90_yobi2), "")
                            Call Icon_ToolTipUpdate("ScanInput", hoge, ScanInfo.ArrangeCode)

                        End If
                    End If
                Catch ex As Exception

                End Try
            End If
        Else

            Dim other = ""

            Try
                ' Precedence runs from typed input, to the current-scan label, to whatever
                ' PlotInfo.AssetNo already held. If all are empty, the panel closes without any
                ' update.
                If Me.Lbl_ScanCurrent.Text.Trim <> "" Then PlotInfo.AssetNo = Me.Lbl_ScanCurrent.Text.Trim
                If Me.TxtScanInput.Text.Trim <> "" Then PlotInfo.AssetNo = Me.TxtScanInput.Text.Trim
                '----
                If PlotInfo.AssetNo = "" Then
                    Me.PnlScanInput.Hide()
                    Exit Sub
                End If

                Dim UpdateItems As String()
                ' The assetno pair comes first, and the remaining pairs are appended below.
                UpdateItems = {"assetno", PlotInfo.AssetNo}

                Me.Lbl_IPAddress.Text = TxtIPAddress.Text 'フローページに表示するIPアドレスを取っておく
                Dim hold_newIPaddress = TxtIPAddress.Text  '現在のアドレス
                Dim hold_newDefaultGateway = TxtDefaultGateway.Text   '現在のゲートウエイ
                ' Row 0 is split in the same field order that GridSet wrote it.
                Dim hold_newdevicecode = GetTargetSplitData(0, Me.GridScan.Rows(0).Cells(1).Value, "|").Trim
                Dim hold_newdevicetype = GetTargetSplitData(1, Me.GridScan.Rows(0).Cells(1).Value, "|").Trim
                Dim hold_newdevicesubtype = GetTargetSplitData(2, Me.GridScan.Rows(0).Cells(1).Value, "|").Trim
                Dim hold_newDeviceName = GetTargetSplitData(3, Me.GridScan.Rows(0).Cells(1).Value, "|").Trim
                Dim hold_newyobi15 = Trim(Me.GridScan.Rows(1).Cells(1).Value)
                Dim hold_newyobi16 = Trim(Me.GridScan.Rows(2).Cells(1).Value)
                Dim hold_newyobi17 = Trim(Me.GridScan.Rows(3).Cells(1).Value)
                Dim hold_newyobi9 = Trim(Me.GridScan.Rows(4).Cells(1).Value)
                Dim hold_newyobi14 = Trim(Me.GridScan.Rows(5).Cells(1).Value)


                ' A new placement or a checked RadioDeviceCk takes PlotInfo.Other as it is.
                ' Otherwise the first 8 characters of the existing "other" are replaced with the
                ' current arrange code. For example, "OLDCODE1|x|y" becomes the arrange code
                ' followed by "|x|y".
                If Me.RadioDeviceCk.Checked Or Me.R_BtnScanOkFg = "NewPlot" Then
                    other = PlotInfo.Other
                Else
                    'EDIT目的で機器情報が呼び込まれている場合、デフォルトでonにするが、指定された場合以外はotherに変更を行わない
                    If Trim(ScanInfo.DevArrangeRec.M01_other) <> "" Then
                        other = PlotInfo.ArrangeCode & Mid(ScanInfo.DevArrangeRec.M01_other, 9)
                    Else
                        other = PlotInfo.ArrangeCode & Mid(PlotInfo.Other, 9)
                    End If


                End If


                Dim UpdateItems2 As String()
                ' Every name here is non-empty, so Update_Device sets all 13 columns, including
                ' yobi5 set to "*".
                UpdateItems2 = {"yobi5", "*", "Yobi6", hold_newIPaddress, "Yobi7", hold_newDefaultGateway,
                                "yobi15", hold_newyobi15, "yobi16", hold_newyobi16, "yobi17", hold_newyobi17, "yobi9", hold_newyobi9,
                                "yobi14", hold_newyobi14, "devicetype", hold_newdevicetype, "devicesubtype", hold_newdevicesubtype,
                                "devicecode", hold_newdevicecode, "devicename", hold_newDeviceName,
                                "other", other
                               }

                ' Grows UpdateItems from 2 to 28 elements and copies the 26 new ones starting at
                ' index 2. This keeps the name/value alternation that Update_Device reads in
                ' pairs.
                ReDim Preserve UpdateItems(UpdateItems.Length + UpdateItems2.Length - 1)
                UpdateItems2.CopyTo(UpdateItems, UpdateItems.Length - UpdateItems2.Length)
                '------------------------------
                'Program工事情報の更新処理
                '------------------------------
                If Me.Update_Device(PlotInfo.ArrangeCode, UpdateItems) Then
                    '------------------------------
                    'アイコン色付け
                    '------------------------------
                    Icon_Highlight("Load", PlotInfo.IconIndex, Me.DevArrangeFloor_config(0).M90_yobi1.Trim, Val(Me.DevArrangeFloor_config(0).M90_yobi2), other)
                    Call Icon_ToolTipUpdate("ScanInput", PlotInfo.IconIndex, PlotInfo.ArrangeCode)

                    'newassetno入力中状態解除
                    If PlotInfo.NewAssetNo <> "" Then
                        ' If Update_ScanDevice returns False, Exit Sub skips Hide and the scan
                        ' panel stays open.
                        If Me.Update_ScanDevice() = False Then Exit Sub
                    End If

                End If

                ' The panel is hidden even when Update_Device returned False.
                Me.PnlScanInput.Hide()
            Catch ex As Exception
                ' Any exception leaves the scan panel open, and the message names the arrange
                ' code.
                MessageBox.Show("デバイス " & PlotInfo.ArrangeCode & " は処理できません。フロア図面を再表示してから、もう一度実行してください。(" & ex.Message & ")", "資産番号 入替登録", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Returns "OK" only when the point lies inside a department rectangle on the current diagram
    ''' and that department is R_DepartCode. The first containing department decides: a different
    ''' department ends the search with "NG". The Floor/Depart position fields are overwritten as a
    ''' side effect.
    ''' </summary>
    Private Function Floor_Depart_Pos(ByVal X_Pos As Integer, ByVal Y_Pos As Integer) As String
        Dim cmnApp = New ClassCommon

        Floor_Depart_Pos = "NG"

        For ix = 0 To Me.R_DepartReadCnt

            If Me.DepartMaster(ix).Yobi5 = Nothing Then Continue For
            Dim hold_deviceMaster As String = GetTargetSplitData(4, Me.DepartMaster(ix).Yobi5, "|")
            Dim hold_PlotDiagramname As String = Me.R_SplitName
            If hold_deviceMaster = hold_PlotDiagramname Then
                Me.Floor_LeftPos = Val(GetTargetSplitData(0, Me.DepartMaster(ix).Yobi5, "|")) 'フロア位置 Left
                Me.Floor_TopPos = Val(GetTargetSplitData(1, Me.DepartMaster(ix).Yobi5, "|"))  'フロア位置 Top
                Me.Depart_LeftPos = Val(GetTargetSplitData(0, Me.DepartMaster(ix).Yobi4, "|")) 'フロア位置 Left
                Me.Depart_TopPos = Val(GetTargetSplitData(1, Me.DepartMaster(ix).Yobi4, "|"))  'フロア位置 Top
                Me.Depart_RightPos = Me.Floor_LeftPos + Me.Depart_LeftPos + Val(GetTargetSplitData(2, Me.DepartMaster(ix).Yobi4, "|"))
                Me.Depart_BottomPos = Me.Floor_TopPos + Me.Depart_TopPos + Val(GetTargetSplitData(3, Me.DepartMaster(ix).Yobi4, "|"))


                '部署印刷位置情報   Left|Top|幅|高さ
                If (Me.Floor_TopPos + Me.Depart_TopPos <= Y_Pos And
                                          Me.Depart_BottomPos >= Y_Pos And
                                          Me.Floor_LeftPos + Me.Depart_LeftPos <= X_Pos And
                                          Me.Depart_RightPos >= X_Pos) Then

                    ' A containing department that is not the current one stops the loop and
                    ' leaves the result "NG".
                    If Me.R_DepartCode = Me.DepartMaster(ix).DepartCode Then
                        Floor_Depart_Pos = "OK"
                    Else
                        Exit For

                    End If

                    Exit For
                End If
            End If
        Next

    End Function

    'アイコンチェンジ時の更新処理
    Private Sub Update_IconChangeDevice()

        'Grid(機器Gird)からの情報収集
        Dim hold_DevType As String = GetTargetSplitData(1, Me.GridScan.Rows(0).Cells(1).Value, "|").Trim 'デバイスタイプ
        ' Fields 1–3 of grid row 0 are the type, subtype and name, in the order GridSet wrote
        ' them.
        Dim hold_DevSubType As String = GetTargetSplitData(2, Me.GridScan.Rows(0).Cells(1).Value, "|").Trim 'デバイスタイプ

        Dim hold_Name As String = GetTargetSplitData(3, Me.GridScan.Rows(0).Cells(1).Value, "|").Trim 'デバイス名前
        Dim hold_newyobi15 As String = Me.GridScan.Rows(1).Cells(1).Value
        Dim hold_newyobi16 As String = Me.GridScan.Rows(2).Cells(1).Value
        Dim hold_newyobi17 As String = Me.GridScan.Rows(3).Cells(1).Value
        Dim hold_newyobi9 = Trim(Me.GridScan.Rows(4).Cells(1).Value) '稼働状態
        Dim hold_newyobi14 = Trim(Me.GridScan.Rows(5).Cells(1).Value) '機器特記１

        'アセットNo更新処理
        Dim hold_newassetno As String 'アセットNo更新用名称Buffer

        '引数確定
        If Me.TxtScanInput.Text.Trim = "" Then
            ' A blank scan input keeps the old asset number, so the assetno column is rewritten
            ' with its previous value.
            hold_newassetno = PlotInfo.OldAssetNo
        Else
            hold_newassetno = Me.TxtScanInput.Text.Trim
        End If

        Dim UpdateItems As String()
        UpdateItems = {
                   "assetno", hold_newassetno
                    }


        Dim hold_newdevicecode = GetTargetSplitData(0, Me.GridScan.Rows(0).Cells(1).Value, "|").Trim
        Dim hold_newGateway = Me.TxtDefaultGateway.Text

        ' "other" is always rebuilt here from the arrange code and Other_set of the grid's type
        ' and subtype. The OK handler's edit path can instead keep the old tail.
        Dim hold_other = PlotInfo.ArrangeCode & Me.Other_set(hold_DevType, hold_DevSubType)

        Dim UpdateItems2 As String()
        ' The columns match the OK handler's pairs. Their order does not matter, because the SET
        ' clause is built pair by pair.
        UpdateItems2 = {"Yobi6", Me.TxtIPAddress.Text, "Yobi7", hold_newGateway, "yobi5", "*", "yobi15", hold_newyobi15, "yobi16", hold_newyobi16, "yobi17", hold_newyobi17, "yobi9", hold_newyobi9, _
                    "yobi14", hold_newyobi14, "devicetype", hold_DevType, "devicesubtype", hold_DevSubType, "devicecode", hold_newdevicecode, "devicename", hold_Name, "other", hold_other _
                    }

        ReDim Preserve UpdateItems(UpdateItems.Length + UpdateItems2.Length - 1)
        UpdateItems2.CopyTo(UpdateItems, UpdateItems.Length - UpdateItems2.Length)

        '------------------------------
        'Program工事情報の更新処理
        '------------------------------
        If Me.Update_Device(PlotInfo.ArrangeCode, UpdateItems) Then
            Icon_Highlight("Load", PlotInfo.IconIndex, Me.DevArrangeFloor_config(0).M90_yobi1.Trim, Val(Me.DevArrangeFloor_config(0).M90_yobi2), hold_other)
            Call Icon_ToolTipUpdate("ScanInput", PlotInfo.IconIndex, PlotInfo.ArrangeCode)

        End If

        ' The panel is hidden whether or not the update succeeded.
        Me.PnlScanInput.Hide()
    End Sub

    'Arrange更新処理
    Private Function Update_Device(ByVal arrangeCode As String, ByVal ParamArray itemList() As String) As Boolean

        ' itemList alternates column name and value, and fewer than two entries returns False.
        ' Integer division drops a trailing unpaired name: 5 entries give 2 pairs.
        If itemList.Length < 2 Then Return False
        Dim ItemCnt As Integer = itemList.Length \ 2

        Dim cmn = New ClassDB()

        Try

            'コネクション取得
            cmn.DB_Connect(Me.cnn, HiKg, HiKan)

            Dim cmd As New ADODB.Command()
            cmd.ActiveConnection = Me.cnn

            '更新SQL設定
            Me.lstrSQL = "UPDATE M01_DevArrange SET "
            For ix As Integer = 0 To ItemCnt - 1
                ' An empty name skips its value as well, so placeholders and appended parameters
                ' stay in step.
                If itemList(ix * 2) = "" Then Continue For     '空の項目名（呼出し側の埋め草）は飛ばす
                ' A comma is added only before the second and later assignments.
                If Not lstrSQL.EndsWith("SET ") Then lstrSQL &= ", "
                lstrSQL = lstrSQL & itemList(ix * 2) & " = ?"
                ' ADODB binds "?" placeholders by position. Parameters must be appended in text
                ' order: the SET values, then updateid, then arrangecode.
                AddTextParameter(cmd, itemList(ix * 2 + 1))
            Next

            ' The timestamp and host name are embedded as literals. The user code goes in as a
            ' parameter with a trailing space.
            lstrSQL = lstrSQL & ",updatedate     = '" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "'"
            lstrSQL = lstrSQL & ",updateid       = ?"
            AddTextParameter(cmd, Me.RUserCode & " ")
            lstrSQL = lstrSQL & ",updateterminal = '" & Dns.GetHostName() & "'"

            ' Only rows that are not flagged deleted are updated.
            lstrSQL = lstrSQL & " Where delflg   = '0'"
            lstrSQL = lstrSQL & " And arrangecode = ?"
            AddTextParameter(cmd, arrangeCode)

            'SQL実行
            cmd.CommandText = lstrSQL
            ' Returns True once Execute completes, however many rows matched.
            cmd.Execute()

            'コネクション開放
            cmn.DB_Disconnect(Me.cnn)

            Return True

        Catch ex As Exception
            Update_Device = False
            ' On error, the connection is closed, the message and stack trace are shown, and False
            ' is returned.
            cmn.DB_Disconnect(Me.cnn)
            MessageBox.Show(arrangeCode & "のデバイス情報を更新できませんでした。" & ex.Message & vbNewLine & ex.StackTrace, System.Reflection.MethodBase.GetCurrentMethod.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            cmn = Nothing

        End Try
    End Function

    'SQLパラメータ追加
    Private Sub AddTextParameter(ByVal cmd As ADODB.Command, ByVal value As String)
        ' Nothing becomes "". The size is at least 1 for a variable wide-char parameter: "" gets
        ' size 1 and "ABC" gets 3.
        If value Is Nothing Then value = ""
        cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, value.Length), value))
    End Sub

    Private Function Insert_NewPlotDevice(ByVal para_Xpos As Integer, ByVal para_Ypos As Integer, ByVal para_newArrangeCode As String,
                                           ByVal para_DeparteCode As String, ByVal para_DeviceCode As String,
                                           ByVal para_DeviceType As String, ByVal para_DeviceSubType As String, ByVal para_DeviceName As String,
                                           ByVal para_other As String, ByVal para_FloorLeft As Integer, ByVal para_FloorTop As Integer,
                                          ByVal para_DepartLeft As Integer, ByVal para_DepartTop As Integer, Optional ByVal Para_DevChange As String = "1") As String

        ' "" means success and "NG" means an exception. The caller adds the icon only on "".
        Insert_NewPlotDevice = ""

        Dim TopLeft_X As Integer 'フロア【 終端からの左位置
        Dim TopLeft_Y As Integer 'フロア【 終端からの左位置
        Dim Cmn = New ClassDevArrange()

        '---------------------------------------
        'DevArrange - 序列更新
        '---------------------------------------

        TopLeft_X = (Me.Panel_Base2.Left)
        ' Panel top plus caption height plus half the label height plus 2. Assigning to an Integer
        ' rounds half to even: 40 + 23 + 7.5 + 2 = 72.5 gives 72.
        TopLeft_Y = (Me.Panel_Base2.Top + SystemInformation.CaptionHeight + (Me.Label_GenData.Height / 2) + 2)


        '-----------------
        ' Insert 準備
        '-----------------

        Try
            ' Clears the shared record, including all 100 yobi slots, so no values from an earlier
            ' selected device reach the insert.
            With ScanInfo.DevArrangeRec
                .M01_Assetno = "" '資産No
                .M01_MacAddress = ""
                .M01_mountingdate = ""
                .M01_remarks = ""
                .M01_supplement = ""
                For ix = 0 To 99
                    .M01_yobi(ix) = ""
                Next
                .M01_delflg = "0"
                .M01_serialno = 0

                .M01_ArrangeCode = para_newArrangeCode
                '----
                .M01_DepartCode = para_DeparteCode '部署コード
                ' New placements always get room code "R99".
                .M01_RoomCode = "R99" '部屋コード
                .M01_DeviceChange = Para_DevChange
                .M01_DeviceCode = para_DeviceCode
                .M01_DeviceType = para_DeviceType
                .M01_DeviceSubtype = para_DeviceSubType
                .M01_DeviceName = para_DeviceName

                ' Floor-relative position: drop X minus floor left, plus panel left, plus 5. For
                ' example, 270 - 100 + 10 + 5 = 185. The right and bottom edges add fields 10 and
                ' 9 of "other".
                .M01_IconLeft = para_Xpos - para_FloorLeft + TopLeft_X + 5
                .M01_IconTop = para_Ypos - para_FloorTop + TopLeft_Y - 3
                .M01_IconLeftWid = .M01_IconLeft + GetTargetSplitData(10, para_other, "|")
                .M01_IconTopHig = .M01_IconTop + GetTargetSplitData(9, para_other, "|")
                ' The split-image position keeps the drop point without subtracting the floor
                ' offset.
                .M01_SplitIconLeft = para_Xpos + TopLeft_X + 3
                .M01_SplitIconTop = para_Ypos + TopLeft_Y
                .M01_other = para_other
                ' yobi(3) records the diagram name shown when the icon was placed.
                .M01_yobi(3) = Me.R_SplitName
                .M01_adddate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                .M01_addid = Me.RUserCode
                .M01_addterminal = Dns.GetHostName()

                'チェック項目クリア後の処理(料新種必)

                Cmn.DeviceInsert(ScanInfo.DevArrangeRec)

            End With


        Catch ex As Exception
            ' Any failure, including in DeviceInsert, reports "NG" without a message.
            Insert_NewPlotDevice = "NG"

        End Try
        Cmn = Nothing

    End Function

    ''' <summary>
    ''' Builds the same record as Insert_NewPlotDevice but with different offsets: the caption
    ''' height is added without the half-label term, and the split X gets no +3. Returns "OK" or
    ''' "NG". The ByRef X and Y are rewritten after the insert.
    ''' </summary>
    Private Function Insert_CopyDevice(ByRef para_Xpos As Integer, ByRef para_Ypos As Integer, ByVal para_newArrangeCode As String, ByVal para_DeparteCode As String, ByVal para_DeviceCode As String, ByVal para_DeviceType As String, ByVal para_DeviceSubType As String, ByVal para_DeviceName As String, ByVal para_other As String, ByVal para_FloorLeft As Integer, ByVal para_FloorTop As Integer, ByVal para_DepartLeft As Integer, ByVal para_DepartTop As Integer, Optional ByVal Para_DevChange As String = "1") As String

        '---------------------------------------
        ' Insert 準備
        '---------------------------------------
        Insert_CopyDevice = "OK"
        Dim Cmn = New ClassDevArrange()

        Try
            With ScanInfo.DevArrangeRec

                .M01_Assetno = "" '資産No
                .M01_MacAddress = ""
                .M01_mountingdate = ""
                .M01_remarks = ""
                .M01_supplement = ""
                For ix = 0 To 99
                    .M01_yobi(ix) = ""
                Next
                .M01_delflg = "0"
                .M01_serialno = 0

                .M01_ArrangeCode = para_newArrangeCode
                '----
                .M01_DepartCode = para_DeparteCode '部署コード
                .M01_RoomCode = "R99" '部屋コード
                .M01_DeviceChange = Para_DevChange
                .M01_DeviceCode = para_DeviceCode
                .M01_DeviceType = para_DeviceType
                .M01_DeviceSubtype = para_DeviceSubType
                .M01_DeviceName = para_DeviceName

                ' For example, X 270, floor left 100 and panel left 10 give 270 - 100 + 10 + 5 =
                ' 185.
                .M01_IconLeft = para_Xpos - para_FloorLeft + Me.Panel_Base2.Left + 5
                .M01_IconTop = para_Ypos - para_FloorTop + Me.Panel_Base2.Top + SystemInformation.CaptionHeight - 3
                .M01_IconLeftWid = .M01_IconLeft + GetTargetSplitData(10, para_other, "|")
                .M01_IconTopHig = .M01_IconTop + GetTargetSplitData(9, para_other, "|")

                .M01_SplitIconLeft = para_Xpos + Me.Panel_Base2.Left
                .M01_SplitIconTop = para_Ypos + Me.Panel_Base2.Top + SystemInformation.CaptionHeight
                .M01_other = para_other
                .M01_yobi(3) = Me.R_SplitName

                .M01_adddate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                .M01_addid = Me.RUserCode
                .M01_addterminal = Dns.GetHostName()


                'チェック項目クリア後の処理(料新種必)

                Cmn.DeviceInsert(ScanInfo.DevArrangeRec)

                'アイコンに合わせて座標を修正する
                para_Xpos = .M01_SplitIconLeft - 6
                ' The caller's coordinates become the stored split position minus 6 and minus 76.
                ' For example, SplitIconLeft 200 returns X 194.
                para_Ypos = .M01_SplitIconTop - 76

            End With


        Catch ex As Exception
            Insert_CopyDevice = "NG"

        End Try
        Cmn = Nothing

    End Function


End Class
