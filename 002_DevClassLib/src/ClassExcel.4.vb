' Fills and reads Excel workbooks through COM automation and OLE DB. Two private helpers work on
' the shared objSheet. One writes five text fields of a TYPE_Config record into the columns of a
' chosen icon layout. The other turns cells that hold picture file paths into pictures centred in
' those cells. Get_SheetName and excelToDt2 each start a hidden Excel instance in the shared
' objExcel, objWorkBooks and objWorkBook fields and release and clear them in Finally, so their
' calls must not overlap. excelToDt reads a sheet through the ACE OLE DB provider instead, while
' excelToDt2 copies the used block through ToJaggedArray into a DataTable.
Imports System.IO
Imports DevClassLib.ClassConfig
Partial Public Class ClassExcel
    '********************************************
    '*　　　　Settings
    '*　　　　セット
    '********************************************
    '' <summary>
    '' <para>　 機能：アイコン情報　様式２</para>
    '' <para>　 引数：in :Icon_Row			アイコン行</para>
    '' <para>　　　　　in :Item_Cnt		アイコン情報項目数</para>
    '' <para>　　　　　out:なし</para>
    '' <para>  戻り値：なし</para>
    '' </summary>
    Private Sub Pf_Icon_InfSet(ByVal Icon_Row As Integer, ByVal Item_Cnt As Integer, ByVal wDeviceInf As TYPE_Config)

        Dim i As Integer
        ' stIcon holds column letters, and each cell address is a letter joined to Icon_Row, e.g.
        ' "C" and 12 give "C12"; the loop reads indexes 0 to 4, so the chosen array needs at least
        ' five entries.
        Dim stIcon() As String

        ' Item_Cnt from 1 to 5 picks the matching column set; for each non-blank entry the loop
        ' writes the same five cells again with the trimmed fields.
        Select Case Item_Cnt
            Case 1
                stIcon = Icon1_Col
            Case 2
                stIcon = Icon2_Col
            Case 3
                stIcon = Icon3_Col
            Case 4
                stIcon = Icon4_Col
            Case 5
                stIcon = Icon5_Col
            Case Else
                ' Any other count gives an array sized like Icon1_Col whose entries are all
                ' Nothing; Trim of Nothing is "", so nothing is written.
                stIcon = New String(UBound(Icon1_Col)) {}
        End Select

        ' アイコン情報項目数分
        For i = 0 To UBound(stIcon)
            'アイコン１情報項目　ブランクでない場合（データあった場合）
            If Trim(stIcon(i)) <> "" Then
                '流用フラグ
                objSheet.Range(stIcon(0) & Icon_Row).Value = RTrim(wDeviceInf.M90_yobi20)
                '備考
                objSheet.Range(stIcon(1) & Icon_Row).Value = RTrim(wDeviceInf.M90_remarks)
                '管轄番号
                objSheet.Range(stIcon(2) & Icon_Row).Value = RTrim(wDeviceInf.M90_yobi3)
                '構成部品
                objSheet.Range(stIcon(3) & Icon_Row).Value = RTrim(wDeviceInf.M90_yobi4)
                '構成部品
                objSheet.Range(stIcon(4) & Icon_Row).Value = RTrim(wDeviceInf.M90_yobi5)
            End If

        Next

    End Sub

    '********************************************
    '*　　　　Settings
    '*　　　　アイコンデータセット
    '********************************************
    '' <summary>
    '' <para>　 機能：アイコンデータセット</para>
    '' <para>　 引数：in :Icon_Row			アイコン行</para>
    '' <para>　　　　　in :Icon			アイコン項目エリア</para>
    '' <para>　　　　　in :Icon_Heigh		アイコン高さ</para>
    '' <para>　　　　　in :Icon_Width		アイコン幅</para>
    '' <para>　　　　　out:なし</para>
    '' <para>  戻り値：なし</para>
    '' </summary>
    Private Sub Pf_Icon_Set(ByVal Icon_Row As Integer, ByVal Icon() As String, ByVal Icon_Heigh As Int16, ByVal Icon_Width As Int16)

        Dim i As Integer
        Dim cell As String = ""

        'アイコン項目エリア(2列分)
        For i = 0 To UBound(Icon)
            'アイコン項目　ブランクでない場合（データあった場合）
            If Trim(Icon(i)) <> "" Then
                ' Each non-blank letter names a column in row Icon_Row whose value, if present, is
                ' taken as a picture file path.
                cell = Icon(i)
                'アイコン名がセットされている場合、アイコン名データ取得
                If Trim(objSheet.Range(cell & Icon_Row).value) <> "" Then
                    ' objPict is late-bound, so the Picture members set below are resolved at run
                    ' time; GetFullPath resolves a relative path against the process's current
                    ' directory, and the path cell is cleared in both branches so the path never
                    ' stays as text.
                    Dim objPict

                    objPict = Nothing           'アイコン画像オブジェクト初期化

                    'アイコン項目を選択
                    objSheet.Range(cell & Icon_Row).select()

                    'アイコンセット
                    ' 2004/06/01 アイコンファイルの存在チェック追加
                    If System.IO.File.Exists(System.IO.Path.GetFullPath(objSheet.Range(cell & Icon_Row).value)) = True Then

                        'アイコン設定
                        objPict = objSheet.Pictures.Insert(System.IO.Path.GetFullPath(objSheet.Range(cell & Icon_Row).value))

                        'アイコン名をセットしたセルを0クリアー
                        objSheet.Range(cell & Icon_Row).ClearContents()

                        'アイコン設定
                        With objPict
                            ' The aspect ratio is unlocked so that setting height and width below
                            ' stretches the picture to exactly Icon_Heigh by Icon_Width.
                            .ShapeRange.lockaspectratio = False                                                                                 'セルの高さ・幅にあわせる
                            ' Centring uses the requested icon size rather than the picture's
                            ' current size, so top and left can be set before the size; e.g. a
                            ' cell at top 100 with height 30 and an icon height of 20 gives 100 +
                            ' (30 - 20) / 2 = 105.
                            .top = objSheet.Range(cell & Icon_Row).top + (objSheet.Range(cell & Icon_Row).height * 1 - Icon_Heigh) _
                                                 / 2   'アイコン上部位置(中央）
                            .left = objSheet.Range(cell & Icon_Row).left + (objSheet.Range(cell & Icon_Row).Width - Icon_Width) / 2   'アイコン左位置位置(中央）
                            .height = Icon_Heigh                                                                                                'アイコン高さセット
                            .width = Icon_Width                                                                                                 'アイコン幅セット
                        End With
                    Else

                        'アイコン名をセットしたセルを0クリアー
                        objSheet.Range(cell & Icon_Row).ClearContents()


                    End If
                End If
            End If
        Next


    End Sub
    ''' <summary>
    ''' 引数に設定されたExcelのSheet名を返す
    ''' </summary>
    ''' <param name="ExcelFile">String Excelのパス</param>
    ''' <param name="SheetNo">Integer Sheet数</param>
    ''' <param name="SheetName">String[] Sheet名</param>
    ''' <returns>OK:OK, NG:エラー</returns>
    Public Function Get_SheetName(ByVal ExcelFile As String, ByVal SheetNo As Integer, ByRef SheetName As String()) As String

        Dim i As Object
        Dim ret As String = "OK"

        '戻り値初期化
        SheetName = Nothing

        Try
            ' Each call starts its own hidden Excel instance and keeps it in the shared fields
            ' that Finally releases.
            objExcel = CreateObject("Excel.Application")
            objExcel.Visible = False
            objWorkBooks = objExcel.Workbooks
            objWorkBook = objWorkBooks.Open(ExcelFile)
            ' ReDim to the sheet count gives count + 1 slots: index 0 stays Nothing and names land
            ' at 1 to count, matching Excel's 1-based Sheets; e.g. three sheets give an array of
            ' length 4.
            ReDim SheetName(objWorkBook.sheets.count)

            For i = 1 To objWorkBook.sheets.count
                SheetName(i) = objWorkBook.Sheets(i).NAME
            Next

        Catch ex As Exception
            ' On any failure SheetName may be Nothing or only partly filled, so the array is only
            ' meaningful when the result is "OK".
            ret = "NG"
        Finally
            ' Release runs from workbook to workbooks to application; Close(False) discards
            ' changes, and each field is set to Nothing so later checks see it as released.
            If Not IsNothing(objWorkBook) Then
                objWorkBook.Close(False)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objWorkBook)
                objWorkBook = Nothing
            End If
            If Not IsNothing(objWorkBooks) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objWorkBooks)
                objWorkBooks = Nothing
            End If
            If Not IsNothing(objExcel) Then
                objExcel.Quit()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)
                objExcel = Nothing
            End If
            ' Forcing a collection frees COM wrappers not released explicitly above, so the Excel
            ' process can exit.
            System.GC.Collect()
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Excel→DataTable
    ''' </summary>
    ''' <param name="Proc">""：行数指定, それ以外：すべて</param>
    ''' <param name="Title">TRUE:タイトルあり、False:無し</param>
    ''' <param name="Items">取得行数</param>
    ''' <param name="P_fileNm">Excelファイル名</param>
    ''' <param name="Ret">OK:正常,ERR:異常</param>
    ''' <param name="P_sheetNm">シート名</param>
    ''' <returns>戻り値</returns>
    Public Function excelToDt(ByVal Proc As String, ByVal Title As Boolean, ByVal Items As Integer, ByVal P_fileNm As String, ByRef Ret As String _
                              , Optional ByVal P_sheetNm As String = "Sheet1") As DataTable
        Dim excel_con As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection
        Dim excel_cmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand
        Dim excel_da As System.Data.OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter
        ' The function name doubles as the result variable, so the caller gets whatever Fill
        ' loaded, or an empty table on failure.
        excelToDt = New System.Data.DataTable

        Try
            ' An empty Proc limits the read to the first Items rows through SELECT TOP, and any
            ' other value reads the whole sheet; Items of 0 gives the columns and no rows.
            If Proc = "" Then
                If Not Title Then
                    ' HDR=NO makes the provider name the columns itself and treat the first row as
                    ' data, while HDR=YES takes the column names from the first row.
                    excel_con.ConnectionString = "Provider=Microsoft.ACE.OLEDB.15.0; Data Source=" & P_fileNm _
                                                   & ";Extended Properties=""Excel 12.0;HDR=NO;"""
                Else
                    excel_con.ConnectionString = "Provider=Microsoft.ACE.OLEDB.15.0; Data Source=" & P_fileNm _
                                               & ";Extended Properties=""Excel 12.0;HDR=YES;"""
                End If


                excel_cmd.Connection = excel_con
                ' Removing "]" keeps the name from closing the bracketed identifier, and the "$"
                ' suffix names the whole sheet, e.g. "Sheet1" becomes [Sheet1$].
                excel_cmd.CommandText = "SELECT TOP " & Items & " * FROM [" _
                                        & Replace(P_sheetNm, "]", "") & "$] "

            Else
                If Not Title Then
                    excel_con.ConnectionString = "Provider=Microsoft.ACE.OLEDB.15.0; Data Source=" & P_fileNm _
                                                   & ";Extended Properties=""Excel 12.0;HDR=NO;"""
                Else
                    excel_con.ConnectionString = "Provider=Microsoft.ACE.OLEDB.15.0; Data Source=" & P_fileNm _
                                               & ";Extended Properties=""Excel 12.0;HDR=YES;"""
                End If


                excel_cmd.Connection = excel_con
                excel_cmd.CommandText = "SELECT * FROM [" _
                                        & Replace(P_sheetNm, "]", "") & "$] "
            End If

            excel_da.SelectCommand = excel_cmd
            ' Fill opens the closed connection itself and closes it again when done.
            excel_da.Fill(excelToDt)
            Ret = "OK"

        Catch ex As Exception
            ' Ret is "OK" on success and "ERR" on failure.
            Ret = "ERR"
        Finally
            excel_con.Dispose()
            excel_cmd.Dispose()
            excel_da.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Excel→DataTable
    ''' </summary>
    ''' <param name="Proc">""：すべて, "TOP"：行数指定</param>
    ''' <param name="Title">TRUE:タイトルあり、False:無し</param>
    ''' <param name="Items">取得行数</param>
    ''' <param name="P_fileNm">Excelファイル名</param>
    ''' <param name="Ret">OK:正常,ERR:異常</param>
    ''' <param name="P_sheetNm">シート名</param>
    ''' <returns>戻り値</returns>
    Public Function excelToDt2(ByVal Proc As String, ByVal Title As Boolean, ByVal Items As Integer, ByVal P_fileNm As String, ByRef Ret As String _
                               , Optional ByVal P_sheetNm As String = "Sheet1") As DataTable
        ' le ends as the highest last-used column found and stRow as the highest last-used row.
        Dim le As Long
        Dim lef As String
        Dim stRow As Long
        Dim edRow As Long
        Dim itemCol As Long

        Ret = "OK"

        excelToDt2 = New System.Data.DataTable
        Try

            objExcel = CreateObject("Excel.Application")
            objExcel.Visible = False
            ' Turning DisplayAlerts off keeps the hidden instance from raising prompts that would
            ' block the call.
            objExcel.DisplayAlerts = False
            objWorkBooks = objExcel.Workbooks

            objWorkBook = objWorkBooks.Open(P_fileNm)
            objSheet = objWorkBook.Sheets(P_sheetNm)

            ' For each row from 1 to 右罫線, End(-4159), Excel's xlToLeft, from the sheet's last
            ' column finds the rightmost filled cell; le keeps the largest column number, at least
            ' 1, and an error inside stops the scan with le at the largest value found so far.
            le = 1
            Try
                For i As Integer = 1 To 右罫線
                    With objSheet.cells(i, objSheet.Columns.Count)
                        Dim stCol As Long

                        stCol = .end(-4159).column

                        If stCol > le Then le = stCol
                    End With
                Next
            Catch ex As Exception

            End Try
            ' Unhiding rows and clearing an active filter make every row visible before the last
            ' row is searched and the block is read.
            objSheet.cells.Entirerow.Hidden = False


            If objSheet.AutoFilterMode = True AndAlso objSheet.AutoFilter.FilterMode = True Then
                objSheet.ShowAllData
            End If

            edRow = 1
            stRow = 1

            ' For columns 1 to le, End(上移動) from the bottom row gives that column's last filled
            ' row, and stRow keeps the maximum, at least 1.
            For i As Long = 1 To le
                With objSheet.cells(objSheet.rows.count, i)
                    edRow = .end(上移動).row
                    If edRow > stRow Then stRow = edRow

                End With
            Next
            lef = ConToLet(itemCol + 1)
            Dim le2 As String = ConToLet(le + 1)
            Dim stRow2 As Integer = stRow
            ' When the address built below equals "A1", the read is skipped and the table comes
            ' back with no columns.
            Dim wkObject As Object(,)
            Dim wkJaggedArray As Object()()

            'シートのすべてのデータを取得
            If Not "A1" = le2 & stRow Then
                ' The Value of a multi-cell range comes back as a 1-based two-dimensional array,
                ' which ToJaggedArray turns into one 0-based array per sheet row.
                wkObject = objSheet.Range("A1:" & le2 & stRow).value

                wkJaggedArray = ToJaggedArray(wkObject)

                '　Excel列数分ループ
                For i As Integer = 2 To le + 1
                    ' Columns 2 to le + 1 give le columns, named by ConToLet.
                    excelToDt2.Columns.Add(ConToLet(i))
                Next
                '　データ行数のぶんだけループ
                For j As Integer = 0 To stRow - 1
                    excelToDt2.NewRow()
                    ' Rows.Add takes each jagged row as the item values, so a row may hold no more
                    ' values than the columns added above.
                    excelToDt2.Rows.Add(wkJaggedArray(j))

                Next

            End If

        Catch ex As Exception
            ' Errors are shown in a message box as well as setting Ret to "ERR", and the table may
            ' then be empty or partly filled.
            MsgBox(ex.Message, , "excelToDt2")
            Ret = "ERR"
        Finally
            ' objSheet is also released and cleared here, so the icon helpers that use it need a
            ' sheet assigned again after this call.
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
            If Not IsNothing(objExcel) Then
                objExcel.Quit()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)
                objExcel = Nothing
            End If
            GC.Collect()
        End Try
    End Function
    ''' <summary>
    ''' Expects a two-dimensional array whose bounds start at 1, as Excel range values do; GetLength
    ''' gives counts, and element (i + 1, j + 1) goes to jagged(i)(j), e.g. a 3-by-2 array gives
    ''' three rows of two with (1, 1) at (0)(0), while a 0-based array would put the last index out
    ''' of range.
    ''' </summary>
    Private Function ToJaggedArray(Of T)(ByVal twoDimArray As T(,)) As T()()
        ' 二次元配列の要素数を取得
        Dim firstDimLength As Integer = twoDimArray.GetLength(0)
        Dim secondDimLength As Integer = twoDimArray.GetLength(1)

        ' ジャグ配列の確保
        Dim jaggedArray As T()() = New T(firstDimLength - 1)() {}

        For i As Integer = 0 To firstDimLength - 1
            jaggedArray(i) = New T(secondDimLength - 1) {}

            For j As Integer = 0 To secondDimLength - 1
                jaggedArray(i)(j) = twoDimArray(i + 1, j + 1)
            Next
        Next

        Return jaggedArray
    End Function


End Class
