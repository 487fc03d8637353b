' Shows one room or one department master record as a two-column grid of titles and values, lets
' the configured rows be edited, and then writes the record back or deletes it. The constructor
' stores the codes. Load picks room mode when a room code was given and department mode otherwise,
' and the resulting Set_Configname drives every later Select Case. DataIn loads the record into
' wRoom or wDepart and loads the layout rows into the parallel Row_* arrays. MeisaiGrid_Disp
' builds the grid and calls Grid_Meisai to place each field by its number, and PF_OK reads the
' editable rows back by the same numbers. The grid event handlers skip read-only cells, start
' editing when a cell is entered and cap input at 50 characters.
Imports DevClassLib

Public Class RoomDialog
    ''' <summary>
    ''' Opened by RoomUpdate_Open or DepartUpdate_Open in PF_OK and then handed to RoomUpdate or
    ''' DepartUpdate, so both calls share this one recordset across the update.
    ''' </summary>
    Dim lobjrs As New ADODB.Recordset
    Dim RetPath As String
    Dim StartDir As String
    ''' <summary>
    ''' Load sets this to "" and BtnDelete_Click sets it to "Delete" after a delete; no other code
    ''' here changes it.
    ''' </summary>
    Public ResultMode As String
    ''' <summary>
    ''' Constructor arguments are kept for the dialog's lifetime; they are used as the load keys,
    ''' the update keys and the delete keys.
    ''' </summary>
    Dim Set_DepartCode As String
    Dim Set_RoomCode As String
    Dim Set_RoomName As String
    Dim Set_Configname As String
    ''' <summary>
    ''' Parallel arrays indexed by config entry number i, filled in DataIn. Row_Num is the field
    ''' number, Row_Pos is the 1-based grid row, Row_Use marks a shown row and Row_Ttl is its title.
    ''' </summary>
    Dim Row_Num() As Integer
    Dim Row_Pos() As Integer
    Dim Row_Use() As Integer
    Dim Row_Ttl() As String
    Dim Row_Val() As String
    Dim Row_Wid() As Integer
    ''' <summary>
    ''' Unlike the arrays above, these are read with the grid position as index
    ''' (Row_InputYesNo(Row_Pos(i))), because Row_ConfigIntCol is given Row_Pos.
    ''' </summary>
    Dim Row_InputYesNo() As Integer
    Dim Row_inputEnter() As Integer
    Dim Row_inputMode() As Integer
    ''' <summary>
    ''' The grid always has exactly two columns: the title and the value.
    ''' </summary>
    Dim Grid_Col As Integer = 2
    Dim Grid_Items As Integer
    Dim Grid_RowHeight As Integer
    Dim Grid_FontName As String
    Dim Grid_FontSize As Decimal
    Dim wRoom_Cnt As Int16
    Dim wDepart_Cnt As Int16
    Dim wMaintenance_Cnt As Int16
    ''' <summary>
    ''' The working area is captured once, when the form object is created; only the width is used,
    ''' to right-align the form in Load.
    ''' </summary>
    Dim Sagyou_heigth As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Dim Sagyou_width As Integer = Screen.PrimaryScreen.WorkingArea.Width

    Public Sub New(departcode As String, RoomCode As String, RoomName As String)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' InitForm 等initializeCompponentの後で記述
        Set_DepartCode = departcode
        Set_RoomCode = RoomCode
        Set_RoomName = RoomName

    End Sub
    Private Sub RoomDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MonoGrid.Join(DataGridView1)
        Dim cCom As New DevClassLib.ClassCommon
        '-----Ｆｒｍ初期処理

        Me.ControlBox = False
        '==== ルーム変更の場合
        If Set_RoomCode <> "" Then
            Me.Text = "ルーム名変更"
            Set_Configname = "RoomMaintenance"
        Else
            Me.Text = "部署名変更"
            Set_Configname = "departMaintenance"
        End If

        cCom.All_load(Me, TxtName, "", "100", "", "", 0, 0, 0, 0, 0, 0, "")

        '---画面中央配置(天)
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = cMenu.Top + cMenu.Height - 40
            Me.Left = Sagyou_width - Me.Width - 2
        End If

        TxtName.Text = ""


        '---画面中央配置(横)
        Frm_InitialConfig()
        DataIn()
        MeisaiGrid_Disp()

        ' Cleared at each load, so "Delete" can only come from this showing of the dialog.
        ResultMode = ""
        Exit Sub
    End Sub

    ''' <summary>
    ''' Lays the buttons out right to left along the top. Pf_Close sits 20 pixels in from the right
    ''' edge, BtnOK sits 10 pixels left of it and BtnDelete sits 50 pixels left of BtnOK. Panel1 is
    ''' then sized from the grid as it is at this moment.
    ''' </summary>
    Private Sub Frm_InitialConfig()

        Pf_Close.Top = 1
        Pf_Close.Left = Me.Width - Pf_Close.Width - 20

        BtnOK.Top = Pf_Close.Top
        BtnOK.Left = Pf_Close.Left - BtnOK.Width - 10

        BtnDelete.Top = Pf_Close.Top
        BtnDelete.Left = BtnOK.Left - BtnDelete.Width - 50

        DataGridView1.Width = 560

        Panel1.Height = DataGridView1.Height + 100
        Panel1.Width = DataGridView1.Left + DataGridView1.Width + 20
        Panel1.BackColor = System.Drawing.Color.Beige

    End Sub
    ''' <summary>
    ''' Fills the record array for the current mode and the layout arrays from the config table. A
    ''' count of -1 means nothing was loaded, and later code checks wMaintenance_Cnt &gt;= 0 before
    ''' it uses the layout.
    ''' </summary>
    Private Sub DataIn()

        Dim cRoom As New ClassRoom
        Dim cDepart As New ClassDepart
        Dim cConf As New DevClassLib.ClassConfig
        Select Case Set_Configname
            '-------ルームマスタ読み込み
            Case "RoomMaintenance"
                wRoom_Cnt = -1

                cRoom.KeyD_Room.M02_DepartCode = Set_DepartCode
                ' Only the first three characters of the room code are used as the select key; a
                ' shorter code is used whole.
                cRoom.KeyD_Room.M02_RoomCode = Mid(Set_RoomCode, 1, 3)

                If cRoom.RoomSelect(11, cRoom.KeyD_Room) = "OK" Then
                    wRoom_Cnt = cRoom.GetRoom_Cnt()

                    ' ReDim with the count gives indices 0 to wRoom_Cnt, so a count of 0 still
                    ' holds one record. Only wRoom(0) is shown and edited later.
                    ReDim wRoom(wRoom_Cnt)

                    For i = 0 To wRoom_Cnt Step 1
                        wRoom(i) = cRoom.Get_Back_Room(i)
                    Next

                    '---ルーム変更の場合
                    If Set_RoomName <> "" Then
                        ' The passed name is appended to the trimmed stored name. For example, "A
                        ' " with Set_RoomName "-B" becomes "A-B".
                        wRoom(0).M02_RoomName = Trim(wRoom(0).M02_RoomName) & Set_RoomName
                    End If


                End If
                '-------部署マスタ読み込み
            Case "departMaintenance"
                wDepart_Cnt = -1

                cDepart.KeyD_Depart.M10_DepartCode = Set_DepartCode

                If cDepart.DepartSelect(12, "", "", "") = "OK" Then
                    wDepart_Cnt = cDepart.GetDepart_Cnt()
                    ReDim wDepart(wDepart_Cnt)
                    For i = 0 To wDepart_Cnt Step 1
                        wDepart(i) = cDepart.Get_Back_Depart(i)
                    Next
                End If
            Case Else
                wRoom_Cnt = -1
                wDepart_Cnt = -1

        End Select

        wMaintenance_Cnt = -1
        cConf.KeyD_Config.M90_configname = Set_Configname
        ' Any result other than "NG" counts as success here, whereas the master selects above need
        ' exactly "OK".
        If cConf.ConfigSelect(14, cConf.KeyD_Config, "") <> "NG" Then
            wMaintenance_Cnt = cConf.GetConfig_Cnt()
            ReDim wMaintenance(wMaintenance_Cnt)
            For i = 0 To wMaintenance_Cnt Step 1
                wMaintenance(i) = cConf.Get_Back_Config(i)
            Next
        End If

        If wMaintenance_Cnt >= 0 Then

            ' Each call spreads one config key ("No", "Col", "Wd" and so on) across all entries
            ' into its own Row_* array, so index i refers to the same config row in every array.
            cConf.Row_ConfigInt(Set_Configname, wMaintenance_Cnt, wMaintenance, "No", Row_Num, 0)
            cConf.Row_ConfigInt(Set_Configname, wMaintenance_Cnt, wMaintenance, "Col", Row_Pos, 0)
            cConf.Row_ConfigInt(Set_Configname, wMaintenance_Cnt, wMaintenance, "Wd", Row_Wid, 0)
            cConf.Row_ConfigInt(Set_Configname, wMaintenance_Cnt, wMaintenance, "使用", Row_Use, 0)

            cConf.Row_ConfigStr(Set_Configname, wMaintenance_Cnt, wMaintenance, "Ttl", Row_Ttl, 0)
            cConf.Row_ConfigStr(Set_Configname, wMaintenance_Cnt, wMaintenance, "値", Row_Val, 0)
            cConf.Row_ConfigIntCol(Set_Configname, wMaintenance_Cnt, wMaintenance, "入力", Row_Pos, Row_InputYesNo, 0)
            cConf.Row_ConfigIntCol(Set_Configname, wMaintenance_Cnt, wMaintenance, "Ent", Row_Pos, Row_inputEnter, 0)
            cConf.Row_ConfigIntCol(Set_Configname, wMaintenance_Cnt, wMaintenance, "Mode", Row_Pos, Row_inputMode, 0)

            '---明細初期値(項目出力位置)
            cConf.ConfigInt(Set_Configname, wMaintenance_Cnt, wMaintenance, "明細行数", 25, Grid_Items, 0)
            cConf.ConfigInt(Set_Configname, wMaintenance_Cnt, wMaintenance, "明細行高さ", 21, Grid_RowHeight, 0)
            cConf.ConfigStr(Set_Configname, wMaintenance_Cnt, wMaintenance, "FontName", "MS Gothic", Grid_FontName, 0)
            cConf.ConfigDec(Set_Configname, wMaintenance_Cnt, wMaintenance, "FontSize", 9.75D, Grid_FontSize, 0)

            ' Grid_Items ends up holding the value computed by Row_Count from Row_Use and Row_Pos,
            ' which replaces the "明細行数" value read just above.
            Grid_Items = cConf.Row_Count(Row_Use, Row_Pos, wMaintenance_Cnt)
        End If
        cRoom = Nothing
        cDepart = Nothing
        cConf = Nothing

        Exit Sub
    End Sub
    ''' <summary>
    ''' Builds the grid in a fixed order: style, then two columns, then 100 read-only rows, then the
    ''' configured rows filled and opened for input. Finally the rows are trimmed and the grid is
    ''' sized. It stays hidden until the end, so the user never sees the partly built grid.
    ''' </summary>
    Private Sub MeisaiGrid_Disp()
        Dim i As Integer
        Dim j As Integer
        Dim wRow As Integer

        DataGridView1.Visible = False
        DataGridView1.RowHeadersVisible = False
        DataGridView1.EnableHeadersVisualStyles = False

        DataGridView1.ColumnHeadersDefaultCellStyle.BackColor = Color.LightGreen


        '20220812 追記
        DataGridView1.DefaultCellStyle.SelectionBackColor = Color.White
        DataGridView1.DefaultCellStyle.SelectionForeColor = Color.Black

        ' Setting ColumnCount creates Columns(0) and Columns(1), which the width and header lines
        ' below need.
        DataGridView1.ColumnCount = Grid_Col


        DataGridView1.Columns(0).Width = 150
        DataGridView1.Columns(1).Width = 410

        DataGridView1.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter


        DataGridView1.Columns(0).HeaderText = "マスタ項目名"
        DataGridView1.Columns(1).HeaderText = "項目設定値"

        '---行の高さ＆フォント設定
        DataGridView1.Font = New Font(Grid_FontName, Convert.ToSingle(Grid_FontSize))

        DataGridView1.AllowUserToDeleteRows = False
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToResizeRows = False

        For Each Column As DataGridViewColumn In DataGridView1.Columns
            Column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ' 100 rows are created up front, so any Row_Pos from 1 to 100 can be addressed before the
        ' count is cut back at the end.
        DataGridView1.RowCount = 100
        ' Mono makes (0,0) current when the rows are added, and CellEnter starts editing it while
        ' it is still empty and not yet read-only; the edit is closed before the cells are filled,
        ' or its empty editor covers the first title.
        DataGridView1.CurrentCell = Nothing

        '---行編集、全クリア
        For j = 0 To DataGridView1.RowCount - 1 Step 1
            DataGridView1(0, j).ReadOnly = True
            DataGridView1(1, j).ReadOnly = True
        Next

        wRow = 0
        ' The loop starts at 1, so config entry 0 is never shown; an empty config (count -1) runs
        ' no passes.
        For i = 1 To wMaintenance_Cnt Step 1
            '---指定行部分の初期化(入力項目)
            If Row_Use(i) = 1 Then
                ' Row_Pos is 1-based, so position 3 is grid row index 2; this is why every cell
                ' address here subtracts 1.
                DataGridView1.Rows(Row_Pos(i) - 1).Height = Grid_RowHeight

                DataGridView1(0, Row_Pos(i) - 1).Value = Row_Ttl(i)

                '---明細(項目)編集
                Call Grid_Meisai(wRow, Row_Pos(i), Row_Num(i))

                '---入力不可
                DataGridView1(0, Row_Pos(i) - 1).Style.BackColor = Color.LightGray

                DataGridView1(1, Row_Pos(i) - 1).Style.BackColor = Color.White
                '---入力可
                If Row_InputYesNo(Row_Pos(i)) = 1 Then
                    DataGridView1(1, Row_Pos(i) - 1).ReadOnly = False

                    DataGridView1(0, Row_Pos(i) - 1).Style.BackColor = Color.LightGray

                    DataGridView1(1, Row_Pos(i) - 1).Style.BackColor = Color.Yellow

                End If

                '---固定長行の場合は、行数カウントしない。
                '---2019/02/05追加
                If wRow < Row_Pos(i) Then
                    wRow = Row_Pos(i)
                End If
            End If
        Next
        ' Cuts the grid down to the highest used position, dropping the unused rows of the 100.
        DataGridView1.RowCount = wRow

        ' The height uses RowTemplate.Height, not Grid_RowHeight. For example, a 23-pixel header,
        ' 22-pixel template rows and wRow 4 give 23 + 88 + 10 = 121.
        DataGridView1.Height = DataGridView1.ColumnHeadersHeight + (wRow * DataGridView1.RowTemplate.Height) + 10

        ' 150 + 410 + 10 = 570, which replaces the 560 set in Frm_InitialConfig.
        DataGridView1.Width = DataGridView1.Columns(0).Width + DataGridView1.Columns(1).Width + 10

        DataGridView1.Visible = True
        DataGridView1.Focus()
    End Sub
    ''' <summary>
    ''' Writes one record field into column 1 of grid row iRow - 1, choosing the field by its number
    ''' iNum. A field number with no Case leaves the cell empty. The numbering must match the one
    ''' PF_OK uses, or values would be written back into the wrong fields.
    ''' </summary>
    Private Sub Grid_Meisai(wRow As Integer, iRow As Integer, iNum As Integer)
        Select Case Set_Configname
            Case "RoomMaintenance"
                With wRoom(0)
                    Select Case iNum
                        Case 1
                            DataGridView1(1, iRow - 1).Value = .M02_delflg.Trim
                        Case 2
                            DataGridView1(1, iRow - 1).Value = .M02_DepartCode.Trim
                        Case 3
                            DataGridView1(1, iRow - 1).Value = .M02_RoomCode.Trim
                        Case 4
                            DataGridView1(1, iRow - 1).Value = Trim(.M02_RoomName)
                        Case 5
                            DataGridView1(1, iRow - 1).Value = .M02_line
                        Case 6
                            DataGridView1(1, iRow - 1).Value = .M02_RoomLeft
                        Case 7
                            DataGridView1(1, iRow - 1).Value = .M02_RoomLeftWid
                        Case 8
                            DataGridView1(1, iRow - 1).Value = .M02_RoomWidth
                        Case 9
                            DataGridView1(1, iRow - 1).Value = .M02_RoomTop
                        Case 10
                            DataGridView1(1, iRow - 1).Value = .M02_RoomTopHig
                        Case 11
                            DataGridView1(1, iRow - 1).Value = .M02_RoomHeigth
                        Case 12
                            DataGridView1(1, iRow - 1).Value = Trim(.M02_remarks)
                        ' Field numbers 13 to 32 map onto M02_yobi(1) to M02_yobi(20); for
                        ' example, 13 - 12 = 1 and 32 - 12 = 20.
                        Case 13 To 32
                            DataGridView1(1, iRow - 1).Value = .M02_yobi(iNum - 12).Trim
                        Case 33
                            DataGridView1(1, iRow - 1).Value = .M02_adddate.Trim
                        Case 34
                            DataGridView1(1, iRow - 1).Value = .M02_addid.Trim
                        Case 35
                            DataGridView1(1, iRow - 1).Value = .M02_addterminal.Trim
                        Case 36
                            DataGridView1(1, iRow - 1).Value = .M02_updatedate.Trim
                        Case 37
                            DataGridView1(1, iRow - 1).Value = .M02_updateid.Trim
                        Case 38
                            DataGridView1(1, iRow - 1).Value = .M02_updateterminal.Trim

                    End Select

                End With
            Case "departMaintenance"
                With wDepart(0)
                    Select Case iNum
                        Case 1
                            DataGridView1(1, iRow - 1).Value = .M10_delflg.Trim
                        Case 2
                            DataGridView1(1, iRow - 1).Value = .M10_DepartLock.Trim
                        Case 3
                            DataGridView1(1, iRow - 1).Value = .M10_DepartCode.Trim
                        Case 4
                            DataGridView1(1, iRow - 1).Value = .M10_DepartName.Trim
                        Case 5
                            DataGridView1(1, iRow - 1).Value = .M10_shortName1.Trim
                        Case 6
                            DataGridView1(1, iRow - 1).Value = .M10_shortName2.Trim
                        Case 7
                            DataGridView1(1, iRow - 1).Value = .M10_shortName3.Trim
                        Case 8
                            DataGridView1(1, iRow - 1).Value = .M10_Line
                        Case 9
                            DataGridView1(1, iRow - 1).Value = .M10_DiagramAddress.Trim

                        Case 10
                            DataGridView1(1, iRow - 1).Value = .M10_Remarks.Trim
                        Case 11
                            DataGridView1(1, iRow - 1).Value = .M10_yobi1.Trim
                        Case 12
                            DataGridView1(1, iRow - 1).Value = .M10_yobi2.Trim
                        Case 13
                            DataGridView1(1, iRow - 1).Value = .M10_yobi3.Trim
                        Case 14
                            DataGridView1(1, iRow - 1).Value = .M10_yobi4.Trim
                        Case 15
                            DataGridView1(1, iRow - 1).Value = .M10_yobi5.Trim
                        Case 16
                            DataGridView1(1, iRow - 1).Value = .M10_yobi6.Trim
                        Case 17
                            DataGridView1(1, iRow - 1).Value = .M10_yobi7.Trim
                        Case 18
                            DataGridView1(1, iRow - 1).Value = .M10_yobi8.Trim
                        Case 19
                            DataGridView1(1, iRow - 1).Value = .M10_adddate.Trim
                        Case 20
                            DataGridView1(1, iRow - 1).Value = .M10_addid.Trim

                        Case 21
                            DataGridView1(1, iRow - 1).Value = .M10_addterminal.Trim
                        Case 22
                            DataGridView1(1, iRow - 1).Value = .M10_updatedate.Trim
                        Case 23
                            DataGridView1(1, iRow - 1).Value = .M10_updateid
                        Case 24
                            DataGridView1(1, iRow - 1).Value = .M10_updateterminal.Trim
                    End Select

                End With
        End Select


    End Sub
    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click

        PF_OK()

        Exit Sub
    End Sub

    ''' <summary>
    ''' Copies wRoom(0) or wDepart(0) into Data_Room or Data_Depart and overwrites only the rows
    ''' that are both shown and editable, using the field numbers of Grid_Meisai. It then opens the
    ''' record for update, stamps it and saves it. If the open does not return "OK", the dialog
    ''' stays open and nothing is saved.
    ''' </summary>
    Private Sub PF_OK()

        Dim cRoom As ClassRoom
        Dim cDepart As ClassDepart
        Select Case Set_Configname
            Case "RoomMaintenance"
                Data_Room = wRoom(0)

                For i = 1 To wMaintenance_Cnt Step 1
                    '---指定行部分の初期化(入力項目)
                    If Row_Use(i) = 1 Then
                        '---入力可
                        If Row_InputYesNo(Row_Pos(i)) = 1 Then
                            With Data_Room
                                Select Case Row_Num(i)
                                    Case 1
                                        .M02_delflg = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 2
                                        .M02_DepartCode = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 3
                                        .M02_RoomCode = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 4
                                        .M02_RoomName = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 5
                                        ' A numeric field takes the cell value only when IsNumeric
                                        ' accepts it. Other input is ignored silently, and the
                                        ' value loaded by DataIn is kept.
                                        If IsNumeric(DataGridView1(1, Row_Pos(i) - 1).Value) Then
                                            .M02_line = DataGridView1(1, Row_Pos(i) - 1).Value
                                        End If
                                    Case 6
                                        If IsNumeric(DataGridView1(1, Row_Pos(i) - 1).Value) Then
                                            .M02_RoomLeft = DataGridView1(1, Row_Pos(i) - 1).Value
                                        End If
                                    Case 7
                                        If IsNumeric(DataGridView1(1, Row_Pos(i) - 1).Value) Then
                                            .M02_RoomLeftWid = DataGridView1(1, Row_Pos(i) - 1).Value
                                        End If
                                    Case 8
                                        If IsNumeric(DataGridView1(1, Row_Pos(i) - 1).Value) Then
                                            .M02_RoomWidth = DataGridView1(1, Row_Pos(i) - 1).Value
                                        End If
                                    Case 9
                                        If IsNumeric(DataGridView1(1, Row_Pos(i) - 1).Value) Then
                                            .M02_RoomTop = DataGridView1(1, Row_Pos(i) - 1).Value
                                        End If
                                    Case 10
                                        If IsNumeric(DataGridView1(1, Row_Pos(i) - 1).Value) Then
                                            .M02_RoomTopHig = DataGridView1(1, Row_Pos(i) - 1).Value
                                        End If
                                    Case 11
                                        If IsNumeric(DataGridView1(1, Row_Pos(i) - 1).Value) Then
                                            .M02_RoomHeigth = DataGridView1(1, Row_Pos(i) - 1).Value
                                        End If
                                    Case 12
                                        .M02_remarks = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    ' This is the reverse of the display mapping: field number 13
                                    ' writes M02_yobi(1).
                                    Case 13 To 32
                                        .M02_yobi(Row_Num(i) - 12) = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 33
                                        .M02_adddate = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 34
                                        .M02_addid = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 35
                                        .M02_addterminal = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 36
                                        .M02_updatedate = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 37
                                        .M02_updateid = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 38
                                        .M02_updateterminal = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                End Select
                            End With
                        End If
                    End If
                Next

                cRoom = New ClassRoom
                ' The update is keyed by the constructor's department and room codes, not by codes
                ' edited in the grid.
                If cRoom.RoomUpdate_Open(Set_DepartCode, Set_RoomCode, lobjrs) = "OK" Then
                    ' These stamps come after the grid loop, so they replace any values typed into
                    ' the update date, user or terminal rows.
                    Data_Room.M02_updatedate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                    Data_Room.M02_updateid = cDevArrange.UserCode
                    Data_Room.M02_updateterminal = System.Net.Dns.GetHostName()
                    cRoom.RoomUpdate(Data_Room, lobjrs)
                    Me.Close()
                    cRoomDialog = Nothing
                End If
                cRoom = Nothing
            Case "departMaintenance"

                Data_Depart = wDepart(0)

                For i = 1 To wMaintenance_Cnt Step 1
                    '---指定行部分の初期化(入力項目)
                    If Row_Use(i) = 1 Then
                        '---入力可
                        If Row_InputYesNo(Row_Pos(i)) = 1 Then
                            With Data_Depart
                                Select Case Row_Num(i)
                                    Case 1
                                        .M10_delflg = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 2
                                        .M10_DepartLock = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 3
                                        .M10_DepartCode = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 4
                                        .M10_DepartName = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 5
                                        .M10_shortName1 = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 6
                                        .M10_shortName2 = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 7
                                        .M10_shortName3 = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 8
                                        If IsNumeric(DataGridView1(1, Row_Pos(i) - 1).Value) Then
                                            .M10_Line = DataGridView1(1, Row_Pos(i) - 1).Value
                                        End If
                                    Case 9
                                        .M10_DiagramAddress = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 10
                                        .M10_Remarks = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 11
                                        .M10_yobi1 = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 12
                                        .M10_yobi2 = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 13
                                        .M10_yobi3 = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 14
                                        .M10_yobi4 = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 15
                                        .M10_yobi5 = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 16
                                        .M10_yobi6 = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 17
                                        .M10_yobi7 = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 18
                                        .M10_yobi8 = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)

                                    Case 19
                                        .M10_adddate = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 20
                                        .M10_addid = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 21
                                        .M10_addterminal = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 22
                                        .M10_updatedate = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 23
                                        .M10_updateid = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                    Case 24
                                        .M10_updateterminal = Trim(DataGridView1(1, Row_Pos(i) - 1).Value)
                                End Select
                            End With
                        End If
                    End If
                Next

                cDepart = New ClassDepart
                ' The department update is keyed by Set_DepartCode alone.
                If cDepart.DepartUpdate_Open(Set_DepartCode, lobjrs) = "OK" Then
                    Data_Depart.M10_updatedate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                    Data_Depart.M10_updateid = cDevArrange.UserCode
                    Data_Depart.M10_updateterminal = System.Net.Dns.GetHostName()

                    cDepart.DepartUpdate(Data_Depart, lobjrs)
                    Me.Close()
                    cRoomDialog = Nothing
                End If
                cDepart = Nothing
        End Select

        Exit Sub
    End Sub


    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        Dim cCommon As New DevClassLib.ClassCommon


        ' TxtName.Text, which Load cleared, is passed to All_UNload before the form closes;
        ' ResultMode stays "".
        cCommon.All_UNload(Me, "Close", TxtName.Text, "", 0, 0, 0, 0, 0, 0, "")

        Me.Close()
        cRoomDialog = Nothing
    End Sub

    ''' <summary>
    ''' Both branches ask for confirmation first; Cancel leaves the dialog open with no changes.
    ''' ResultMode is set to "Delete" only on the paths that close the form.
    ''' </summary>
    Private Sub BtnDelete_Click(sender As Object, e As EventArgs) Handles BtnDelete.Click
        Select Case Set_Configname
            Case "RoomMaintenance"
                Dim cRoom As New ClassRoom

                If MsgBox("ルームコード「" & Set_RoomCode & "」のルームを削除します。" & vbNewLine _
                          & "削除すると元の状態に戻すことはできません。", vbOKCancel) = vbCancel Then
                    Exit Sub
                End If
                '------ルームの場合
                If cRoom.RoomDelete(Set_DepartCode, Set_RoomCode) = "NG" Then
                    MsgBox("ルームマスタの削除ができませんでした。")
                    Exit Sub
                Else
                    ResultMode = "Delete"
                    Me.Close()
                End If
            Case "departMaintenance"
                Dim cDepart As New ClassDepart
                Dim cRoom As New ClassRoom
                ' Within this branch the name cDevArrange refers to this new local ClassDevArrange
                ' object, not to the cDevArrange used in PF_OK.
                Dim cDevArrange As New ClassDevArrange

                If MsgBox("部署コード「" & Set_DepartCode & "」の部署および部署内のルーム、端末情報を削除します。" & vbNewLine _
                          & "削除すると元の状態に戻すことはできません。", vbOKCancel) = vbCancel Then
                    Exit Sub
                End If
                '------部署の場合
                If cDepart.DepartDelete(Set_DepartCode) = "NG" Then
                    MsgBox("部署マスタの削除ができませんでした。")
                    Exit Sub
                End If

                ' An empty room code is passed here, in contrast to the single-room delete above.
                If cRoom.RoomDelete(Set_DepartCode, "") = "NG" Then
                    MsgBox("ルームマスタの削除ができませんでした。")
                End If

                If cDevArrange.DepartDeviceDelete(Set_DepartCode) = "NG" Then
                    MsgBox("端末配置マスタの削除ができませんでした。")
                End If

                ResultMode = "Delete"
                Me.Close()

        End Select

    End Sub

    ''' <summary>
    ''' Entering a read-only cell sends Tab, so focus moves on to the next cell. Entering an
    ''' editable cell turns the IME on and starts editing at once, with the text left unselected.
    ''' </summary>
    Private Sub DataGridView1_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellEnter
        Dim cell = DirectCast(sender, DataGridView).Rows(e.RowIndex).Cells(e.ColumnIndex)
        If Not cell Is Nothing AndAlso cell.ReadOnly Then
            SendKeys.Send("{TAB}")
            cell.Selected = False
            Return
        End If

        '---半角英数でtextstyleがフリキのため
        DataGridView1.ImeMode = ImeMode.[On]
        DataGridView1.CurrentCell = DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex)
        DataGridView1.BeginEdit(False)

    End Sub

    ''' <summary>
    ''' Checks only a cell that has been changed. Text longer than 50 characters shows a message and
    ''' cancels, so the editor stays open until the text is shortened; exactly 50 is accepted.
    ''' </summary>
    Private Sub DataGridView1_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        ' AllowUserToAddRows is False, so there is no new row and this test is always true for a
        ' real row.
        If e.RowIndex <> dgv.NewRowIndex Then
            If dgv.IsCurrentCellDirty Then

                '---桁チェック
                If e.FormattedValue.ToString.Length > 50 Then
                    MsgBox("入力文字数が制限を超えています")
                    e.Cancel = True

                    Exit Sub
                End If
            End If
        End If
    End Sub

    Private Sub DataGridView1_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles DataGridView1.PreviewKeyDown
        ' ProcessKey is the key code reported while the IME is composing. Starting the edit here
        ' with select-all lets the composed text replace the cell's contents.
        If e.KeyCode = Keys.ProcessKey Then

            DataGridView1.BeginEdit(True)
        End If
    End Sub

    Private Sub DataGridView1_RowPrePaint(sender As Object, e As DataGridViewRowPrePaintEventArgs) Handles DataGridView1.RowPrePaint
        ' Removes the focus rectangle from row painting; together with the white selection
        ' colours, the current cell shows no visible marker.
        e.PaintParts = e.PaintParts And Not DataGridViewPaintParts.Focus
    End Sub

    ''' <summary>
    ''' Runs again when the user leaves a changed row. It applies the same 50-character limit to the
    ''' value column, so a value committed without passing CellValidating is still caught.
    ''' </summary>
    Private Sub DataGridView1_RowValidating(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGridView1.RowValidating
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        If e.RowIndex <> dgv.NewRowIndex Then
            If dgv.IsCurrentRowDirty Then

                '---桁チェック
                If Convert.ToString(dgv.Rows(e.RowIndex).Cells(1).Value).Length > 50 Then
                    MsgBox("入力文字数が制限を超えています")
                    e.Cancel = True

                    Exit Sub
                End If
            End If
        End If
    End Sub
End Class
