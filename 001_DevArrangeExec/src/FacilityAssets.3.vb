' Handles mouse, painting and sorting events for the detail grid, and loads room, department and
' configuration records into form-level arrays that the rest of the form reads. MouseDown and
' MouseUp share the clicked row index through the grid's Tag, so clicking a row that is already
' selected deselects it. ConfigIn fills the three configuration groups (list settings, column
' definitions and totals) with their counts. ConfigInSet must run after ConfigIn, because it
' builds the detail column layout from wDevArrangeName for the list tied to the selected tab.
' Counts throughout hold the last valid index, with -1 meaning nothing was loaded.
Imports DevClassLib
Partial Public Class FacilityAssets
    Inherits System.Windows.Forms.Form

    '共通変数定義

    Private Sub MeisaiGridView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The grid is reached through late binding on sender. Tag is cleared on every press, so a
        ' stale index from an earlier click can never reach MouseUp.
        Dim hti = sender.HitTest(e.X, e.Y)
        sender.Tag = Nothing
        If hti.Type = DataGridViewHitTestType.RowHeader OrElse hti.Type = DataGridViewHitTestType.Cell Then
            ' An index is recorded only when the press lands on a row that was already selected
            ' before this click, whether on its header or on one of its cells.
            If sender.Rows(hti.RowIndex).Selected Then
                sender.Tag = hti.RowIndex
            End If
        End If
    End Sub

    ''' <summary>
    ''' Completes the toggle started in MouseDown: releasing on a previously selected row deselects
    ''' it and drops the current cell. Releasing the right button leaves the selection as it is.
    ''' </summary>
    Private Sub MeisaiGridView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If TypeOf sender.Tag Is Integer AndAlso e.Button <> System.Windows.Forms.MouseButtons.Right Then
            sender.Rows(CInt(sender.Tag)).Selected = False
            MeisaiGridView.CurrentCell = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Draws a 1-based row number into each row header after the row is painted. For example,
    ''' RowIndex 0 is shown as "1".
    ''' </summary>
    Private Sub MeisaiGridView_RowPostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs)
        Dim flg As System.Windows.Forms.TextFormatFlags _
                = TextFormatFlags.Right Or TextFormatFlags.VerticalCenter
        '行ヘッダーの幅より少し小さめのサイズを作成する
        Dim rect As Rectangle = New Rectangle(e.RowBounds.Location.X, e.RowBounds.Location.Y, MeisaiGridView.RowHeadersWidth - 4, e.RowBounds.Height)
        'DataGridViewの行番号を表示する
        System.Windows.Forms.TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString, e.InheritedRowStyle.Font, rect, e.InheritedRowStyle.ForeColor, flg)
    End Sub
    ''' <summary>
    ''' Right-aligned columns are treated as numeric and compared by integer difference; all other
    ''' columns fall through to the grid's default comparison because Handled stays False.
    ''' </summary>
    Private Sub MeisaiGridView_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs)
        Dim column As DataGridViewColumn = MeisaiGridView.Columns(e.Column.Index)
        If column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight Then
            ' The sign of the difference gives the order. For example, "9" against "10" yields -1,
            ' so 9 sorts before 10, whereas a text comparison would put "10" first.
            e.SortResult = CInt(e.CellValue1) - CInt(e.CellValue2)
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Loads all rooms into wRoom and the departments with a non-blank M10_yobi1 into wDepart, then
    ''' resets the department and device selection state.
    ''' </summary>
    Private Sub DepartRoomInSet()
        Dim wClassRoom As ClassRoom = New ClassRoom()
        Dim wClassDepart As ClassDepart = New ClassDepart()
        Dim wClassConfig As ClassConfig = New ClassConfig()
        ' Counts start at -1 so that a failed select leaves "no rows" rather than a count from an
        ' earlier load.
        wRoom_Cnt = -1
        wClassRoom.KeyD_Room.M02_DepartCode = ""

        If wClassRoom.RoomSelect(Col_Ip, wClassRoom.KeyD_Room) = "OK" Then
            wRoom_Cnt = wClassRoom.GetRoom_Cnt()
            ' The count is a last index, so ReDim to wRoom_Cnt gives exactly wRoom_Cnt + 1 slots,
            ' matching the 0 To wRoom_Cnt loop.
            ReDim wRoom(wRoom_Cnt)
            For Index = 0 To wRoom_Cnt
                wRoom(Index) = wClassRoom.Get_Back_Room(Index)
            Next
        End If

        wDepart_Cnt = -1

        Dim cnt As Integer = 0
        wClassDepart.KeyD_Depart.M10_DepartCode = ""

        If wClassDepart.DepartSelect(Col_Ip, "", "", "") = "OK" Then
            wDepart_Cnt = wClassDepart.GetDepart_Cnt()
            ' The array is sized for every department record but filled from the front. Slots past
            ' the kept records stay empty, and only wDepart_Cnt marks the usable range.
            ReDim wDepart(wDepart_Cnt)
            For Index = 0 To wDepart_Cnt
                '配置できるソフトのみ配置
                If Trim(wClassDepart.Get_Back_Depart(Index).M10_yobi1) <> "" Then
                    wDepart(cnt) = wClassDepart.Get_Back_Depart(Index)
                    cnt = cnt + 1
                End If
            Next
            ' Turns the number kept into a last index. For example, 5 records with 3 non-blank
            ' M10_yobi1 values give cnt 3 and wDepart_Cnt 2, while none kept gives -1.
            wDepart_Cnt = CShort(cnt - 1)
        End If
        ' Shrinks the selection arrays to a single element and clears the asset number, IP and
        ' conjunction, so no earlier selection survives a reload.
        ReDim wDepartCode(0)
        ReDim wDevicetype(0)
        ReDim wDevicesubtype(0)
        wAssetno = ""
        wIp = ""
        wConjunction = -1

        '情報クラスの破棄

        wClassRoom = Nothing
        wClassDepart = Nothing
    End Sub

    ''' <summary>
    ''' Reads three configuration groups selected by M90_configname into their own arrays. The grid,
    ''' form, sleep and total-column settings are derived only when a group returned rows.
    ''' </summary>
    Private Sub ConfigIn()
        Dim wClassConfig As ClassConfig = New ClassConfig()

        wDevArrangeList_Cnt = -1
        SplitNo = Nothing

        wClassConfig.KeyD_Config.M90_configname = "FacilityAssetsList"
        ' Unlike the room and department selects, which require "OK", any result other than "NG"
        ' is treated as success here.
        If wClassConfig.ConfigSelect(Col_Ip, wClassConfig.KeyD_Config, "") <> "NG" Then
            wDevArrangeList_Cnt = wClassConfig.GetConfig_Cnt()
            ReDim wDevArrangeList(wDevArrangeList_Cnt)
            For Index = 0 To wDevArrangeList_Cnt
                wDevArrangeList(Index) = wClassConfig.Get_Back_Config(Index)
            Next
        End If
        ' These settings are derived only when list rows exist; otherwise the target variables
        ' keep whatever values they already had. Each call passes the group name, the rows, a key
        ' and a literal value alongside it.
        If wDevArrangeList_Cnt >= 0 Then
            wClassConfig.ConfigInt("FacilityAssetsList", wDevArrangeList_Cnt, wDevArrangeList, "明細行数", 25, MeisaiGrid_Items)
            wClassConfig.ConfigInt("FacilityAssetsList", wDevArrangeList_Cnt, wDevArrangeList, "明細行高さ", 21, MeisaiGrid_RowHeight)
            wClassConfig.ConfigStr("FacilityAssetsList", wDevArrangeList_Cnt, wDevArrangeList, "FontName", "MS Gothic", MeisaiGrid_FontName)
            wClassConfig.ConfigDec("FacilityAssetsList", wDevArrangeList_Cnt, wDevArrangeList, "FontSize", 9.75, MeisaiGrid_FontSize)
            wClassConfig.ConfigInt("FacilityAssetsList", wDevArrangeList_Cnt, wDevArrangeList, "FormHeight", 500, Form_Height)
            wClassConfig.ConfigInt("FacilityAssetsList", wDevArrangeList_Cnt, wDevArrangeList, "FormWidth", 1000, Form_Width)
            wClassConfig.ConfigInt("FacilityAssetsList", wDevArrangeList_Cnt, wDevArrangeList, "SleepTime", 100, MeiSleepTime)
            wClassConfig.ConfigInt("FacilityAssetsList", wDevArrangeList_Cnt, wDevArrangeList, "DspCount", 0, MeiDspCount)
        End If

        '画面の項目
        wDevArrangeName_Cnt = -1

        wClassConfig.KeyD_Config.M90_configname = "FacilityAssetsName"
        If wClassConfig.ConfigSelect(Col_Ip, wClassConfig.KeyD_Config, "") <> "NG" Then
            wDevArrangeName_Cnt = wClassConfig.GetConfig_Cnt()
            ReDim wDevArrangeName(wDevArrangeName_Cnt)
            For Index = 0 To wDevArrangeName_Cnt
                wDevArrangeName(Index) = wClassConfig.Get_Back_Config(Index)
            Next
        End If

        wFacilityAssetsTotal_Cnt = -1

        '合計欄

        wClassConfig.KeyD_Config.M90_configname = "FacilityAssetsTotal"
        If wClassConfig.ConfigSelect(Col_Ip, wClassConfig.KeyD_Config, "") <> "NG" Then
            wFacilityAssetsTotal_Cnt = wClassConfig.GetConfig_Cnt()
            ReDim wFacilityAssetsTotal(wFacilityAssetsTotal_Cnt)
            For Index = 0 To wFacilityAssetsTotal_Cnt
                wFacilityAssetsTotal(Index) = wClassConfig.Get_Back_Config(Index)
            Next
        End If
        If wFacilityAssetsTotal_Cnt >= 0 Then
            ' The Row_ variants take one value per configuration row into the TotalCol_ arrays,
            ' with one entry per total column, rather than a single setting.
            wClassConfig.Row_ConfigInt("FacilityAssetsTotal", wFacilityAssetsTotal_Cnt, wFacilityAssetsTotal, "No", TotalCol_Num)
            wClassConfig.Row_ConfigInt("FacilityAssetsTotal", wFacilityAssetsTotal_Cnt, wFacilityAssetsTotal, "Col", TotalCol_Pos)
            wClassConfig.Row_ConfigInt("FacilityAssetsTotal", wFacilityAssetsTotal_Cnt, wFacilityAssetsTotal, "Wd", TotalCol_wid)
            wClassConfig.Row_ConfigInt("FacilityAssetsTotal", wFacilityAssetsTotal_Cnt, wFacilityAssetsTotal, "使用", TotalCol_Use)
            wClassConfig.Row_ConfigStr("FacilityAssetsTotal", wFacilityAssetsTotal_Cnt, wFacilityAssetsTotal, "Ttl", TotalCol_Ttl)
            wClassConfig.Row_ConfigStr("FacilityAssetsTotal", wFacilityAssetsTotal_Cnt, wFacilityAssetsTotal, "値", TotalCol_Val)
            ' The input flags are read together with TotalCol_Pos, which was filled just above, so
            ' this call depends on coming after the "Col" line.
            wClassConfig.Row_ConfigIntCol("FacilityAssetsTotal", wFacilityAssetsTotal_Cnt, wFacilityAssetsTotal, "入力", TotalCol_Pos, TotalCol_InputYesNo)
            wClassConfig.Row_ConfigInt("FacilityAssetsTotal", wFacilityAssetsTotal_Cnt, wFacilityAssetsTotal, "配置", TotalCol_Arrangement)
            wClassConfig.ConfigInt("FacilityAssetsTotal", wFacilityAssetsTotal_Cnt, wFacilityAssetsTotal, "合計行高さ", 21, TotalGrid_RowHeight)
            wClassConfig.ConfigInt("FacilityAssetsTotal", wFacilityAssetsTotal_Cnt, wFacilityAssetsTotal, "横明細G", 21, TotalGrid_YokoG)
            wClassConfig.ConfigInt("FacilityAssetsTotal", wFacilityAssetsTotal_Cnt, wFacilityAssetsTotal, "横明細GCNT", 21, TotalGrid_YokoCnt)
            wClassConfig.ConfigStr("FacilityAssetsTotal", wFacilityAssetsTotal_Cnt, wFacilityAssetsTotal, "FontName", "MS Gothic", TotalGrid_FontName)
            wClassConfig.ConfigDec("FacilityAssetsTotal", wFacilityAssetsTotal_Cnt, wFacilityAssetsTotal, "FontSize", 9.75, TotalGrid_FontSize)
            ' Form_Height and Form_Width were already passed under FacilityAssetsList. Because
            ' this group comes later, whatever these calls leave in them is what remains.
            wClassConfig.ConfigInt("FacilityAssetsTotal", wFacilityAssetsTotal_Cnt, wFacilityAssetsTotal, "FormHeight", 280, Form_Height)
            wClassConfig.ConfigInt("FacilityAssetsTotal", wFacilityAssetsTotal_Cnt, wFacilityAssetsTotal, "FormWidth", 640, Form_Width)
            ' The total grid's column count is derived from the use flags and positions filled
            ' above, so it has to come after those calls.
            TotalGrid_Col = wClassConfig.Row_Count(TotalCol_Use, TotalCol_Pos, wFacilityAssetsTotal_Cnt)
            ' Both values come from the first total row only. Val reads the leading number, so
            ' blank or non-numeric text gives 0.
            HScrollChange = Val(wFacilityAssetsTotal(0).M90_yobi10)
            FrozenCol = Val(wFacilityAssetsTotal(0).M90_yobi9)
        End If

        wAssetno = ""
        wIp = ""
        wConjunction = -1

        '情報クラスの破棄

        wClassConfig = Nothing
    End Sub
    ''' <summary>
    ''' Builds the detail column arrays from wDevArrangeName for the list bound to the currently
    ''' selected tab. It does nothing when ConfigIn loaded no column rows.
    ''' </summary>
    Private Sub ConfigInSet()
        Dim wClassConfig As ClassConfig = New ClassConfig
        Dim List As String
        ' The list name ("List1" to "List9") decides which group of M90_yobi fields describes each
        ' column.
        List = DeviceIcon(R_Devicechange).MainDeviceIcon(TabControl.SelectedIndex).List

        If wDevArrangeName_Cnt >= 0 Then
            ' ReDim without Preserve clears every array, so each call rebuilds the layout from
            ' scratch. Rows marked unused therefore keep 0 or Nothing in all arrays except
            ' MeisaiCol_Use.
            ReDim MeisaiCol_Num(wDevArrangeName_Cnt) '列No
            ReDim MeisaiCol_Val(wDevArrangeName_Cnt)
            ReDim MeisaiCol_wid(wDevArrangeName_Cnt) '列幅
            ReDim MeisaiCol_Ttl(wDevArrangeName_Cnt)
            ReDim MeisaiCol_Pos(wDevArrangeName_Cnt) '列起点
            ReDim MeisaiCol_PosWk(wDevArrangeName_Cnt) '列起点
            ReDim MeisaiCol_Pos1(wDevArrangeName_Cnt) '列起点文字付き２行目
            ReDim MeisaiCol_PosExcel(wDevArrangeName_Cnt) '列起点
            ReDim MeisaiCol_PosExcel1(wDevArrangeName_Cnt) '列起点|文字列
            ReDim MeisaiCol_Use(wDevArrangeName_Cnt) '使用中

            ReDim MeisaiCol_InputYesNo(wDevArrangeName_Cnt) '入力要否
            ReDim MeisaiCol_Arrangement(wDevArrangeName_Cnt) '配置
            ReDim MeisaiCol_ExcelYesNo(wDevArrangeName_Cnt) '明細Excel出力要否
            ReDim MeisaiCol_UpdTarget(wDevArrangeName_Cnt) ' 保存の対象
            MeisaiCol_ExcelYesNo_Cnt = 0
            For I = 0 To wDevArrangeName_Cnt
                ' 999 marks "not shown in this list". A list name outside List1 to List9 leaves
                ' every column at 999, so none is used.
                Dim mcol As Integer = 999
                Dim mexcel As String = ""
                ' For list N, the position is read from yobi(5N+1) and the Excel spec from
                ' yobi(5N+4). For example, List2 uses yobi11 and yobi14.
                Select Case List
                    Case "List1"
                        If Val(wDevArrangeName(I).M90_yobi6) <> 999 Then
                            mcol = Val(wDevArrangeName(I).M90_yobi6)
                            mexcel = wDevArrangeName(I).M90_yobi9
                        End If
                    Case "List2"
                        If Val(wDevArrangeName(I).M90_yobi11) <> 999 Then
                            mcol = Val(wDevArrangeName(I).M90_yobi11)
                            mexcel = wDevArrangeName(I).M90_yobi14
                        End If
                    Case "List3"
                        If Val(wDevArrangeName(I).M90_yobi16) <> 999 Then
                            mcol = Val(wDevArrangeName(I).M90_yobi16)
                            mexcel = wDevArrangeName(I).M90_yobi19
                        End If
                    Case "List4"
                        If Val(wDevArrangeName(I).M90_yobi21) <> 999 Then
                            mcol = Val(wDevArrangeName(I).M90_yobi21)
                            mexcel = wDevArrangeName(I).M90_yobi24
                        End If
                    Case "List5"
                        If Val(wDevArrangeName(I).M90_yobi26) <> 999 Then
                            mcol = Val(wDevArrangeName(I).M90_yobi26)
                            mexcel = wDevArrangeName(I).M90_yobi29
                        End If
                    Case "List6"
                        If Val(wDevArrangeName(I).M90_yobi31) <> 999 Then
                            mcol = Val(wDevArrangeName(I).M90_yobi31)
                            mexcel = wDevArrangeName(I).M90_yobi34
                        End If
                    Case "List7"
                        If Val(wDevArrangeName(I).M90_yobi36) <> 999 Then
                            mcol = Val(wDevArrangeName(I).M90_yobi36)
                            mexcel = wDevArrangeName(I).M90_yobi39
                        End If
                    Case "List8"
                        If Val(wDevArrangeName(I).M90_yobi41) <> 999 Then
                            mcol = Val(wDevArrangeName(I).M90_yobi41)
                            mexcel = wDevArrangeName(I).M90_yobi44
                        End If
                    Case "List9"
                        If Val(wDevArrangeName(I).M90_yobi46) <> 999 Then
                            mcol = Val(wDevArrangeName(I).M90_yobi46)
                            mexcel = wDevArrangeName(I).M90_yobi49
                        End If
                End Select
                If mcol <> 999 Then
                    MeisaiCol_Num(I) = Val(wDevArrangeName(I).M90_number)
                    MeisaiCol_Val(I) = wDevArrangeName(I).M90_value
                    MeisaiCol_Ttl(I) = wDevArrangeName(I).M90_yobi1
                    MeisaiCol_wid(I) = Val(wDevArrangeName(I).M90_yobi2)
                    ' The raw value is kept in Pos1, while Pos takes the last two digits. For
                    ' example, 105 gives Pos 5 and Pos1 105, and 7 gives Pos 7 and Pos1 7.
                    MeisaiCol_Pos(I) = mcol Mod 100
                    MeisaiCol_Pos1(I) = mcol
                    ' For positions 101 to 199, the Excel spec is split on "|" and its second part
                    ' becomes the Excel column, while the whole string is kept. For example, "x|7"
                    ' gives PosExcel 7, and a blank spec leaves PosExcel at 0.
                    If mcol >= 101 And mcol <= 199 Then
                        If Trim(mexcel) <> "" Then
                            Dim wPart() As String = mexcel.Split(New Char() {CChar("|")})
                            MeisaiCol_PosExcel(I) = Val(wPart(1))
                            MeisaiCol_PosExcel1(I) = mexcel
                        End If
                    Else
                        ' For all other positions, the Excel spec is read as a plain number. Blank
                        ' text gives 0.
                        MeisaiCol_PosExcel(I) = Val(mexcel)
                    End If
                    MeisaiCol_Use(I) = 1
                    ' The default title from yobi1 is replaced by the list's own title field,
                    ' yobi(5N+5), only when that field is not blank.
                    Select Case List
                        Case "List1"
                            If Trim(wDevArrangeName(I).M90_yobi10) <> "" Then
                                MeisaiCol_Ttl(I) = wDevArrangeName(I).M90_yobi10
                            End If
                        Case "List2"
                            If Trim(wDevArrangeName(I).M90_yobi15) <> "" Then
                                MeisaiCol_Ttl(I) = wDevArrangeName(I).M90_yobi15
                            End If
                        Case "List3"
                            If Trim(wDevArrangeName(I).M90_yobi20) <> "" Then
                                MeisaiCol_Ttl(I) = wDevArrangeName(I).M90_yobi20
                            End If
                        Case "List4"
                            If Trim(wDevArrangeName(I).M90_yobi25) <> "" Then
                                MeisaiCol_Ttl(I) = wDevArrangeName(I).M90_yobi25
                            End If
                        Case "List5"
                            If Trim(wDevArrangeName(I).M90_yobi30) <> "" Then
                                MeisaiCol_Ttl(I) = wDevArrangeName(I).M90_yobi30
                            End If
                        Case "List6"
                            If Trim(wDevArrangeName(I).M90_yobi35) <> "" Then
                                MeisaiCol_Ttl(I) = wDevArrangeName(I).M90_yobi35
                            End If
                        Case "List7"
                            If Trim(wDevArrangeName(I).M90_yobi40) <> "" Then
                                MeisaiCol_Ttl(I) = wDevArrangeName(I).M90_yobi40
                            End If
                        Case "List8"
                            If Trim(wDevArrangeName(I).M90_yobi45) <> "" Then
                                MeisaiCol_Ttl(I) = wDevArrangeName(I).M90_yobi45
                            End If
                        Case "List9"
                            If Trim(wDevArrangeName(I).M90_yobi50) <> "" Then
                                MeisaiCol_Ttl(I) = wDevArrangeName(I).M90_yobi50
                            End If
                    End Select
                    ' Input is always switched off for detail columns set here, whatever the
                    ' configuration holds.
                    MeisaiCol_InputYesNo(I) = 0
                    MeisaiCol_Arrangement(I) = Val(wDevArrangeName(I).M90_yobi7)
                Else
                    MeisaiCol_Use(I) = 0
                End If
            Next
            ' The visible column count is computed from the use flags and positions just built. It
            ' is left unchanged when no column rows exist.
            MeisaiGrid_Col = wClassConfig.Row_Count(MeisaiCol_Use, MeisaiCol_Pos, wDevArrangeName_Cnt)
        End If
    End Sub
End Class
