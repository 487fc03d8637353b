' Shows configuration records in an editable grid whose columns are described by a second set of
' configuration records, and writes each edited row back to the M90_Config table. DataIn fills
' wNameConfig (the grid rows) and wDetailListInput (form settings, list names and column layout).
' MeisaiGrid_Disp then builds columns through MeisaiGrid_Set and fills cells through
' MeisaiGrid_Meisai and ConfigDataGridSet. Each column's Tag holds a pipe-separated descriptor
' that the validation, conversion, sort and save code all split and read. Typing, paste and delete
' mark rows in TargetRows, are checked by CheckText and saved by DataSave, and Proc_ReDisp then
' re-sorts, redraws and refreshes the preview using the per-list sort state kept in wSort.
Option Explicit On

Imports System.Data.OleDb

''' <summary>
''' Form for editing detail list items; FLoad_sw keeps the combo-box handlers idle until the first
''' grid build in Me_Load has finished.
''' </summary>
Public Class DetailListInput

    ''' <summary>
    ''' Passed unchanged to DB_Connect together with cnn in DataSave.
    ''' </summary>
    Private HiKg As String
    Private HiKan As String
    ''' <summary>
    ''' Opened by DB_Connect and closed by DB_Disconnect around each single-row UPDATE in DataSave.
    ''' </summary>
    Private cnn As ADODB.Connection

    Private lobjDevice As New ADODB.Recordset                       '取得レコード
    ''' <summary>
    ''' Holds the UPDATE statement that DataSave builds for one row at a time.
    ''' </summary>
    Private lstrSQL As String

    ''' <summary>
    ''' Stays "On" while Me_Load sets SelectedIndex and Text on the combos, so their
    ''' SelectedIndexChanged handlers do not rebuild the grid during loading.
    ''' </summary>
    Private FLoad_sw As String = "On"                               'Fload時のフラグ On-Off

    '   表示形状・サイズ指定
    Private r_scale As String = "100"
    Private Sagyou_heigth As Integer = Screen.PrimaryScreen.WorkingArea.Height      ' 作業画面エリア高さ
    ''' <summary>
    ''' Frm_InitialConfig shrinks the form to two pixels under this working-area width whenever the
    ''' form is wider.
    ''' </summary>
    Private Sagyou_width As Integer = Screen.PrimaryScreen.WorkingArea.Width        ' 作業画面エリア幅

    ''' <summary>
    ''' Minimum size read from wDetailListInput(0) (M90_yobi5 for height, M90_yobi6 for width);
    ''' Frm_Resize never lets the form shrink below it.
    ''' </summary>
    Private Form_Height As Integer                                  'フォーム標準高さ
    Private Form_Width As Integer                                   'フォーム標準幅

    Const ListJudg As Integer = 4                                   '判定必須値
    ''' <summary>
    ''' Last index of wNameConfig rather than a count: -1 when nothing was read, so loops run 0 To
    ''' wNameConfig_Cnt and the grid holds wNameConfig_Cnt + 1 rows.
    ''' </summary>
    Private wNameConfig_Cnt As Short                                '読込データ数（NameConfig)
    ''' <summary>
    ''' Last index of wDetailListInput. Record 0 supplies form size, font and row height; the column
    ''' loop in MeisaiGrid_Disp starts at record 1.
    ''' </summary>
    Private wDetailListInput_Cnt As Short                           '読込データ数（DetailListInput)

    '   制御 Grid定数
    Private Const MeisaiGrid_inputMode As Integer = 0               '入力方式
    Private Const MeisaiGrid_EditFormat As Integer = 1              '編集時形式
    Private Const MeisaiGrid_Length As Integer = 2                  '入力可能桁数
    Private Const MeisaiGrid_Type As Integer = 3

    Private Const MeisaiGrid_DataPos As Integer = 4                 'データ位置

    ''' <summary>
    ''' Highest column index, so the grid always has 11 columns (0 to 10); Me_Load also uses it as
    ''' the 10-percent step of the scaling list.
    ''' </summary>
    Private Const MeisaiGrid_Col As Integer = 10                    '列数

    '   Grid個別データ処理
    Private copyRowIndex As Integer
    Private copyColIndex As Integer
    Private pasteText As String
    ''' <summary>
    ''' One flag per wNameConfig record; -1 marks a row that DataSave must write. Every edit path
    ''' ReDims it first, which clears earlier marks.
    ''' </summary>
    Private TargetRows() As Integer
    ''' <summary>
    ''' Top-left corner of the current selection as found by Get_LeftCol; Delete handling uses it to
    ''' put the current cell back after the redraw.
    ''' </summary>
    Private startRowIndex As Integer
    Private startColIndex As Integer
    ''' <summary>
    ''' Paste cursor: starts at the selection's top-left and moves down one row for each clipboard
    ''' line written.
    ''' </summary>
    Private insertRowIndex As Integer
    Private insertColIndex As Integer

    ''' <summary>
    ''' Passed unchanged to Data_Sort each time DataSort runs.
    ''' </summary>
    Public RadioButton_List As Integer = 0                                  '一覧作成指定
    Public RadioButton_input As Boolean = False                             '機器配置最終層指定
    '   ソート用
    Private wSort() As String
    ''' <summary>
    ''' Positions in a wSort entry split on "|": the grid column index, "ASC" or "DESC", and the
    ''' wNameConfig field name handed to Data_Sort.
    ''' </summary>
    Const Sort_Col As Integer = 0           'ソート列
    Const Sort_Mode As Integer = 1          'ソート方式
    Const Sort_Field As Integer = 2         'SQL使用データ

#Region "画面ロード"
    ''' <summary>
    ''' Configuration is read before any layout because default position, size, font and row height
    ''' all come from wDetailListInput(0). If no record has M90_yobi1 = "4", there is no list to
    ''' show and the form closes itself.
    ''' </summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MonoGrid.Join(MeisaiGridView)
        Cursor.Current = Cursors.WaitCursor                                         ' 砂時計（処理中）

        ' The form stays hidden while the grid is built, so the user does not see it being
        ' redrawn.
        Me.Visible = False
        ControlBox = False                                                          'フォームコントロールBOX表示なし
        MaximizeBox = False                                                         '最大化ボタン使用不可
        Me.Text = "詳細一覧項目登録"

        Dim vbcom As New DevClassLib.ClassCommon
        'フォーム画面設定
        vbcom.All_load(Me, TextBox1, "", r_scale, "", "", 0, 0, 0, 0, 0, 0, "")
        '結果取得
        DataIn()
        '見本のようウィンドウを開く 初期表示
        If Me.Top = -1 And Me.Left = -1 Then
            ' Top and Left both -1 mark a first opening. The form is then placed just below cMenu,
            ' aligned to the right edge of cMaintenance, and sized from record 0.
            Me.Top = cMenu.Top + cMenu.Height - 40                                   ' cMenuの真下に開く
            Me.Left = cMaintenance.Left + cMaintenance.Width - 12                   ' cMaintenanceの右端にあわせる
            Me.Height = CInt(wDetailListInput(0).M90_yobi5)
            Me.Width = CInt(wDetailListInput(0).M90_yobi6)
        End If
        ' The stored size becomes the minimum that Frm_Resize enforces, even when a saved position
        ' and size were restored.
        Form_Height = CInt(wDetailListInput(0).M90_yobi5)
        Form_Width = CInt(wDetailListInput(0).M90_yobi6)

        ' ウィンドウサイズコンボボックスの設定
        Cmb_DispScaling.Items.Clear()
        ' Sixteen choices from 50% to 200% in steps of 10, e.g. ii = 3 gives 3 * 10 + 50 = 80%.
        For ii As Integer = 0 To 15
            Cmb_DispScaling.Items.Add(Trim(CStr(ii * MeisaiGrid_Col + 50)) & "%")
        Next
        Cmb_DispScaling.Text = CStr(r_scale)

        ' 一覧名称コンボボックスの設定
        Cmb_ListName.BeginUpdate()
        Cmb_ListName.Items.Clear()
        ' Every record whose M90_yobi1 is "4" names one list. MeisaiGrid_Disp later matches the
        ' selected text against M90_value to choose that list's columns.
        For ii As Integer = 0 To wDetailListInput_Cnt
            If wDetailListInput(ii).M90_yobi1 = "4" Then
                Cmb_ListName.Items.Add(wDetailListInput(ii).M90_value.Trim())
            End If
        Next
        Cmb_ListName.EndUpdate()
        ' With no list names the form closes and disposes itself, and the sort and grid setup
        ' below is skipped.
        If Cmb_ListName.Items.Count = 0 Then
            Me.Close()
            Me.Dispose()
        Else
            Cmb_ListName.SelectedIndex = 0

            ' 初期ソート順エリア
            ReDim Preserve wSort(Cmb_ListName.Items.Count - 1)
            For ii As Integer = 0 To Cmb_ListName.Items.Count - 1
                wSort(ii) = "0|ASC|number"
            Next

            Frm_InitialConfig()                                                           ' フォーム基本設定
            MeisaiGrid_Disp("On")                                                         ' 明細グリッドビューの表示
            ' Turning the flag off only after the first grid build is what enables the scaling and
            ' list-name handlers.
            FLoad_sw = "Off"
            Me.Visible = True
            Cursor.Current = Cursors.Default                                             ' 矢印カーソル（処理終了）
        End If
    End Sub
#End Region

#Region "画面リサイズ"
    ''' <summary>
    ''' Re-applies the width cap, the minimum size and the control layout each time the user
    ''' finishes resizing.
    ''' </summary>
    Private Sub Me_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        Cursor.Current = Cursors.WaitCursor
        Frm_InitialConfig()
        Cursor.Current = Cursors.Default
    End Sub
#End Region

#Region "フォーム初期設定"
    Private Sub Frm_InitialConfig()

        If Me.Width > Sagyou_width Then Me.Width = Sagyou_width - 2
        Frm_Resize()                                                    ' フォームサイズ再設定

    End Sub
#End Region

#Region "フォームサイズ再設定"
    ''' <summary>
    ''' Enforces the minimum size from record 0, then places the controls: both combos on the top
    ''' line, Close and Preview right-aligned, and the grid filling the rest with fixed margins. The
    ''' grid is hidden while its bounds change.
    ''' </summary>
    Private Sub Frm_Resize()
        MeisaiGridView.Visible = False
        If Me.Height < Form_Height Then
            Me.Height = Form_Height
        End If
        If Me.Width < Form_Width Then
            Me.Width = Form_Width
        End If

        Cmb_DispScaling.Top = 8
        Cmb_DispScaling.Left = 5
        Cmb_ListName.Top = 8
        Cmb_ListName.Left = Cmb_DispScaling.Left + Cmb_DispScaling.Width + 5

        ' The grid starts just below the height of the Close button and leaves 45 pixels of form
        ' height and 25 of width outside it.
        MeisaiGridView.Top = Pf_Close.Height + 5
        MeisaiGridView.Height = Me.Height - MeisaiGridView.Top - 45
        MeisaiGridView.Visible = True
        MeisaiGridView.Left = 5
        MeisaiGridView.Width = Me.Width - 25

        Pf_Close.Top = 1
        ' Close sits 20 pixels in from the form's right edge and Preview 5 pixels to its left, so
        ' both follow the form width.
        Pf_Close.Left = Me.Width - Pf_Close.Width - 20
        Pf_Preview.Top = 1
        Pf_Preview.Left = Pf_Close.Left - Pf_Preview.Width - 5
        MeisaiGridView.Visible = True

    End Sub
#End Region

#Region "サイズ指定"
    ''' <summary>
    ''' Rebuilds the whole grid ("On") so that font size, column widths and row heights are
    ''' recomputed at the new scale.
    ''' </summary>
    Private Sub Cmb_DispScaling_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DispScaling.SelectedIndexChanged
        If FLoad_sw = "Off" Then
            ' The item text keeps its "%", but every later use goes through Val, which stops at
            ' the sign, so "80%" scales as 80.
            r_scale = Cmb_DispScaling.Text
            MeisaiGrid_Disp("On")                                                         ' 明細グリッドビューの表示
        End If
    End Sub
#End Region

#Region "一覧名称の選択"
    ''' <summary>
    ''' Switching lists hides the preview for lists whose name contains "ラベル" and shows it
    ''' otherwise. wNameConfig is re-sorted by the order remembered for that list, the columns are
    ''' rebuilt for it, and an open preview is refreshed.
    ''' </summary>
    Private Sub Cmb_ListName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_ListName.SelectedIndexChanged
        If FLoad_sw = "Off" Then
            If Cmb_ListName.Text.Contains("ラベル") = True Then
                Pf_Preview.Enabled = False                                                'ラベルの詳細一覧のプレビューオフ
                If Not cDetailListPreview Is Nothing Then
                    cDetailListPreview.Hide()
                End If
            Else
                Pf_Preview.Enabled = True                                                 'ラベル以外の詳細一覧のプレビューオン
                If Not cDetailListPreview Is Nothing Then
                    cDetailListPreview.Show()
                End If
            End If

            ' ソートの測定
            Dim wsort_work() As String = wSort(Cmb_ListName.SelectedIndex).Split("|"c)
            ' An entry such as "0|ASC|number" becomes DataSort("0", "ASC", "number"). Sorting runs
            ' before the rebuild, so the rows are filled in sorted order.
            DataSort(wsort_work(Sort_Col), wsort_work(Sort_Mode), wsort_work(Sort_Field))


            MeisaiGrid_Disp("On")                                                         ' 明細グリッドビューの表示
            MeisaiGridView.Columns(CInt(wsort_work(Sort_Col))).HeaderCell.SortGlyphDirection = If(wsort_work(Sort_Mode) = "ASC", SortOrder.Ascending, SortOrder.Descending)
            ' "Off" refreshes a preview that is already open and never opens a new one.
            Proc_Preview("Off")
        End If
    End Sub
#End Region

#Region "プレビュー表示"
    Private Sub Pf_Preview_Click(sender As Object, e As EventArgs) Handles Pf_Preview.Click
        Cursor.Current = Cursors.WaitCursor                        ' 砂時計（処理中）

        ' "On" creates and shows the preview when none exists; otherwise it refreshes the existing
        ' one.
        Proc_Preview("On")

        Cursor.Current = Cursors.Default                           ' 矢印カーソル（処理終了）
    End Sub
#End Region

#Region "終了処理"
    ''' <summary>
    ''' Saves form settings first, closes the preview through its own Close button, and finally
    ''' clears the cDetailListInput reference.
    ''' </summary>
    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        Call Local_Unload()
        If Not cDetailListPreview Is Nothing Then
            cDetailListPreview.Pf_Close.PerformClick()
        End If
        Me.Close()
        cDetailListInput = Nothing
    End Sub
#End Region

#Region "画面アンロード"
    ''' <summary>
    ''' Runs from Pf_Close_Click before Me.Close, while the form's size and position can still be
    ''' read, and hands the current scale to All_UNload.
    ''' </summary>
    Private Sub Local_Unload()

        Dim vbcom As New DevClassLib.ClassCommon

        '環境設定保存
        vbcom.All_UNload(Me, r_scale, "", "", 0, 0, 0, 0, 0, 0, "")
    End Sub
#End Region

#Region "セル選択時イベント"
    ''' <summary>
    ''' Tag field 0 equal to "0" marks a key-entry column (field 0 comes from M90_yobi7 in
    ''' MeisaiGrid_Set). Entering such a cell turns IME on and starts editing at once; entering any
    ''' other column turns IME off.
    ''' </summary>
    Private Sub MeisaiGridView1_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles MeisaiGridView.CellEnter
        Dim rowIndex As Integer = e.RowIndex                                        'グリッドの行位置
        Dim colIndex As Integer = e.ColumnIndex                                     'グリッドの列位置

        Dim cell As DataGridViewCell = DirectCast(sender, DataGridView).Rows(rowIndex).Cells(colIndex)

        ' 編集可能セルに入ったらIME入力可。
        If CStr(MeisaiGridView.Columns(colIndex).Tag.Split("|")(0)) = "0" Then
            MeisaiGridView.ImeMode = ImeMode.[On]                                   ' IMEオン
            MeisaiGridView.CurrentCell = MeisaiGridView.Rows(rowIndex).Cells(colIndex)
            MeisaiGridView.BeginEdit(False)
        Else
            MeisaiGridView.ImeMode = ImeMode.Off
        End If

    End Sub
#End Region

#Region "セル入力チェック"
    Private Sub MeisaiGridView_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles MeisaiGridView.CellValidating
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        '新しい行は対象外
        If e.RowIndex = dgv.NewRowIndex Then
            Exit Sub
        End If

        If dgv.IsCurrentCellDirty Then
        End If

    End Sub
#End Region

#Region "キーが押された時にコピー＆ペーストを行う"
    ''' <summary>
    ''' Character code 3 is Ctrl+C and 22 is Ctrl+V. Ctrl+C only records the selection's top-left
    ''' and copies nothing itself. Ctrl+V writes clipboard text (tabs between columns, line breaks
    ''' between rows) into editable cells from the selection's top-left, checks each value, and
    ''' saves all touched rows in one pass.
    ''' </summary>
    Private Sub MeisaiGridView_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MeisaiGridView.KeyPress
        Dim kAsc = Asc(e.KeyChar)
        ' After the load or a header click no cell is current, and there is nothing to copy or paste.
        If MeisaiGridView.CurrentCell Is Nothing Then Exit Sub

        Select Case kAsc
            Case 3
                '選択セルの左上位置を確定
                startRowIndex = MeisaiGridView.CurrentCell.RowIndex
                startColIndex = MeisaiGridView.CurrentCell.ColumnIndex
                Call Get_LeftCol(startRowIndex, startColIndex)                      '選択セルの左上位置を確定

            Case 22
                Dim mc As Integer
                Dim mchek As String
                ' More than one selected cell turns on clipping: pasted rows and columns then stop
                ' at the selection's height and width.
                mc = MeisaiGridView.SelectedCells.Count
                mchek = "Off"
                If mc > 1 Then mchek = "On"
                '選択セルの左上位置を確定
                insertRowIndex = MeisaiGridView.CurrentCell.RowIndex
                insertColIndex = MeisaiGridView.CurrentCell.ColumnIndex
                Call Get_LeftCol(insertRowIndex, insertColIndex)                    '選択セルの左上位置を確定
                Dim row1 As Integer
                Dim col1 As Integer
                Dim colend1 As Integer
                row1 = insertRowIndex                                              ' 貼り付け元の開始位置
                col1 = insertColIndex                                               ' 貼り付け元の開始位置
                ' Width of the selection, measured from the top-left column to the current cell's
                ' column, e.g. current column 5 and top-left column 3 give 3.
                colend1 = MeisaiGridView.CurrentCell.ColumnIndex - insertColIndex + 1 ' 貼り付け元の幅分

                If MeisaiGridView.CurrentCell IsNot Nothing Then

                    'クリップボードの内容を貼り付け
                    pasteText = Clipboard.GetText()

                    If Not String.IsNullOrEmpty(pasteText) Then
                        ' Line breaks are reduced to LF and trailing ones are removed, so text
                        ' ending in a line break does not produce an empty last row.
                        pasteText = pasteText.Replace(ControlChars.CrLf, ControlChars.Lf)
                        pasteText = pasteText.Replace(ControlChars.Cr, ControlChars.Lf)
                        pasteText = pasteText.TrimEnd(ControlChars.Lf)
                        Dim lines As String() = pasteText.Split(ControlChars.Lf)
                        ' クリップボードを複数行に貼り付ける場合の繰り返し数
                        ReDim TargetRows(wNameConfig_Cnt)
                        ' Selected row count estimated as selected cells divided by width; CInt
                        ' rounds, e.g. 7 cells over width 3 gives 2.
                        Dim RCou As Integer = CInt(mc / colend1)                  ' クリップボードの行数

                        Dim RecCount As Integer = RCou
                        If RecCount < 1 Then RecCount = 1

                        Dim rem_length As Integer = 0
                        Dim colcheck As Integer
                        Dim dcou As Integer = 0
                        Dim mchek2 As String = "Off"
                        Dim Err As String = ""
                        ' With several clipboard lines, RecCount becomes the number of times the
                        ' block repeats. Example: 5 selected rows and 2 lines give 5 Mod 2 = 1 and
                        ' 5 \ 2 = 2, so 3 passes, and the limit row1 + RCou stops the third pass
                        ' after one row. A single selected cell with 3 lines gives one pass with
                        ' no clipping, so all 3 lines are written.
                        If lines.Length > 1 Then
                            '複数行が指定の行を越えている場合、
                            rem_length = RecCount Mod lines.Length         '繰り返し時の中途半端な行数
                            RecCount = RecCount \ lines.Length              '単純に割り切れる行数
                            RecCount = RecCount + rem_length                '中途半端な行数を加算
                        End If

                        ' When the selection is wider than the first clipboard line, the loop runs
                        ' once per selected column instead. Every pass starts again at row1, and
                        ' dcou, starting from 0, grows by one, shifting the written columns.
                        If colend1 > lines(0).Split(ControlChars.Tab).Length Then
                            mchek2 = "On"                                   ' 横列数をレコード数にコピー
                            dcou = -1                                       ' 追記用に-1を設定
                            RecCount = colend1                              ' 複数行が追加範囲を超える時は追加範囲に収める
                        End If
                        Dim xgv As DataGridView = DirectCast(sender, DataGridView)

                        For irow As Integer = 0 To RecCount - 1
                            ' 横一列をコピーする場合、ソート中なので
                            If mchek2 = "On" Then
                                insertRowIndex = row1
                                dcou = dcou + 1
                            End If
                            For Each line As String In lines
                                ' Lines beyond the last grid row are dropped; with clipping on,
                                ' lines beyond the selection's height are dropped too.
                                If insertRowIndex >= MeisaiGridView.RowCount Then Exit For
                                If mchek = "On" Then
                                    If insertRowIndex >= (row1 + RCou) Then
                                        Exit For
                                    End If
                                End If

                                Dim cols As String() = line.Split(ControlChars.Tab)
                                For icol As Integer = 0 To cols.Length - 1
                                    ' The target column is insertColIndex + icol + dcou. Columns
                                    ' past the grid, or past col1 + colend1 when clipping, are
                                    ' skipped. Read-only columns are skipped as well but still use
                                    ' up one clipboard column.
                                    If insertColIndex + icol + dcou >= MeisaiGridView.Columns.Count Then
                                        Exit For
                                    End If
                                    If mchek = "On" Then
                                        If insertColIndex + icol + dcou >= (col1 + colend1) Then
                                            Exit For
                                        End If
                                    End If
                                    If MeisaiGridView.Columns(insertColIndex + icol + dcou).ReadOnly = False Then
                                        colcheck = insertColIndex + icol + dcou
                                        ' CheckText returns True on a rejected value and puts the
                                        ' message in Err; the message is shown and the rest of
                                        ' this line is skipped.
                                        If CheckText(cols(icol), colcheck, Err) Then
                                            MsgBox(Err, vbOKOnly, "入力エラー")
                                            Exit For
                                        Else
                                            ' Accepted text is stored in the form InitValue_Get
                                            ' gives for the column's tag.
                                            MeisaiGridView(colcheck, insertRowIndex).Value = InitValue_Get(colcheck, cols(icol))
                                        End If
                                    End If
                                Next
                                If Not Err.Trim = "" Then Exit For
                                ' The row is marked for saving even when every column it reached
                                ' was read-only.
                                TargetRows(insertRowIndex) = -1
                                insertRowIndex += 1
                            Next
                        Next

                        If Err.Trim = "" Then
                            ' All marked rows are saved in one DataSave call. Proc_ReDisp then
                            ' re-sorts, so pasted rows may move, while the current cell returns to
                            ' the paste's starting position.
                            DataSave(TargetRows)                                                 'データの保存
                            Proc_ReDisp()

                            MeisaiGridView.CurrentCell = MeisaiGridView(col1, row1)
                        End If

                    End If
                End If

        End Select
    End Sub
#End Region

#Region "キーが離された時処理を行う"
    ''' <summary>
    ''' Delete or Backspace resets every selected editable cell to its empty value through
    ''' InitValue_Get, checks that value and saves the touched rows. In a column with tag field 2
    ''' "3" and field 3 "Wid", clearing stores "100". A blank value in a column whose header
    ''' contains "名称" fails, which stops the loop with a message and skips the save.
    ''' </summary>
    Private Sub MeisaiGridView_KeyUp(sender As Object, e As KeyEventArgs) Handles MeisaiGridView.KeyUp

        ' デリート・バック処理
        Select Case e.KeyCode
            Case Keys.Delete, Keys.Back
                If MeisaiGridView.CurrentCell Is Nothing Then Exit Select
                '選択セルの左上位置を確定
                startRowIndex = MeisaiGridView.CurrentCell.RowIndex
                startColIndex = MeisaiGridView.CurrentCell.ColumnIndex
                Call Get_LeftCol(startRowIndex, startColIndex)                      '選択セルの左上位置を確定

                ' A fresh array, so only rows cleared in this key press are written.
                ReDim TargetRows(wNameConfig_Cnt)
                Dim Err As String = ""
                ' セル内容の消去
                For Each eD As DataGridViewCell In MeisaiGridView.SelectedCells
                    Dim xgv As DataGridView = DirectCast(sender, DataGridView)
                    Dim tags As String() = DirectCast(MeisaiGridView.Columns(eD.ColumnIndex).Tag, String).Split("|"c)

                    If MeisaiGridView.Columns(eD.ColumnIndex).ReadOnly = False Then
                        MeisaiGridView(eD.ColumnIndex, eD.RowIndex).Value = InitValue_Get(eD.ColumnIndex, "")
                        If CheckText(CStr(MeisaiGridView(eD.ColumnIndex, eD.RowIndex).Value), eD.ColumnIndex, Err) Then
                            MsgBox(Err, vbOKOnly, "入力エラー")
                            Exit For
                        End If
                        TargetRows(eD.RowIndex) = -1
                    End If
                Next

                If Err.Trim = "" Then
                    DataSave(TargetRows)                                                 'データの保存
                    Proc_ReDisp()

                    ' After the redraw the current cell goes back to the top-left position of the
                    ' cleared block.
                    MeisaiGridView.CurrentCell = MeisaiGridView(startColIndex, startRowIndex)
                End If

        End Select
    End Sub
#End Region

#Region "項目のクリック処理"
    ''' <summary>
    ''' Clicking a sortable header cycles its glyph None, Ascending, Descending, Ascending and
    ''' clears the glyph on the other sortable columns. wNameConfig is then re-sorted on this
    ''' column's tag field 4, the new state is kept in wSort for the current list, and only the rows
    ''' are redrawn.
    ''' </summary>
    Private Sub MeisaiGridView_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles MeisaiGridView.ColumnHeaderMouseClick

        ' No cell is left current while the rows are reordered underneath it.
        Me.MeisaiGridView.CurrentCell = Nothing
        '列ヘッダーのOLEオブジェクト以外の場所でクリックされた時
        If Me.MeisaiGridView.Columns(e.ColumnIndex).SortMode = DataGridViewColumnSortMode.Programmatic AndAlso e.RowIndex = -1 Then

            '同じDataGridView内の他の列のすべての設定されているSortGlyphDirectionを無効にする
            For Each c As DataGridViewColumn In Me.MeisaiGridView.Columns
                If MeisaiGridView.Columns(c.Index).Visible = True AndAlso MeisaiGridView.Columns(c.Index).SortMode = DataGridViewColumnSortMode.Programmatic Then
                    If c.Index <> e.ColumnIndex Then
                        '設定されているときは、無効にする
                        Me.MeisaiGridView.Columns(c.Index).HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.None
                    End If
                End If
            Next

            Dim newColumn As DataGridViewColumn = Me.MeisaiGridView.Columns(e.ColumnIndex)
            Dim newSortOrder As System.Windows.Forms.SortOrder

            'クリックされた列に現在設定されているソート記号を調べる
            If newColumn.HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.None Then
                '現在、ソート記号が表示されていないときは、昇順を設定する
                newSortOrder = System.Windows.Forms.SortOrder.Ascending
                newColumn.HeaderCell.SortGlyphDirection = newSortOrder
            ElseIf newColumn.HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.Ascending Then
                '現在、昇順の場合は、降順に設定する
                newSortOrder = System.Windows.Forms.SortOrder.Descending
                newColumn.HeaderCell.SortGlyphDirection = newSortOrder
            Else
                '現在、降順の場合は、昇順に設定する
                newSortOrder = System.Windows.Forms.SortOrder.Ascending
                newColumn.HeaderCell.SortGlyphDirection = newSortOrder
            End If
            Dim lcha() As String = DirectCast(MeisaiGridView.Columns(e.ColumnIndex).Tag, String).Split("|"c)
            ' 連列されたデータをソートする
            DataSort(CStr(e.ColumnIndex), If(newSortOrder = SortOrder.Ascending, "ASC", "DESC"), lcha(4))

            ' ソート順を保存しておく
            wSort(Cmb_ListName.SelectedIndex) = (CStr(e.ColumnIndex) & "|" & If(newSortOrder = SortOrder.Ascending, "ASC", "DESC") & "|" & lcha(4))
            ' "Off" keeps the existing columns and only refills the rows in the new order.
            MeisaiGrid_Disp("Off")
        End If

    End Sub
#End Region

#Region "DataGridViewで選択範囲を移動するために使用する"
    ''' <summary>
    ''' Stores in the grid's own Tag the row that was already selected when the button went down, so
    ''' MouseUp can unselect it and a click toggles the row. Pressing in a key-entry column (tag
    ''' field 0 "0") turns multi-select off; any other column turns it on.
    ''' </summary>
    Private Sub MeisaiGridView_MouseDown(sender As Object, e As MouseEventArgs) Handles MeisaiGridView.MouseDown
        Dim ht = sender.HitTest(e.X, e.Y)

        sender.Tag = Nothing ' Dragしている行インデックス

        If ht.Type = DataGridViewHitTestType.RowHeader OrElse ht.Type = DataGridViewHitTestType.Cell Then
            Dim sel = sender.Rows(ht.RowIndex).Selected

            If sel Then
                sender.Tag = ht.RowIndex
            End If
            Dim ccol = MeisaiGridView.Columns.Item(ht.ColumnIndex)
            ' プロシージャー曖昧により対応
            If ccol.Tag.Split("|")(0) = "0" Then
                MeisaiGridView.MultiSelect = False
            Else
                MeisaiGridView.MultiSelect = True
            End If
        End If

    End Sub
#End Region

#Region "選択解除"
    ''' <summary>
    ''' Any button other than the right one, released after pressing on a row that was already
    ''' selected, unselects that row and clears the current cell.
    ''' </summary>
    Private Sub MeisaiGridView_MouseUp(sender As Object, e As MouseEventArgs) Handles MeisaiGridView.MouseUp
        If TypeOf (sender.Tag) Is Integer AndAlso e.Button <> MouseButtons.Right Then
            sender.Rows(CInt(sender.Tag)).Selected = False
            MeisaiGridView.CurrentCell = Nothing
        End If
    End Sub
#End Region


#Region "セル入力チェック（Grid)"
    ''' <summary>
    ''' Runs when focus leaves a row. If the row has changes, only the cell in e.ColumnIndex is
    ''' checked, then the whole row is saved and redrawn. A rejected value selects that cell and
    ''' cancels leaving the row.
    ''' </summary>
    Private Sub MeisaiGridView_RowValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles MeisaiGridView.RowValidating
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        Dim cell As DataGridViewCell = dgv.Rows(e.RowIndex).Cells(e.ColumnIndex)

        ' 新しい行は対象外
        If e.RowIndex = dgv.NewRowIndex Then
            Exit Sub
        End If

        ' 変更があれば（行単位）
        If dgv.IsCurrentRowDirty Then

            '更新対象行セット
            Dim str As String
            Dim Err As String = ""
            ' Marks only this row, so DataSave writes a single UPDATE.
            ReDim TargetRows(wNameConfig_Cnt)
            TargetRows(e.RowIndex) = -1

            If cell.ReadOnly = False Then
                str = If(cell.Value Is Nothing, "", cell.Value.ToString())
                If CheckText(str, e.ColumnIndex, Err) Then
                    MsgBox(Err, vbOKOnly, "入力エラー")
                    cell.Selected = True
                    e.Cancel = True
                    Exit Sub
                End If
            End If
            DataSave(TargetRows)                                                 'データの保存
            Proc_ReDisp()

            ' Editing restarts on the current cell after the redraw.
            MeisaiGridView.BeginEdit(True)
        End If

    End Sub
#End Region

#Region "明細グリッドビュー表示処理"
    ''' <summary>
    ''' With "On" the grid is rebuilt from scratch: columns, font and the current list's column
    ''' layout from wDetailListInput. With any other value the columns are kept and only the rows
    ''' are refilled from wNameConfig. Both paths set the row count and row heights, restore the
    ''' sort glyph from wSort and turn on row auto-sizing.
    ''' </summary>
    Private Sub MeisaiGrid_Disp(ByVal w_syori As String)
        If w_syori = "On" Then
            MeisaiGridView.Visible = False
            MeisaiGridView.AllowUserToDeleteRows = False                                    ' 行を削除(True可)
            MeisaiGridView.Columns.Clear()                                                  ' 既存列を削除
            MeisaiGridView.Rows.Clear()                                                     ' 既存行を削除

            MeisaiGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            MeisaiGridView.RowHeadersDefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
            MeisaiGridView.RowHeadersVisible = False                                        ' 先頭の行位置列 非表示

            ' フォント設定
            MeisaiGridView.Font = New Font(wDetailListInput(0).M90_yobi3, CSng(CDbl(wDetailListInput(0).M90_yobi4) * (Val(r_scale) / 100)))

            MeisaiGridView.AllowUserToDeleteRows = False                                    ' 行を削除(True可)
            MeisaiGridView.AllowUserToAddRows = False                                       ' 自動で行を追加(True可)
            MeisaiGridView.AllowUserToResizeRows = False                                    ' 行のリサイズ(True可)
            MeisaiGridView.MultiSelect = True                                               ' 複数セル選択可（True可）

            ' Gridの初期設定
            MeisaiGridView.ColumnCount = MeisaiGrid_Col + 1                                ' 列数指定
            For cCol As Integer = 0 To MeisaiGrid_Col
                MeisaiGridView.Columns.Item(cCol).Visible = False
                MeisaiGridView.Columns.Item(cCol).ReadOnly = True
            Next

            ' Gridのヘッダー、フィールド項目設定
            Dim mcou As Integer
            Dim wzumi As Boolean
            ' A record describes a column when M90_yobi3 is "1". Records with M90_yobi1 below 4
            ' apply to every list; the rest apply only when M90_value equals the selected list
            ' name.
            For jj As Integer = 1 To wDetailListInput_Cnt
                wzumi = False
                ' グリッドに表示するものだけ
                If wDetailListInput(jj).M90_yobi3 = "1" Then
                    If CInt(wDetailListInput(jj).M90_yobi1) < 4 Then
                        mcou = MeisaiGrid_Set(jj)            ' List2以降では指定した一覧のみ設定
                        If mcou > 0 Then wzumi = True
                    ElseIf wDetailListInput(jj).M90_value.Trim() = Cmb_ListName.Text Then
                        mcou = MeisaiGrid_Set(jj)            ' 指定した一覧のみ設定
                        If mcou > 0 Then wzumi = True
                    End If
                    ' M90_yobi1 is the 1-based column number, e.g. "5" shows column index 4.
                    If wzumi = True Then MeisaiGridView.Columns.Item(CInt(wDetailListInput(jj).M90_yobi1) - 1).Visible = True
                End If
            Next

            ' Only columns whose tag field 3 is "Col" or "Num" can be sorted from the header; this
            ' overrides the sort mode MeisaiGrid_Set chose from alignment.
            For Each eD As DataGridViewColumn In MeisaiGridView.Columns
                If MeisaiGridView.Columns(eD.Index).Visible = True Then
                    Dim tags As String() = DirectCast(MeisaiGridView.Columns(eD.Index).Tag, String).Split("|"c)
                    If tags(3) = "Col" OrElse tags(3) = "Num" Then
                        eD.SortMode = DataGridViewColumnSortMode.Programmatic
                    Else
                        eD.SortMode = DataGridViewColumnSortMode.NotSortable
                    End If
                End If
            Next


        End If


        ' One grid row per wNameConfig record, in the array's current, possibly sorted, order.
        MeisaiGridView.RowCount = wNameConfig_Cnt + 1
        Dim iRow As Integer = 0

        For iConfig As Integer = 0 To wNameConfig_Cnt
            ' 行追加時の横幅
            MeisaiGridView.Rows(iRow).Height = CInt(CInt(wDetailListInput(0).M90_yobi2) * (Val(r_scale) / 100))
            For ii As Integer = 0 To MeisaiGrid_Col
                ' 表示項目のみデータセット
                If MeisaiGridView.Columns.Item(ii).Visible = True Then
                    ' MeisaiGrid_Meisai takes a 1-based column number, hence ii + 1.
                    MeisaiGrid_Meisai(iRow, ii + 1, iConfig)
                End If
            Next
            iRow = iRow + 1
        Next

        ' 以前のソート順表示
        Dim wsort_Work() As String = wSort(Cmb_ListName.SelectedIndex).Split("|"c)
        ' Restores the glyph on the remembered sort column of the current list.
        MeisaiGridView.Columns(CInt(wsort_Work(Sort_Col))).HeaderCell.SortGlyphDirection = If(wsort_Work(Sort_Mode) = "ASC", SortOrder.Ascending, SortOrder.Descending)

        MeisaiGridView.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        ' 行の高さをセルの内容にあわせて自動調整する 変更不可時

        MeisaiGridView.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders

        If w_syori = "On" Then
            MeisaiGridView.Visible = True
            MeisaiGridView.CurrentCell = Nothing
        End If

    End Sub
#End Region

#Region "明細グリッドビューセット処理(一覧配置設定用初期値）"
    ''' <summary>
    ''' Applies one layout record to the column numbered M90_yobi1 (1-based). It sets width scaled
    ''' by r_scale and header text, and takes alignment and sort mode from M90_yobi9 ("16" left,
    ''' "32" centre, "64" right; the last two sortable). The column is read-only unless M90_yobi6 is
    ''' "1", and the Tag descriptor is written. Returns the column number, 0 when M90_yobi1 is
    ''' blank, and the caller then shows no column.
    ''' </summary>
    Private Function MeisaiGrid_Set(ByVal Idx As Integer) As Integer
        Dim ccou As Integer
        Dim w_Col As Integer           '列位置
        Dim w_Width As Integer         '項目幅
        Dim w_020 As String            '項目名称（画面表示）
        Dim w_022 As String            '項目入力可否
        Dim w_028 As String            '数値項目
        Dim w_029 As String            '漢字項目
        Dim w_031 As String            'SELECT項目適用範囲
        Dim w_032 As String            'データ区分
        Dim w_033 As String            '入力方式
        Dim w_034 As String            'データ位置項目数


        w_Col = If(wDetailListInput(Idx).M90_yobi1.Trim() <> "", CInt(wDetailListInput(Idx).M90_yobi1), 0)
        w_Width = If(wDetailListInput(Idx).M90_yobi2.Trim() <> "", CInt(wDetailListInput(Idx).M90_yobi2), 0)
        w_020 = wDetailListInput(Idx).M90_yobi4.Trim()
        w_022 = wDetailListInput(Idx).M90_yobi6.Trim()
        w_028 = wDetailListInput(Idx).M90_yobi7
        w_029 = wDetailListInput(Idx).M90_yobi8
        w_031 = wDetailListInput(Idx).M90_yobi9.Trim()
        w_032 = wDetailListInput(Idx).M90_yobi10.Trim()
        w_033 = wDetailListInput(Idx).M90_yobi11
        ' The field name stored in the tag falls back to M90_value when M90_yobi12 is blank.
        w_034 = If(wDetailListInput(Idx).M90_yobi12.Trim() <> "", wDetailListInput(Idx).M90_yobi12, wDetailListInput(Idx).M90_value)

        ccou = w_Col

        If w_Col <> 0 Then
            ' 列幅 ( 2 * 7.5 を標準にする )
            MeisaiGridView.Columns.Item(w_Col - 1).Width = CInt(w_Width * (Val(r_scale) / 100))

            ' ヘッダ項目名称（画面表示）セット
            MeisaiGridView.Columns.Item(w_Col - 1).HeaderText = w_020

            Select Case w_031
                Case "16"    ' SELECT項目0～0
                    MeisaiGridView.Columns.Item(w_Col - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                Case "32"    ' SELECT項目0～1
                    MeisaiGridView.Columns.Item(w_Col - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    MeisaiGridView.Columns.Item(w_Col - 1).SortMode = DataGridViewColumnSortMode.Programmatic
                Case "64"    ' SELECT項目0～2
                    MeisaiGridView.Columns.Item(w_Col - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    MeisaiGridView.Columns.Item(w_Col - 1).SortMode = DataGridViewColumnSortMode.Programmatic
            End Select

            '   項目入力可否
            If w_022 = "1" Then
                MeisaiGridView.Columns.Item(w_Col - 1).ReadOnly = False
            Else
                MeisaiGridView.Columns.Item(w_Col - 1).ReadOnly = True
            End If

            ' Tag layout is "yobi7|yobi8|yobi10|yobi11|field". Index 0 = "0" marks key entry, 2
            ' picks the validation and conversion kind, 3 the sub-kind and sort kind, and 4 the
            ' wNameConfig field name used for display, sort and the UPDATE column.
            MeisaiGridView.Columns.Item(w_Col - 1).Tag = w_028 & "|" & w_029 & "|" & w_032 & "|" & w_033 & "|" & w_034

        End If

        MeisaiGrid_Set = ccou

    End Function
#End Region

#Region "明細グリッドビューセット処理"
    ''' <summary>
    ''' Puts into cell (iCol - 1, iRow) the wNameConfig(iConfig) member named by that column's tag
    ''' field 4.
    ''' </summary>
    Private Sub MeisaiGrid_Meisai(ByVal iRow As Integer, ByVal iCol As Integer, ByVal iConfig As Integer)
        Dim wkwrk As String
        Dim ColumnStatus As String()
        ColumnStatus = DirectCast(MeisaiGridView.Columns(iCol - 1).Tag, String).Split("|"c)
        With wNameConfig(iConfig)
            wkwrk = ConfigDataGridSet(ColumnStatus(4), iConfig)
            MeisaiGridView(iCol - 1, iRow).Value = wkwrk
        End With
    End Sub
#End Region

#Region "明細グリッドビュー設定用"
    ''' <summary>
    ''' Maps a field name to a wNameConfig member; any name not listed, including an empty one,
    ''' yields "". GridDataConfigSet, the write side, lists the same names.
    ''' </summary>
    Private Function ConfigDataGridSet(ByVal DataName As String, ByVal iConfig As Integer) As String
        Dim wkwrk As String
        wkwrk = ""
        With wNameConfig(iConfig)
            Select Case DataName
                Case "number" : wkwrk = .M90_number
                Case "Yobi1" : wkwrk = .M90_yobi1
                Case "Yobi2" : wkwrk = .M90_yobi2
                Case "Yobi10" : wkwrk = .M90_yobi10
                Case "Yobi11" : wkwrk = .M90_yobi11
                Case "Yobi12" : wkwrk = .M90_yobi12
                Case "Yobi13" : wkwrk = .M90_yobi13
                Case "Yobi14" : wkwrk = .M90_yobi14
                Case "Yobi15" : wkwrk = .M90_yobi15
                Case "Yobi16" : wkwrk = .M90_yobi16
                Case "Yobi17" : wkwrk = .M90_yobi17
                Case "Yobi18" : wkwrk = .M90_yobi18
                Case "Yobi19" : wkwrk = .M90_yobi19
                Case "Yobi20" : wkwrk = .M90_yobi20
                Case "Yobi21" : wkwrk = .M90_yobi21
                Case "Yobi22" : wkwrk = .M90_yobi22
                Case "Yobi23" : wkwrk = .M90_yobi23
                Case "Yobi24" : wkwrk = .M90_yobi24
                Case "Yobi25" : wkwrk = .M90_yobi25
                Case "Yobi26" : wkwrk = .M90_yobi26
                Case "Yobi27" : wkwrk = .M90_yobi27
                Case "Yobi28" : wkwrk = .M90_yobi28
                Case "Yobi29" : wkwrk = .M90_yobi29
                Case "Yobi33" : wkwrk = .M90_yobi33
                Case "Yobi34" : wkwrk = .M90_yobi34
                Case "Yobi35" : wkwrk = .M90_yobi35
                Case "Yobi45" : wkwrk = .M90_yobi45
                Case "Yobi46" : wkwrk = .M90_yobi46
            End Select

        End With
        ConfigDataGridSet = wkwrk
    End Function
#End Region

#Region "行位置をセルの左上に合わせる"
    ''' <summary>
    ''' Moves both ByRef arguments from the given cell to the top-left of its selected block. It
    ''' steps diagonally up-left while cells stay selected, then left along that row, then up along
    ''' that column. Example: rows 2 to 4 and columns 1 to 3 selected, starting at row 4 column 3,
    ''' the diagonal stops at row 2 column 1 because row 1 column 0 is unselected, and neither later
    ''' walk moves further.
    ''' </summary>
    Private Sub Get_LeftCol(ByRef RowIndex As Integer, ByRef ColIndex As Integer)
        '選択セルの左上の位置を確定
        While 0 <= ColIndex And 0 <= RowIndex
            If MeisaiGridView(ColIndex, RowIndex).Selected = False Then
                Exit While
            End If
            ColIndex -= 1
            RowIndex -= 1
            If ColIndex < 0 Or RowIndex < 0 Then
                Exit While
            End If
        End While
        ColIndex = ColIndex + 1
        RowIndex = RowIndex + 1
        If ColIndex <> 0 And MeisaiGridView(ColIndex, RowIndex).Selected Then
            ColIndex -= 1
            While 0 <= ColIndex AndAlso MeisaiGridView(ColIndex, RowIndex).Selected
                ColIndex -= 1
            End While
            ColIndex = ColIndex + 1
        End If
        If RowIndex <> 0 And MeisaiGridView(ColIndex, RowIndex).Selected Then
            RowIndex = RowIndex - 1
            While RowIndex >= 0 And MeisaiGridView(ColIndex, RowIndex).Selected

                RowIndex = RowIndex - 1
                If RowIndex < 0 Then
                    Exit While
                End If
            End While
            RowIndex = RowIndex + 1
        End If

    End Sub
#End Region

#Region "取得データに入力値を変換する"
    ''' <summary>
    ''' Converts text to the value kept in the cell according to tag field 2. "1" keeps "1" and
    ''' turns anything else into "0". "3" keeps any text except "" and "0", which become "100" in a
    ''' "Wid" column and "" otherwise. Other kinds return the text unchanged, e.g. "yes" in a "1"
    ''' column becomes "0".
    ''' </summary>
    Private Function InitValue_Get(ByVal TargetCol As Integer, ByVal TargetVal As String) As String
        Dim TargetVal2 As String = ""
        '入力方式（0-キー入力 1-ディスプレイ 2-選択１ 3-選択２ 9-出力のみ）
        Dim ColumnStatus As String()
        ColumnStatus = DirectCast(MeisaiGridView.Columns(TargetCol).Tag, String).Split("|"c)

        Select Case ColumnStatus(2)
            Case "1"        ' チェックボックス 0/1に変換（1は"1"のみ）
                If TargetVal = "1" Then
                    TargetVal2 = TargetVal
                Else
                    TargetVal2 = "0"
                End If
            Case "3"
                If TargetVal <> "" AndAlso TargetVal <> "0" Then
                    TargetVal2 = TargetVal
                Else
                    Select Case ColumnStatus(3)
                        Case "Wid"
                            TargetVal2 = "100"
                        Case "Col"
                        Case "Length"

                    End Select
                End If
            Case Else
                TargetVal2 = TargetVal
        End Select
        InitValue_Get = TargetVal2

    End Function
#End Region

#Region "入力データの更新"
    ''' <summary>
    ''' For each row flagged -1, builds one UPDATE of M90_Config that sets each editable column's
    ''' tag field 4, lower-cased, to the cell text, plus update date, user code and host name. The
    ''' same values go into wNameConfig through GridDataConfigSet, so memory matches the table
    ''' without a reread.
    ''' </summary>
    Private Sub DataSave(ByVal TargetRows() As Integer)

        Cursor.Current = Cursors.WaitCursor                                         ' 砂時計（処理中）

        Dim cClassConfig As New DevClassLib.ClassConfig            ' 直接Gridデータを格納する

        Dim tmp_data As String
        Dim SqlPath As String

        For irow As Integer = 0 To wNameConfig_Cnt
            If TargetRows(irow) = -1 Then
                SqlPath = ""
                For Each eD As DataGridViewCell In MeisaiGridView.Rows(irow).Cells
                    If eD.ReadOnly = False Then
                        tmp_data = If(eD.Value Is Nothing, "", eD.Value.ToString())
                        Dim lcha() As String = DirectCast(MeisaiGridView.Columns(eD.ColumnIndex).Tag, String).Split("|"c)
                        If lcha(4).Trim <> "" Then
                            If SqlPath.Trim = "" Then
                                ' The closing quote of each value is added when the next pair
                                ' starts or, for the last one, when the statement is assembled;
                                ' e.g. two fields give "yobi13 = 'A',yobi14 = 'B'". Single quotes
                                ' in data are doubled.
                                SqlPath = lcha(4).ToLower & " = '" & tmp_data.Replace("'", "''")
                            Else
                                SqlPath = SqlPath & "',"
                                SqlPath = SqlPath & lcha(4).ToLower & " = '" & tmp_data.Replace("'", "''")
                            End If
                        End If

                        Call GridDataConfigSet(lcha(4), tmp_data, irow)
                    End If
                Next
                Dim cDB As New DevClassLib.ClassDB

                cDB.DB_Connect(cnn, HiKg, HiKan)
                lstrSQL = "UPDATE M90_Config SET "
                lstrSQL = lstrSQL & SqlPath & "'"
                lstrSQL = lstrSQL & ",updatedate           = '" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "'"
                lstrSQL = lstrSQL & ",updateid             = '" & cDevArrange.UserCode & "'"
                lstrSQL = lstrSQL & ",updateterminal       = '" & System.Net.Dns.GetHostName() & "'"
                ' Rows are matched by M90_line rather than by grid position, so the current sort
                ' order does not change which record is updated.
                lstrSQL = lstrSQL & " Where line           = " & wNameConfig(irow).M90_line

                cnn.Execute(lstrSQL)  'SQLの実行
                cDB.DB_Disconnect(cnn)
            End If

        Next


        Cursor.Current = Cursors.Default                           ' 矢印カーソル（処理終了）

    End Sub
#End Region

#Region "明細グリッドビューセット処理(ConfigNameデータ部）"
    ''' <summary>
    ''' 明細グリッドビューセット処理(NameConfig用(一覧配置設定用データ）)
    ''' </summary>
    ''' <param name="DataName">データ名</param>
    ''' <param name="ConfigData">入力データ</param>
    ''' <param name="iConfig">インデックス</param>
    Private Sub GridDataConfigSet(ByVal DataName As String, ByVal ConfigData As String, ByVal iConfig As Integer)
        ' The "number" field is converted with CDec, so its text has to parse as a decimal; names
        ' not listed leave the record unchanged.
        With wNameConfig(iConfig)
            Select Case DataName
                Case "number" : .M90_number = CDec(ConfigData)
                Case "Yobi1" : .M90_yobi1 = ConfigData
                Case "Yobi2" : .M90_yobi2 = ConfigData
                Case "Yobi10" : .M90_yobi10 = ConfigData
                Case "Yobi11" : .M90_yobi11 = ConfigData
                Case "Yobi12" : .M90_yobi12 = ConfigData
                Case "Yobi13" : .M90_yobi13 = ConfigData
                Case "Yobi14" : .M90_yobi14 = ConfigData
                Case "Yobi15" : .M90_yobi15 = ConfigData
                Case "Yobi16" : .M90_yobi16 = ConfigData
                Case "Yobi17" : .M90_yobi17 = ConfigData
                Case "Yobi18" : .M90_yobi18 = ConfigData
                Case "Yobi19" : .M90_yobi19 = ConfigData
                Case "Yobi20" : .M90_yobi20 = ConfigData
                Case "Yobi21" : .M90_yobi21 = ConfigData
                Case "Yobi22" : .M90_yobi22 = ConfigData
                Case "Yobi23" : .M90_yobi23 = ConfigData
                Case "Yobi24" : .M90_yobi24 = ConfigData
                Case "Yobi25" : .M90_yobi25 = ConfigData
                Case "Yobi26" : .M90_yobi26 = ConfigData
                Case "Yobi27" : .M90_yobi27 = ConfigData
                Case "Yobi28" : .M90_yobi28 = ConfigData
                Case "Yobi29" : .M90_yobi29 = ConfigData
                Case "Yobi33" : .M90_yobi33 = ConfigData
                Case "Yobi34" : .M90_yobi34 = ConfigData
                Case "Yobi35" : .M90_yobi35 = ConfigData
                Case "Yobi45" : .M90_yobi45 = ConfigData
                Case "Yobi46" : .M90_yobi46 = ConfigData
            End Select

        End With
    End Sub
#End Region

#Region "セル値チェック"
    ''' <summary>
    ''' Returns True when the value is rejected and puts the message in Err. Tag field 2 picks the
    ''' rule: "" requires non-blank text only where the header contains "名称", "1" allows exactly "0"
    ''' or "1", and "3" needs a number whose range depends on field 3 and the selected list. Any
    ''' other kind accepts everything.
    ''' </summary>
    Private Function CheckText(ByVal TextValue As String, ByVal Col As Integer, ByRef Err As String) As Boolean
        Dim tmp As String()
        ' 入力方式（0-キー入力 1-ディスプレイ 2-選択１ 3-選択２ 9-出力のみ）
        tmp = DirectCast(MeisaiGridView.Columns(Col).Tag, String).Split("|"c)

        CheckText = False
        Err = ""
        Select Case tmp(2)
            Case ""
                If MeisaiGridView.Columns(Col).HeaderText.Contains("名称") Then
                    If TextValue.Trim = "" Then
                        Err = "名称を入力してください。"
                        CheckText = True
                    End If
                End If
            Case "1"
                ' チェックボックス 0/1
                If IsNumeric(TextValue) Then
                    If TextValue <> "0" AndAlso TextValue <> "1" Then
                        CheckText = True
                    End If
                Else
                    CheckText = True
                End If
                If CheckText = True Then Err = "0または1の数字を入力してください。"
            Case "3"
                ' 数字のみ
                If IsNumeric(TextValue) Then
                    Select Case tmp(3)
                        Case "Wid"
                            ' "Wid" accepts 1 to 65536.
                            If CInt(TextValue) >= 1 And CInt(TextValue) < 65537 Then
                            Else
                                Err = "1から65536までの数字を入力してください。"
                                CheckText = True
                            End If
                        Case "Col"
                            ' In lists whose name contains "ラベル", column index 3 accepts 999 or 10
                            ' to 31, and other "Col" columns accept only 1 or 2.
                            If Cmb_ListName.Text.Contains("ラベル") Then
                                If Col = 3 Then
                                    If CInt(TextValue) = 999 OrElse (CInt(TextValue) > 9 AndAlso CInt(TextValue) < 32) Then
                                    Else
                                        Err = "999または10～31までの数字を入力してください。"
                                        CheckText = True
                                    End If
                                Else
                                    If TextValue = "1" OrElse TextValue = "2" Then
                                    Else
                                        Err = "1または2の数字を入力してください。"
                                        CheckText = True
                                    End If
                                End If
                            Else
                                If MeisaiGridView.Columns(Col).HeaderText.Contains("999") Then
                                    ' Accepts 999, or a position from 1 to the item count (wNameConfig_Cnt is the
                                    ' last record index).
                                    If CInt(TextValue) = 999 OrElse (CInt(TextValue) > 0 AndAlso CInt(TextValue) <= wNameConfig_Cnt + 1) Then
                                    Else
                                        Err = "999または1～" & wNameConfig_Cnt + 1 & "までの数字を入力してください。"
                                        CheckText = True
                                    End If
                                Else
                                    If CInt(TextValue) = 999 Or (CInt(TextValue) > 0 And CInt(TextValue) < 655) Then
                                    Else
                                        Err = "1から654までの数字を入力してください。"
                                        CheckText = True
                                    End If
                                End If
                            End If
                        Case "Length"
                            ' "Length" accepts 1 to 255.
                            If CInt(TextValue) > 0 AndAlso CInt(TextValue) < 256 Then
                            Else
                                Err = "1から255までの数字を入力してください。"
                                CheckText = True
                            End If
                    End Select
                Else
                    ' Text that is not numeric is always rejected in "Wid", in label column 3 and
                    ' in columns whose header contains "999"; elsewhere a blank value is still
                    ' accepted.
                    Select Case tmp(3)
                        Case "Wid"
                            Err = "半角数字以外の文字は入力できません。"
                            CheckText = True
                        Case Else
                            If Cmb_ListName.Text.Contains("ラベル") Then
                                If Col = 3 Then
                                    Err = "999または10～31までの数字を入力してください。"
                                    CheckText = True
                                Else
                                    If TextValue.Trim <> "" Then
                                        Err = "1または2の数字を入力してください。"
                                        CheckText = True
                                    End If
                                End If
                            Else
                                If MeisaiGridView.Columns(Col).HeaderText.Contains("999") Then
                                    Err = "999または1～" & wNameConfig_Cnt + 1 & "までの数字を入力してください。"
                                    CheckText = True
                                Else
                                    If TextValue.Trim <> "" Then
                                        Err = "半角数字以外の文字は入力できません。"
                                        CheckText = True
                                    End If
                                End If
                            End If
                    End Select
                End If

        End Select

    End Function
#End Region

#Region "ソート処理"
    ''' <summary>
    ''' Calls Data_Sort with the sort kind from tag field 3 of column wCol, the direction,
    ''' RadioButton_List, the last index, the current rows and the field name wField, then replaces
    ''' wNameConfig with the sorted output array toConfig.
    ''' </summary>
    Private Sub DataSort(ByVal wCol As String, ByVal wMode As String, ByVal wField As String)
        Dim wmode1 As SortOrder
        wmode1 = If(wMode = "ASC", SortOrder.Ascending, SortOrder.Descending)
        ' ソート処理
        Dim wrow As Integer = CInt(wCol)
        Dim tpConfig(wNameConfig_Cnt) As DevClassLib.ClassConfig.TYPE_Config
        Dim toConfig(wNameConfig_Cnt) As DevClassLib.ClassConfig.TYPE_Config
        tpConfig = wNameConfig

        Dim tcConfig As New DevClassLib.ClassConfig
        Dim lcha() As String = DirectCast(MeisaiGridView.Columns(wrow).Tag, String).Split("|"c)


        tcConfig.Data_Sort(lcha(3), wmode1, RadioButton_List, wNameConfig_Cnt, tpConfig, wField, toConfig)
        tcConfig = Nothing
        ' From here wNameConfig is in the new order, but the grid shows it only after the next
        ' MeisaiGrid_Disp.
        wNameConfig = toConfig

    End Sub
#End Region

#Region "再表示"
    ''' <summary>
    ''' Runs after every save: re-sorts by the current list's remembered order so edited rows move
    ''' to their sorted place, refills the rows without rebuilding columns, and refreshes an open
    ''' preview.
    ''' </summary>
    Private Sub Proc_ReDisp()

        Dim lcha() As String = wSort(Cmb_ListName.SelectedIndex).Split("|"c)

        DataSort(lcha(Sort_Col), lcha(Sort_Mode), lcha(Sort_Field))
        '再描画
        MeisaiGrid_Disp("Off")
        Proc_Preview("Off")

    End Sub
#End Region

#Region "プレビュー表示"
    ''' <summary>
    ''' With "On" a missing preview is created and shown; with "Off" nothing happens when none
    ''' exists. An existing preview is refreshed either way. It receives the list name, tag field 4
    ''' of column 3, the rows, and tag field 4 of column 4 only when that header contains "可否".
    ''' </summary>
    Private Sub Proc_Preview(ByVal ReDisp As String)

        Dim wreDO As Boolean = False
        Dim wshozai As String
        Dim wkanno As String
        Dim lcha2() As String

        If cDetailListPreview Is Nothing Then
            If ReDisp = "Off" Then Exit Sub
            wreDO = True
        End If

        '　プレビューの所在欄のマスタ名称表示
        lcha2 = DirectCast(MeisaiGridView.Columns(3).Tag, String).Split("|"c)
        wshozai = lcha2(4)
        '　プレビューの管轄箇所欄のマスタ名称表示
        wkanno = ""
        If MeisaiGridView.Columns(4).HeaderText.Contains("可否") Then
            lcha2 = DirectCast(MeisaiGridView.Columns(4).Tag, String).Split("|"c)
            wkanno = lcha2(4)
        End If

        If wreDO = True Then
            cDetailListPreview = New DetailListPreview(Cmb_ListName.Text, wshozai, wNameConfig, wNameConfig_Cnt, wkanno)
            cDetailListPreview.Show()
        Else
            cDetailListPreview.Proc_ReDisp(Cmb_ListName.Text, wshozai, wNameConfig, wNameConfig_Cnt, wkanno)
        End If


    End Sub
#End Region

#Region "データ取得"
    ''' <summary>
    ''' Loads two record sets through ClassConfig: configuration name "DevArrangeName" into
    ''' wNameConfig (the grid rows) and "DetailListInput" into wDetailListInput (form settings, list
    ''' names and column layout). Each counter stays -1 when ConfigSelect returns "NG"; otherwise
    ''' GetConfig_Cnt gives the last index and records are copied one by one with Get_Back_Config.
    ''' </summary>
    Private Sub DataIn()
        Dim cConfig As New DevClassLib.ClassConfig

        ' 設定名称データ(一覧配置用データ）
        wNameConfig_Cnt = -1
        cConfig.KeyD_Config.M90_configname = "DevArrangeName"
        If cConfig.ConfigSelect(CStr(14), cConfig.KeyD_Config, "") <> "NG" Then
            wNameConfig_Cnt = cConfig.GetConfig_Cnt()
            ReDim wNameConfig(wNameConfig_Cnt)
            For iCnt As Integer = 0 To wNameConfig_Cnt
                wNameConfig(iCnt) = cConfig.Get_Back_Config(CShort(iCnt))
            Next
        End If

        ' 設定名称データ
        wDetailListInput_Cnt = -1
        ' The same ClassConfig instance is reused, with only the configuration name in the key
        ' changed, for the second read.
        cConfig.KeyD_Config.M90_configname = "DetailListInput"
        If cConfig.ConfigSelect(CStr(14), cConfig.KeyD_Config, "") <> "NG" Then
            wDetailListInput_Cnt = cConfig.GetConfig_Cnt()
            ReDim wDetailListInput(wDetailListInput_Cnt)
            For iCnt As Integer = 0 To wDetailListInput_Cnt
                wDetailListInput(iCnt) = cConfig.Get_Back_Config(CShort(iCnt))
            Next
        End If

        cConfig = Nothing

    End Sub
#End Region
End Class
