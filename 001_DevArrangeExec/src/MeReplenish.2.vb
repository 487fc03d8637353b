' Loads display settings and the per-column layout of the replenishment grid from the
' configuration master, builds the grid from them, and fills it with the asset slots of the
' selected device. Select_Config_MeReplenish must run before GridMain_Init, because the column
' count, widths, headings, alignment, font and edit flags all come from MeReplenish_Config and
' MeReplenishList_Config. GridMain_Disp looks up the device's icon config, collects its asset
' fields into MeGridData and fills one row per field. The click and edit handlers keep each row's
' Check, Quantity and Price in MeGridData in step with the cells, and GridMain_ReDisp redraws a
' row and the total. The other helpers read default paths and department records, splitting
' pipe-delimited fields.
Option Explicit On
Imports DevClassLib

Partial Public Class MeReplenish
    Inherits Form

    '------------------------------------------------------------------------------------------------
    'デフォルトIniファイル
    '------------------------------------------------------------------------------------------------

    '------------------------------------------------------------------------------------------------
    '列番号
    '------------------------------------------------------------------------------------------------

    '------------------------------------------------------------------------------------------------
    'Config変換
    '------------------------------------------------------------------------------------------------
    Private Sub Select_Config_MeReplenish(Optional ByVal w_diviceChange As String = "")
        '---------------------------------------------------------------------------------------------
        ReDim MeReplenish_Config(0)
        ' Two config names are read with the same ClassConfig instance: the screen settings into
        ' MeReplenish_Config(0) and the column list into MeReplenishList_Config. The second lookup
        ' reuses KeyD_Config and only overwrites the config name, so every other key field set
        ' here carries over to it.
        Dim cnfClass As ClassConfig = New ClassConfig
        '-------------------------------------------------------------------------------------------------
        'コンフィグ情報を取得
        '-------------------------------------------------------------------------------------------------
        'ConfigNameを設定                      
        cnfClass.KeyD_Config.M90_configname = "MeReplenish"
        ' ConfigSelect signals failure by returning "NG". The record is then cleared rather than
        ' left as it was, so the default checks below always work on a blank record instead of
        ' stale data.
        If cnfClass.ConfigSelect(15, cnfClass.KeyD_Config, w_diviceChange) = "NG" Then ' 共通処理用クラスコール
            '=== JLEDコンフィグマスタの取得に失敗 ======================================================
            cnfClass.ConfigClear(MeReplenish_Config(0))
        Else
            '=== JLEDコンフィグマスタの取得に成功 ======================================================
            MeReplenish_Config(0) = cnfClass.Get_Back_Config(0)
        End If
        ' Values that are not numeric, or are negative, fall back to 25. Nothing later in this
        ' code reads yobi2 of the screen record.
        If Not IsNumeric(MeReplenish_Config(0).M90_yobi2) OrElse Val(MeReplenish_Config(0).M90_yobi2) < 0 Then MeReplenish_Config(0).M90_yobi2 = "25"
        ' yobi3 holds the grid font name, and GridMain_Init passes it to the Font constructor, so
        ' it must not be left blank.
        If MeReplenish_Config(0).M90_yobi3.Trim = "" Then MeReplenish_Config(0).M90_yobi3 = "Meiryo UI"
        ' yobi4 is the grid font size and is turned into a Single by CSng in GridMain_Init. Only
        ' numeric, non-negative text gets past this check; anything else becomes 14.
        If Not IsNumeric(MeReplenish_Config(0).M90_yobi4) OrElse Val(MeReplenish_Config(0).M90_yobi4) < 0 Then MeReplenish_Config(0).M90_yobi4 = "14"
        ' yobi5 is the background colour for a row's check and name cells when the row is ticked.
        ' The grid click handler passes it to Color.FromName.
        If MeReplenish_Config(0).M90_yobi5.Trim = "" Then MeReplenish_Config(0).M90_yobi5 = "Lime"
        ' yobi6 is the colour that click handler uses when a row is unticked again.
        If MeReplenish_Config(0).M90_yobi6.Trim = "" Then MeReplenish_Config(0).M90_yobi6 = "White"
        ' yobi7 is the background colour of every row's last-date cell in GridMain_Disp.
        If MeReplenish_Config(0).M90_yobi7.Trim = "" Then MeReplenish_Config(0).M90_yobi7 = "WhiteSmoke"
        '-------------------------------------------------------------------------------------------------
        Dim lastIndex As Integer = 0
        ' The column list holds one record per grid column, and the record's index is the column
        ' number. That is why the defaults below switch on lp against the Col_ constants.
        cnfClass.KeyD_Config.M90_configname = "MeReplenishList"
        ' On failure, six blank records (indexes 0 to 5) are created, so the defaults below still
        ' yield a complete column layout.
        If cnfClass.ConfigSelect(15, cnfClass.KeyD_Config, w_diviceChange) = "NG" Then ' 共通処理用クラスコール
            '=== JLEDコンフィグマスタの取得に失敗 ======================================================
            lastIndex = 5
            ReDim MeReplenishList_Config(lastIndex)
            For lp = 0 To lastIndex
                cnfClass.ConfigClear(MeReplenishList_Config(lp))
            Next
        Else
            '=== JLEDコンフィグマスタの取得に成功 ======================================================
            lastIndex = cnfClass.GetConfig_Cnt()
            ReDim MeReplenishList_Config(lastIndex)
            For lp = 0 To lastIndex
                MeReplenishList_Config(lp) = cnfClass.Get_Back_Config(lp)
            Next
        End If
        ' The loop below has to cover the same range as the array, so it runs to lastIndex from
        ' whichever branch ran, not to a fresh count.
        cnfClass = Nothing
        '-------------------------------------------------------------------------------------------------
        For lp As Integer = 0 To lastIndex
            ' Only blank fields get defaults, so any value stored in the config master wins. A
            ' record whose index matches none of the Col_ constants gets width 0, an empty
            ' heading, no editing and alignment 0.
            With MeReplenishList_Config(lp)
                If .M90_yobi2.Trim = "" Then
                    Select Case lp
                        ' Width in pixels, later turned into an integer for the column's Width in
                        ' GridMain_Init.
                        Case Col_Number : .M90_yobi2 = "40" '幅
                        Case Col_Category : .M90_yobi2 = "150" '幅
                        Case Col_Check : .M90_yobi2 = "40" '幅
                        Case Col_Name : .M90_yobi2 = "375" '幅
                        Case Col_Quantity : .M90_yobi2 = "40" '幅
                        Case Col_LastDate : .M90_yobi2 = "125" '幅
                        Case Else : .M90_yobi2 = "0" '幅
                    End Select
                End If
                If .M90_yobi4.Trim = "" Then
                    Select Case lp
                        ' Heading text. GridMain_Init trims it before showing it.
                        Case Col_Number : .M90_yobi4 = "No" '見出し文字列
                        Case Col_Category : .M90_yobi4 = "分類" '見出し文字列
                        Case Col_Check : .M90_yobi4 = "補充" '見出し文字列
                        Case Col_Name : .M90_yobi4 = "補充物品名" '見出し文字列
                        Case Col_Quantity : .M90_yobi4 = "数" '見出し文字列
                        Case Col_LastDate : .M90_yobi4 = "前回補充日" '見出し文字列
                        Case Else : .M90_yobi4 = "" '見出し文字列
                    End Select
                End If
                If .M90_yobi6.Trim = "" Then
                    ' Only the quantity column defaults to editable ("1"). GridMain_Init makes
                    ' every column whose value is not 1 read-only, so the check column is toggled
                    ' by the click handler instead of by direct editing.
                    If lp = Col_Quantity Then
                        .M90_yobi6 = "1" '"0"入力不可 "1"入力可　　　編集可否
                    Else
                        .M90_yobi6 = "0" '"0"入力不可 "1"入力可　　　編集可否
                    End If
                End If
                If .M90_yobi9.Trim = "" Then
                    Select Case lp
                        ' Alignment codes: 16 left, 32 centre, 64 right. GridMain_Init maps them
                        ' to MiddleLeft, MiddleCenter and MiddleRight; code 0 matches none of
                        ' them, so such a column keeps the grid's default alignment.
                        Case Col_Number, Col_Check, Col_Quantity : .M90_yobi9 = "32" '中央　"32"中央  "16"左  "64"右　　 文字寄せ
                        Case Col_Category, Col_Name, Col_LastDate : .M90_yobi9 = "16" '左　"32"中央  "16"左  "64"右　　 文字寄せ
                        Case Else : .M90_yobi9 = "0" '"32"中央  "16"左  "64"右　　 文字寄せ
                    End Select
                End If
            End With
        Next
    End Sub

    '図面
    Private Sub Select_Config_Diagram(Optional ByVal w_diviceChange As String = "")
        '---------------------------------------------------------------------------------------------
        ReDim Diagram_Config(0)
        ' Reads the single "Diagram" record into Diagram_Config(0). A failed lookup leaves a
        ' cleared record, so callers always find element 0 present.
        Dim cnfClass As ClassConfig = New ClassConfig
        '-------------------------------------------------------------------------------------------------
        'コンフィグ情報を取得
        '-------------------------------------------------------------------------------------------------
        'ConfigNameを設定
        cnfClass.KeyD_Config.M90_configname = "Diagram"
        If cnfClass.ConfigSelect(15, cnfClass.KeyD_Config, w_diviceChange) = "NG" Then ' 共通処理用クラスコール
            '=== JLEDコンフィグマスタの取得に失敗 ======================================================
            cnfClass.ConfigClear(Diagram_Config(0))
        Else
            '=== JLEDコンフィグマスタの取得に成功 ======================================================
            Diagram_Config(0) = cnfClass.Get_Back_Config(0)
        End If
        cnfClass = Nothing
    End Sub

    ''' <summary>
    ''' Returns False when no "DevIcon" record exists for the device type, and GridMain_Disp stops
    ''' on that. Unlike the other loaders it uses selector 151 and puts the device type into key
    ''' field yobi3. On failure TargetDevIconConfig is cleared, so it never keeps the icon of a
    ''' previous device.
    ''' </summary>
    Private Function Select_Config_DevIcon(ByVal deviceType As String, Optional ByVal w_diviceChange As String = "") As Boolean
        Dim result As Boolean = True
        Dim cnfClass As ClassConfig = New ClassConfig
        'コンフィグ情報を取得
        cnfClass.KeyD_Config.M90_configname = "DevIcon"
        cnfClass.KeyD_Config.M90_yobi3 = deviceType
        If cnfClass.ConfigSelect(151, cnfClass.KeyD_Config, w_diviceChange) = "NG" Then ' 共通処理用クラスコール
            '=== JLEDコンフィグマスタの取得に失敗 ======================================================
            cnfClass.ConfigClear(TargetDevIconConfig)
            result = False
        Else
            '=== JLEDコンフィグマスタの取得に成功 ======================================================
            TargetDevIconConfig = cnfClass.Get_Back_Config(0)
        End If
        cnfClass = Nothing
        Return result
    End Function

    '------------------------------------------------------------------------------------------------
    'グリッド初期設定
    '------------------------------------------------------------------------------------------------
    Private Sub GridMain_Init()
        ' The grid stays hidden while its columns are rebuilt and is shown again only at the end
        ' of setup, so no half-built layout is drawn.
        Me.GridMain.Visible = False

        Me.GridMain.AllowUserToDeleteRows = False
        ' Clearing columns and rows first means this method can run again, for example after the
        ' column config is reloaded, without stacking duplicate columns.
        Me.GridMain.Columns.Clear()
        Me.GridMain.Rows.Clear()
        Me.GridMain.RowHeadersVisible = False '  行ヘッダー非表示
        Me.GridMain.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter '列ﾍｯﾀﾞ中央表示
        Me.GridMain.RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True 'セルの折り返し
        '列ﾍｯﾀﾞ以外が中央に見えるため
        Me.GridMain.EnableHeadersVisualStyles = False
        Me.GridMain.ColumnHeadersDefaultCellStyle.BackColor = PnlGridFooter.BackColor

        ' Rows grow to fit wrapped text. Together with the wrap mode set on each column below,
        ' long item names show in full.
        Me.GridMain.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells '行の高さ

        '-------------------------------------------------------------------------------------
        'ColumnSetting 
        '---------------------------------------------------------------------------------------------
        Me.GridMain.ColumnCount = MeReplenishList_Config.Length
        ' Setting ColumnCount creates plain text-box columns, one per column record. The check
        ' column is then replaced in place by a check-box column at the same index, so the index
        ' numbers stay lined up with MeReplenishList_Config.
        For columnNumber As Integer = 0 To Me.GridMain.ColumnCount - 1
            If columnNumber = Col_Check Then
                ' デフォルトの TextBoxColumn を削除
                Me.GridMain.Columns.RemoveAt(columnNumber)
                ' CheckBoxColumn を挿入
                Me.GridMain.Columns.Insert(columnNumber, New DataGridViewCheckBoxColumn())
            End If
            ' Each column takes its width, heading, alignment and edit flag from the record at the
            ' same index.
            Me.GridMain.Columns(columnNumber).Width = CInt(MeReplenishList_Config(columnNumber).M90_yobi2)
            Me.GridMain.Columns(columnNumber).HeaderText = MeReplenishList_Config(columnNumber).M90_yobi4.Trim() '見出し文字列
            Me.GridMain.Columns(columnNumber).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter '  列ヘッダーセンタリング
            Me.GridMain.Columns(columnNumber).DefaultCellStyle.WrapMode = DataGridViewTriState.True 'セルの折り返し
            Select Case CInt(MeReplenishList_Config(columnNumber).M90_yobi9)
                Case 16 ' "16"左
                    Me.GridMain.Columns(columnNumber).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                Case 32 ' "32"中央
                    Me.GridMain.Columns(columnNumber).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case 64 ' "64"右
                    Me.GridMain.Columns(columnNumber).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End Select
            Me.GridMain.Columns(columnNumber).SortMode = DataGridViewColumnSortMode.NotSortable ' ソート機能の無効化
            ' A column is editable only when yobi6 equals 1, so blank or any other value leaves it
            ' read-only.
            Me.GridMain.Columns(columnNumber).ReadOnly = Not CInt(MeReplenishList_Config(columnNumber).M90_yobi6) = 1 '"0"入力不可 "1"入力可　　　編集可否
        Next
        ' The font name and size come from the screen record. The footer label and comment box
        ' take only the font name and keep their own sizes.
        Me.GridMain.Font = New Font(MeReplenish_Config(0).M90_yobi3, CSng(MeReplenish_Config(0).M90_yobi4))
        Me.LblGridFooter.Font = New Font(GridMain.Font.Name, LblGridFooter.Font.Size)
        Me.TxtComment.Font = New Font(GridMain.Font.Name, TxtComment.Font.Size)

        '---------------------------------------------------------------------------------------------
        GridMain.AllowUserToAddRows = False ' 行追加不可
        Me.GridMain.AllowUserToResizeRows = False ' 行の高さ変更不可
        Me.GridMain.Visible = True
        'コンテキストメニュー
        GridMenu.Font = GridMain.Font
        ' Clearing CurrentCell stops the grid from opening with a highlighted first cell.
        Me.GridMain.CurrentCell = Nothing
    End Sub

    '------------------------------------------------------------------------------------------------
    'グリッドデータ表示 
    '------------------------------------------------------------------------------------------------
    Private Sub GridMain_Disp(Optional ByVal mode As String = "")
        'ローカルデータクリア
        Me.GridMain.RowCount = 0
        ' MeGridData, its count and the total are reset before any early exit, so "Clear" mode, a
        ' blank device box or a missing icon config all leave an empty grid and a blank total.
        MeGridData = Nothing
        MeGridData_Cnt = 0
        LblTotalPrice.Text = ""

        If mode = "Clear" OrElse TxtDevice.Text.Trim = "" _
        OrElse Not Select_Config_DevIcon(TargetDeviceInfo.M01_DeviceType) Then
            Exit Sub
        End If
        '台帳ペインを取得
        With TargetDevIconConfig
            ' yobi30 of the icon record names which of the nine asset lists ("List1" to "List9")
            ' this device's register uses.
            Dim ridgeName As String = TargetDevIconConfig.M90_yobi30.Trim
            'アイコン（台帳）の資産Listに該当する資産リストの情報を取得
            Dim cnfClass As ClassConfig = New ClassConfig
            cnfClass.KeyD_Config.M90_configname = "FacilityAssetsName"
            ' Selector 14 reads every "FacilityAssetsName" record. Each record's M90_value is the
            ' name of a field on the device, which is read later for that row's content.
            Dim data1 As String = cnfClass.ConfigSelect(14, cnfClass.KeyD_Config, "")
            If data1 <> "NG" Then
                ' Each list occupies five yobi fields per record: the column number sits at offset
                ' 1 and the category at offset 3 (List1 uses yobi6 and yobi8, List2 uses yobi11
                ' and yobi13, and so on up to List9 at yobi46 and yobi48).
                For i As Integer = 0 To cnfClass.GetConfig_Cnt() 'アイコン（台帳）の資産Listに該当する資産リストの情報を取得
                    ' 999 marks "no matching list". It stays in place when ridgeName is none of
                    ' the nine names, so that record is skipped.
                    Dim colNumber As Integer = 999
                    Dim Category As String = ""
                    Select Case ridgeName
                        Case "List1"
                            colNumber = CInt(Val(cnfClass.Get_Back_Config(i).M90_yobi6))
                            Category = cnfClass.Get_Back_Config(i).M90_yobi8.Trim
                        Case "List2"
                            colNumber = CInt(Val(cnfClass.Get_Back_Config(i).M90_yobi11))
                            Category = cnfClass.Get_Back_Config(i).M90_yobi13.Trim
                        Case "List3"
                            colNumber = CInt(Val(cnfClass.Get_Back_Config(i).M90_yobi16))
                            Category = cnfClass.Get_Back_Config(i).M90_yobi18.Trim
                        Case "List4"
                            colNumber = CInt(Val(cnfClass.Get_Back_Config(i).M90_yobi21))
                            Category = cnfClass.Get_Back_Config(i).M90_yobi23.Trim
                        Case "List5"
                            colNumber = CInt(Val(cnfClass.Get_Back_Config(i).M90_yobi26))
                            Category = cnfClass.Get_Back_Config(i).M90_yobi28.Trim
                        Case "List6"
                            colNumber = CInt(Val(cnfClass.Get_Back_Config(i).M90_yobi31))
                            Category = cnfClass.Get_Back_Config(i).M90_yobi33.Trim
                        Case "List7"
                            colNumber = CInt(Val(cnfClass.Get_Back_Config(i).M90_yobi36))
                            Category = cnfClass.Get_Back_Config(i).M90_yobi38.Trim
                        Case "List8"
                            colNumber = CInt(Val(cnfClass.Get_Back_Config(i).M90_yobi41))
                            Category = cnfClass.Get_Back_Config(i).M90_yobi43.Trim
                        Case "List9"
                            colNumber = CInt(Val(cnfClass.Get_Back_Config(i).M90_yobi46))
                            Category = cnfClass.Get_Back_Config(i).M90_yobi48.Trim
                    End Select
                    ' Only records numbered 101 or higher become grid rows. Blank or non-numeric
                    ' text gives 0 through Val and is dropped too.
                    If colNumber <> 999 AndAlso colNumber >= 101 Then

                        ' The array grows by one slot for each kept record, so MeGridData_Cnt
                        ' always equals its length.
                        ReDim Preserve MeGridData(MeGridData_Cnt)
                        MeGridData(MeGridData_Cnt).ColNumber = colNumber
                        MeGridData(MeGridData_Cnt).Category = Category
                        MeGridData(MeGridData_Cnt).FieldName = cnfClass.Get_Back_Config(i).M90_value.Trim
                        MeGridData_Cnt += 1
                    End If
                Next
            End If
            cnfClass = Nothing
        End With

        '-------------------------------------------------------------------
        If MeGridData_Cnt <> 0 Then
            'データ見出し番号順に入れ替え
            For i As Integer = 0 To MeGridData_Cnt - 2
                ' Exchange sort by ColNumber, ascending. For example, kept records numbered 105,
                ' 101 and 103 become rows in the order 101, 103, 105, so the row order follows the
                ' configured numbers rather than the record order.
                For k As Integer = i + 1 To MeGridData_Cnt - 1
                    If MeGridData(i).ColNumber > MeGridData(k).ColNumber Then
                        Dim temp As MeGridData_Type = MeGridData(i)
                        MeGridData(i) = MeGridData(k)
                        MeGridData(k) = temp
                    End If
                Next
            Next
            Dim tempColor As Color = Color.FromName(MeReplenish_Config(0).M90_yobi7)
            Dim cls As New ClassDevArrange
            Dim w_Dev() As String
            Dim totalPrice As Long = 0
            GridMain.RowCount = MeGridData_Cnt
            For Index As Integer = 0 To MeGridData_Cnt - 1
                With MeGridData(Index)
                    ' The value is split on "|" into asset code, count, price and the date of the
                    ' last replenishment. For example, "A01|3|500|2026/12/01" gives code A01, count 3,
                    ' price 500 and last date 2026/12/01. A missing or blank count becomes 1.
                    w_Dev = cls.DataGridView_DataGet(.FieldName, TargetDeviceInfo).Split("|"c)
                    .AssetNameCode = w_Dev(0).Trim
                    If w_Dev.Length >= 2 AndAlso w_Dev(1).Trim <> "" Then
                        .ReplenishCount = CInt(Val(w_Dev(1)))
                    Else
                        .ReplenishCount = 1 'Default
                    End If
                    If w_Dev.Length >= 3 AndAlso w_Dev(2).Trim <> "" Then
                        .ReplenishPrice = CLng(Val(w_Dev(2)))
                    Else
                        .ReplenishPrice = CLng(Val(GetAssetName(.AssetNameCode, "UnitPrice"))) 'Default（資産ﾏｽﾀの単価）
                    End If

                    ' Every row starts unticked with quantity 0, so each Price computed below is 0
                    ' and the first total shown is 0.
                    .Check = 0
                    .Quantity = 0
                    ' UnitPrice always comes from the asset master, even when the stored data
                    ' carries its own price. Price is always UnitPrice times Quantity.
                    .UnitPrice = CLng(Val(GetAssetName(.AssetNameCode, "UnitPrice"))) '資産ﾏｽﾀ
                    ' A fourth element that IsDate rejects leaves LastDate as Nothing, and the
                    ' last-date cell then shows blank.
                    .LastDate = If(w_Dev.Length >= 4 AndAlso IsDate(w_Dev(3)), CDate(w_Dev(3)), Nothing)

                    '列１に行数
                    GridMain(Col_Number, Index).Value = 1 + Index
                    '列３ 分類
                    GridMain(Col_Category, Index).Value = .Category
                    ' A row with no asset code still shows its number and category, but its check,
                    ' name, quantity and date cells are blank. The click and edit handlers also
                    ' refuse to tick it.
                    If .AssetNameCode = "" Then
                        '列２ 補充
                        GridMain(Col_Check, Index).Value = CheckState.Unchecked
                        '列４ 補充物品名
                        GridMain(Col_Name, Index).Value = ""
                        '列６ 数
                        GridMain(Col_Quantity, Index).Value = ""
                        '列７ 前回補充日
                        GridMain(Col_LastDate, Index).Value = ""
                    Else
                        '列２ 補充
                        GridMain(Col_Check, Index).Value = CType(If(.Check = 1, CheckState.Checked, CheckState.Unchecked), CheckState)
                        '列４ 補充物品名
                        .AssetName = GetAssetName(.AssetNameCode, "AssetName") '資産マスタ
                        ' If the asset master has no name for the code, the code itself is shown.
                        GridMain(Col_Name, Index).Value = If(.AssetName = "", .AssetNameCode, .AssetName)
                        '金額
                        .Price = .UnitPrice * .Quantity
                        totalPrice += .Price
                        '列６
                        GridMain(Col_Quantity, Index).Value = If(.Check = 1, CStr(.Quantity), "")

                        '列７
                        GridMain(Col_LastDate, Index).Value = If(.LastDate = Nothing, "", .LastDate.ToString("yyyy/MM/dd"))
                    End If
                    ' The last-date cell is coloured for every row, including rows with no asset.
                    GridMain.Rows(Index).Cells(Col_LastDate).Style.BackColor = tempColor
                End With
            Next
            ' "#,0" groups thousands with no decimals, so 1234567 shows as 1,234,567.
            LblTotalPrice.Text = totalPrice.ToString("#,0")
            Me.GridMain.CurrentCell = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Rewrites only the check and quantity cells of one row from MeGridData, then re-adds Price
    ''' over all rows for the total label. For example, row prices 500, 0 and 1200 show as "1,700".
    ''' Callers must update Price before calling. An index outside the grid's rows is ignored.
    ''' </summary>
    Private Sub GridMain_ReDisp(ByVal rowIndex As Integer)
        '行がマイナスのため
        If rowIndex < 0 OrElse rowIndex >= GridMain.RowCount Then Exit Sub
        With MeGridData(rowIndex)
            '列２ 補充
            If .AssetNameCode = "" Then
                GridMain(Col_Check, rowIndex).Value = CheckState.Unchecked
                '列６ 数
                GridMain(Col_Quantity, rowIndex).Value = ""
            Else
                GridMain(Col_Check, rowIndex).Value = CType(If(.Check = 1, CheckState.Checked, CheckState.Unchecked), CheckState)
                '列６ 数
                GridMain(Col_Quantity, rowIndex).Value = If(.Check = 1, CStr(.Quantity), "")
            End If
            'ﾄｰﾀﾙ金額
            Dim totalPrice As Long = 0
            For Index As Integer = 0 To MeGridData_Cnt - 1
                totalPrice += MeGridData(Index).Price
            Next
            LblTotalPrice.Text = totalPrice.ToString("#,0")
        End With
    End Sub

    ''' <summary>
    ''' Quantity can be typed only for a row that has an asset and is ticked. In every other case
    ''' the edit is cancelled before it opens.
    ''' </summary>
    Private Sub GridMain_CellBeginEdit(ByVal sender As Object, _
                              ByVal e As DataGridViewCellCancelEventArgs) Handles GridMain.CellBeginEdit
        '物品未選択および補充の未チェックの場合は入力不可とする
        If e.ColumnIndex = Col_Quantity Then
            If MeGridData(e.RowIndex).AssetNameCode = "" OrElse MeGridData(e.RowIndex).Check = 0 Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' After a quantity edit, the typed text is stored as the row's Quantity and Price is
    ''' recomputed. For example, a unit price of 300 and an entry of 4 give a Price of 1200, and
    ''' GridMain_ReDisp then redraws the row and the total.
    ''' </summary>
    Private Sub GridMain_CellEndEdit(ByVal sender As Object, _
                          ByVal e As DataGridViewCellEventArgs) Handles GridMain.CellEndEdit
        Dim value As String = ""
        If GridMain(e.ColumnIndex, e.RowIndex).Value IsNot Nothing Then
            value = GridMain(e.ColumnIndex, e.RowIndex).Value.ToString
        End If
        If e.ColumnIndex = Col_Quantity Then
            ' A blank or non-numeric entry is taken as 1 rather than rejected. GridMain_ReDisp
            ' then writes the value back, so the cell shows 1.
            If Not IsNumeric(value) Then value = "1"
            With MeGridData(e.RowIndex)
                .Quantity = CInt(value)
                .Price = .UnitPrice * .Quantity
                GridMain_ReDisp(e.RowIndex)
            End With
        End If
    End Sub
    '------------------------------------------------------------------------------------------------
    'グリッドデータクリック
    '------------------------------------------------------------------------------------------------
    Private Sub GridVerify_CellMouseClick(ByVal sender As Object, _
                                     ByVal e As DataGridViewCellMouseEventArgs) Handles GridMain.CellMouseClick

        'ヘッダー行をクリックしたときに反応しないようにする
        '右クリック以外のときだけ処理を行う
        If e.Button <> MouseButtons.Right AndAlso e.RowIndex >= 0 Then
            'セルのクリック
            '自動で選択されるので 解除
            Select Case e.ColumnIndex
                ' A click on the check or the name cell toggles the row. The selection is cleared
                ' first so the row does not stay highlighted.
                Case Col_Check, Col_Name
                    GridMain(e.ColumnIndex, e.RowIndex).Selected = False
                    Me.GridMain.CurrentCell = Nothing
                    '物品未選択時はチェック不可
                    If MeGridData(e.RowIndex).AssetNameCode <> "" Then
                        Dim tempColor As Color
                        ' The current cell value, not MeGridData.Check, decides the toggle. Both
                        ' are set together here and in GridMain_ReDisp, so they stay in agreement.
                        Dim temp As CheckState = CType(GridMain(Col_Check, e.RowIndex).Value, CheckState)
                        Select Case temp
                            Case CheckState.Checked
                                GridMain(Col_Check, e.RowIndex).Value = CheckState.Unchecked
                                ' Unticking sets the yobi6 colour and resets Quantity, and with it
                                ' Price, to 0, so the row drops out of the total.
                                tempColor = Color.FromName(MeReplenish_Config(0).M90_yobi6)
                                GridMain.Rows(e.RowIndex).Cells(Col_Check).Style.BackColor = tempColor
                                GridMain.Rows(e.RowIndex).Cells(Col_Name).Style.BackColor = tempColor
                                With MeGridData(e.RowIndex)
                                    .Check = 0
                                    .Quantity = 0
                                    .Price = .UnitPrice * .Quantity
                                End With
                            Case CheckState.Unchecked
                                GridMain(Col_Check, e.RowIndex).Value = CheckState.Checked
                                ' Ticking sets the yobi5 colour and starts the quantity at 1, so
                                ' Price equals the unit price until the user types another
                                ' quantity.
                                tempColor = Color.FromName(MeReplenish_Config(0).M90_yobi5)
                                GridMain.Rows(e.RowIndex).Cells(Col_Check).Style.BackColor = tempColor
                                GridMain.Rows(e.RowIndex).Cells(Col_Name).Style.BackColor = tempColor
                                With MeGridData(e.RowIndex)
                                    '未チェック
                                    .Check = 1
                                    .Quantity = 1
                                    .Price = .UnitPrice * .Quantity
                                    ' The quantity cell is selected so the user can go straight to
                                    ' editing it.
                                    GridMain(Col_Quantity, e.RowIndex).Selected = True
                                End With
                        End Select
                        ' Redraws the row's check and quantity cells and the grand total after
                        ' either toggle.
                        GridMain_ReDisp(e.RowIndex)
                    End If
                ' No deselection here, so a click on the quantity cell can begin an edit, which
                ' GridMain_CellBeginEdit then allows or cancels.
                Case Col_Quantity
                    '入力可能
                Case Else
                    'セルのクリック
                    '自動で選択されるので 解除
                    GridMain(e.ColumnIndex, e.RowIndex).Selected = False
                    Me.GridMain.CurrentCell = Nothing
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Empty handler: a double click adds nothing beyond the single-click handling above.
    ''' </summary>
    Private Sub GridMain_CellMouseDoubleClick(ByVal sender As Object, _
                                       ByVal e As DataGridViewCellMouseEventArgs) Handles GridMain.CellMouseDoubleClick
    End Sub

    ''' <summary>
    ''' Builds the diagram and image folders by appending each configured subfolder to the base path
    ''' and ending it with a backslash, so callers can append a file name directly.
    ''' </summary>
    Private Sub GetDefaultIni()
        Dim cls As New ClassCommon
        DEFAULT_BasePath = cls.Get_Default("資料先Path")
        DEFAULT_DiagramPath = DEFAULT_BasePath & cls.Get_Default("DiagramPath") & "\"
        DEFAULT_JpegPath = DEFAULT_BasePath & cls.Get_Default("JpegPath") & "\"
        cls = Nothing
    End Sub

    ''' <summary>
    ''' Treats the string as alternating key and value pieces and returns the value after the first
    ''' key that matches, ignoring case. For example, key "B" in "a|1|b|2" gives "2". A trailing
    ''' piece with no pair is never checked as a key, and a missing key gives "".
    ''' </summary>
    Private Function GetTargetSplitData(ByVal targetKey As String, ByVal srcString As String, Optional ByVal delimiter As String = "|") As String
        Dim result As String = ""
        Dim strSplit As String() = srcString.Split(CChar(delimiter))
        Dim cntSplit As Integer = strSplit.Length \ 2
        If cntSplit > 0 Then
            For currentIndex As Integer = 0 To cntSplit - 1
                If strSplit(currentIndex * 2).ToLower() = targetKey.ToLower() Then
                    result = strSplit(currentIndex * 2 + 1)
                    Exit For
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns the piece at a zero-based position, or "" when the position is past the end. Any
    ''' exception during the split or the lookup, such as a negative position, is caught and also
    ''' gives "".
    ''' </summary>
    Private Function GetTargetSplitData(ByVal targetIndex As Integer, ByVal srcString As String, Optional ByVal delimiter As String = "|") As String
        Dim result As String = ""
        Try
            Dim strSplit As String() = srcString.Split(CChar(delimiter))
            Dim splitLength As Integer = strSplit.Length
            If targetIndex < splitLength Then
                result = strSplit(targetIndex)
            End If
        Catch ex As Exception

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Rebuilds DepartMaster from the department master, keeping only departments whose yobi1
    ''' (stored as RidgeCode) is not blank. Index counts only the kept entries, so the array has no
    ''' gaps.
    ''' </summary>
    Private Sub GetDepartMaster()
        Dim cls As New ClassDepart
        Try
            cls.DepartSelect(10, "", "", "")
            Dim Index As Integer = 0
            ' GetDepart_Cnt is used as the last index, so the loop includes it.
            For targetIndex As Integer = 0 To cls.GetDepart_Cnt
                Dim actIntary As ClassDepart.TYPE_Depart = cls.Get_Back_Depart(targetIndex)
                If actIntary.M10_yobi1.Trim <> "" Then
                    ReDim Preserve DepartMaster(Index)
                    DepartMaster(Index).DepartCode = actIntary.M10_DepartCode.Trim
                    DepartMaster(Index).DepartName = actIntary.M10_DepartName.Trim
                    DepartMaster(Index).ShortName1 = actIntary.M10_shortName1.Trim
                    ' M10_DiagramAddress holds two pipe-separated parts: part 0 becomes
                    ' ImageFullPath and part 1 becomes ImagePath. A missing part yields "".
                    DepartMaster(Index).ImageFullPath = GetTargetSplitData(0, actIntary.M10_DiagramAddress, "|").Trim 'Path|IP
                    DepartMaster(Index).ImagePath = GetTargetSplitData(1, actIntary.M10_DiagramAddress, "|").Trim 'Path|IP
                    ' The image file name comes from the department code, so code D01 gives
                    ' "Diagram-D01.jpg".
                    DepartMaster(Index).ImageFile = "Diagram-" & DepartMaster(Index).DepartCode & ".jpg"
                    DepartMaster(Index).RidgeCode = actIntary.M10_yobi1.Trim
                    DepartMaster(Index).Yobi4 = actIntary.M10_yobi4.Trim
                    DepartMaster(Index).Yobi5 = actIntary.M10_yobi5.Trim
                    ' BaseImageFile is the fifth pipe-separated part (index 4) of yobi5, or ""
                    ' when yobi5 has fewer parts.
                    DepartMaster(Index).BaseImageFile = GetTargetSplitData(4, DepartMaster(Index).Yobi5, "|").Trim 'File
                    Index += 1
                End If
                actIntary = Nothing
            Next
        Catch ex As Exception
            ' Any failure replaces the list with a single placeholder entry that has a blank code,
            ' so code that reads DepartMaster(0) still finds an element.
            ReDim DepartMaster(0)
            DepartMaster(0).DepartCode = ""
            DepartMaster(0).DepartName = "(マスタ無し)"
        Finally
            cls = Nothing
        End Try
    End Sub


End Class
