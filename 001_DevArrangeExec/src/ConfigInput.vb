' Shows the configuration master records selected for the current process in an editable grid, and
' writes each edited row back through DevClassLib.ClassConfig. On load, DataIn reads the field
' list, builds the 1-based column arrays and calls ConfigIn to fill the record array wConfig.
' MeisaiGrid_Disp then draws one grid row per record, with a hidden last column holding that
' record's index in wConfig. When the user leaves an edited row, RowValidating copies every
' editable cell into Data_Config through Set_Meisai and saves it. FLoad_sw stops the scaling combo
' from rebuilding the grid until loading is finished, and r_scale holds the chosen percentage for
' the font and the unload call.
Imports System.Net.Dns

Public Class ConfigInput
    '---------------------------------------------------------
    '定数定義
    '---------------------------------------------------------
    Private HiKg As String
    Private HiKan As String
    Private cnn As ADODB.Connection
    ''' <summary>
    ''' Recordset handed to both ConfigUpdate_Open and ConfigUpdate in RowValidating, so the same
    ''' object carries from the open check into the save.
    ''' </summary>
    Private lobjDevice As New ADODB.Recordset
    Private lstrSQL As String
    '---------------------------------------------------------
    '変数定義
    '---------------------------------------------------------
    Private FLoad_sw As String = "On"                 'ロード中スイッチ
    ''' <summary>
    ''' Chooses ConfigIn's branch: "Off" copies every selected record, and any other value keeps
    ''' only records whose name appears in wConfigname.
    ''' </summary>
    Private Search_sw As String = "Off"                 '検索中スイッチ
    ''' <summary>
    ''' Display scale as percentage text; it starts as "100", but after a combo change it holds item
    ''' text such as "120%", which Val in MeisaiGrid_Disp still reads as 120.
    ''' </summary>
    Private r_scale As String = "100"
    Private Set_UserCode As String
    Private Set_Process As String
    Private Set_Name As String
    ''' <summary>
    ''' Working-area size is read once, when the form object is created; Me_Load and
    ''' Frm_InitialConfig limit the form width against it.
    ''' </summary>
    Private Sagyou_heigth As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Private Sagyou_width As Integer = Screen.PrimaryScreen.WorkingArea.Width
    '
    '
    '明細行部分
    Private MeisaiCol_ArrangeCode As Integer
    ''' <summary>
    ''' Column arrays are indexed by 1-based column position, so slot 0 is unused; DataIn sizes them
    ''' to wConfigField_Cnt + 2 elements.
    ''' </summary>
    Private MeisaiCol_Num() As Integer
    Private MeisaiCol_Pos() As Integer
    Private MeisaiCol_Use() As Integer
    Private MeisaiCol_Ttl() As String
    Private MeisaiCol_Val() As String
    Private MeisaiCol_wid() As Integer
    Private MeisaiCol_InputYesNo() As Integer    '0:表示のみ   1:表示及び入力
    Private MeisaiCol_inputEnter() As Integer    '0:ENTER時

    Private MeisaiCol_inputMode() As Integer     '0:全角 1:半角
    ''' <summary>
    ''' Grid index of the hidden, read-only column that stores each row's wConfig index; it sits
    ''' right after the last field column.
    ''' </summary>
    Private MeisaiGrid_Col As Integer             '利用者コード部分
    Private MeisaiGrid_Items As Integer           '明細グリッドの行数
    Private MeisaiGrid_RowHeight As Integer       '明細グリッドの行高
    Private MeisaiGrid_FontName As String         '明細グリッドのフォント
    Private MeisaiGrid_FontSize As Decimal
    Private Form_Height As Integer
    Private Form_Width As Integer
    '                                            '明細グリッドのフォントサイズ
    Private wSetData(99) As String

    ''' <summary>
    ''' Highest valid index into wConfig, not a count; after filtering, -1 means no record matched,
    ''' which Me_Load treats as no data.
    ''' </summary>
    Private wConfig_Cnt As Int16
    Private wConfigField() As String
    Private wConfigField_Cnt As Int16
    Private wConfigname() As String
    Private wConfigname_Cnt As Int16

    Private StartDir As String
    Private ProcName As String           '編集元プロシージャ計算
    '
    '
    Private 利用者CD As String
    '
    '---------------------------------------------------------
    '定数定義
    '---------------------------------------------------------
    Private Const 位置中央 As Integer = -4108
    Private wDataGridView As DataGridView

    ''' <summary>
    ''' Only stores the caller's values: ParaTitle is not kept, Set_Process later becomes the record
    ''' key in ConfigIn, and Set_Name is shown in the label.
    ''' </summary>
    Public Sub New(Optional ByVal ParaTitle As String = "", Optional ByVal ParaUser As String = "",
                   Optional ByVal ParaProcess As String = "", Optional ByVal ParaName As String = "")
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        Set_UserCode = ParaUser
        Set_Process = ParaProcess
        Set_Name = ParaName
    End Sub
    ''' <summary>
    ''' The form stays hidden while it is styled, sized and filled, and is shown only after the grid
    ''' holds data.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MonoGrid.Join(MeisaiGridView)
        Dim cClsCom As New DevClassLib.ClassCommon
        Dim cClsDev As New DevClassLib.ClassDepart
        '
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Me.Visible = False
        Me.ControlBox = False
        Me.MaximizeBox = False               '最大化ボタン
        Me.Text = "設定マスタ保守"
        '
        Lbl_設定名.Text = "設定名：" & Set_Name
        r_scale = "100"
        '
        '外観色設定
        cClsCom.All_load(Me, TextBox1, "", r_scale, "", "", 0, 0, 0, 0, 0, 0, "")
        '
        If Me.Top = -1 And Me.Left = -1 Then
            ' Top and Left of -1 are taken as not yet placed; the form is then put below cMenu and
            ' stretched to the right edge of the working area.
            Me.Top = cMenu.Top + cMenu.Height - 40
            Me.Left = 120
            Me.Width = Sagyou_width - Me.Left
        End If
        '
        '表示倍率コンボボックスセット
        Cmb_DispScaling.Items.Clear()
        Dim sCnt As Integer
        ' Sixteen entries from 50% to 200% in steps of 10; for example, sCnt 7 gives 7*10+50 =
        ' "120%".
        For sCnt = 0 To 15
            Cmb_DispScaling.Items.Add(Trim((sCnt * 10) + 50) & "%")
        Next
        ' Any SelectedIndexChanged raised here is ignored because FLoad_sw is still "On".
        Cmb_DispScaling.Text = r_scale
        '
        Call Frm_InitialConfig()
        '
        'データセットアップ
        Search_sw = "Off"
        ' DataIn must run before MeisaiGrid_Disp: it sets the column arrays, MeisaiGrid_Col, the
        ' font, the minimum size and the record array the grid is drawn from.
        Call DataIn()
        ' With no record, the form closes and clears the shared cConfigInput reference before any
        ' grid is drawn.
        If wConfig_Cnt < 0 Then
            MsgBox("設定データがありません。処理を終了します。", MsgBoxStyle.OkOnly, "設定データエラー")
            Me.Close()
            cConfigInput = Nothing
            Exit Sub
        End If
        '
        Call MeisaiGrid_Disp("On")
        ' From here on, scale changes in the combo rebuild the grid.
        FLoad_sw = "Off"
        '
        Me.Visible = True
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Keeps the width two pixels under the working area, then lays out the controls again; called
    ''' on load, after each user resize and after a scale change.
    ''' </summary>
    Private Sub Frm_InitialConfig()
        '
        If Me.Width > Sagyou_width Then
            Me.Width = Sagyou_width - 2
        End If
        '
        Call Frm_Resize()
        '
    End Sub
    ''' <summary>
    ''' Positions controls from the current form size: the grid sits 5 px from the left, is 25 px
    ''' narrower than the form and ends 45 px above its bottom, so a 1000x500 form with a 30 px
    ''' button gives a grid at top 35, 975 wide and 420 high.
    ''' </summary>
    Private Sub Frm_Resize()
        MeisaiGridView.Visible = False
        ' Form_Height and Form_Width come from DataIn, so on the first call from Me_Load, which
        ' runs before DataIn, they are still 0 and no minimum applies.
        If Me.Height < Form_Height Then
            Me.Height = Form_Height
        End If
        '
        If Me.Width < Form_Width Then
            Me.Width = Form_Width
        End If
        '
        Cmb_DispScaling.Top = 8
        Cmb_DispScaling.Left = 5
        MeisaiGridView.Top = Pf_Close.Height + 5
        MeisaiGridView.Height = Me.Height - MeisaiGridView.Top - 45
        MeisaiGridView.Visible = True
        MeisaiGridView.Left = 5
        MeisaiGridView.Width = Me.Width - 25
        '
        Pf_Close.Top = 1
        Pf_Close.Left = Me.Width - Pf_Close.Width - 20
        '
        Pf_ReDisp.Top = 1
        ' The reload button's offset is computed from Pf_Close.Width, one width plus 20 px to the
        ' left of the close button.
        Pf_ReDisp.Left = Pf_Close.Left - Pf_Close.Width - 20
        MeisaiGridView.Visible = True
    End Sub
    ''' <summary>
    ''' Lays out again only when a drag ends, not on every intermediate size.
    ''' </summary>
    Private Sub Me_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        '
        Call Frm_InitialConfig()
        '
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' w_syori "On" rebuilds columns, font and row rules before the rows are filled; any other
    ''' value keeps the existing columns and only refills rows, as Pf_ReDisp does after reloading.
    ''' </summary>
    Private Sub MeisaiGrid_Disp(ByVal w_syori As String)
        '
        Dim RowCnt As Integer
        Dim iCol As Integer
        '
        For RowCnt = 0 To 99
            ' Clears the buffer Data_Set fills, so slots past a record's last field read as empty.
            wSetData(RowCnt) = ""
        Next
        '
        '
        'データグリッドがOnなら、データグリッドを新規作成する。
        '
        If (w_syori = "On") Then
            ' Hidden while rebuilding; the font set below scales 9.75 by the percentage, so
            ' r_scale "120%" gives Val 120 and an 11.7 point font.
            MeisaiGridView.Visible = False
            MeisaiGridView.AllowUserToDeleteRows = False
            MeisaiGridView.Columns.Clear()
            MeisaiGridView.Rows.Clear()
            MeisaiGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            MeisaiGridView.RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
            ' One column per field plus the hidden index column: with wConfigField_Cnt = 3 the
            ' fields use columns 0 to 3 and the index column is 4, five in all.
            MeisaiGridView.ColumnCount = MeisaiGrid_Col + 1                           'Grid列数を設定
            '
            For iCol = 1 To wConfigField_Cnt + 1
                If iCol = 1 Then
                    ' MeisaiCol_Pos is 1-based, hence the -1; the first field column is wider than
                    ' the others.
                    MeisaiGridView.Columns(MeisaiCol_Pos(iCol) - 1).Width = 150      'OK
                Else
                    MeisaiGridView.Columns(MeisaiCol_Pos(iCol) - 1).Width = 100      'OK
                End If
                '
                MeisaiGridView.Columns(MeisaiCol_Pos(iCol) - 1).HeaderText = MeisaiCol_Ttl(iCol)
            Next
            '
            MeisaiGridView.Font = New Font(MeisaiGrid_FontName, MeisaiGrid_FontSize * (Val(r_scale) / 100))    '表示倍率を掛ける
            '
            MeisaiGridView.AllowUserToDeleteRows = False       '行削除を不可に変更
            MeisaiGridView.AllowUserToAddRows = False          '行追加を不可に変更
            MeisaiGridView.AllowUserToResizeRows = True        '行サイズ変更を可に変更
            MeisaiGridView.MultiSelect = False
            '
        End If
        '
        'データグリッドに利用者数の行追加
        MeisaiGridView.RowCount = 999
        ' Mono makes (0,0) current when rows are added, and CellEnter starts editing it while it is
        ' still empty; the edit is closed before the cells are filled, or it would later commit "".
        MeisaiGridView.CurrentCell = Nothing
        ' Hiding keeps the index out of view, and ReadOnly makes RowValidating skip this column
        ' when copying cells back.
        MeisaiGridView.Columns(MeisaiGrid_Col).Visible = False
        MeisaiGridView.Columns(MeisaiGrid_Col).ReadOnly = True
        '
        Dim oRow As Integer
        Dim oGrid As Integer
        '
        oGrid = 0
        ' Grid row oGrid shows record oRow, and the two advance together, so rows appear in
        ' wConfig order.
        For oRow = 0 To wConfig_Cnt    '利用者"
            For iCol = 1 To wConfigField_Cnt + 1             'フォーム毎
                ' Each cell takes the field numbered by MeisaiCol_Num for that position.
                MeisaiGrid_Meisai(oGrid, MeisaiCol_Pos(iCol), MeisaiCol_Num(iCol), oRow)
                ' Stores the record index that RowValidating later uses to look up wConfig for
                ' this row.
                MeisaiGridView.Item(MeisaiGrid_Col, oGrid).Value = oRow
            Next
            oGrid = oGrid + 1
        Next
        '
        MeisaiGridView.RowCount = oGrid
        '
        If (w_syori = "On") Then
            ' Only the rebuild path hid the grid, so only that path shows it again.
            MeisaiGridView.Visible = True
        End If
        '
        MeisaiGridView.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        ' Displayed rows grow to fit wrapped cell text; the header row is not resized.
        MeisaiGridView.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
        '
        MeisaiGridView.CurrentCell = Nothing                               'OnLoad時に１件目が反転するのを防止
        Pf_Close.Focus()                                                   '閉じるボタンにフォーカスを設定する
    End Sub
    ''' <summary>
    ''' Fills one cell: Data_Set spreads record iConfig into wSetData, and the cell at 0-based
    ''' column iCol - 1 receives slot iNum - 1, so iCol 3 and iNum 3 show wSetData(2), the record's
    ''' M90_value.
    ''' </summary>
    Private Sub MeisaiGrid_Meisai(ByVal iRow As Integer, ByVal iCol As Integer, ByVal iNum As Integer, ByVal iConfig As Integer)
        Dim w_data As DevClassLib.ClassConfig.TYPE_Config
        '   明細レコードの設定
        '       iRow     : グリッドRowｶｳﾝﾀ
        '       iCol     : グリッドColumｶｳﾝﾀ
        '       iNum     : 対応付け番号
        '
        'データグリッドに明細設定
        '
        w_data = wConfig(iConfig)
        ' Data_Set runs for every cell, so wSetData always holds the record being drawn.
        Call Data_Set(iConfig)
        MeisaiGridView.Item(iCol - 1, iRow).Value = wSetData(iNum - 1)
    End Sub
    ''' <summary>
    ''' Maps a record onto wSetData slots 0 to 61 in a fixed order; slot s appears in the column at
    ''' position s + 1, and Set_Meisai must follow the same order to write an edit back to the right
    ''' field.
    ''' </summary>
    Private Sub Data_Set(ByVal iConfig As Integer)
        With wConfig(iConfig)
            wSetData(0) = .M90_configname
            wSetData(1) = .M90_number
            wSetData(2) = .M90_value
            wSetData(3) = .M90_remarks
            wSetData(4) = .M90_yobi1
            wSetData(5) = .M90_yobi2
            wSetData(6) = .M90_yobi3
            wSetData(7) = .M90_yobi4
            wSetData(8) = .M90_yobi5
            wSetData(9) = .M90_yobi6
            wSetData(10) = .M90_yobi7
            wSetData(11) = .M90_yobi8
            wSetData(12) = .M90_yobi9
            wSetData(13) = .M90_yobi10
            wSetData(14) = .M90_yobi11
            wSetData(15) = .M90_yobi12
            wSetData(16) = .M90_yobi13
            wSetData(17) = .M90_yobi14
            wSetData(18) = .M90_yobi15
            wSetData(19) = .M90_yobi16
            wSetData(20) = .M90_yobi17
            wSetData(21) = .M90_yobi18
            wSetData(22) = .M90_yobi19
            wSetData(23) = .M90_yobi20
            wSetData(24) = .M90_yobi21
            wSetData(25) = .M90_yobi22
            wSetData(26) = .M90_yobi23
            wSetData(27) = .M90_yobi24
            wSetData(28) = .M90_yobi25
            wSetData(29) = .M90_yobi26
            wSetData(30) = .M90_yobi27
            wSetData(31) = .M90_yobi28
            wSetData(32) = .M90_yobi29
            wSetData(33) = .M90_yobi30
            wSetData(34) = .M90_yobi31
            wSetData(35) = .M90_yobi32
            wSetData(36) = .M90_yobi33
            wSetData(37) = .M90_yobi34
            wSetData(38) = .M90_yobi35
            wSetData(39) = .M90_yobi36
            wSetData(40) = .M90_yobi37
            wSetData(41) = .M90_yobi38
            wSetData(42) = .M90_yobi39
            wSetData(43) = .M90_yobi40
            wSetData(44) = .M90_yobi41
            wSetData(45) = .M90_yobi42
            wSetData(46) = .M90_yobi43
            wSetData(47) = .M90_yobi44
            wSetData(48) = .M90_yobi45
            wSetData(49) = .M90_yobi46
            wSetData(50) = .M90_yobi47
            wSetData(51) = .M90_yobi48
            wSetData(52) = .M90_yobi49
            wSetData(53) = .M90_yobi50
            wSetData(54) = .M90_adddate
            wSetData(55) = .M90_addid
            wSetData(56) = .M90_addterminal
            wSetData(57) = .M90_updatedate
            wSetData(58) = .M90_updateid
            wSetData(59) = .M90_updateterminal
            ' Slot 60 is position 61, the last position Set_Meisai writes back; slot 61 has no
            ' matching case there.
            wSetData(60) = .M90_line
            wSetData(61) = .M90_devicechange
        End With
    End Sub
    ''' <summary>
    ''' Reloads records with ConfigIn and refills rows without rebuilding columns, so widths and
    ''' font stay unchanged.
    ''' </summary>
    Private Sub Pf_ReDisp_Click(sender As Object, e As EventArgs) Handles Pf_ReDisp.Click
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Call ConfigIn()
        Call MeisaiGrid_Disp("Off")
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Passes the current r_scale to All_UNload before closing, then clears the shared cConfigInput
    ''' reference so it no longer points at this closed form.
    ''' </summary>
    Private Sub Pf_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pf_Close.Click
        Dim cClsCom As New DevClassLib.ClassCommon
        '
        cClsCom.All_UNload(Me, r_scale, "", "", 0, 0, 0, 0, 0, 0, "")
        '
        '
        '終了処理
        '
        Me.Close()
        '
        cConfigInput = Nothing
    End Sub
    ''' <summary>
    ''' Picks the IME state from the column's input mode (0 turns it on, any other value off) and
    ''' starts editing at once with all text selected, so typing replaces the cell; DataIn sets
    ''' every mode to 1, so IME is off in each field column.
    ''' </summary>
    Private Sub MeisaiGridView1_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles MeisaiGridView.CellEnter
        Dim sRow As DataGridViewRow = CType(sender, DataGridView).Rows(e.RowIndex)
        Dim sCell As DataGridViewCell = sRow.Cells(e.ColumnIndex)
        '
        If (MeisaiCol_inputMode(e.ColumnIndex + 1) = 0) Then       '全角入力
            MeisaiGridView.ImeMode = ImeMode.On
        Else
            MeisaiGridView.ImeMode = ImeMode.Off
        End If
        ' The entered cell is made current explicitly, because BeginEdit acts only on the current
        ' cell.
        MeisaiGridView.CurrentCell = MeisaiGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
        MeisaiGridView.BeginEdit(True)

    End Sub

    ''' <summary>
    ''' Runs before a cell is left; cells that were not edited pass unchecked, so values loaded from
    ''' the record are never rejected here.
    ''' </summary>
    Private Sub MeisaiGridView_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles MeisaiGridView.CellValidating
        Dim dgv As DataGridView = CType(sender, DataGridView)
        '
        'Don't try to validate the 'new row' until finished editing since there
        'is not any point in validating its initial value.
        If e.RowIndex = dgv.NewRowIndex Then
            Exit Sub
        End If
        '
        If dgv.IsCurrentCellDirty Then
            ' 数値の列（Set_Meisai の 2 番目、CDec で読む）は数値でなければ行を離れられない
            If e.ColumnIndex + 1 = MeisaiCol_Pos(2) AndAlso Not IsNumeric(e.FormattedValue) Then
                MsgBox("数値を入力してください。", vbOKOnly, "入力エラー")
                ' Cancelling keeps the cell in edit mode and blocks moving to another cell or row.
                e.Cancel = True
            End If
        End If
        '
    End Sub
    ''' <summary>
    ''' Draws a 1-based row number in each row header, right-aligned, vertically centred and 4 px
    ''' inside the header edge, so grid row 0 shows "1".
    ''' </summary>
    Private Sub MeisaiGridView_RowPostPaint(ByVal sender As Object, ByVal e As DataGridViewRowPostPaintEventArgs) Handles MeisaiGridView.RowPostPaint
        '
        ' 行ヘッダーのセル領域を、行番号を描画する長方形として取得する
        Dim formatFlags As TextFormatFlags = TextFormatFlags.Right Or _
                                             TextFormatFlags.VerticalCenter
        'デバイスコンテキストに描画するためRectangleオブジェクトを作成します
        'DataGridView内の行番号を描画する境界を計算します
        Dim rect As New Rectangle(e.RowBounds.Location.X, _
                                  e.RowBounds.Location.Y, _
                                  MeisaiGridView.RowHeadersWidth - 4, _
                                  e.RowBounds.Height)
        '指定されたフォント, 文字色, 書式設定を使用して行番号を描画します
        TextRenderer.DrawText(e.Graphics, _
                              (e.RowIndex + 1).ToString(), _
                              e.InheritedRowStyle.Font, _
                              rect, _
                              e.InheritedRowStyle.ForeColor, _
                              formatFlags)
        '
    End Sub
    ''' <summary>
    ''' Runs when focus leaves a row; it saves only an existing row that was edited, so moving
    ''' through unchanged rows sends nothing.
    ''' </summary>
    Private Sub MeisaiGridView_RowValidating(ByVal sender As Object, ByVal e As _
        DataGridViewCellCancelEventArgs) Handles MeisaiGridView.RowValidating
        '
        '---------------------------------------------------------
        '行編集時の行チェック及び配置コード入力
        '   e.RowIndex は、グリッド内の行番号
        '   iKey      は、処理番号(配置コード)
        '---------------------------------------------------------
        Dim dgv As DataGridView = CType(sender, DataGridView)
        Dim nRow As DataGridViewRow = dgv.Rows(e.RowIndex)
        Dim nCell As DataGridViewCell = nRow.Cells(e.ColumnIndex)
        Dim w_value As String
        Dim clsConfig As DevClassLib.ClassConfig
        '
        '新規行は対象外
        '行が確定しており行番号が変更されてなければここで終了
        '
        If Not e.RowIndex = dgv.NewRowIndex AndAlso dgv.IsCurrentRowDirty Then
            ' The hidden column gives the wConfig index of the record under this row; it stays
            ' valid after a reload because rows are refilled in record order.
            Dim MGrid_ConfigCode As Object = MeisaiGridView.Rows(e.RowIndex).Cells(MeisaiGrid_Col).Value
            ' Data_Config starts from the loaded record, so fields with no visible column keep
            ' their loaded values.
            Data_Config = wConfig(MGrid_ConfigCode)
            '
            'マスタセット及びエラーチェック
            For Each cell As DataGridViewCell In dgv.Rows(e.RowIndex).Cells
                ' Read-only cells, including the hidden index column, are skipped, and a cell with
                ' no value is passed as an empty string.
                If (Not cell.ReadOnly) Then
                    w_value = If(cell.Value Is Nothing, "", cell.Value.ToString)
                    ' cell.ColumnIndex + 1 turns the 0-based grid index into the 1-based position
                    ' that Set_Meisai looks up.
                    Call Set_Meisai(cell.ColumnIndex + 1, w_value)
                End If
            Next
            clsConfig = New DevClassLib.ClassConfig
            Dim w_Updatemay As String           '更新可否
            ' The record is stamped and saved, and Update_sw set to "On", only when
            ' ConfigUpdate_Open returns "OK"; otherwise the failure is shown.
            w_Updatemay = clsConfig.ConfigUpdate_Open(Data_Config.M90_line, lobjDevice)
            If w_Updatemay = "OK" Then
                ' The update time, cDevArrange's user code and this machine's host name from
                ' System.Net.Dns.GetHostName are stamped just before saving.
                Data_Config.M90_updatedate = Format(Now, "yyyy/MM/dd HH:mm:ss")
                Data_Config.M90_updateid = cDevArrange.UserCode
                Data_Config.M90_updateterminal = GetHostName()
                '
                clsConfig.ConfigUpdate(Data_Config, lobjDevice)
                cMaintenance.Update_sw = "On"
            Else
                MsgBox("設定データの更新に失敗しました。", MsgBoxStyle.OkOnly, "設定データエラー")
            End If
            '
            clsConfig = Nothing
            '
        End If
        '
    End Sub
    ''' <summary>
    ''' Finds which column position inumber is and writes iValue to the matching Data_Config field;
    ''' since MeisaiCol_Pos(i) = i, position 3 sets M90_value. A position outside 1 to
    ''' wConfigField_Cnt + 1 leaves w_Itm at 0, so no Case matches and nothing changes.
    ''' </summary>
    Private Sub Set_Meisai(ByVal inumber As Integer, ByVal iValue As String)
        Dim w_Itm As Integer = 0
        Dim w_Cnt As Integer
        '
        For w_Cnt = 1 To wConfigField_Cnt + 1
            If MeisaiCol_Pos(w_Cnt) = inumber Then
                w_Itm = w_Cnt
                Exit For
            End If
        Next
        '
        With Data_Config
            ' Case numbers follow Data_Set's slot order plus one.
            Select Case w_Itm
                Case 1 : .M90_configname = iValue
                ' CDec raises an exception on empty or non-numeric text; CellValidating keeps such
                ' text out of the number column.
                Case 2 : .M90_number = CDec(iValue)
                Case 3 : .M90_value = iValue
                Case 4 : .M90_remarks = iValue
                Case 5 : .M90_yobi1 = iValue
                Case 6 : .M90_yobi2 = iValue
                Case 7 : .M90_yobi3 = iValue
                Case 8 : .M90_yobi4 = iValue
                Case 9 : .M90_yobi5 = iValue
                Case 10 : .M90_yobi6 = iValue
                Case 11 : .M90_yobi7 = iValue
                Case 12 : .M90_yobi8 = iValue
                Case 13 : .M90_yobi9 = iValue
                Case 14 : .M90_yobi10 = iValue
                Case 15 : .M90_yobi11 = iValue
                Case 16 : .M90_yobi12 = iValue
                Case 17 : .M90_yobi13 = iValue
                Case 18 : .M90_yobi14 = iValue
                Case 19 : .M90_yobi15 = iValue
                Case 20 : .M90_yobi16 = iValue
                Case 21 : .M90_yobi17 = iValue
                Case 22 : .M90_yobi18 = iValue
                Case 23 : .M90_yobi19 = iValue
                Case 24 : .M90_yobi20 = iValue
                Case 25 : .M90_yobi21 = iValue
                Case 26 : .M90_yobi22 = iValue
                Case 27 : .M90_yobi23 = iValue
                Case 28 : .M90_yobi24 = iValue
                Case 29 : .M90_yobi25 = iValue
                Case 30 : .M90_yobi26 = iValue
                Case 31 : .M90_yobi27 = iValue
                Case 32 : .M90_yobi28 = iValue
                Case 33 : .M90_yobi29 = iValue
                Case 34 : .M90_yobi30 = iValue
                Case 35 : .M90_yobi31 = iValue
                Case 36 : .M90_yobi32 = iValue
                Case 37 : .M90_yobi33 = iValue
                Case 38 : .M90_yobi34 = iValue
                Case 39 : .M90_yobi35 = iValue
                Case 40 : .M90_yobi36 = iValue
                Case 41 : .M90_yobi37 = iValue
                Case 42 : .M90_yobi38 = iValue
                Case 43 : .M90_yobi39 = iValue
                Case 44 : .M90_yobi40 = iValue
                Case 45 : .M90_yobi41 = iValue
                Case 46 : .M90_yobi42 = iValue
                Case 47 : .M90_yobi43 = iValue
                Case 48 : .M90_yobi44 = iValue
                Case 49 : .M90_yobi45 = iValue
                Case 50 : .M90_yobi46 = iValue
                Case 51 : .M90_yobi47 = iValue
                Case 52 : .M90_yobi48 = iValue
                Case 53 : .M90_yobi49 = iValue
                Case 54 : .M90_yobi50 = iValue
                Case 55 : .M90_adddate = iValue
                Case 56 : .M90_addid = iValue
                Case 57 : .M90_addterminal = iValue
                Case 58 : .M90_updatedate = iValue
                Case 59 : .M90_updateid = iValue
                Case 60 : .M90_updateterminal = iValue

                ' Position 61 writes M90_line, the value RowValidating then passes to
                ' ConfigUpdate_Open, so an edit here changes which line is opened.
                Case 61 : .M90_line = iValue
            End Select
        End With
        '
    End Sub
    ''' <summary>
    ''' Builds the column description from ClassConfig's field list, then loads records: position i
    ''' shows field i, takes the field name as its title and gets half-width input.
    ''' </summary>
    Private Sub DataIn()
        ' Inside DataIn only, this local ClassConfig hides the record array wConfig; ConfigIn,
        ' called below, works on the array.
        Dim wConfig As DevClassLib.ClassConfig
        Dim RowCnt As Integer
        '
        wConfig = New DevClassLib.ClassConfig
        ' The count is used as a highest index: fields 0 to wConfigField_Cnt are read, so a value
        ' of 5 yields six names.
        wConfigField_Cnt = wConfig.GetConfigField_Cnt()
        ReDim wConfigField(wConfigField_Cnt)
        For RowCnt = 0 To wConfigField_Cnt
            wConfigField(RowCnt) = wConfig.Get_ConfigField(RowCnt)
        Next
        '
        If wConfigField_Cnt >= 0 Then
            ' Sized one larger so 1-based positions 1 to wConfigField_Cnt + 1 fit; slot 0 stays
            ' unused.
            ReDim MeisaiCol_Ttl(wConfigField_Cnt + 1)
            ReDim MeisaiCol_inputMode(wConfigField_Cnt + 1)
            ReDim MeisaiCol_inputEnter(wConfigField_Cnt + 1)
            '
            ReDim MeisaiCol_Pos(wConfigField_Cnt + 1)
            ReDim MeisaiCol_Num(wConfigField_Cnt + 1)
            For RowCnt = 0 To wConfigField_Cnt
                MeisaiCol_Ttl(RowCnt + 1) = wConfigField(RowCnt)    '列項目
                MeisaiCol_inputMode(RowCnt + 1) = 1                 '半角入力
                MeisaiCol_inputEnter(RowCnt + 1) = 0                '常に数量セット
                MeisaiCol_Pos(RowCnt + 1) = RowCnt + 1
                MeisaiCol_Num(RowCnt + 1) = RowCnt + 1
            Next
            '
            MeisaiGrid_Items = 25                             '利用者リストの最大行数
            MeisaiGrid_RowHeight = 21
            MeisaiGrid_FontName = "MS Gothic"                 '明細グリッドのフォント
            ' Assigned as text and converted to the Decimal 9.75, which MeisaiGrid_Disp multiplies
            ' by the scale.
            MeisaiGrid_FontSize = "9.75"                      '明細グリッドのフォントサイズ
            Form_Height = 500
            Form_Width = 1000
            ' The hidden index column goes right after the last field column.
            MeisaiGrid_Col = wConfigField_Cnt + 1
        End If
        '
        Call ConfigIn()
        '
        wConfig = Nothing
        '
    End Sub
    ''' <summary>
    ''' Loads records keyed by Set_Process into wConfig and sets wConfig_Cnt; when ConfigSelect
    ''' returns "NG", neither is touched and the previous data stays.
    ''' </summary>
    Private Sub ConfigIn()
        '
        '   データの取込
        Dim w_wConfig() As DevClassLib.ClassConfig.TYPE_Config
        Dim clsConfig As DevClassLib.ClassConfig
        Dim w_ConfigCnt As Int16 = -1
        Dim RowCnt As Integer
        Dim iCnt As Integer
        '
        clsConfig = New DevClassLib.ClassConfig
        Dim wLayerNum As String = IIf(Set_Process = "DevIcon", "24", "16")
        ' ConfigSelect receives the process name as the configname key, together with the layer
        ' value chosen above.
        clsConfig.KeyD_Config.M90_configname = Set_Process

        If clsConfig.ConfigSelect(wLayerNum, clsConfig.KeyD_Config, "") <> "NG" Then
            'ワークにセット
            w_ConfigCnt = clsConfig.GetConfig_Cnt()
            ' GetConfig_Cnt is treated as a highest index, so w_ConfigCnt + 1 records are copied,
            ' and the whole work copy is read before wConfig is replaced.
            ReDim w_wConfig(w_ConfigCnt)
            For RowCnt = 0 To w_ConfigCnt
                w_wConfig(RowCnt) = clsConfig.Get_Back_Config(RowCnt)
            Next
            '            
            If Search_sw = "Off" Then               '新規検索でなかった場合
                'ワークをデータセット配列にセット
                wConfig_Cnt = w_ConfigCnt
                ReDim wConfig(w_ConfigCnt)
                For RowCnt = 0 To w_ConfigCnt
                    wConfig(RowCnt) = w_wConfig(RowCnt)
                Next
            Else                                    '絞込みが掛かっていた場合
                ' The result array keeps the full size, but only indices 0 to iCnt - 1 are filled,
                ' and wConfig_Cnt marks where the filled part ends.
                iCnt = 0
                ReDim wConfig(w_ConfigCnt)           '0ベースのため、要素一杯サイズ
                For RowCnt = 0 To w_ConfigCnt        'ワーク要素数だけループ
                    For w_index = 0 To wConfigname_Cnt   'フォームデータ配列数だけループ
                        ' Names are compared after trimming both sides, and Exit For stops at the
                        ' first match, so a record is taken once even if its name appears twice in
                        ' wConfigname.
                        If Trim(wConfigname(w_index)) = Trim(w_wConfig(RowCnt).M90_configname) Then
                            'フォームデータ配列とワークデータが設定名が一致していればセットし、カウンタをアップ
                            wConfig(iCnt) = w_wConfig(RowCnt)
                            ' For example, 5 work records with 2 matches leave iCnt at 2 and
                            ' wConfig_Cnt at 1.
                            iCnt = iCnt + 1
                            Exit For
                        End If
                    Next
                Next
                'データ配列件数数をセットする。
                'iCnt = 一致した件数
                'w_ConfigCnt = ワークデータのサイズ
                wConfig_Cnt = iCnt - 1
            End If
        End If
        '
        clsConfig = Nothing
        '
    End Sub

    '
    '----------------------------------------------------------------
    ' ComboBoxの選択が変わった時
    '----------------------------------------------------------------
    Private Sub Cmb_DispScaling_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles Cmb_DispScaling.SelectedIndexChanged
        ' Ignores changes raised while Me_Load is still running.
        If FLoad_sw = "Off" Then            'ロード中ではない
            ' r_scale takes the item text with its percent sign, and Val later reads "80%" as 80.
            r_scale = Cmb_DispScaling.Text
            '
            Call MeisaiGrid_Disp("On")
            ' The grid is rebuilt first with the new font, then the form is laid out again.
            Call Frm_InitialConfig()
        End If
    End Sub
End Class
