' Handles the asset screen's print mode, along with a few grid helpers. A print panel lists the
' device types of the chosen icon switch, each with a checkbox. Printing walks the checked rows
' and switches to the tab with the same index. It reloads the detail grid with its Excel column
' layout and writes each non-empty grid to its own copy of an Excel template sheet through
' late-bound COM. Control_Enable narrows the detail panel by the print panel's width when print
' mode starts and widens it back on close, so its False and True calls must alternate.
' Pf_PanelClose_Click restores the column positions saved in MeisaiCol_PosWk during printing, or
' the tab or icon switch recorded in the wk fields.
Imports DevClassLib

Partial Public Class FacilityAssets
    Inherits Form

    ''' <summary>
    ''' Opens the scrap form for the detail row accepted by MeisaiGridView_CheckRow, which supplies
    ''' Position. Any scrap form already held in MainProc.cMeScrap is closed and disposed first, so
    ''' only one instance is kept.
    ''' </summary>
    Private Sub Pf_Scrap_Click(sender As Object, e As EventArgs) Handles Pf_Scrap.Click
        Dim Position As String = ""
        Dim Ret As Boolean

        Ret = MeisaiGridView_CheckRow(Position)
        If Ret = True Then
            If Not IsNothing(MainProc.cMeScrap) Then
                MainProc.cMeScrap.Close()
                MainProc.cMeScrap.Dispose()
            End If
            MainProc.cMeScrap = New MeScrap("FacilityAssets", Position, "", "")
            MainProc.cMeScrap.Show()
        End If

    End Sub

    ''' <summary>
    ''' Keeps HScrollBar1 in step when the grid itself scrolls, using the first visible column index
    ''' directly as the bar value. An index outside the bar's Minimum..Maximum raises
    ''' ArgumentOutOfRangeException, which is ignored here, so the bar keeps its previous position.
    ''' </summary>
    Private Sub TotalGridView_Scroll(sender As Object, e As ScrollEventArgs) Handles TotalGridView.Scroll
        Try
            HScrollBar1.Value = TotalGridView.FirstDisplayedScrollingColumnIndex
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Works in the other direction: the bar value is taken as a column index, so the grid's first
    ''' visible column follows the bar. The position is also kept in HScrollBarPos.
    ''' </summary>
    Private Sub HScrollBar1_Scroll(sender As Object, e As ScrollEventArgs) Handles HScrollBar1.Scroll
        TotalGridView.FirstDisplayedScrollingColumnIndex = e.NewValue
        HScrollBarPos = e.NewValue
    End Sub

    ''' <summary>
    ''' Draws a 1-based row number, right-aligned and vertically centred, in the row header, so row
    ''' index 0 shows as 1. The rectangle is 4 pixels narrower than the header so the text stays off
    ''' the grid edge.
    ''' </summary>
    Private Sub TotalGridView_RowPostPaint1(sender As Object, e As DataGridViewRowPostPaintEventArgs) Handles TotalGridView.RowPostPaint
        Dim textFormat As TextFormatFlags
        textFormat = TextFormatFlags.Right Or TextFormatFlags.VerticalCenter
        Dim rectangle As New Rectangle(New Point(e.RowBounds.Location.X, e.RowBounds.Location.Y),
            New Size(TotalGridView.RowHeadersWidth - 4, e.RowBounds.Height))
        TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString,
            e.InheritedRowStyle.Font, rectangle, e.InheritedRowStyle.ForeColor, textFormat)
    End Sub

    ''' <summary>
    ''' Fills the print selection list from the remarks of the current icon switch's MainDeviceIcon
    ''' array. With "On" it first rebuilds the two columns, header style and scaled font; with any
    ''' other value it only refills the rows.
    ''' </summary>
    Private Sub PrintGrid_Disp(ByVal w_syori As String)
        Dim Print_Col As New DataGridViewCheckBoxColumn

        If w_syori = "On" Then
            PrintGridView.Visible = False
            PrintGridView.EnableHeadersVisualStyles = False
            PrintGridView.Columns.Clear()
            PrintGridView.Rows.Clear()

            PrintGridView.EnableHeadersVisualStyles = False
            PrintGridView.ColumnHeadersDefaultCellStyle.BackColor = Color.FromName(wDevArrangeList(0).M90_yobi15)
            PrintGridView.ColumnCount = 2
            PrintGridView.ColumnHeadersHeight = 25

            ' ColumnCount creates two text columns, and the first is swapped for a checkbox
            ' column. Column 0 then holds the print flag and column 1 the type name, as the print
            ' and click handlers expect.
            PrintGridView.Columns.RemoveAt(0)
            PrintGridView.Columns.Insert(0, Print_Col)
            PrintGridView.Columns(0).Width = 40
            PrintGridView.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            PrintGridView.Columns(0).HeaderText = "選択"

            PrintGridView.Columns(1).Width = 195
            PrintGridView.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            PrintGridView.Columns(1).HeaderText = "種別名"

            PrintGridView.AllowUserToDeleteRows = False
            PrintGridView.AllowUserToAddRows = False
            PrintGridView.AllowUserToResizeRows = False

            Dim col As DataGridViewColumn
            For Each col In PrintGridView.Columns
                col.SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            ' The font size is the detail grid's size scaled by the percentage in r_scale; for
            ' example, size 10 at scale 150 gives 15.
            PrintGridView.Font = New System.Drawing.Font(MeisaiGrid_FontName, CSng(Convert.ToDouble(MeisaiGrid_FontSize) * (Val(r_scale) / 100)))


        End If
        ' Rows are first sized to the whole array so every index can be written, then trimmed to
        ' the filled count. The loop stops at the first blank remark, so five entries whose third
        ' is blank leave two rows, both checked.
        PrintGridView.RowCount = UBound(DeviceIcon(R_Devicechange).MainDeviceIcon) + 1

        Dim cnt As Integer
        cnt = 0
        For Ind As Integer = 0 To UBound(DeviceIcon(R_Devicechange).MainDeviceIcon)
            If Trim(DeviceIcon(R_Devicechange).MainDeviceIcon(Ind).remarks) = "" Then
                Exit For
            End If
            PrintGridView(0, cnt).Value = True
            PrintGridView(1, cnt).Value = DeviceIcon(R_Devicechange).MainDeviceIcon(Ind).remarks
            cnt = cnt + 1
        Next
        PrintGridView.RowCount = cnt
        PrintGridView.Visible = True
        ' Clearing CurrentCell leaves no cell selected after the refill.
        PrintGridView.CurrentCell = Nothing
    End Sub

    ''' <summary>
    ''' Leaves print mode by hiding the panel and widening the detail area back through
    ''' Control_Enable(True).
    ''' </summary>
    Private Sub Pf_PanelClose_Click(sender As Object, e As EventArgs) Handles Pf_PanelClose.Click
        Dim fs As Integer

        Panel_Print.Visible = False

        Control_Enable(True)

        ' Only one kind of change is restored, in priority order: a different icon switch, else a
        ' different tab, else the column layout replaced during printing.
        If Cmb_DeviceChange.Text <> wkDeviceChangeText Then
            'ｱｲｺﾝ切替が違う場合
            TabControl_SelIdx = wkTabIndex
            Cmb_DeviceChange.Text = wkDeviceChangeText
        Else

            If TabControl.SelectedIndex <> wkTabIndex Then
                'タグが存在しない場合

                sw_TabControl = "On"
                TabControl.SelectedIndex = wkTabIndex
            Else

                ' The range includes wDevArrangeName_Cnt, the same range Pf_Print_Click used when
                ' saving positions, so every saved entry is copied back.
                For fs = 0 To wDevArrangeName_Cnt
                    MeisaiCol_Pos(fs) = MeisaiCol_PosWk(fs)
                Next

                Dim Conf As New ClassConfig

                MeisaiGrid_Col = Conf.Row_Count(MeisaiCol_Use, MeisaiCol_Pos, wDevArrangeName_Cnt)
                Conf = Nothing

                ' The grid is recopied and redrawn only when at least one column is in use.
                If MeisaiGrid_Col > 0 Then
                    MeisaiDevArrangeCopy()
                    MeisaiGrid_Disp("On")
                    Refresh()
                End If
            End If
        End If

        ' If the detail checkbox no longer matches the saved wkDispType, the summary checkbox is
        ' set.
        If Check_Syousai.Checked <> wkDispType Then
            Check_Syukei.Checked = True
        End If

        TabControl_SelIdx = 0

    End Sub

    ''' <summary>
    ''' A click on any data cell toggles that row's print flag in column 0. Header clicks give an
    ''' index of -1 and are ignored.
    ''' </summary>
    Private Sub PrintGridView_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles PrintGridView.CellMouseClick
        If e.RowIndex >= 0 And e.ColumnIndex >= 0 Then
            If PrintGridView.CurrentRow.Cells(0).Value Then
                PrintGridView.CurrentRow.Cells(0).Value = False
            Else
                PrintGridView.CurrentRow.Cells(0).Value = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same 1-based row numbering as the total grid, drawn in the print list's header.
    ''' </summary>
    Private Sub PrintGridView_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs) Handles PrintGridView.RowPostPaint


        Dim textFormat As TextFormatFlags
        textFormat = TextFormatFlags.Right Or TextFormatFlags.VerticalCenter

        Dim rectangle As New Rectangle(New Point(e.RowBounds.Location.X, e.RowBounds.Location.Y),
            New Size(PrintGridView.RowHeadersWidth - 4, e.RowBounds.Height))


        TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString, e.InheritedRowStyle.Font, rectangle,
            e.InheritedRowStyle.ForeColor, textFormat)

    End Sub

    ''' <summary>
    ''' Maps the texts ｱｲｺﾝ切替1 to ｱｲｺﾝ切替4 to the switch numbers "1" to "4", and any other text to an
    ''' empty string. Outside loading (FLoad_sw "Off"), it refills the print list and copies the
    ''' choice to the main icon switch combo.
    ''' </summary>
    Private Sub Cmb_PrintDeviceChange_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_PrintDeviceChange.SelectedIndexChanged
        Select Case Cmb_PrintDeviceChange.Text
            Case "ｱｲｺﾝ切替1"
                R_Devicechange = "1"
            Case "ｱｲｺﾝ切替2"
                R_Devicechange = "2"
            Case "ｱｲｺﾝ切替3"
                R_Devicechange = "3"
            Case "ｱｲｺﾝ切替4"
                R_Devicechange = "4"
            Case Else
                R_Devicechange = ""
        End Select

        If FLoad_sw = "Off" Then
            PrintGrid_Disp("On")
            Cmb_DeviceChange.Text = Cmb_PrintDeviceChange.Text
        End If
    End Sub

    ''' <summary>
    ''' Exports every checked type to a workbook opened from the template, with one sheet per
    ''' non-empty grid. Afterwards the template sheet is deleted and the workbook is saved under a
    ''' name the user picks, or only shown if saving is cancelled or fails.
    ''' </summary>
    Private Sub Pf_Print_Click(sender As Object, e As EventArgs) Handles Pf_Print.Click
        Dim PrintFlg As Integer
        Dim Result As String = "OK"
        Dim ExcelPath As String = ""
        Dim AppTitle As String = ""
        Dim PrintFile As String = "資産管理一覧表.xlsx"
        Dim PrintFile2 As String = "資産管理詳細一覧.xlsx"
        Dim sheetNo As Integer = 0

        Cursor.Current = Cursors.WaitCursor

        PrintFlg = 0
        ' With nothing checked there is nothing to print, so the handler returns before the
        ' confirmation.
        For cnt As Integer = 0 To PrintGridView.RowCount - 1
            If PrintGridView(0, cnt).Value Then
                PrintFlg = PrintFlg + 1
            End If
        Next

        If PrintFlg = 0 Then
            Exit Sub
        End If

        Dim cCom As New ClassCommon

        If MessageBox.Show("この処理「詳細出力」を行うと、" & vbCrLf & "Excelを起動して【" & PrintFile & "】にデータを出力します。" & vbCrLf & vbCrLf, "処理確認",
            MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) <> DialogResult.OK Then
            Cursor.Current = Cursors.Default
            cCom = Nothing
            Exit Sub
        End If

        Dim cXL As New ClassExcel

        StartDir = cCom.Get_Default("資料先Path") & cCom.Get_Default("XslPath")
        Dim newFile As New System.IO.FileInfo(StartDir & "\" & PrintFile)

        Dim ExcelFile As String = System.IO.Path.Combine(newFile.DirectoryName, newFile.Name)

        If newFile.Exists = False Then
            MsgBox(PrintFile & "がありません。" & vbCrLf & "処理を中止します。", MsgBoxStyle.OkOnly, "処理結果")
            cCom = Nothing
            Exit Sub
        End If

        ' Moving the file to the .BK name and straight back leaves it under its original name. The
        ' pair fails while another process holds the file open, which is reported as in use before
        ' Excel is started.
        Try
            'バックアップファイル作成
            newFile.MoveTo(StartDir & "\" & PrintFile & ".BK")
            newFile.MoveTo(StartDir & "\" & PrintFile)
            ' ExcelFile already holds a full path, so Path.Combine returns it unchanged.
            ExcelFile = System.IO.Path.Combine(newFile.DirectoryName, ExcelFile)

        Catch ex As Exception
            MessageBox.Show(newFile.Name & "は他のユーザーが使用中です。", "処理結果",
                 MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cCom = Nothing
            Exit Sub
        End Try

        Dim Conf As New ClassConfig

        Print_sw = "On"

        Try
            objExcel = CreateObject("Excel.Application")

            'Excelの処理
            ExcelPath = System.IO.Path.GetFullPath(ExcelFile)

            objExcel.Visible = False
            ' With alerts off, Sheet.Delete and SaveAs over an existing file run without Excel
            ' prompts.
            objExcel.DisplayAlerts = False

            objWorkBooks = objExcel.Workbooks

            objWorkBook = objWorkBooks.Open(ExcelPath)

            For Row As Integer = 0 To PrintGridView.RowCount - 1

                Dim intWork As Integer
                If PrintGridView(0, Row).Value Then

                    intWork = Row
                    If intWork = -1 Then
                        intWork = 0
                    End If

                    ' Row i of the print list is taken to be tab i, and sw_TabControl is "Off"
                    ' only while that tab is selected.
                    sw_TabControl = "Off"
                    TabControl.SelectedIndex = intWork
                    sw_TabControl = "On"

                    MeisaiDevArrangeCopy()

                    If wDevice_Cnt < 0 Then

                        MsgBox(TabControl.TabPages(intWork).Text & "の出力データがありません。", MsgBoxStyle.OkOnly, "データ")

                    Else

                        ConfigInSet()

                        'フィールドを詳細一覧に設定
                        For cnt As Integer = 0 To wDevArrangeName_Cnt
                            ' The current positions are saved to MeisaiCol_PosWk before the Excel
                            ' layout replaces them. Pf_PanelClose_Click later copies them back.
                            MeisaiCol_PosWk(cnt) = MeisaiCol_Pos(cnt)
                            MeisaiCol_Pos(cnt) = MeisaiCol_PosExcel(cnt)
                        Next

                        MeisaiGrid_Col = Conf.Row_Count(MeisaiCol_Use, MeisaiCol_Pos, wDevArrangeName_Cnt)

                        MeisaiGrid_Disp("On")
                        Refresh()


                    End If

                    If MeisaiGridView.Rows.Count <> 0 Then
                        sheetNo = sheetNo + 1

                        ' wDataGridView refers to the same grid object, so removing the column
                        ' here also removes it from the detail grid on screen.
                        wDataGridView = MeisaiGridView

                        wDataGridView.Columns.RemoveAt(MeisaiGrid_Col)

                        ' Copying the sheet before itself puts the copy at position sheetNo and
                        ' pushes the template one place right, so the template stays at sheetNo +
                        ' 1. For example, with the template first, export one fills sheet 1 and
                        ' moves the template to 2; export two fills sheet 2 and moves it to 3. The
                        ' copy keeps the template's formatting, and only its contents are cleared.
                        objSheet = objWorkBook.Sheets(sheetNo)
                        objSheet.copy(before:=objSheet)
                        objSheet = objWorkBook.Sheets(sheetNo)
                        objWorkBook.Sheets(sheetNo).cells.ClearContents


                        objSheet.activate
                        AppTitle = "資産管理集計表＜" & PrintGridView(1, Row).Value & "＞"
                        ' Each sheet is named after its type name, which also goes into the title
                        ' passed to the print routine.
                        objWorkBook.Sheets(sheetNo).Name = PrintGridView(1, Row).Value

                        cXL.FacilityAssets_Excel_Print(MeisaiGrid_FontName, Convert.ToInt32(MeisaiGrid_FontSize), wDataGridView, 2, AppTitle, objExcel, objSheet, MeiSleepTime, MeiDspCount)
                    End If
                End If
            Next

            If sheetNo > 0 Then
                ' Only the copies are renamed, so the sheet deleted here by the name Sheet1 is the
                ' template.
                objWorkBook.Sheets("Sheet1").Delete

                Dim StartPath As String
                Dim saveFile As String = ""

                StartPath = cCom.Get_Default("資料先Path") & cCom.Get_Default("XslOutPath")
                ExcelPath = System.IO.Path.GetFullPath(StartPath & "\" & PrintFile2)
                Dim localnm As String = ""
                Dim newnm As String = ""

                ' Any error from the dialog leaves saveFile empty, which is handled the same as
                ' Cancel.
                Try
                    ' ダイアログボックスのタイトル
                    Using Dlg As New SaveFileDialog
                        Dlg.Title = "名前を付けて保存"
                        ' 表示するフィルタ
                        ' 例 : VisualBasicのソースファイル|*.vb|すべてのファイル(*.*)|*.*
                        Dlg.Filter = "Excelファイル|*.xlsx"
                        ' ファイル名
                        Dlg.FileName = PrintFile2
                        ' 初期表示するディレクトリ
                        Dlg.InitialDirectory = System.IO.Path.GetFullPath(StartPath)

                        If Dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                            saveFile = Dlg.FileName       '選択されたファイルの絶対パスを取得します。
                        End If
                    End Using
                Catch ex As Exception

                End Try

                ' With no file chosen, the workbook is only shown. newnm takes the template name,
                ' which the unsaved workbook still carries.
                If Trim(saveFile) = "" Then
                    newnm = PrintFile
                    MessageBox.Show("【名前を付けて保存】はキャンセルされました。" & vbCrLf & "【" & PrintFile & "】のファイル名で表示のみ行います。", "処理結果",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Else
                    Dim Inf As New System.IO.FileInfo(saveFile)
                    localnm = Inf.Name


                    ' An existing target gets the same move-and-back test for an open handle as
                    ' the template. SaveAs then overwrites it without a prompt because alerts are
                    ' off.
                    If Inf.Exists Then
                        Try
                            'バックアップファイル作成
                            Inf.MoveTo(Inf.DirectoryName & "\" & Inf.Name & ".BK")
                            Inf.MoveTo(Inf.DirectoryName & "\" & localnm)
                            objWorkBook.saveas(saveFile)
                            newnm = Inf.Name

                        Catch ex As Exception
                            newnm = PrintFile
                            MessageBox.Show("【" & Inf.Name & "】は" & vbCrLf &
                            "他のユーザーが使用中のため保存できませんでした。" & vbCrLf &
                            "【" & PrintFile & "】のファイル名で表示のみ行います。",
                            "処理結果",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End Try
                    Else
                        objWorkBook.saveas(saveFile)
                        newnm = Inf.Name
                    End If
                End If

                objExcel.Visible = True

                ' newnm holds the workbook's file name, which Excel uses as its window title, so
                ' AppActivate can bring that window forward. The first sheet is then selected at
                ' A1.
                AppActivate(newnm)
                objSheet = objWorkBook.Sheets(1)
                objSheet.activate
                objSheet.Cells(1, 1).Select
            End If

        Catch ex As Exception


            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Excel")

            Result = "ERR"
        Finally

            ' Each COM reference held in a field is released and set to Nothing, so the next print
            ' starts without stale objects.
            If Not IsNothing(objWorkBook) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objWorkBook)
                objWorkBook = Nothing
            End If

            If Not IsNothing(objWorkBooks) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objWorkBooks)
                objWorkBooks = Nothing
            End If

            If Not IsNothing(objSheet) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objSheet)
                objSheet = Nothing
            End If

            ' When sheets were output, Excel is left running for the user to view the workbook, so
            ' only the reference is released; otherwise the process is quit.
            If Result = "OK" And sheetNo > 0 Then    'スリープ処理中のExcelエラーチェック用
                'アクティブなプロセスを終了させる
                If Not IsNothing(objExcel) Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)
                    objExcel = Nothing
                End If
            Else
                ' On an error, or when no sheet was written, Excel is quit before its reference is
                ' released so no hidden instance stays running.
                If Not IsNothing(objExcel) Then
                    objExcel.Quit()
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)
                    objExcel = Nothing
                End If
            End If

            ' Forces a collection so the runtime can finalize any COM wrappers still waiting.
            GC.Collect()
        End Try

        Cursor.Current = Cursors.Default
        Conf = Nothing
        cCom = Nothing
        cXL = Nothing
        Print_sw = "Off"

        Pf_PanelClose.Focus()
    End Sub

    ''' <summary>
    ''' Enables or disables the controls outside the print panel. The width change is relative, not
    ''' absolute: with a 1000-pixel detail panel and a 250-pixel print panel, False gives 750 and a
    ''' 738 grid, and True returns to 1000 and 988.
    ''' </summary>
    Private Sub Control_Enable(State As Boolean)

        Panel_Operation.Enabled = State
        Panel_Total.Enabled = State
        Cmb_DispScaling.Enabled = State
        Cmb_DeviceChange.Enabled = State
        Check_Syousai.Enabled = State
        Check_Syukei.Enabled = State
        Pf_ReDisp.Enabled = State
        Pf_Cnt.Enabled = State
        Pf_Meisai.Enabled = State
        Pf_DevConfig.Enabled = State
        Pf_Replenish.Enabled = State
        Pf_Scrap.Enabled = State

        If State = False Then
            '印刷設定の場合
            Panel_Meisai.Width = Panel_Meisai.Width - Panel_Print.Width
            MeisaiGridView.Width = Panel_Meisai.Width - 12

        Else
            '印刷設定の場合
            Panel_Meisai.Width = Panel_Meisai.Width + Panel_Print.Width
            MeisaiGridView.Width = Panel_Meisai.Width - 12

        End If


    End Sub

End Class
