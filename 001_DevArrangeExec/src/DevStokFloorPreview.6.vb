' Handles the scan-input panel, dotted-address completion, arrow-key fine adjustment of device
' icons and the per-icon remark slots of the floor preview form. A scan update edits the scanned
' device's record and then inserts a new device record built from PlotInfo.DevArrangeRec under a
' freshly issued arrange code. Fine adjustment runs in a fixed order: Icon_AdjustmentStart fills
' AdjustmentInfo and turns KeyPreview on, Icon_AdjustmentMove nudges the icon one pixel per arrow
' key, and Icon_AdjustmentFixed writes the offset to the database and clears the state. Remarks
' are kept as pipe-delimited top|left|name triples; Use_Remarks parses them into the shared
' R_RemarksTop/Left/Name slots, and Set_Remarks rebuilds the string, using R_RemarksPos as the
' active slot.
Imports System.Reflection
Imports DevClassLib

Partial Public Class DevStokFloorPreview
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True unless an exception is caught or no new arrange code is issued. When
    ''' RadioIconChangeOK is checked, the scanned device loses its asset number and Yobi5 value and
    ''' takes over several fields from the plot record. Otherwise only the asset number and Yobi5
    ''' are cleared, and only when the stored asset number equals the typed input. In both cases a
    ''' new device record is then inserted from the plot record.
    ''' </summary>
    Private Function Update_ScanDevice() As Boolean
        Update_ScanDevice = True

        If RadioIconChangeOK.Checked Then
            Try
                Dim myUpdDataArray(1) As String
                ' Update_Device takes a flat list of alternating column names and values, so the
                ' array must always hold an even number of entries; here assetno and Yobi5 are set
                ' to empty.
                myUpdDataArray = {"assetno", "", "Yobi5", ""}
                With PlotInfo.DevArrangeRec
                    ' Mid$ with start 9 keeps the characters from the ninth onward, so the first
                    ' eight characters of the plot record's other field are replaced by the
                    ' scanned arrange code. A value shorter than nine characters yields just the
                    ' arrange code.
                    Dim Other As String = ScanInfo.ArrangeCode + Mid$(PlotInfo.DevArrangeRec.M01_other, 9)
                    Dim myDevArrangeArray() As String =
                        {"yobi6", .M01_yobi(6),
                        "yobi15", .M01_yobi(15),
                        "yobi16", .M01_yobi(16),
                        "yobi17", .M01_yobi(17),
                        "devicetype", .M01_DeviceType,
                        "devicesubtype", .M01_DeviceSubtype,
                        "devicecode", .M01_DeviceCode,
                        "devicename", .M01_DeviceName,
                        "other", Other}
                    ' Grows the 4-entry array to 4 + 18 = 22 entries; Preserve keeps the
                    ' assetno/Yobi5 pairs in indices 0 to 3.
                    ReDim Preserve myUpdDataArray(myUpdDataArray.Length + myDevArrangeArray.Length - 1)
                    ' Copies the 18 plot-record entries to start at index 22 - 18 = 4, directly
                    ' after the existing pairs, which gives 11 name/value pairs in all.
                    myDevArrangeArray.CopyTo(myUpdDataArray, myUpdDataArray.Length - myDevArrangeArray.Length)
                End With

                ' The icon is re-highlighted and its tooltip refreshed only when the update
                ' reports success; the highlight arguments come from the first floor configuration
                ' record.
                If Update_Device(ScanInfo.ArrangeCode, myUpdDataArray) Then
                    Dim iconIndex = GetIconIndex(ScanInfo.ArrangeCode)
                    If iconIndex <> -1 Then
                        Icon_Highlight("ScanInput", iconIndex, DevArrangeFloor_config(0).M90_yobi1.Trim, Val(DevArrangeFloor_config(0).M90_yobi2), "")
                        Call Icon_ToolTipUpdate("ScanInput", iconIndex, ScanInfo.ArrangeCode)
                    End If
                End If
            Catch ex As Exception
                ' Returning here skips the new-device insert below, so a failed update never
                ' leaves a newly inserted record behind.
                MessageBox.Show("関連端末更新②ができません。（配置コード：" & ScanInfo.ArrangeCode & "）" & vbNewLine & ex.Message, "資産番号登録・移行", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Update_ScanDevice = False
                Exit Function
            End Try
        Else
            ' When the stored asset number differs from the typed input, nothing is updated, but
            ' execution still falls through to the insert.
            If ScanInfo.DevArrangeRec.M01_Assetno = TxtScanInput.Text Then
                Try
                    Dim myUpdDataArray = {"assetno", "", "Yobi5", ""}
                    If Update_Device(ScanInfo.ArrangeCode, myUpdDataArray) Then
                        Dim iconIndex = GetIconIndex(ScanInfo.ArrangeCode)
                        If iconIndex <> -1 Then
                            Icon_Highlight("ScanInput", iconIndex, DevArrangeFloor_config(0).M90_yobi1.Trim, Val(DevArrangeFloor_config(0).M90_yobi2), "")
                            Call Icon_ToolTipUpdate("ScanInput", iconIndex, ScanInfo.ArrangeCode)
                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("関連端末更新②ができません。（配置コード：" & ScanInfo.ArrangeCode & "）" & vbNewLine & ex.Message, "資産番号登録・移行", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Update_ScanDevice = False
                    Exit Function
                End Try
            End If
        End If

        '-----------------------------------------------------------------
        ' 新設デバイス新規追加
        Dim newArrangeCode As String = ""
        Try
            ' An empty code from ClassDepart counts as failure, and so does an exception.
            newArrangeCode = (New ClassDepart).GetNewArrangeCode
            ' This path returns False, as exceptions do.
            If newArrangeCode = "" Then
                MessageBox.Show("関連端末更新③ができません。部署マスタ0000を確認してください。", "資産番号登録・移行", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Update_ScanDevice = False
                Exit Function
            End If

            ' The plot record supplies every field not overwritten below: it gets the new key,
            ' department code ZZZZ, an empty room code, cleared yobi(3) and yobi(9), and fresh
            ' add-date, user and host audit fields.
            Dim changeRec = PlotInfo.DevArrangeRec
            With changeRec
                .M01_ArrangeCode = newArrangeCode
                .M01_DepartCode = "ZZZZ"
                .M01_RoomCode = ""
                .M01_yobi(3) = ""
                .M01_yobi(9) = ""  '手配フラグ
                .M01_adddate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                .M01_addid = RUserCode
                .M01_addterminal = System.Net.Dns.GetHostName()
            End With
            Call (New ClassDevArrange).DeviceInsert(changeRec)
        Catch ex As Exception
            MessageBox.Show("関連端末更新③ができません。（配置コード：" & newArrangeCode & "）" & vbNewLine & ex.Message, "資産番号登録・移行", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Update_ScanDevice = False
            Exit Function
        End Try

    End Function


    Private Function Address_Check(Optional paraRefData As String = "", Optional paraInData As String = "") As String
        Dim comm As New ClassCommon

        Dim RefData() As String
        Dim InData() As String

        Address_Check = ""
        ReDim RefData(3)
        For i = 0 To 3
            RefData(i) = comm.Cobol_Format(Val(GetTargetSplitData(i, paraRefData, ".")), "999")
        Next

        ReDim InData(3)
        If paraInData.Trim = "" Then
        Else
            For i = 0 To 3
                InData(i) = comm.Cobol_Format(Val(GetTargetSplitData(i, paraInData, ".")), "999")
            Next
            ' The branches are tested from the last part backwards. The first non-zero part found
            ' decides how many leading reference parts are prepended: zero, one, two or three.
            If InData(3) <> "000" Then
                Address_Check = InData(0) + "." + InData(1) + "." + InData(2) + "." + InData(3)
            ElseIf InData(2) <> "000" Then
                Address_Check = RefData(0) + "." + InData(0) + "." + InData(1) + "." + InData(2)
            ElseIf InData(1) <> "000" Then
                Address_Check = RefData(0) + "." + RefData(1) + "." + InData(0) + "." + InData(1)
            Else
                Address_Check = RefData(0) + "." + RefData(1) + "." + RefData(2) + "." + InData(0)
            End If

            ' The assembled address is split again so that all four parts can be checked together,
            ' including the parts copied from the reference.
            For i = 0 To 3
                InData(i) = comm.Cobol_Format(Val(GetTargetSplitData(i, Address_Check, ".")), "999")
            Next

            ' Any zero part fails, so a real 0 in the input (for example a final .0) is rejected
            ' along with a missing reference part.
            If InData(3) = "000" Or InData(2) = "000" Or InData(1) = "000" Or InData(0) = "000" Then
                MsgBox("入力された形式が違います。再入力してください。")
                Address_Check = "NG"
                Exit Function
            End If

        End If

        comm = Nothing

    End Function


    ''' <summary>
    ''' "Init" rebuilds the seven labelled rows, and "Clear" blanks only the current cell. Every
    ''' mode then empties column 1, makes row 0 read-only and the other rows editable, and clears
    ''' ScanInfo.
    ''' </summary>
    Private Sub GridScan_Init(Optional mode As String = "Init")
        With GridScan
            If mode = "Clear" Then
                .CurrentCell.Value = DBNull.Value
            End If

            If mode = "Init" Then
                .Font = New Font("Meiryo UI", 10)
                .Columns(0).Width = 150
                .Columns(0).DefaultCellStyle.BackColor = Color.LightYellow
                .Columns(1).Width = 288
                .Columns(1).DefaultCellStyle.BackColor = Color.WhiteSmoke

                .Rows.Clear()
                .RowCount = 7

                .Rows(0).Cells(0).Value = "端末情報"
                .Rows(1).Cells(0).Value = "機器区分"
                .Rows(2).Cells(0).Value = "メーカ名"
                .Rows(3).Cells(0).Value = "機器モデル"
                .Rows(4).Cells(0).Value = "設置場所１"
                .Rows(5).Cells(0).Value = "設置場所２"
                ' Row 6 stays hidden but carries the arrange code; Grid_disp writes it and
                ' BtnScanClose_Click reads it back.
                .Rows(6).Visible = False
                .Rows(6).Cells(0).Value = "ArrangeCode"

                ' Indexing Cells(2) requires the grid to have at least three columns, or the
                ' DataGridView indexer throws.
                .CurrentCell = .Rows(0).Cells(2)
            End If

            For iRow = 0 To 6
                .Rows(iRow).Cells(1).Value = ""
                If iRow < 1 Then
                    .Rows(iRow).Cells(1).ReadOnly = True
                Else
                    .Rows(iRow).Cells(1).ReadOnly = False
                End If
            Next

            ScanInfo.Clear()
        End With
    End Sub

    ''' <summary>
    ''' Fills column 1 in the same row order that GridScan_Init labels; the last argument goes to
    ''' the hidden row 6.
    ''' </summary>
    Private Sub Grid_disp(para_DeviceInfo As String, para_DeviceKbn As String, para_Maker As String, para_DeviceModel As String,
                          para_Basyo1 As String, para_Basyo2 As String, para_ArrangeCode As String)

        GridScan.Rows(0).Cells(1).Value = para_DeviceInfo
        GridScan.Rows(1).Cells(1).Value = para_DeviceKbn
        GridScan.Rows(2).Cells(1).Value = para_Maker
        GridScan.Rows(3).Cells(1).Value = para_DeviceModel
        GridScan.Rows(4).Cells(1).Value = para_Basyo1
        GridScan.Rows(5).Cells(1).Value = para_Basyo2
        GridScan.Rows(6).Cells(1).Value = para_ArrangeCode

    End Sub


    ''' <summary>
    ''' Builds an icon attribute string of 18 fields in the form |f1|f2|...|f18|, so splitting it on
    ''' "|" puts WDevParam(i) at index i. Fields come from the first Icon_config entry whose
    ''' M90_yobi3 equals the device type. A matching subtype entry in Icon_config2 then overrides
    ''' the type code, name, colours, size, transparency, angle, width and shape; fields 1, 2, 11
    ''' and 12 keep their device-type values. With no match, all fields stay Nothing, which
    ''' concatenates as empty.
    ''' </summary>
    Private Function Other_set(para_DeviceType As String, para_DeviceSubType As String) As String

        Other_set = ""

        Dim WDevParam(18) As String

        ' The counts are used as inclusive upper bounds, so Icon_config_Cnt is the last valid
        ' index rather than the number of entries.
        For i = 0 To Icon_config_Cnt
            With Icon_config(i)
                If .M90_yobi3 = para_DeviceType Then
                    WDevParam(1) = .M90_yobi12
                    WDevParam(2) = .M90_yobi13
                    WDevParam(3) = " "
                    WDevParam(4) = .M90_yobi3           ' (機器区分デバイスタイプ)
                    WDevParam(5) = .M90_remarks         ' (機器区分デバイスタイプ名称)
                    WDevParam(6) = .M90_yobi14          ' (機器区分デバイスタイプ色)
                    WDevParam(7) = .M90_yobi15          ' (機器区分デバイスタイプ色)
                    WDevParam(8) = .M90_yobi16          ' (機器区分デバイスタイプ色)
                    WDevParam(9) = .M90_yobi17          ' (機器区分デバイスタイプ色)
                    WDevParam(10) = .M90_yobi18         ' (機器区分デバイスタイプ色)
                    WDevParam(11) = para_DeviceType      ' (機器区分デバイスタイプ)
                    WDevParam(12) = .M90_remarks        ' (機器区分デバイスタイプ名称)
                    WDevParam(13) = "5"                 ' (アイコン表示サイズ)
                    WDevParam(14) = "100"               ' (アイコン表示透明度)
                    WDevParam(15) = ""                  ' (アイコン表示角度)
                    WDevParam(16) = ""                  ' (アイコン幅)
                    WDevParam(17) = "3"                 ' (Other項目数)
                    WDevParam(18) = .M90_yobi20         ' (アイコン図形)
                    Exit For
                End If
            End With
        Next

        If para_DeviceSubType <> "" Then            ' 機器サブ区分に配色があればマージ
            For i = 0 To Icon_config_Cnt2
                With Icon_config2(i)
                    If .M90_yobi3 = para_DeviceSubType Then
                        WDevParam(4) = .M90_yobi3           ' (機器区分デバイスタイプ)
                        WDevParam(5) = .M90_remarks         ' (機器区分デバイスタイプ名称)
                        WDevParam(6) = .M90_yobi14          ' (機器区分デバイスタイプ色)
                        WDevParam(7) = .M90_yobi15          ' (機器区分デバイスタイプ色)
                        WDevParam(8) = .M90_yobi16          ' (機器区分デバイスタイプ色)
                        WDevParam(9) = .M90_yobi17          ' (機器区分デバイスタイプ色)
                        WDevParam(10) = .M90_yobi18         ' (機器区分デバイスタイプ色)
                        WDevParam(13) = "5"                 ' (アイコン表示サイズ)
                        WDevParam(14) = "100"               ' (アイコン表示透明度)
                        WDevParam(15) = ""                  ' (アイコン表示角度)
                        WDevParam(16) = ""                  ' (アイコン幅)
                        WDevParam(18) = .M90_yobi20         ' (アイコン図形)
                        Exit For
                    End If
                End With
            Next
        End If

        '戻り値をせっと
        R_IconBackColor = WDevParam(1)
        ' Besides returning the string, the method sets the shared R_IconBackColor and
        ' R_IconForeColor from fields 1 and 2, so callers read those globals after calling it.
        R_IconForeColor = WDevParam(2)

        ' Index 0 is skipped and a closing pipe is added, giving 19 separators around the 18
        ' fields.
        Dim wOther As String = ""
        For i = 1 To 18
            wOther = wOther & "|" & WDevParam(i)
        Next
        wOther = wOther & "|"

        Return wOther
    End Function

    ''' <summary>
    ''' In "NewPlot" mode, closing cancels the placement: the device whose code is in hidden row 6
    ''' is deleted, and only when the deletion reports "OK" are the remark balloon and icon at index
    ''' Icon_Count reset.
    ''' </summary>
    Private Sub BtnScanClose_Click(sender As Object, e As EventArgs) Handles BtnScanClose.Click
        If R_BtnScanOkFg = "NewPlot" Then
            Dim iArrangeCode As String = GridScan.Rows(6).Cells(1).Value

            If uDelete_DepartIcon(iArrangeCode) = "OK" Then '新設デバイス削除（デバイスを実態削除）

                Icon_Remarks_False("Remarks", Icon_Count)               '新設デバイスの吹き出しをクリア
                Icon_Remarks_False("Icon", Icon_Count)                  '新設デバイスを初期化
            End If
        End If

        TxtScanInput.Text = ""
        PnlScanInput.Hide()
    End Sub

    Private Sub Panel_Base2_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles Panel_Base2.MouseDoubleClick
        PictureBox_Split.Left = 0
        PictureBox_Split.Top = 0

    End Sub

    ''' <summary>
    ''' The mode argument is not read. Turning KeyPreview off also undoes the setting that
    ''' Icon_AdjustmentStart switches on.
    ''' </summary>
    Public Sub Label_GenData_Hide(Optional mode As String = "")
        If Visible Then
            Label_GenData.Hide()
            KeyPreview = False
        End If
    End Sub

    ''' <summary>
    ''' Field 0 of the pipe-delimited iconInfo is the arrange code and field 18 is the picture path.
    ''' If the database lookup does not return "OK", the method exits quietly and adjustment never
    ''' starts. The start pixel position and database coordinates are stored so that
    ''' Icon_AdjustmentFixed can apply the pixel delta to both coordinate sets.
    ''' </summary>
    Private Sub Icon_AdjustmentStart(iconInfo As String)
        Dim arrangeCode = GetTargetSplitData(0, iconInfo, "|")
        Dim ClassDevArrange As New ClassDevArrange()
        Try
            ClassDevArrange.KeyD_DevArrange.M01_ArrangeCode = arrangeCode
            If ClassDevArrange.DeviceSelect(13, ClassDevArrange.KeyD_DevArrange, "", 0, 0, 0, 0, "") <> "OK" Then
                Exit Sub
            End If
            With AdjustmentInfo
                .Clear()
                .Mode = "Icon"
                .IconTag = iconInfo
                .ArrangeCode = arrangeCode
                .IconIndex = GetIconIndex(arrangeCode)

                Dim pictureBox = PictureBox_DevArrange(.IconIndex)
                .StartPositionTop = pictureBox.Top
                .StartPositionLeft = pictureBox.Left
                .PicturePath = GetTargetSplitData(18, .IconTag, "|").Trim
                .DepartCode = ClassDevArrange.Back_DevArrange(0).M01_DepartCode.Trim
                R_DepartCode = ClassDevArrange.Back_DevArrange(0).M01_DepartCode.Trim
                ' Convert.ToInt32 throws on non-numeric stored coordinates, which lands in the
                ' catch and leaves the icon unadjusted.
                .DB_IconTop = Convert.ToInt32(ClassDevArrange.Back_DevArrange(0).M01_IconTop)
                .DB_IconLeft = Convert.ToInt32(ClassDevArrange.Back_DevArrange(0).M01_IconLeft)
                .DB_SplitIconTop = Convert.ToInt32(ClassDevArrange.Back_DevArrange(0).M01_SplitIconTop)
                .DB_SplitIconLeft = Convert.ToInt32(ClassDevArrange.Back_DevArrange(0).M01_SplitIconLeft)
                ' A non-blank asset number is recorded so that Icon_AdjustmentFixed restores the
                ' red highlight rather than the tag colour.
                .IsHighlight = (ClassDevArrange.Back_DevArrange(0).M01_Assetno.Trim <> "")
                For iDepart = 0 To DepartMaster.Length - 1
                    If DepartMaster(iDepart).DepartCode = .DepartCode Then
                        Dim departArea = DepartMaster(iDepart).Yobi4.Split("|")
                        Dim partsArea = DepartMaster(iDepart).Yobi5.Split("|")
                        ' The department movement bounds are the department rectangle offset by
                        ' the parts origin. Example: Yobi5 100|50|.. and Yobi4 20|30|400|300 give
                        ' left 120, top 80, width 400 and height 300. With fewer than four fields
                        ' in either value, the bounds are left as Clear set them.
                        If departArea.Length >= 4 AndAlso partsArea.Length >= 4 Then
                            .DepartLeft = Val(partsArea(0)) + Val(departArea(0))
                            .DepartTop = Val(partsArea(1)) + Val(departArea(1))
                            .DepartWidth = Val(departArea(2))
                            .DepartHeight = Val(departArea(3))
                        End If
                        .RidgeCode = DepartMaster(iDepart).RidgeCode
                        Exit For
                    End If
                Next
                ' While an icon is being adjusted, a text icon turns blue on white and a picture
                ' icon gets a 3D border.
                If .PicturePath = "" Then
                    pictureBox.BackColor = Color.Blue
                    pictureBox.ForeColor = Color.White
                Else
                    pictureBox.BorderStyle = BorderStyle.Fixed3D
                End If
            End With
            KeyPreview = True
            PictureBox_Split.Focus()
        Catch ex As Exception
            MessageBox.Show("デバイス " + arrangeCode + " は微調整できません。マスタ内容を確認してください。(" + ex.Message + ")" + vbNewLine, MethodBase.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ClassDevArrange = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Moves one pixel per arrow key and keeps the icon's top-left corner strictly inside the
    ''' department rectangle. With DepartTop 80, Top can fall to 81 but never reach 80, and Left can
    ''' rise to at most DepartLeft + DepartWidth - 1. The icon's own size is not taken into account.
    ''' Exceptions are swallowed, so a bad index simply ignores the key.
    ''' </summary>
    Private Sub Icon_AdjustmentMove(e As KeyEventArgs)
        Try
            Dim pictureBox = PictureBox_DevArrange(AdjustmentInfo.IconIndex)
            Select Case e.KeyCode
                Case Keys.Up
                    If pictureBox.Top - 1 > AdjustmentInfo.DepartTop Then
                        pictureBox.Top -= 1
                    End If
                Case Keys.Down
                    If pictureBox.Top + 1 < AdjustmentInfo.DepartTop + AdjustmentInfo.DepartHeight Then
                        pictureBox.Top += 1
                    End If
                Case Keys.Left
                    If pictureBox.Left - 1 > AdjustmentInfo.DepartLeft Then
                        pictureBox.Left -= 1
                    End If
                Case Keys.Right
                    If pictureBox.Left + 1 < AdjustmentInfo.DepartLeft + AdjustmentInfo.DepartWidth Then
                        pictureBox.Left += 1
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Restores the icon's normal look and persists the move as a delta. Example: a start Top of
    ''' 200, a current Top of 197 and DB_IconTop 400 store IconTop 397 and SplitIconTop
    ''' DB_SplitIconTop - 3. If the icon did not move, nothing is written.
    ''' </summary>
    Private Sub Icon_AdjustmentFixed()
        Try
            Dim pictureBox = PictureBox_DevArrange(AdjustmentInfo.IconIndex)
            With AdjustmentInfo
                If .PicturePath = "" Then
                    pictureBox.BackColor = If(.IsHighlight, Color.Red, Color.FromName(GetTargetSplitData(1, .IconTag, "|")))
                    pictureBox.ForeColor = Color.FromName(GetTargetSplitData(2, .IconTag, "|"))
                Else
                    pictureBox.BorderStyle = BorderStyle.None
                End If
                Dim newIconTop = pictureBox.Top - .StartPositionTop
                Dim newIconLeft = pictureBox.Left - .StartPositionLeft
                If newIconTop <> 0 OrElse newIconLeft <> 0 Then
                    ' This call passes name/value pairs as separate arguments, with empty pairs
                    ' filling the unused slots, rather than as an array.
                    Update_Device(.ArrangeCode,
                                  "IconLeft", .DB_IconLeft + newIconLeft,
                                  "IconTop", .DB_IconTop + newIconTop,
                                  "SplitIconLeft", .DB_SplitIconLeft + newIconLeft,
                                  "SplitIconTop", .DB_SplitIconTop + newIconTop,
                                  "", "",
                                  "", "")
                    ' The code label is placed above the icon by its height divided by Val of the
                    ' configuration's M90_yobi13.
                    Label_DevCode(.IconIndex).Location = New Size(pictureBox.Left, pictureBox.Top - Label_DevCode(.IconIndex).Height / Val(DevArrangeFloor_config(0).M90_yobi13))
                    If RemarksInfo(.IconIndex).GetText <> "" Then
                        ' The remark balloon is redrawn with its current text and position only
                        ' when it has text, so it follows the moved icon.
                        Disp_Label_RemarksSetMain("Label", .IconIndex, .IconTag, Remarks_CrLfRemove(RemarksInfo(.IconIndex).LblRemarks.Text), RemarksInfo(.IconIndex).LblRemarks.Top, RemarksInfo(.IconIndex).LblRemarks.Left)
                    End If
                End If
            End With
        Catch ex As Exception
            MessageBox.Show("微調整できません。画面を再表示してからやり直してください。(" + ex.Message + ")" + vbNewLine, MethodBase.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs even after an error, so a failed fix always ends adjustment mode and clears
            ' AdjustmentInfo.
            KeyPreview = False
            AdjustmentInfo.Clear()
        End Try
    End Sub
    '------------------------------------------------------------------------------------------
    '　アイコン選択後の右クリックメニュー
    '------------------------------------------------------------------------------------------
    Private Sub ContextMenuStrip4_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip4.ItemClicked
        Me.ContextMenuStrip4.Visible = False
        Me.ContextMenuStrip4.Close()
        ' Items are matched by their displayed text, so renaming a menu item silently disables its
        ' action.
        Select Case e.ClickedItem.Text
            Case "表示イメージ出力"
                SaveFloorImageClient("Floor", False)
                SaveFloorImageMap("Floor", True)
            Case Else
        End Select
    End Sub

    Private Sub ContextMenuStrip5_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip5.ItemClicked
        Select Case e.ClickedItem.Text
            Case "アイコンコメント変更"
                If PlotRemarksInfo.IconIndex <> -1 Then
                    Dim pictureBox = PictureBox_DevArrange(PlotRemarksInfo.IconIndex)
                    Dim lblRemarks = RemarksInfo(PlotRemarksInfo.IconIndex).LblRemarks
                    TextBox1.Text = Remarks_CrLfRemove(lblRemarks.Text)
                    Lbl_RemarksTop_Reserve = lblRemarks.Top
                    Lbl_RemarksLeft_Reserve = lblRemarks.Left
                    ' The input box opens at screen coordinates built by summing the panel, split
                    ' picture and icon offsets, two pixels right of the icon. The old label
                    ' position is reserved before the label is cleared.
                    input_Remarks("Remarks", Panel_Base2.Top + PictureBox_Split.Top + pictureBox.Top, Panel_Base2.Left + PictureBox_Split.Left + pictureBox.Right + 2,
                                  50, FrameCount)
                    Label_Remarks_Clear(PlotRemarksInfo.IconIndex)
                End If

            Case "アイコンコメント削除"
                If PlotRemarksInfo.IconIndex <> -1 Then
                    ' The icon's stored remark string is parsed first so that Set_Remarks rebuilds
                    ' it with only the active slot emptied. When R_RemarksPos is 0, Set_Remarks
                    ' returns "", which clears the whole yobi0 value.
                    Use_Remarks(PlotRemarksInfo.Yobi0)          'RemarksInfoの退避
                    Dim w_RemarksInfo = Set_Remarks("", "", "", "")
                    Update_Remarks(PlotRemarksInfo.ArrangeCode, "yobi0", w_RemarksInfo, "", "", "", "")
                    Label_Remarks_Clear(PlotRemarksInfo.IconIndex)
                End If
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Has a FormClosed signature and no Handles clause, so it only runs where it is attached to a
    ''' DetailInput. It re-enables this form, disposes the closed form, and refreshes the tooltip of
    ''' the icon whose tag is held in ContextMenuStrip3.Tag.
    ''' </summary>
    Private Sub DetailInput_Pf_Close_Click(sender As Object, e As FormClosedEventArgs)
        Dim ff = DirectCast(sender, DetailInput)
        Enabled = True
        ff.Dispose()

        Dim wIconInfo As String = ContextMenuStrip3.Tag.ToString
        Dim ArrangeCode As String = GetTargetSplitData(0, wIconInfo, "|")

        Icon_ToolTipUpdate("DetailInput", GetIconIndex(ArrangeCode), ArrangeCode)

    End Sub

    Private Sub Cmb_RemarksDisp_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmb_RemarksDisp.SelectedIndexChanged
        ' Redrawing is suppressed while FLoad_sw is "On".
        If FLoad_sw = "On" Then
        Else
            Disp_Remarks()
        End If
    End Sub

    ''' <summary>
    ''' The combo index becomes the active slot in R_RemarksPos. Every remark control from 0 to
    ''' Icon_Count is hidden before the redraw, so only slots that qualify reappear.
    ''' </summary>
    Public Sub Disp_Remarks()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        R_RemarksPos = Cmb_RemarksDisp.SelectedIndex

        For iIconCount = 0 To Icon_Count           '既設デバイス
            RemarksInfo(iIconCount).HideCtrl()
        Next

        Call Disp_Remarks_Init("On")

        Me.Panel_Base2.Focus()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' With the default "Off", the method only resets Lbl_RemarksTop_Reserve. With "On", each
    ''' device with a non-blank yobi(0) is parsed, and its remark is drawn only when the combo index
    ''' is 1 to 3 and that slot's name is non-blank. The loop index is passed as the icon index, so
    ''' the order returned by DeviceSelect must match the icon arrays.
    ''' </summary>
    Private Sub Disp_Remarks_Init(Optional wDispsw As String = "Off")
        Dim ClassDevArrange As New ClassDevArrange

        Me.SuspendLayout()


        If wDispsw = "On" Then
            If ClassDevArrange.DeviceSelect(272, ClassDevArrange.KeyD_DevArrange, R_DeviceChange, 0, 0, 0, 0, R_SplitName) = "OK" Then
                For iIconCount = 0 To ClassDevArrange.Device_Cnt       'デバイス数Max分

                    With ClassDevArrange.Back_DevArrange(iIconCount)
                        If Trim(.M01_yobi(0)) = "" Then
                        Else
                            Use_Remarks(.M01_yobi(0))          'RemarksInfoの退避
                            Dim Disp_sw = "Off"
                            Select Case Cmb_RemarksDisp.SelectedIndex
                                Case 0

                                Case 1, 2, 3
                                    If Trim(R_RemarksName(Cmb_RemarksDisp.SelectedIndex - 1)) <> "" Then
                                        Disp_sw = "On"
                                    End If
                            End Select
                            If Disp_sw = "On" Then
                                Select Case R_RemarksPos
                                    Case 1, 2, 3, 4
                                        ' Stored positions are shifted by the split-versus-normal
                                        ' offset and fixed constants. Example: a stored left of
                                        ' 120 with SplitIconLeft 500 and IconLeft 300 gives 120 +
                                        ' 200 - 6 = 314.
                                        Dim DispLeft As Integer = Val(R_RemarksLeft(R_RemarksPos - 1)) + (.M01_SplitIconLeft - .M01_IconLeft) - 6
                                        Dim DispTop As Integer = Val(R_RemarksTop(R_RemarksPos - 1)) + (.M01_SplitIconTop - .M01_IconTop) - 76
                                        Dim DispName As String = R_RemarksName(R_RemarksPos - 1)
                                        If Trim(DispName) <> "" Then
                                            Disp_Label_RemarksSetMain("Label", iIconCount,
                                                                  .M01_other,
                                                                      DispName, DispTop, DispLeft)
                                        End If
                                End Select
                            End If
                        End If
                    End With

                Next
            End If
        End If

        Lbl_RemarksTop_Reserve = -9999

        Me.ResumeLayout()
        ClassDevArrange = Nothing
    End Sub

    ''' <summary>
    ''' Clears all four slots, then fills them from top|left|name triples. Fix(length / 3) counts
    ''' only complete triples: "10|20|A|30|40|B|" splits into 7 items and yields 2 slots, with the
    ''' trailing empty item ignored. A blank string leaves every slot empty, and errors on a slot
    ''' are swallowed.
    ''' </summary>
    Public Sub Use_Remarks(ByVal w_RemarksInfo As String)
        Dim sRemarks() As String

        For i = 0 To 3
            R_RemarksTop(i) = ""
            R_RemarksLeft(i) = ""
            R_RemarksName(i) = ""
        Next

        If Trim(w_RemarksInfo) = "" Then Exit Sub

        sRemarks = w_RemarksInfo.Split("|")
        For i = 0 To Fix(sRemarks.Length / 3) - 1
            Try
                R_RemarksTop(i) = sRemarks(i * 3 + 0)
                R_RemarksLeft(i) = sRemarks(i * 3 + 1)
                R_RemarksName(i) = sRemarks(i * 3 + 2)
            Catch ex As Exception

            End Try
        Next

    End Sub

    ''' <summary>
    ''' Returns "" when no slot is active; otherwise it updates slot R_RemarksPos - 1, where "Upd"
    ''' changes only the name and keeps the stored position. The output always has 4 triples, each
    ''' field followed by a pipe, so it splits into 13 items, which Use_Remarks reads back as
    ''' exactly 4 slots.
    ''' </summary>
    Public Function Set_Remarks(ByVal para_RemarksTop As String, ByVal para_RemarksLeft As String, ByVal para_Remarksname As String, Optional ByVal mode As String = "") As String
        If R_RemarksPos = 0 Then
            Set_Remarks = ""
        Else
            If mode <> "Upd" Then
                R_RemarksTop(R_RemarksPos - 1) = para_RemarksTop
                R_RemarksLeft(R_RemarksPos - 1) = para_RemarksLeft
            End If
            R_RemarksName(R_RemarksPos - 1) = para_Remarksname
            Dim w_RemarksInfo = ""
            For i As Integer = 0 To 3
                Try
                    w_RemarksInfo = w_RemarksInfo & R_RemarksTop(i) & "|"
                    w_RemarksInfo = w_RemarksInfo & R_RemarksLeft(i) & "|"
                    w_RemarksInfo = w_RemarksInfo & R_RemarksName(i) & "|"
                Catch ex As Exception

                End Try
            Next
            Set_Remarks = w_RemarksInfo
        End If
    End Function

End Class
