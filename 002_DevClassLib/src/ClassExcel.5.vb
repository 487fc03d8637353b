' Exports a DataGridView to an already-open worksheet that the caller passes in as late-bound
' objects, and locates template workbooks. The export writes a title and a header row. It then
' fills every data cell with a single array assignment while a progress form tracks the rows, and
' converts selected columns to numbers with Excel's paste-special multiply. Finally it sets the
' print title rows and deletes leftover rows and columns. A private converter turns column indexes
' into A1 letters for those column ranges.
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class ClassExcel

    ''' <summary>
    ''' Turns a 1-based column index into A1 letters, using at most three letters; iAlpha, iNum and
    ''' iRemainder are base-26 digits that have no zero digit. For 28, iNum = Int(27/26) = 1 and the
    ''' remainder is 2, giving "AB". For 26, iNum = Int(25/26) = 0 and the remainder is 26, giving
    ''' "Z".
    ''' </summary>
    Private Function ConvertToLetter(ColIndex As Integer) As String
        Dim aNum As String = String.Empty
        Dim iNum As Integer
        Dim iAlpha As Integer
        Dim iRemainder As Integer
        Try
            ' Past 702 (ZZ) a third letter is needed; for 703, iAlpha = Int(676/676) = 1, iNum =
            ' Int(26/26) = 1 and the remainder is 1, giving "AAA".
            If (ColIndex > 702) Then
                iAlpha = Int((ColIndex - 26 - 1) / 676)
            End If
            iNum = Int((ColIndex - iAlpha * 26 * 26 - 1) / 26)
            iRemainder = ColIndex - iAlpha * 26 * 26 - iNum * 26
            If (iAlpha > 0) Then
                aNum = Chr(iAlpha + 64)
            End If
            If (iNum > 0) Then
                aNum = aNum & Chr(iNum + 64)
            End If
            If (iRemainder > 0) Then
                aNum = aNum + Chr(iRemainder + 64)
            End If
        Catch ex As System.Exception
            Throw ex
        End Try

        ConvertToLetter = aNum
    End Function


    ''' <summary>
    ''' Writes the title to A1, the grid headers to row Midasi_Gyo and the grid's cell texts below
    ''' them, then returns "OK". SleepTime pauses after each copied row.
    ''' </summary>
    Function FacilityAssets_Excel_Print(ByVal FontName As String, ByVal FontSize As Integer, ByVal DataGridView As DataGridView, ByVal Midasi_Gyo As Integer, ByVal Title_Name As String, ByRef objExcel As Object, ByRef objSheet As Object, Optional ByVal SleepTime As Integer = 0, Optional DspCount As Integer = 0) As String

        Dim Result As String
        Dim xlsMidasi As Integer
        Dim xlsRetu As String
        Dim xlsPosSet As String
        Dim xlsRow As Integer
        Dim SeqFLG As Integer
        Dim CopyCellStr2 As String

        xlsMidasi = 1
        xlsRetu = "A"
        xlsRow = 1
        SeqFLG = 1

        '初期値（処理結果）
        Result = "NG"

        objSheet.Cells(xlsRow, 1).Value = Title_Name

        'カラムの設定（見出し行） 
        objSheet.Rows(Midasi_Gyo).HorizontalAlignment = 位置中央
        objSheet.Rows(Midasi_Gyo).VerticalAlignment = 位置中央
        objSheet.Rows(Midasi_Gyo).Wraptext = True

        'フォントの設定
        objSheet.Cells.Font.Name = FontName
        objSheet.Cells.Font.Size = FontSize

        ' The title's larger font applies only when the header row is not row 1, because otherwise
        ' the header overwrites A1.
        If Midasi_Gyo <> xlsRow Then
            objSheet.Cells(xlsRow, 1).Font.Size = 18
        End If

        ' SeqFLG stays 1 only when no header trims to 連番; in that case a leading running-number
        ' column is added and every grid column shifts one column to the right.
        For sei As Integer = 0 To DataGridView.Columns.Count - 1
            If Trim(DataGridView.Columns(sei).HeaderText) = "連番" Then
                SeqFLG = 0
                Exit For
            End If
        Next

        If SeqFLG = 1 Then
            objSheet.Cells(Midasi_Gyo, xlsMidasi).Value = "№"
            xlsPosSet = objSheet.Cells(Midasi_Gyo, xlsMidasi).Address(RowAbsolute:=False, ColumnAbsolute:=False)
            objSheet.Range(xlsPosSet).columnwidth = 6.13
        End If

        For Column_Idx As Integer = 0 To DataGridView.Columns.Count - 1
            Dim dgvCol As DataGridViewColumn = DataGridView.Columns(Column_Idx)
            'フィールド名を設定
            objSheet.Cells(Midasi_Gyo, Column_Idx + xlsMidasi + SeqFLG).Value = dgvCol.HeaderText
            xlsPosSet = objSheet.Cells(Midasi_Gyo, Column_Idx + xlsMidasi + SeqFLG).Address(RowAbsolute:=False, ColumnAbsolute:=False)
            ' Grid pixel width is scaled by 0.118 into Excel column width, so a 100-pixel column
            ' becomes 11.8.
            objSheet.Range(xlsPosSet).columnwidth = dgvCol.Width * 0.118
        Next

        'データグリッドビューの値を設定
        CopyCellStr2 = ""
        ' The array has one spare column beyond the grid's column count so that it can hold the
        ' running number. With SeqFLG = 0 that last column stays empty and the trailing column
        ' delete removes it.
        Dim WkArr(DataGridView.Rows.Count - 1, DataGridView.Columns.Count) As String
        Dim copysu As Integer
        Dim COPYCNT As Integer
        copysu = 0
        COPYCNT = 0

        Dim L_Text As String
        Dim KeyCnt As Integer
        Dim SetCnt As Integer
        L_Text = ""

        KeyCnt = DataGridView.Rows.Count * 右罫線
        '-----------------------------
        'プログレスバー表示
        Dim FrmProgressBar As Progress
        FrmProgressBar = New Progress
        FrmProgressBar.Proc_cnt1 = 0
        FrmProgressBar.Proc_cnt2 = DataGridView.Rows.Count
        FrmProgressBar.Proc_Max = DataGridView.Rows.Count
        FrmProgressBar.TopMost = True
        FrmProgressBar.Show()
        Try

            For Row_Idx As Integer = 0 To DataGridView.Rows.Count - 1
                SetCnt = 0
                For Column_Idx As Integer = 0 To DataGridView.Columns.Count - 1
                    ' With the running-number column, the counter goes into array column 0 and
                    ' SetCnt starts the cell texts at 1; otherwise the texts start at 0.
                    If SeqFLG = 1 Then
                        If Column_Idx = 0 Then
                            copysu = copysu + 1
                            WkArr(Row_Idx, Column_Idx) = copysu
                            SetCnt = SetCnt + 1
                        End If
                    End If
                    L_Text = ""

                    ' Cells whose value is Nothing become empty strings.
                    If DataGridView.Rows(Row_Idx).Cells(Column_Idx).Value IsNot Nothing Then
                        L_Text = DataGridView.Rows(Row_Idx).Cells(Column_Idx).Value.ToString
                    End If
                    WkArr(Row_Idx, SetCnt) = L_Text
                    SetCnt = SetCnt + 1
                Next
                COPYCNT = COPYCNT + 1
                '描画を行う前に待ち時間を設定
                System.Threading.Thread.Sleep(SleepTime)
                '-----------------------------
                'プログレスバー表示・プログレス・ステップ更新
                FrmProgressBar.Lbl_Progress2.Text = COPYCNT
                ' ProgressBar.Value may not exceed Maximum, so when COPYCNT reaches Maximum the
                ' bar is widened by one for the COPYCNT + 1 step and then restored.
                If FrmProgressBar.ProgressBar1.Value < COPYCNT Then
                    If COPYCNT < FrmProgressBar.ProgressBar1.Maximum Then
                        FrmProgressBar.ProgressBar1.Value = COPYCNT + 1
                        FrmProgressBar.ProgressBar1.Value = COPYCNT
                    Else
                        FrmProgressBar.ProgressBar1.Maximum = FrmProgressBar.ProgressBar1.Maximum + 1
                        FrmProgressBar.ProgressBar1.Value = COPYCNT + 1
                        FrmProgressBar.ProgressBar1.Value = COPYCNT
                        FrmProgressBar.ProgressBar1.Maximum = FrmProgressBar.ProgressBar1.Maximum - 1
                    End If
                Else
                    FrmProgressBar.ProgressBar1.Value = COPYCNT
                End If

                FrmProgressBar.ProgressBar1.Value = COPYCNT
                FrmProgressBar.Lbl_Progress2.Update()
            Next

            ' The target range ends at row Rows + Midasi_Gyo and column Columns + 1, which matches
            ' the array's size; for 3 rows, 4 columns and header row 2 the range is A3:E5.
            xlsPosSet = objSheet.Cells(DataGridView.Rows.Count + Midasi_Gyo, DataGridView.Columns.Count + 1).Address(RowAbsolute:=False, ColumnAbsolute:=False)
            '範囲を指定
            CopyCellStr2 = xlsRetu & CStr(Midasi_Gyo + 1) & ":" & xlsPosSet
            ' A single range assignment writes the whole array instead of writing cell by cell.
            objSheet.Range(CopyCellStr2) = WkArr

            FrmProgressBar.Lbl_Progress1.Height = 50
            FrmProgressBar.Lbl_Progress1.TextAlign = ContentAlignment.MiddleLeft
            FrmProgressBar.Lbl_Progress1.Text = Title_Name & "のＥＸＣＥＬシートを加工しています。" & vbCrLf & "少々、お待ち下さい。･･･"
            FrmProgressBar.ProgressBar1.Visible = False
            FrmProgressBar.Lbl_Progress2.Visible = False
            FrmProgressBar.Lbl_Progress3.Visible = False
            FrmProgressBar.Lbl_Progress4.Visible = False
            FrmProgressBar.Lbl_Progress1.Update()

            '数量
            objSheet.Range("A" & CStr(DataGridView.Rows.Count + Midasi_Gyo + 1)).select
            ' A helper cell one row below the data receives 1 with a thousands-separator format;
            ' it is copied next and later removed with the trailing rows.
            objExcel.Selection.NumberFormatLocal = "#,###"

            '1
            objExcel.ActiveCell.FormulaR1C1 = "1"


            objSheet.Range("A" & CStr(DataGridView.Rows.Count + Midasi_Gyo + 1)).select
            objExcel.Selection.Copy

            Dim COL_NO As String
            For Column_Idx As Integer = 0 To DataGridView.Columns.Count - 1
                Dim dgvCol As DataGridViewColumn = DataGridView.Columns(Column_Idx)
                ' Columns whose trimmed header ends in 単価, 数量, 金額 or 計 are converted; their letter
                ' uses the same +1+SeqFLG offset as the header loop.
                If Trim(dgvCol.HeaderText).EndsWith("単価") Or Trim(dgvCol.HeaderText).EndsWith("数量") Or Trim(dgvCol.HeaderText).EndsWith("金額") Or Trim(dgvCol.HeaderText).EndsWith("計") Then
                    COL_NO = ConvertToLetter(Column_Idx + 1 + SeqFLG)
                    '数量
                    objSheet.Range(COL_NO & CStr(Midasi_Gyo + 1) & ":" & COL_NO & DataGridView.Rows.Count + Midasi_Gyo).select
                    ' Paste type 12 with operation 4 pastes values and number formats while
                    ' multiplying by the copied 1. This turns the text written from the array into
                    ' numbers with the #,### format and leaves their values unchanged.
                    objExcel.Selection.PasteSpecial(Paste:=12, Operation:=4, SkipBlanks:=False, Transpose:=False)

                End If
            Next
        Finally
            ' The progress form closes even when the export fails part way through.
            FrmProgressBar.Close()
            FrmProgressBar.Dispose()
        End Try

        With objSheet.PageSetup
            ' Rows 1 and 2 repeat on each printed page.
            .PrintTitleRows = "$1:$2"
            .PrintTitleColumns = ""
        End With
        Dim LEND_Y As Long
        Dim LEND_X As Long
        ' Everything from the helper row down to the used range's last row is deleted; the
        ' UsedRange row count equals the last row here because A1 holds the title.
        LEND_Y = DataGridView.Rows.Count + Midasi_Gyo + 1
        LEND_X = objSheet.UsedRange.Rows.Count

        objSheet.Range(CStr(LEND_Y) & ":" & CStr(LEND_X)).Delete()

        ' This is the first column past the data; columns from here to the last used column are
        ' deleted when any exist.
        LEND_Y = DataGridView.Columns.Count + SeqFLG + 1
        LEND_X = objSheet.UsedRange.Columns.Count

        If LEND_X >= LEND_Y Then
            objSheet.Range(objSheet.Cells(1, LEND_Y), objSheet.Cells(1, LEND_X)).EntireColumn.Delete()
        End If

        Result = "OK"

        Return Result

    End Function


    ''' <summary>
    ''' Searches Dir for files matching the XslName pattern and returns the full path of the first
    ''' existing match after opening it read-only with read-write sharing. It returns an empty
    ''' string, after showing a message box, when nothing matches or on any exception.
    ''' </summary>
    Function template_Check(ByVal Dir As String, ByVal XslName As String) As String
        'テンプレートをコピーして指定の名前をつけて保存
        Dim file As System.IO.FileStream
        Template_Check = ""
        Try
            Dim FleArr() As String = System.IO.Directory.GetFiles(Dir, XslName)
            If FleArr.Length = 0 Then
                MsgBox(XslName & "のテンプレートがありません。" & vbCrLf & "処理を中止します。", vbOKOnly Or vbDefaultButton1, "処理結果")
            Else
                ' Dir is reused as the loop variable, so from here on it holds a file path.
                For Each Dir In FleArr
                    If System.IO.File.Exists(Dir) Then
                        file = New System.IO.FileStream( _
                        Dir, System.IO.FileMode.Open, _
                        System.IO.FileAccess.Read, _
                        System.IO.FileShare.ReadWrite)
                        Template_Check = file.Name
                        file.Close()
                        Exit For
                    Else
                        MessageBox.Show("このファイルは他のユーザーが使用中です。")
                        Exit Function
                    End If
                Next
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Function
        End Try
    End Function


End Class
