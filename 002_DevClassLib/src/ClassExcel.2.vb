' Builds an Excel report from the rows and headers of a DataGridView by driving Excel through
' late-bound COM calls, which is why Option Strict is off. Excel_Print picks a template workbook
' and a default output name from Proc, asks the user to confirm, and checks that the template is
' not locked. It then opens the template hidden, writes a title, the headers and every cell value,
' applies number formats to count columns, and may insert a drawing with icons. Finally it trims
' leftover template rows and columns, offers a Save As dialog and leaves Excel open for the user.
' The Excel objects live in the class members objExcel, objWorkBooks, objWorkBook, objSheet and
' objDrawSheet, which Icon_Add also sees, and the Finally block releases each of them.
Option Strict Off

Imports System.Windows.Forms

Partial Public Class ClassExcel

    '************************************************************************************************
    '　機能：Excel出力メイン処理
    '　引数：Proc                    （IN） 処理名
    '      ：XslDir                  （IN） エクセルフォルダ
    '      ：FontName                （IN） フォント名
    '      ：FontSize                （IN） フォントサイズ
    '      ：FloorName               （IN） フロア名
    '      ：DepName                 （IN） 部署名
    '      ：DataGridView            （IN） 一覧
    '      ：Midasi_Gyo              （IN） 見出し行位置
    '　戻値：正常：OK 異常：NG
    '**************************************
    Public Function Excel_Print(ByVal Proc As String, ByVal XslDir As String, ByVal FontName As String, ByVal FontSize As Integer,
                                ByVal FloorName As String, ByVal DepName As String, ByVal DataGridView As DataGridView, ByVal Midasi_Gyo As Integer,
                                Optional ByVal MonitorSize As Integer = 1, Optional ByVal Path As String = "", Optional ByVal DeviceChange As String = "1",
                                Optional ByVal DrawRate As Decimal = 0, Optional ByVal IconHeigh As Integer = 0, Optional ByVal IconWidth As Integer = 0,
                                Optional ByVal TargetIcon As ClassConfig.TYPE_Config() = Nothing, Optional ByVal TargetIcon_cnt As Integer = 0,
                                Optional ByVal DepartCode As String = "", Optional ByVal Order As String = "",
                                Optional ByVal SleepTime As Integer = 0, Optional ByVal DspCount As Integer = 0,
                                Optional ByVal SheetsNo As Integer = 1, Optional ByVal SheetsCnt As Integer = 1, Optional ByVal HeadName() As String = Nothing) As String

        Dim MidasiNo As Integer
        ' The result stays "NG" unless the whole export reaches the end with Result = "OK", so
        ' every early Exit Function below returns "NG".
        Excel_Print = "NG"
        ' An empty grid stops the export here, before any confirmation dialog, file check or Excel
        ' start-up.
        If DataGridView.Rows.Count = 0 Then
            MsgBox("Excelに出力する項目がありません。" & vbCrLf & "［保守管理］詳細一覧項目登録画面で確認してください。", , "処理結果")
            Exit Function
        End If
        Dim Common As New ClassCommon
        ' sKind is the report label shown in the confirmation dialog, and sConfirm is the template
        ' file name looked up in the template folder.
        Dim sKind As String, sConfirm As String = ""
        ' Col_Start is the first sheet column used, and Moji is the column letter that starts the
        ' bulk data range, so the data block is anchored at column A.
        Dim Col_Start As Integer = 1
        Dim Moji As String = "A"
        Dim Moji_First As String = "A"
        Dim Excel_Book As String
        Dim Result As String
        Dim R_No As Integer
        Dim InPath, LastFilePath, CellAddress, MojiF, MojiE As String
        Dim ItemCnt As Integer = 0
        Dim RowCnt As Integer
        Dim Sheet_Name As String = ""
        Dim Row_No As Integer = 1
        Dim Col_No As Integer = 1
        ' HtmlStr collects every grid value so the data can be written to Excel in a single range
        ' assignment.
        Dim HtmlStr(,) As String
        Dim HtmlHeader As String
        Dim FI As System.IO.FileInfo
        Dim NewName As String
        Dim nDetailPos, nEndPos As Long
        Dim loopTo As Integer
        ' f starts as Nothing so the Finally block can tell whether the progress form was ever
        ' created.
        Dim f As Progress = Nothing

        ' Each Proc fixes a template (sConfirm) and a default output file name (Excel_Book); an
        ' unknown Proc is rejected below with "NG".
        Select Case Proc
            Case "Meisai"
                sKind = "「詳細出力」"
                ' A non-empty Path means a drawing image is inserted, so a two-sheet template is
                ' used: sheet 1 holds the drawing and sheet 2 the list. loopTo is the row where
                ' the picture is anchored.
                If Path <> "" Then
                    Select Case MonitorSize
                        Case 1
                            sConfirm = "一覧表スクエア.xlsx"
                            loopTo = 3
                        Case 9
                            sConfirm = "一覧表ワイド.xlsx"
                            loopTo = 3
                        Case Else
                            sConfirm = "一覧表スクエア.xlsx"
                            loopTo = 3
                    End Select
                    Excel_Book = "(図面付一覧).xlsx"


                Else
                    sConfirm = "一覧表図面なし.xlsx"
                    Excel_Book = "詳細表-" & DepName & ".xlsx"
                End If
            Case "AllMeisai"
                sKind = "「詳細出力」"
                sConfirm = "一覧表.xlsx"
                Excel_Book = "詳細一覧" & Order & ".xlsx"
            Case "StokMeisai"
                sKind = "「棚卸詳細表」"
                sConfirm = "棚卸詳細表.xlsx"
                Excel_Book = "棚卸詳細表-" & DepName & ".xlsx"
            Case "StokAllMeisai"
                sKind = "「棚卸詳細表（全フロア）」"
                sConfirm = "棚卸詳細表（全フロア）.xlsx"
                Excel_Book = "棚卸詳細表（全フロア）.xlsx"
            Case "DataOutput"
                sKind = "「データ出力」"
                sConfirm = "一覧表.xlsx"
                Excel_Book = "データ出力" & Order & ".xlsx"
            Case "Cnt"
                sKind = "「集計出力」"
                sConfirm = "集計表.xlsx"
                Excel_Book = "集計表-" & FloorName & ".xlsx"
            Case "CntTotal"
                sKind = "「台数集計表」"
                sConfirm = "集計表Total.xlsx"
                Excel_Book = "台数集計（部署別種別）.xlsx"
            Case "StokCnt"
                sKind = "「棚卸集計表」"
                sConfirm = "棚卸集計表.xlsx"
                Excel_Book = "棚卸集計表-" & FloorName & ".xlsx"
            Case "StokTotal"
                sKind = "「棚卸集計出力（全フロア）」"
                sConfirm = "棚卸集計表（全フロア）.xlsx"
                Excel_Book = "棚卸集計表（全フロア）.xlsx"
            Case "Input"
                sKind = "「詳細出力」"
                sConfirm = "一覧表図面なし.xlsx"
                Excel_Book = "(入力).xlsx"
            Case "FacilityAssetsMeisai"
                sKind = "「資産管理詳細出力」"
                sConfirm = "資産管理一覧表.xlsx"
                ' SheetsNo is built into the book name, so each sheet number of a multi-sheet
                ' asset export gets its own default file name.
                Excel_Book = "資産管理詳細一覧" & SheetsNo & ".xlsx"
            Case "FacilityAssetsCnt"
                sKind = "「資産管理集計出力」"
                sConfirm = "資産管理集計表.xlsx"
                Excel_Book = "資産管理集計表" & Order & ".xlsx"
            Case Else
                MsgBox("該当する処理はありません。" & vbCrLf & "処理を中止します。", , "処理結果")
                Common = Nothing
                Exit Function
        End Select


        ' For a multi-sheet asset export the confirmation is asked only on the first call
        ' (SheetsNo = 1); later calls jump straight to the export.
        If Proc = "FacilityAssetsMeisai" Then
            If SheetsNo = 1 Then
            Else
                GoTo Skip
            End If
        End If

        ' Cancel returns "NG" without touching the template or starting Excel.
        If MessageBox.Show("この処理" & sKind & "を行うと、" & vbCrLf &
            "Excelを起動して【" & sConfirm & "】を利用しデータを出力します。" & vbCrLf & vbCrLf,
            "処理確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.OK Then
        Else
            Common = Nothing
            Exit Function
        End If

Skip:

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Result = "OK"
        LastFilePath = ""
        Row_No = 1
        Sheet_Name = ""
        Col_No = 1
        ' The template folder is the base path setting joined with the folder setting named by
        ' XslDir, both read through Get_Default.
        InPath = Common.Get_Default("資料先Path") & Common.Get_Default(XslDir)

        FI = New System.IO.FileInfo(InPath & "\" & sConfirm)
        NewName = System.IO.Path.Combine(FI.DirectoryName, FI.Name)
        ' A missing template stops the export before Excel is started.
        If Not FI.Exists Then
            MsgBox(sConfirm & "がありません。" & vbCrLf & "処理を中止します。", , "処理結果")
            Common = Nothing
            Exit Function
        End If
        ' Renaming the template to ".BK" and straight back probes for a lock: if another user has
        ' the file open, MoveTo throws and the catch reports the file as in use instead of failing
        ' later inside Excel.
        Try
            FI.MoveTo(InPath & "\" & sConfirm & ".BK")
            FI.MoveTo(InPath & "\" & sConfirm)
            NewName = System.IO.Path.Combine(FI.DirectoryName, NewName)
        Catch ex As Exception
            MessageBox.Show(FI.Name & "は他のユーザーが使用中です。", "処理結果", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Common = Nothing
            Exit Function

        End Try

        Try

            ' Excel stays hidden with alerts off while the sheet is built, so no prompt interrupts
            ' the automation. Alerts also stay off for the later SaveAs over an existing file.
            objExcel = CreateObject("Excel.Application")
            LastFilePath = IO.Path.GetFullPath(NewName)

            objExcel.Visible = False
            objExcel.DisplayAlerts = False

            objWorkBooks = objExcel.Workbooks
            objWorkBook = objWorkBooks.Open(LastFilePath)


            ' ClearContents removes only the values left in the template, so the template's cell
            ' formatting is kept. In the drawing layout the list goes to sheet 2; the asset detail
            ' export keeps the existing contents of sheet 1.
            If Path <> "" Then
                objSheet = objWorkBook.Sheets(2)
                objWorkBook.Sheets(2).cells.ClearContents
            Else
                Select Case Proc
                    Case "FacilityAssetsMeisai"
                        Dim sn As Integer
                        For sn = 1 To SheetsCnt
                        Next
                        objSheet = objWorkBook.Sheets(1)
                    Case Else
                        objSheet = objWorkBook.Sheets(1)
                        objWorkBook.Sheets(1).cells.ClearContents

                End Select
            End If

            objSheet.activate
            Row_No = 1
            Sheet_Name = ""
            Col_No = 1

            '■見出し
            Dim i As Integer
            Dim No As Integer
            Dim CellVal, CellPos As String

            If DataGridView.Rows.Count = 0 Then
                GoTo ErrEnd
            End If

            ' The sheet title depends on whether a floor is given: per-floor reports combine a
            ' prefix with the department or floor name, and all-floor reports use fixed titles or
            ' Order. Procs not listed get an empty title.
            If Trim(FloorName) <> "" Then
                Select Case Proc
                    Case "Meisai", "Input"
                        Sheet_Name = "詳細表-" & Trim(DepName)
                    Case "Cnt"
                        Sheet_Name = "集計表 - " & Trim(FloorName)
                    Case "StokMeisai"
                        Sheet_Name = "棚卸詳細表-" & Trim(DepName)
                    Case "StokCnt"
                        Sheet_Name = "棚卸集計表-" & Trim(FloorName)
                    Case Else
                        Sheet_Name = ""
                End Select

            Else
                Select Case Proc
                    Case "Meisai", "Cnt", "Input"
                        Sheet_Name = DepName
                    Case "CntTotal"
                        Sheet_Name = "台数集計（部署別種別）"
                    Case "AllMeisai"
                        Sheet_Name = "詳細一覧" & Order
                    Case "StokAllMeisai"
                        Sheet_Name = "棚卸詳細表（全フロア）"
                    Case "StokTotal"
                        Sheet_Name = "棚卸集計表（全フロア）"
                    Case "DataOutput"
                        Sheet_Name = "データ出力" & Order
                    Case "FacilityAssetsCnt"
                        Sheet_Name = "資産管理集計表＜" & Order & "＞"
                        objWorkBook.Sheets(1).Name = Order
                    Case Else
                        Sheet_Name = ""
                End Select
            End If

            ' The title goes into cell A1, and the sheet tabs are renamed to match. In the drawing
            ' layout the drawing tab gets the title plus "図面".
            objSheet.Cells(Row_No, 1).Value = Sheet_Name
            If Path <> "" Then
                objWorkBook.Sheets(1).Name = Sheet_Name & "図面"
                objWorkBook.Sheets(2).Name = Sheet_Name
            Else

                objWorkBook.Sheets(1).Name = Sheet_Name
            End If

            ' Only the heading row (Midasi_Gyo) is centred and wrapped; the font name and size
            ' apply to the whole sheet.
            objSheet.Rows(Midasi_Gyo).HorizontalAlignment = 位置中央
            objSheet.Rows(Midasi_Gyo).VerticalAlignment = 位置中央
            objSheet.Rows(Midasi_Gyo).Wraptext = True

            objSheet.Cells.Font.Name = FontName
            objSheet.Cells.Font.Size = FontSize

            ' The title in row 1 is enlarged to 18 points unless row 1 is itself the heading row.
            If Midasi_Gyo <> Row_No Then
                objSheet.Cells(Row_No, 1).Font.Size = 18
            End If

            ' Col_No becomes 0 when the grid already has a "No" column. Otherwise it stays 1, and
            ' an extra "№" column is put first, so every grid column is shifted one column right
            ' on the sheet.
            For i = 0 To DataGridView.Columns.Count - 1
                If Trim(DataGridView.Columns(i).HeaderText) = "No" Then
                    Col_No = 0
                    Exit For
                End If
            Next


            Dim band As DataGridViewColumn
            If Col_No = 1 Then
                objSheet.Cells(Midasi_Gyo, Col_Start).Value = "№"
                CellAddress = objSheet.Cells(Midasi_Gyo, Col_Start).Address(RowAbsolute:=False, ColumnAbsolute:=False)
                objSheet.Range(CellAddress).columnwidth = 6.13
            End If

            ' Header text is written with line breaks removed; if that leaves it blank, or the
            ' write fails, the raw header text is used instead. Column width is the grid width in
            ' pixels times 0.118, so a 100-pixel column becomes 11.8.
            For i = 0 To DataGridView.Columns.Count - 1
                band = DataGridView.Columns(i)

                MojiF = band.HeaderText
                MojiE = MojiF.Replace(vbCr, "").Replace(vbLf, "")
                Try
                    If Trim(MojiE) <> "" Then
                        objSheet.Cells(Midasi_Gyo, i + Col_Start + Col_No).Value = MojiE
                    Else
                        objSheet.Cells(Midasi_Gyo, i + Col_Start + Col_No).Value = band.HeaderText
                    End If
                Catch ex As Exception
                    objSheet.Cells(Midasi_Gyo, i + Col_Start + Col_No).Value = band.HeaderText
                End Try
                CellAddress = objSheet.Cells(Midasi_Gyo, i + Col_Start + Col_No).Address(RowAbsolute:=False, ColumnAbsolute:=False)
                objSheet.Range(CellAddress).columnwidth = band.Width * 0.118
            Next

            ' With a three-row heading, some report types get a second header line in row 2 above
            ' the data headers.
            If Midasi_Gyo = 3 Then
                Select Case Proc
                    Case "StokCnt"
                        For i = 0 To DataGridView.Columns.Count - 1
                            Dim beandata As DataGridViewColumn
                            beandata = DataGridView.Columns.Item(i)

                            ' For StokCnt, columns 0–2 copy their headers, column 4 gets a fixed
                            ' label, and every fourth column from 8 takes the next HeadName entry:
                            ' column 8 uses HeadName(0) and column 12 uses HeadName(1). An index
                            ' beyond HeadName is ignored by the empty catch.
                            Select Case i
                                Case 0 To 2
                                    objSheet.Cells(Midasi_Gyo - 1, i + Col_Start + Col_No).Value = beandata.HeaderText
                                Case 4
                                    objSheet.Cells(Midasi_Gyo - 1, i + Col_Start + Col_No).Value = "＜ 部　署　計 ＞"
                                Case 7 To DataGridView.Columns.Count - 1
                                    If (i - 8) Mod 4 = 0 And i <> 0 Then
                                        Try
                                            objSheet.Cells(Midasi_Gyo - 1, i + Col_Start + Col_No).Value = HeadName((i - 8) \ 4)
                                        Catch ex As Exception

                                        End Try
                                    End If
                            End Select
                        Next
                    Case "StokTotal"

                        For i = 0 To DataGridView.Columns.Count - 1
                            Dim beandata As DataGridViewColumn
                            beandata = DataGridView.Columns.Item(i)

                            ' For StokTotal the group labels fall on columns 7, 11, 15, and so on,
                            ' and (i - 5) \ 4 maps them to HeadName(0), (1), (2). Column 11, for
                            ' example, gives 6 \ 4 = 1.
                            Select Case i
                                Case 0 To 1
                                    objSheet.Cells(Midasi_Gyo - 1, i + Col_Start + Col_No).Value = beandata.HeaderText
                                Case 3
                                    objSheet.Cells(Midasi_Gyo - 1, i + Col_Start + Col_No).Value = "＜ 種 類 別 計 ＞"
                                Case 6 To DataGridView.Columns.Count - 1
                                    If (i - 7) Mod 4 = 0 And i <> 0 Then
                                        Try
                                            objSheet.Cells(Midasi_Gyo - 1, i + Col_Start + Col_No).Value = HeadName((i - 5) \ 4)
                                        Catch ex As Exception

                                        End Try

                                    End If
                            End Select
                        Next
                End Select
            End If

            ' The array has one column more than the grid, to hold the № column when Col_No = 1.
            ' When the grid has its own No column, that last array column stays empty.
            ReDim HtmlStr(DataGridView.Rows.Count - 1, DataGridView.Columns.Count)
            ItemCnt = 0
            RowCnt = 0
            MidasiNo = DataGridView.Rows.Count * 右罫線

            f = New Progress

            f.Proc_cnt1 = 0
            f.Proc_cnt2 = DataGridView.Rows.Count
            f.Proc_Max = DataGridView.Rows.Count
            f.TopMost = True
            f.Show()
            Dim Reccnt As Integer
            Dim ColBuf As String
            ' Each grid row becomes one array row. When Col_No = 1, slot 0 gets a running sequence
            ' number and the grid cells shift to slots 1 and up. A Nothing cell value is written
            ' as an empty string.
            For i = 0 To DataGridView.Rows.Count - 1
                Reccnt = 0
                For R_No = 0 To DataGridView.Columns.Count - 1
                    If Col_No = 1 AndAlso R_No = 0 Then
                        ItemCnt = ItemCnt + 1
                        HtmlStr(i, R_No) = ItemCnt
                        Reccnt += 1
                    End If

                    ColBuf = ""
                    If DataGridView.Rows(i).Cells(R_No).Value IsNot Nothing Then
                        ColBuf = DataGridView.Rows(i).Cells(R_No).Value.ToString
                    End If
                    HtmlStr(i, Reccnt) = ColBuf

                    Reccnt += 1
                Next
                RowCnt += 1
                ' SleepTime pauses each row by that many milliseconds; the default of 0 adds no
                ' fixed delay.
                System.Threading.Thread.Sleep(SleepTime)
                f.Lbl_Progress2.Text = RowCnt
                ' The bar's value is set one past the target and then back. When the target
                ' already equals Maximum, Maximum is raised by one for the overshoot and then
                ' restored, because a Value above Maximum throws.
                If f.ProgressBar1.Value < RowCnt Then
                    If RowCnt < f.ProgressBar1.Maximum Then
                        f.ProgressBar1.Value = RowCnt + 1
                        f.ProgressBar1.Value = RowCnt
                    Else
                        f.ProgressBar1.Maximum += 1
                        f.ProgressBar1.Value = RowCnt + 1
                        f.ProgressBar1.Value = RowCnt
                        f.ProgressBar1.Maximum -= 1
                    End If
                Else
                    f.ProgressBar1.Value = RowCnt
                End If
                f.ProgressBar1.Value = RowCnt
                f.Lbl_Progress2.Update()

            Next

            ' The target range runs from column A of the first row below the headings to the cell
            ' at the last data row and column Columns.Count + 1. For example, 10 rows, 5 columns
            ' and Midasi_Gyo = 3 give A4:F13, which matches the 10 × 6 array.
            CellAddress = objSheet.Cells(DataGridView.Rows.Count + Midasi_Gyo, DataGridView.Columns.Count + 1).Address(RowAbsolute:=False, ColumnAbsolute:=False)
            HtmlHeader = Moji & CStr(Midasi_Gyo + 1) & ":" & CellAddress
            ' All values are written as text in one COM call. The paste-special steps below turn
            ' the count columns into real numbers.
            objSheet.Range(HtmlHeader) = HtmlStr

            f.Lbl_Progress1.Text = "ＥＸＣＥＬシートを加工しています。少々、お待ち下さい。･･･"
            f.ProgressBar1.Visible = False
            f.Lbl_Progress2.Visible = False
            f.Lbl_Progress3.Visible = False
            f.Lbl_Progress4.Visible = False

            f.Lbl_Progress1.Update()

            '合計部分を記載する
            Dim Flg As Boolean = False
            ' The total formatting uses a scratch cell in the row just below the data: it is set
            ' to 1 with a number format and copied. Paste-special (12 = values and number formats,
            ' operation 4 = multiply) onto the target cells then multiplies each one by 1, which
            ' turns numeric text into numbers and applies the format. With "#_);(0)" a zero shows
            ' as blank. The scratch row is removed later by the trailing-row cleanup.
            Select Case Proc
                Case "Cnt"
                    '合計部分をコピーし、空のデータに貼付
                    Dim a1 As String
                    objSheet.Range("A" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                    objExcel.Selection.NumberFormatLocal = "#_);(0)"
                    objExcel.ActiveCell.FormulaR1C1 = "1"

                    objSheet.Range("A" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                    objExcel.Selection.Copy()
                    ' For Cnt, the columns after the first header starting with "合計" are converted
                    ' for every data row except the last one. ConvertToLetter(i + 2) is the sheet
                    ' column of grid column i with the № column in front.
                    For i = 0 To DataGridView.Columns.Count - 1
                        If Flg = False Then
                            If Trim(DataGridView.Columns(i).HeaderText).StartsWith("合計") Then
                                Flg = True
                            End If
                        Else
                            a1 = ConvertToLetter(i + 2)
                            objSheet.Range(a1 & Midasi_Gyo + 1 & ":" & a1 & DataGridView.Rows.Count + Midasi_Gyo - 1).Select
                            objExcel.Selection.PasteSpecial(Paste:=12, Operation:=4, SkipBlanks:=False,
                                                                    Transpose:=False)
                        End If
                    Next
                    Flg = False
                    ' This second pass handles only the "合計" column itself, row by row for all but
                    ' the last data row. Cells whose text starts with "(0)" get the "(0)" format
                    ' through a scratch cell in column B; others get "0_);(0)". The Exit For stops
                    ' after that one column.
                    For i = 0 To DataGridView.Columns.Count - 1
                        If Flg = False AndAlso Trim(DataGridView.Columns(i).HeaderText).StartsWith("合計") Then Flg = True
                        If Flg = True Then
                            a1 = ConvertToLetter(i + 2)
                            For j As Integer = Midasi_Gyo + 1 To DataGridView.Rows.Count + Midasi_Gyo - 1
                                If Trim(objSheet.Cells(j, i + 2).Value).StartsWith("(0)") Then
                                    objSheet.Range("B" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                                    objExcel.Selection.NumberFormatLocal = "(0)"
                                    objExcel.ActiveCell.FormulaR1C1 = "1"
                                    objSheet.Range("B" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                                    objExcel.Selection.Copy()
                                Else
                                    objSheet.Range("A" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                                    objExcel.Selection.NumberFormatLocal = "0_);(0)"
                                    objExcel.ActiveCell.FormulaR1C1 = "1"

                                    objSheet.Range("A" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                                    objExcel.Selection.Copy()
                                End If

                                objSheet.Range(a1 & j).Select
                                objExcel.Selection.PasteSpecial(Paste:=12, Operation:=4, SkipBlanks:=False,
                                                                                Transpose:=False)

                            Next

                            Exit For
                        End If
                    Next
                    Flg = False

                    ' The last data row is then converted separately with "0_);(0)" in the "合計"
                    ' column and every later column with a non-blank header.
                    For i = 0 To DataGridView.Columns.Count - 1
                        band = DataGridView.Columns(i)
                        If Flg = False AndAlso Trim(band.HeaderText).StartsWith("合計") Then Flg = True
                        If Flg = True Then
                            If Trim(band.HeaderText) <> "" Then
                                objSheet.Range("A" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                                objExcel.Selection.NumberFormatLocal = "0_);(0)"
                                objExcel.ActiveCell.FormulaR1C1 = "1"
                                objSheet.Range("A" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                                objExcel.Selection.Copy()

                                a1 = ConvertToLetter(i + 2)
                                objSheet.Range(a1 & DataGridView.Rows.Count + Midasi_Gyo).Select
                                objExcel.Selection.PasteSpecial(Paste:=12, Operation:=4, SkipBlanks:=False,
                                                                                                Transpose:=False)
                            End If
                        End If
                    Next

                Case "CntTotal"
                    '合計部分をコピーし、空のデータに貼付
                    Dim a1 As String
                    objSheet.Range("A" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                    objExcel.Selection.NumberFormatLocal = "#_);(0)"
                    objExcel.ActiveCell.FormulaR1C1 = "1"
                    objSheet.Range("A" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                    objExcel.Selection.Copy()
                    ' Unlike Cnt, CntTotal converts the "合計" column itself together with the
                    ' columns after it, for all data rows except the last one.
                    For i = 0 To DataGridView.Columns.Count - 1
                        If Flg = False AndAlso Trim(DataGridView.Columns(i).HeaderText).StartsWith("合計") Then
                            Flg = True
                        End If
                        If Flg = True Then
                            a1 = ConvertToLetter(i + 2)
                            objSheet.Range(a1 & Midasi_Gyo + 1 & ":" & a1 & DataGridView.Rows.Count + Midasi_Gyo - 1).Select
                            objExcel.Selection.PasteSpecial(Paste:=12, Operation:=4, SkipBlanks:=False,
                                                                    Transpose:=False)
                        End If
                    Next
                    Flg = False

                    ' The last data row of CntTotal is converted column by column from "合計"
                    ' onward, choosing the "(0)" or "0_);(0)" format by the text already in each
                    ' cell.
                    For i = 0 To DataGridView.Columns.Count - 1
                        If Flg = False Then
                            If Trim(DataGridView.Columns(i).HeaderText).StartsWith("合計") Then
                                Flg = True
                            Else
                                Continue For
                            End If
                        End If
                        If Trim(objSheet.Cells(DataGridView.Rows.Count + Midasi_Gyo, i + 2).Value).StartsWith("(0)") Then
                            objSheet.Range("B" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                            objExcel.Selection.NumberFormatLocal = "(0)"
                            objExcel.ActiveCell.FormulaR1C1 = "1"
                            objSheet.Range("B" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                            objExcel.Selection.Copy()
                        Else
                            objSheet.Range("A" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                            objExcel.Selection.NumberFormatLocal = "0_);(0)"
                            objExcel.ActiveCell.FormulaR1C1 = "1"

                            objSheet.Range("A" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                            objExcel.Selection.Copy()
                        End If

                        a1 = ConvertToLetter(i + 2)
                        objSheet.Range(a1 & DataGridView.Rows.Count + Midasi_Gyo).Select
                        objExcel.Selection.PasteSpecial(Paste:=12, Operation:=4, SkipBlanks:=False,
                                                                    Transpose:=False)

                    Next

                Case "StokCnt", "StokTotal"
                    objSheet.Range("A" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                    objExcel.Selection.NumberFormatLocal = "#_);(0)"
                    objExcel.ActiveCell.FormulaR1C1 = "1"
                    objSheet.Range("A" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                    objExcel.Selection.Copy()

                    Dim a1 As String
                    ' For the inventory totals, every column whose header contains "数" is
                    ' converted over all data rows, including the last one.
                    For i = 0 To DataGridView.Columns.Count - 1
                        If Trim(DataGridView.Columns(i).HeaderText).Contains("数") Then
                            a1 = ConvertToLetter(i + 2)
                            objSheet.Range(a1 & Midasi_Gyo + 1 & ":" & a1 & DataGridView.Rows.Count + Midasi_Gyo).Select
                            objExcel.Selection.PasteSpecial(Paste:=12, Operation:=4, SkipBlanks:=False, Transpose:=False)
                        Else
                            Continue For
                        End If
                    Next
                Case "FacilityAssetsCnt"
                    objSheet.Range("A" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                    objExcel.Selection.NumberFormatLocal = "#,###"
                    objExcel.ActiveCell.FormulaR1C1 = "1"

                    objSheet.Range("A" & DataGridView.Rows.Count + Midasi_Gyo + 1).Select
                    objExcel.Selection.Copy()
                    ' For the asset totals, only columns headed exactly "台数" or "金額" are
                    ' converted, with a thousands-separator format.
                    For i = 0 To DataGridView.Columns.Count - 1
                        band = DataGridView.Columns(i)
                        If Trim(band.HeaderText) = "台数" Or Trim(band.HeaderText) = "金額" Then
                            Dim a1 As String = ConvertToLetter(i + 2)
                            objSheet.Range(a1 & Midasi_Gyo + 1 & ":" & a1 & DataGridView.Rows.Count + Midasi_Gyo).Select
                            objExcel.Selection.PasteSpecial(Paste:=12, Operation:=4, SkipBlanks:=False,
                                                                    Transpose:=False)
                        Else
                            Continue For
                        End If
                    Next
            End Select
            f.Close()
            f.Dispose()


            ' In the drawing layout of Meisai, the title goes into A1 of sheet 1 and the picture
            ' is anchored at row loopTo. The picture is scaled by DrawRate relative to its
            ' original size.
            If Proc = "Meisai" Then
                Dim Pic_No As Integer = 0
                Dim Pic_Height As Integer

                If Path <> "" Then
                    objDrawSheet = objWorkBook.Sheets(1)
                    If MonitorSize = 9 Then
                        objDrawSheet = objWorkBook.Sheets(1)
                        objDrawSheet.activate
                        objDrawSheet.Range(Moji_First & 1).Value = Sheet_Name
                        objDrawSheet.Range(Moji_First & 1).Font.Size = 18
                        objDrawSheet.Range(Moji_First & loopTo).Select
                        objDrawSheet.Pictures.Insert(Path).select
                        objExcel.Selection.ShapeRange.ScaleWidth(DrawRate, True)
                        objExcel.Selection.ShapeRange.ScaleHeight(DrawRate, True)
                        Pic_Height = CInt(objDrawSheet.Pictures(1).height)

                        ' objSheet points at sheet 1 while Icon_Add runs, with a row offset of
                        ' loopTo + 29, and is set back to sheet 2 so the print setup and cleanup
                        ' below act on the list sheet.
                        If TargetIcon_cnt > -1 Then
                            Pic_No = 29
                            objSheet = objWorkBook.Sheets(1)
                            Icon_Add(TargetIcon, TargetIcon_cnt, loopTo + Pic_No)
                            objSheet = objWorkBook.Sheets(2)
                        End If
                    Else
                        objDrawSheet = objWorkBook.Sheets(1)
                        objDrawSheet.activate
                        objDrawSheet.Range(Moji_First & 1).Value = Sheet_Name
                        objDrawSheet.Range(Moji_First & 1).Font.Size = 18
                        objDrawSheet.Range(Moji_First & loopTo).Select
                        objDrawSheet.Pictures.Insert(Path).select
                        objExcel.Selection.ShapeRange.ScaleWidth(DrawRate, True)
                        objExcel.Selection.ShapeRange.ScaleHeight(DrawRate, True)
                        Pic_Height = CInt(objDrawSheet.Pictures(1).height)

                        If TargetIcon_cnt > -1 Then
                            Pic_No = 29
                            objSheet = objWorkBook.Sheets(1)
                            Icon_Add(TargetIcon, TargetIcon_cnt, loopTo + Pic_No)
                            objSheet = objWorkBook.Sheets(2)
                        End If


                    End If
                    objSheet.activate
                    ' Meisai repeats rows 1–2 as print titles. The wide layout (MonitorSize 9)
                    ' then brings the drawing sheet back to the front.
                    If MonitorSize = 9 Then
                        With objSheet.PageSetup
                            .PrintTitleRows = "$1:$2"
                            .PrintTitleColumns = ""
                        End With
                        objDrawSheet.activate

                    Else
                        With objSheet.PageSetup
                            .PrintTitleRows = "$1:$2"
                            .PrintTitleColumns = ""
                        End With

                    End If
                Else

                    With objSheet.PageSetup
                        .PrintTitleRows = "$1:$2"
                        .PrintTitleColumns = ""
                    End With


                End If
            Else
                ' Other reports repeat rows 1 through the heading row on every printed page.
                With objSheet.PageSetup

                    .PrintTitleRows = "$1:$" & Midasi_Gyo
                    .PrintTitleColumns = ""
                End With
            End If

            ' Template rows below the scratch row and columns right of the data are deleted, so
            ' leftovers do not print. For example, 10 rows with Midasi_Gyo = 3 delete from row 14,
            ' and 5 grid columns with Col_No = 1 delete from column 7. Row 1 always holds the
            ' title, so UsedRange counts from row 1.
            Select Case Proc
                Case "Meisai", "AllMeisai", "StokMeisai", "StokAllMeisai", "DataOutput", "Cnt", "StokCnt", "StokTotal", "CntTotal", "Input", "FacilityAssetsCnt"

                    nDetailPos = DataGridView.Rows.Count + Midasi_Gyo + 1
                    nEndPos = CLng(objSheet.UsedRange.Rows.Count)
                    If nEndPos >= nDetailPos Then
                        objSheet.Range(CStr(nDetailPos) & ":" & CStr(nEndPos)).Delete
                    End If

                    nDetailPos = DataGridView.Columns.Count + Col_No + 1
                    nEndPos = CLng(objSheet.UsedRange.Columns.Count)
                    If nEndPos >= nDetailPos Then
                        objSheet.Range(objSheet.Cells(1, nDetailPos), objSheet.Cells(1, nEndPos)).EntireColumn.Delete
                    End If
            End Select

ErrEnd:
            ' For CntTotal and StokTotal, borders are redrawn in column B, one row per grid row,
            ' starting at row No. When the heading row is row No, row ii + No is the row just
            ' above grid row ii. The bottom edge (Borders(9), line style 1) drawn there puts a
            ' continuous line above each row whose first grid cell has text.
            No = 3
            If Proc = "CntTotal" Then No = 2

            Select Case Proc
                Case "CntTotal", "StokTotal"
                    For ii As Integer = 0 To DataGridView.RowCount - 1
                        CellVal = DataGridView.Rows(ii).Cells(0).Value.ToString

                        CellPos = "B" & Trim(ii + No)
                        objSheet.Range(CellPos).Borders.LineStyle = 罫線なし

                        If CellVal <> "" Then
                            objSheet.Range(CellPos).Borders(9).LineStyle = 1
                        End If
                    Next
            End Select

            System.Windows.Forms.Cursor.Current = Cursors.Default

            If Result = "OK" Then
                Dim OutDir As String = Common.Get_Default("資料先Path") & Common.Get_Default("XslOutPath")
                Dim File_Name As String

                ' Without a department code the default name is Excel_Book. With one, only Input
                ' prefixes it with code and department name, e.g. "D1" and "Sales" give
                ' "D1-Sales(入力).xlsx".
                If Trim(DepartCode) = "" Then

                    File_Name = Excel_Book
                    LastFilePath = System.IO.Path.GetFullPath(OutDir & "\" & Excel_Book)

                Else

                    Select Case Proc
                        Case "Meisai"
                            File_Name = Excel_Book
                            LastFilePath = System.IO.Path.GetFullPath(OutDir & "\" & File_Name)
                        Case "Cnt"
                            File_Name = Excel_Book
                            LastFilePath = System.IO.Path.GetFullPath(OutDir & "\" & File_Name)
                        Case "Input"
                            File_Name = DepartCode & "-" & DepName & Excel_Book
                            LastFilePath = System.IO.Path.GetFullPath(OutDir & "\" & DepartCode & "-" & DepName & Excel_Book)
                        Case "StokMeisai"
                            File_Name = Excel_Book
                            LastFilePath = System.IO.Path.GetFullPath(OutDir & "\" & File_Name)
                        Case "StokCnt"
                            File_Name = Excel_Book
                            LastFilePath = System.IO.Path.GetFullPath(OutDir & "\" & File_Name)
                        Case "StokTotal"
                            File_Name = Excel_Book
                            LastFilePath = System.IO.Path.GetFullPath(OutDir & "\" & File_Name)
                        Case "FacilityAssetsMeisai"
                            File_Name = Excel_Book
                            LastFilePath = System.IO.Path.GetFullPath(OutDir & "\" & Excel_Book)
                        Case Else
                            File_Name = Excel_Book
                            LastFilePath = System.IO.Path.GetFullPath(OutDir & "\" & Excel_Book)
                    End Select
                End If

                Dim File_Path As String = ""
                Dim File_Path_Right As String = ""

                Try
                    ' A failure while showing the dialog leaves File_Path empty, so it is treated
                    ' like a cancel.
                    Using saveDlg As New SaveFileDialog()
                        saveDlg.Title = "名前を付けて保存"

                        saveDlg.Filter = ("Excelファイル|*.xlsx")
                        saveDlg.FileName = File_Name
                        saveDlg.InitialDirectory = IO.Path.GetFullPath(OutDir)
                        If saveDlg.ShowDialog() = DialogResult.OK Then
                            File_Path = saveDlg.FileName
                        End If
                    End Using
                Catch ex As Exception

                End Try
                ' A chosen file that already exists is first checked for a lock with the same
                ' rename-and-back probe used on the template. Sheet_Name is reused here to hold
                ' the file name. If the file is locked, nothing is saved and the workbook is only
                ' shown under the template's name.
                If Trim(File_Path) <> "" Then
                    FI = New System.IO.FileInfo(File_Path)
                    Sheet_Name = FI.Name
                    If Not FI.Exists Then
                        objWorkBook.saveas(File_Path)
                        File_Path_Right = FI.Name
                    Else
                        Try
                            FI.MoveTo(FI.DirectoryName & "\" & FI.Name & ".BK")
                            FI.MoveTo(FI.DirectoryName & "\" & Sheet_Name)
                            objWorkBook.saveas(File_Path)
                            File_Path_Right = Sheet_Name
                        Catch ex As Exception
                            File_Path_Right = sConfirm
                            MessageBox.Show("【" & FI.Name & "】は" & vbCrLf & "他のユーザーが使用中のため保存できませんでした。" & vbCrLf & "【" & sConfirm & "】のファイル名で表示のみ行います。", "処理結果", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End Try
                    End If
                Else
                    File_Path_Right = sConfirm
                    MessageBox.Show("【名前を付けて保存】はキャンセルされました。" & vbCrLf & "【" & sConfirm & "】のファイル名で表示のみ行います。", "処理結果", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                ' Excel is made visible and left running for the user. AppActivate brings its
                ' window forward by the saved file name or, if nothing was saved, by the template
                ' name.
                objExcel.Visible = True
                AppActivate(File_Path_Right)
                objSheet = objWorkBook.Sheets(1)
                objSheet.activate
                objSheet.Cells(1, 1).Select

            End If

        Catch ex As Exception
            MsgBox(ex.Message, , "Excel")
            Result = "ERR"

        Finally

            ' Each COM reference is released and cleared so the shared members do not keep Excel
            ' objects alive for the next call.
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

            If Not IsNothing(objDrawSheet) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objDrawSheet)
                objDrawSheet = Nothing
            End If

            If Not IsNothing(f) Then
                f.Dispose()
            End If
            ' On success Excel stays open for the user and only the reference is released. On
            ' error Excel is quit first, so no hidden instance is left behind.
            If Result = "OK" Then
                If Not IsNothing(objExcel) Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)
                    objExcel = Nothing
                End If
            Else

                If Not IsNothing(objExcel) Then
                    objExcel.Quit()
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)
                    objExcel = Nothing
                End If
            End If
            ' Forcing a collection finalises the released COM wrappers now, rather than at some
            ' later garbage collection.
            System.GC.Collect()

        End Try
        System.Windows.Forms.Cursor.Current = Cursors.Default

        ' Only a run that kept Result = "OK" through the Try block returns "OK"; a caught Excel
        ' error returns "NG".
        If Result = "OK" Then
            Excel_Print = "OK"
        End If
        Common = Nothing
    End Function


End Class
