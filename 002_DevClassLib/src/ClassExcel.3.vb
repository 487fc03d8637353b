' Builds an Excel legend of device icons and then previews or prints it. Excel_UsageGuidePrint
' reads the DevIcon and UsageGuidePrint configuration records and opens a template workbook
' through late-bound COM. It then lays the icons out in a grid, page by page. Layout state lives
' in class fields shared across calls (Page, Stline, cnt, Col_Cnt, the IconN_Col arrays,
' wDeviceInf and the obj* COM references); each icon is copied into wDeviceInf for Pf_Icon_InfSet,
' and Pf_Icon_Set is called next for the same row. UsageGuidePrint_NewPage must first run with
' Page at 0 to prepare sheet 1 before later calls append page blocks, and Icon_Add reuses the grid
' loop for a caller-supplied icon list.
Imports DevClassLib.ClassConfig
Imports System.IO
Partial Public Class ClassExcel



    '線の設定
    Public Sub Excel_LineNone()
    End Sub


    ''' <summary>
    ''' Returns the column letters for ColNo minus one, using at most two letters. It lowers ColNo
    ''' by one and splits the result into a leading letter B (how many whole 26-column groups come
    ''' before it) and a trailing letter pb, mapping 1..26 to "A".."Z" through Chr(n + 64).
    ''' Examples: ColNo 2 gives "A", ColNo 27 gives "Z", ColNo 28 gives "AA" (B = 1, pb = 1) and
    ''' ColNo 54 gives "BA".
    ''' </summary>
    Public Function ConToLet(ColNo As Integer) As String
        Dim wStr As String
        Dim A As Integer
        Dim B As Integer
        Dim Pa As Integer
        Dim pb As Integer

        wStr = ""

        ColNo = ColNo - 1

        A = ColNo - 1
        ' Subtracting one more before dividing keeps an exact multiple of 26 in the lower group,
        ' so 26 gives B = 0 and pb = 26 ("Z") rather than B = 1 and pb = 0.
        B = Int(A / 26)
        Pa = B * 26
        pb = ColNo - Pa
        ' A leading letter is written only when at least one full group of 26 comes before the
        ' column.
        If B > 0 Then
            wStr = Chr(B + 64)
        End If

        If pb > 0 Then
            wStr = wStr & Chr(pb + 64)
        End If

        Return wStr
    End Function

    ''' <summary>
    ''' Places TargetIcon(0) through TargetIcon(TargetIcon_cnt) in a grid that starts at row
    ''' PrintPos, column 1, using the settings in the first UsageGuidePrint record. TargetIcon_cnt
    ''' is an upper index, so -1 places nothing. If the configuration cannot be read, a message box
    ''' is shown and nothing is placed.
    ''' </summary>
    Private Sub Icon_Add(ByVal TargetIcon() As TYPE_Config, ByVal TargetIcon_cnt As Integer, ByVal PrintPos As Integer)
        Dim wdata As New ClassConfig()
        Dim TargetData() As String

        Dim TranTextAlign As String
        Dim IconCellHeight As Integer
        Dim IconCellWidth As Integer
        Dim fvalue As Decimal
        Dim MemoRow As Integer
        Dim ItemNameCol As Integer
        Dim CongtinuationRow As String

        Dim A1 As String
        Dim A2 As String
        Dim B1 As String
        Dim B2 As String
        Dim B3 As String

        ' The shared column arrays are cleared first, so a failed configuration read leaves them
        ' Nothing rather than holding values from an earlier run.
        Icon1_Col = Nothing
        Icon2_Col = Nothing
        Icon3_Col = Nothing
        Icon4_Col = Nothing
        Icon5_Col = Nothing

        Dim Icon_Add_Col_() As String = Nothing

        'UsageGuidePrintの読込み
        wUsageGuidePrint_Cnt = -1
        wdata.KeyD_Config.M90_configname = "UsageGuidePrint"

        ' Any result other than "NG" counts as found; the record name set just above selects which
        ' rows are returned.
        If wdata.ConfigSelect(14, wdata.KeyD_Config, "") <> "NG" Then
            wUsageGuidePrint_Cnt = wdata.GetConfig_Cnt()
            ReDim wUsageGuidePrint(wUsageGuidePrint_Cnt)
            ' GetConfig_Cnt is used as an upper bound, so the array holds GetConfig_Cnt + 1
            ' records, in the order Get_Back_Config returns them.
            For index As Integer = 0 To wUsageGuidePrint_Cnt
                wUsageGuidePrint(index) = wdata.Get_Back_Config(index)
            Next
        Else
            Call MsgBox("設定データ(UsageGuidePrint)がありません。処理を終了します。", MsgBoxStyle.OkOnly, "設定データエラー")
            wdata = Nothing
            Exit Sub
        End If
        ' Only record 0 is read for settings; a negative count takes the same exit path as a
        ' failed read.
        If wUsageGuidePrint_Cnt >= 0 Then           '2行目からアイコンがあるので確認必要性なし
            ' Every setting in record 0 is text passed through Val, so non-numeric text becomes 0.
            IconCellWidth = Val(wUsageGuidePrint(0).M90_yobi1)
            IconCellHeight = Val(wUsageGuidePrint(0).M90_yobi2)
            TranTextAlign = Trim(wUsageGuidePrint(0).M90_yobi3)
            fvalue = Val(wUsageGuidePrint(0).M90_yobi4)

            A1 = wUsageGuidePrint(0).M90_yobi5
            A2 = wUsageGuidePrint(0).M90_yobi6
            B1 = wUsageGuidePrint(0).M90_yobi7
            B2 = wUsageGuidePrint(0).M90_yobi8
            B3 = wUsageGuidePrint(0).M90_yobi9

            MemoRow = Val(wUsageGuidePrint(0).M90_yobi10)
            ItemNameCol = Val(wUsageGuidePrint(0).M90_yobi11)

            CongtinuationRow = wUsageGuidePrint(0).M90_yobi12

            ' With a blank yobi13, Col_Cnt is 0, so the wrap test below fires after every icon and
            ' each icon gets its own row.
            Col_Cnt = Val(wUsageGuidePrint(0).M90_yobi13)
            ' Splitting on "|" yields at least one element even for an empty string, so UBound of
            ' each list is 0 or more.
            Icon1_Col = A1.Split("|")
            Icon2_Col = A2.Split("|")
            Icon3_Col = B1.Split("|")
            Icon4_Col = B2.Split("|")
            Icon5_Col = B3.Split("|")

            Icon_Add_Col_ = CongtinuationRow.Split("|")
        Else
            Call MsgBox("設定データ(UsageGuidePrint)がありません。処理を終了します。", MsgBoxStyle.OkOnly, "設定データエラー")
            wdata = Nothing
            Exit Sub
        End If


        wdata = Nothing

        ReDim TargetData(UBound(Icon1_Col))
        Dim wCol As Integer
        wCol = 1
        Dim wPrintPos As Integer
        wPrintPos = PrintPos
        ' Fills left to right and wraps after Col_Cnt icons. With Col_Cnt = 3 and five icons,
        ' icons 0-2 go to row PrintPos in columns 1-3, and icons 3-4 go to row PrintPos + 1 in
        ' columns 1-2.
        For cnt2 As Integer = 0 To TargetIcon_cnt
            wDeviceInf = TargetIcon(cnt2)
            Call Pf_Icon_InfSet(wPrintPos, wCol, wDeviceInf)
            Call Pf_Icon_Set(wPrintPos, Icon_Add_Col_, MemoRow, ItemNameCol)
            wCol = wCol + 1
            If wCol > Col_Cnt Then
                wCol = 1
                wPrintPos = wPrintPos + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lays out the icon legend workbook and then previews it (Printer "") or prints it ("1"); any
    ''' other Printer value does neither. DeviceChange "0" selects devices 1 to 5, and any other
    ''' value selects only the device whose number equals Val(DeviceChange). Returns "OK" unless
    ''' configuration is missing, the user cancels, the template is absent or an exception occurs;
    ''' in those cases the result stays "NG".
    ''' </summary>
    Public Function Excel_UsageGuidePrint(Printer As String, DeviceChange As String) As String
        Excel_UsageGuidePrint = "NG"
        Dim RtnCode As String
        Dim wdata As New ClassConfig()

        Dim TranTextAlign As String = ""
        Dim IconCellHeight As Integer
        Dim IconCellWidth As Integer
        Dim fvalue As Decimal

        Dim rno As Integer = 0
        Dim fno As Integer = 0
        Dim Trank_Num As Integer = 0
        Dim MemoRow As Integer
        Dim ItemNameCol As Integer
        Dim CongtinuationRow As String

        Dim A1 As String
        Dim A2 As String
        Dim B1 As String
        Dim B2 As String
        Dim B3 As String

        Icon1_Col = Nothing
        Icon2_Col = Nothing
        Icon3_Col = Nothing
        Icon4_Col = Nothing
        Icon5_Col = Nothing

        Dim wDeviceIcon3() As String = Nothing
        Dim Icon_Add_Col_() As String = Nothing

        'DevIconの読込み
        wDeviceIcon_Cnt = -1
        wDeviceIcon2_Cnt = -1
        Dim wDeviceIcon3_Cnt As Int16

        wdata.KeyD_Config.M90_configname = "DevIcon"
        If wdata.ConfigSelect(濃灰色, wdata.KeyD_Config, "") <> "NG" Then
            wDeviceIcon_Cnt = wdata.GetConfig_Cnt()
            wDeviceIcon2_Cnt = wdata.GetConfig_Cnt()
            ' All three arrays are sized for every record because the split is not yet known.
            ' Unused tail slots stay Nothing, and the counts fixed below keep the loops away from
            ' them.
            ReDim wDeviceIcon(wDeviceIcon_Cnt)
            ReDim wDeviceIcon2(wDeviceIcon2_Cnt)
            ReDim wDeviceIcon3(wDeviceIcon_Cnt)
            For index As Integer = 0 To wDeviceIcon_Cnt
                ' Records are split by yobi1. Both "1" and "2" go to wDeviceIcon, and each "2"
                ' also appends its yobi3 to wDeviceIcon3 as a group key. Records with "3" go to
                ' wDeviceIcon2, and any other yobi1 is dropped.
                Select Case wdata.Get_Back_Config(index).M90_yobi1
                    Case "1"
                        wDeviceIcon(rno) = wdata.Get_Back_Config(index)
                        rno = rno + 1
                    Case "2"
                        wDeviceIcon(rno) = wdata.Get_Back_Config(index)
                        wDeviceIcon3(Trank_Num) = wDeviceIcon(rno).M90_yobi3
                        rno = rno + 1
                        Trank_Num = Trank_Num + 1
                    Case "3"
                        wDeviceIcon2(fno) = wdata.Get_Back_Config(index)
                        fno = fno + 1
                End Select
            Next

            ' Each count becomes the last filled index, so a category with no records ends at -1
            ' and its loop does not run.
            wDeviceIcon_Cnt = rno - 1
            wDeviceIcon2_Cnt = fno - 1
            wDeviceIcon3_Cnt = Trank_Num - 1
        Else
            Call MsgBox("設定データ(DevIcon)がありません。処理を終了します。", MsgBoxStyle.OkOnly, "設定データエラー")
            wdata = Nothing
            Exit Function
        End If

        'UsageGuidePrintの読込み
        wUsageGuidePrint_Cnt = -1
        wdata.KeyD_Config.M90_configname = "UsageGuidePrint"
        ' Loading and parsing here are the same as in Icon_Add, so both places must change
        ' together if the UsageGuidePrint layout changes.
        If wdata.ConfigSelect(14, wdata.KeyD_Config, "") <> "NG" Then
            wUsageGuidePrint_Cnt = wdata.GetConfig_Cnt()
            ReDim wUsageGuidePrint(wUsageGuidePrint_Cnt)
            For index As Integer = 0 To wUsageGuidePrint_Cnt
                wUsageGuidePrint(index) = wdata.Get_Back_Config(index)
            Next
        Else
            Call MsgBox("設定データ(UsageGuidePrint)がありません。処理を終了します。", MsgBoxStyle.OkOnly, "設定データエラー")
            wdata = Nothing
            Exit Function
        End If
        If wUsageGuidePrint_Cnt >= 0 Then           '2行目からアイコンがあるので確認必要性なし
            IconCellWidth = Val(wUsageGuidePrint(0).M90_yobi1)
            IconCellHeight = Val(wUsageGuidePrint(0).M90_yobi2)
            TranTextAlign = Trim(wUsageGuidePrint(0).M90_yobi3)
            fvalue = Val(wUsageGuidePrint(0).M90_yobi4)

            A1 = wUsageGuidePrint(0).M90_yobi5
            A2 = wUsageGuidePrint(0).M90_yobi6
            B1 = wUsageGuidePrint(0).M90_yobi7
            B2 = wUsageGuidePrint(0).M90_yobi8
            B3 = wUsageGuidePrint(0).M90_yobi9

            MemoRow = Val(wUsageGuidePrint(0).M90_yobi10)
            ItemNameCol = Val(wUsageGuidePrint(0).M90_yobi11)

            CongtinuationRow = wUsageGuidePrint(0).M90_yobi12

            Col_Cnt = Val(wUsageGuidePrint(0).M90_yobi13)
            Icon1_Col = A1.Split("|")
            Icon2_Col = A2.Split("|")
            Icon3_Col = B1.Split("|")
            Icon4_Col = B2.Split("|")
            Icon5_Col = B3.Split("|")

            Icon_Add_Col_ = CongtinuationRow.Split("|")
        Else
            Call MsgBox("設定データ(UsageGuidePrint)がありません。処理を終了します。", MsgBoxStyle.OkOnly, "設定データエラー")
            wdata = Nothing
            Exit Function
        End If
        wdata = Nothing


        Dim wCommon As New ClassCommon

        Dim Excel_Out_Filepath As String
        Dim wOut As String
        Dim OutPath As String
        Dim OutFileName As String

        OutFileName = "アイコン凡例.xlsx"
        wOut = "この処理「凡例Output」を行うと、" & vbCrLf &
               "Excelを起動して【" & OutFileName & "】にデータを出力します。" & vbCrLf & vbCrLf

        ' Cancelling here leaves the result "NG" before Excel is started.
        If MessageBox.Show(wOut & "", "処理確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) <> DialogResult.OK Then
            wCommon = Nothing
            Exit Function
        End If

        RtnCode = "OK"

        Excel_Out_Filepath = ""

        ' The two defaults are joined with no separator between them, and the file name is
        ' appended after a backslash.
        OutPath = wCommon.Get_Default("資料先Path") & wCommon.Get_Default("XslPath")

        Dim FileInfo As FileInfo = New System.IO.FileInfo(OutPath & "\" & OutFileName)
        Dim OutFile As String = Path.Combine(FileInfo.DirectoryName, FileInfo.Name)

        ' A missing template ends the method with "NG" before Excel is created.
        If FileInfo.Exists = False Then
            Call MsgBox("【" & OutFileName & "】がありません。" & vbCrLf & "処理を中止します。", MsgBoxStyle.OkOnly, "処理結果")
            wCommon = Nothing
            Exit Function
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim wDeviceIcon_Col() As String
        Dim wIconRow As Integer
        Dim wIconCol As Integer = 0
        Dim iPageStartRow As Integer = Nothing

        ReDim wDeviceIcon_Col(UBound(Icon1_Col))
        Try
            ' Excel is started with CreateObject and kept hidden with alerts off while the sheet
            ' is built. The obj* references are class fields, so UsageGuidePrint_NewPage and the
            ' icon routines work on this same workbook.
            objExcel = CreateObject("Excel.Application")

            Excel_Out_Filepath = Path.GetFullPath(OutFile)

            With objExcel
                .Visible = False                                '// Excelの起動
                .DisplayAlerts = False
            End With
            objWorkBooks = objExcel.Workbooks                   '//ワークブックコレクション
            objWorkBook = objWorkBooks.Open(Excel_Out_Filepath)     '//ワークブックを開く

            'Sheet(1)を選択・初期化
            objSheet = objWorkBook.Sheets(1)                    '//ワークシートをアクティブ化し、初期化する
            objSheet.activate()
            ' Only contents are cleared, so sheet 1 keeps its formatting, and that formatting is
            ' what the page copies inherit.
            objWorkBook.Sheets(1).cells.ClearContents()

            ' Row height and font are set for the whole sheet before any page is copied, so every
            ' page block carries them.
            objSheet.Rows.RowHeight = IconCellHeight             '//セルの高さを指定
            objSheet.Cells.Font.Name = TranTextAlign            '//使用するフォント種類
            objSheet.Cells.Font.Size = fvalue                   '//使用するフォントサイズ

            '===アイコン記入
            cnt = 0                            '1ページの行数
            ' Stline is the first row of the current page, and Page counts the pages made so far;
            ' Page 0 tells UsageGuidePrint_NewPage that no page exists yet.
            Stline = 1
            Page = 0                        '頁


            Dim Device_No As Integer
            Dim Device_Change As String
            For Device_No = 1 To 5
                If Trim(DeviceChange) = "0" Then
                    Device_Change = "OK"
                ElseIf Val(DeviceChange) = Device_No Then
                    Device_Change = "OK"
                Else
                    Device_Change = "NG"
                End If

                If Device_Change = "OK" Then

                    Dim Output_Row As Integer = 0                                                   ' デバイスアイコン
                    Select Case Device_No
                        ' Only devices 1 to 4 are laid out, so selecting device 5 alone writes
                        ' nothing and ends in the no-data message.
                        Case 1 To 4
                            For Device_No_ As Integer = 0 To wDeviceIcon_Cnt
                                If Val(wDeviceIcon(Device_No_).M90_devicechange) = Device_No Then
                                    ' The first matching icon of a device opens a new page, so
                                    ' each device with type "1" or "2" icons begins on its own
                                    ' page.
                                    If Output_Row = 0 Then
                                        Call UsageGuidePrint_NewPage(Page)
                                        cnt = 0         '行の初期化
                                        iPageStartRow = Stline                                                     ' アイコンの開始位置の設定
                                        wIconCol = 1                                                                ' アイコンの開始記入位置の設定（Col）
                                        Output_Row = 1
                                    End If

                                    wDeviceInf = wDeviceIcon(Device_No_)
                                    ' Icons go to row iPageStartRow + cnt, where cnt counts the
                                    ' grid rows used so far on the current page.
                                    Call Pf_Icon_InfSet(iPageStartRow + cnt, wIconCol, wDeviceInf)                                           'アイコンの情報(DevIcon)の読み込み
                                    Call Pf_Icon_Set(iPageStartRow + cnt, Icon_Add_Col_, MemoRow, ItemNameCol)                          'アイコンセット

                                    wIconCol = wIconCol + 1
                                    If wIconCol > Col_Cnt Then
                                        wIconCol = 1
                                        cnt = cnt + 1
                                        ' Page * 頁行 is the last row of the current page. Page p
                                        ' covers rows (p - 1) * 頁行 + 1 to p * 頁行, which matches
                                        ' how Stline advances in UsageGuidePrint_NewPage.
                                        If iPageStartRow + cnt > Page * 頁行 Then
                                            Call UsageGuidePrint_NewPage(Page)
                                            cnt = 0         '行の初期化
                                            iPageStartRow = Stline                                                     ' アイコンの開始位置の設定
                                        End If
                                    End If
                                End If
                            Next

                            'デバイスアイコンをセット後、矢印アイコンの記入判断
                            If wIconCol = 1 Then
                                ' One blank row separates the device icons from the grouped icons.
                                ' A just-filled row has already advanced cnt, so only one more row
                                ' is skipped; a partly filled row needs two. For example, with
                                ' Col_Cnt = 4 and six icons, offsets 0 and 1 hold icons and the
                                ' groups start at offset 3.
                                cnt = cnt + 1
                            Else
                                cnt = cnt + 2
                            End If
                            If iPageStartRow + cnt > Page * 頁行 Then
                                Call UsageGuidePrint_NewPage(Page)
                                cnt = 0         '行の初期化
                                iPageStartRow = Stline                                                     ' アイコンの開始位置の設定
                            End If
                            wIconCol = 1                                                                                '１列目の列数

                            Dim RowMax As Integer = 0                                                                   '縦Rowの最大値
                            ' Each key in wDeviceIcon3 opens one column. This device's type "3"
                            ' records whose M90_value matches the key after right-trimming are
                            ' stacked downward in that column, in record order. Keys come from
                            ' type "2" icons of every device, so a key with no match here uses no
                            ' column.
                            For index As Integer = 0 To wDeviceIcon3_Cnt
                                wIconRow = iPageStartRow + cnt
                                For Trank_Num = 0 To wDeviceIcon2_Cnt
                                    If Val(wDeviceIcon2(Trank_Num).M90_devicechange) = Device_No Then
                                        If RTrim(wDeviceIcon3(index)) = RTrim(wDeviceIcon2(Trank_Num).M90_value) Then
                                            wDeviceInf = wDeviceIcon2(Trank_Num)
                                            Call Pf_Icon_InfSet(wIconRow, wIconCol, wDeviceInf)
                                            Call Pf_Icon_Set(wIconRow, Icon_Add_Col_, MemoRow, ItemNameCol)

                                            wIconRow = wIconRow + 1
                                            ' A column that runs past the page bottom continues at
                                            ' the top of a new page in column 1, and RowMax
                                            ' restarts there.
                                            If wIconRow > Page * 頁行 Then
                                                Call UsageGuidePrint_NewPage(Page)
                                                wIconRow = Stline
                                                iPageStartRow = Stline
                                                cnt = 0
                                                wIconCol = 1
                                                RowMax = 0
                                            End If
                                        End If

                                    End If
                                Next

                                ' wIconRow ends one row below the last icon placed, so it passes
                                ' the start row only when the column received at least one icon.
                                If wIconRow > iPageStartRow + cnt Then                                                  '最大行数を更新
                                    If RowMax < wIconRow Then RowMax = wIconRow
                                    wIconCol = wIconCol + 1
                                    If wIconCol > Col_Cnt Then                                                  ' 最後の列の場合
                                        wIconCol = 1
                                        ' RowMax is the row below the deepest one any column of this
                                        ' band reached; the next band starts one row below that.
                                        cnt = RowMax - iPageStartRow + 1
                                        RowMax = 0
                                        ' The next band of columns also moves to a new page when
                                        ' it would start below the current page.
                                        If iPageStartRow + cnt > Page * 頁行 Then
                                            Call UsageGuidePrint_NewPage(Page)
                                            cnt = 0         '行の初期化
                                            iPageStartRow = Stline
                                        End If
                                    End If
                                End If
                            Next
                    End Select
                End If
            Next
            ' Printing is skipped when no page was opened.
            If Page > 0 Then
                Select Case Printer
                    Case ""
                        '//印刷プレビューモード
                        objExcel.Visible = True
                        objSheet.PrintPreview
                    Case "1"
                        '//印刷
                        objSheet.PrintOut
                End Select
            Else
                Call MsgBox("印刷するデータがありません。", MsgBoxStyle.OkOnly, "凡例Output")
            End If

        Catch ex As Exception

            ' Any error ends the layout and shows its message, and the method then returns "NG";
            ' the Finally block still releases Excel.
            Call MsgBox(ex.Message)
            RtnCode = "ERR"
        Finally
            If IsNothing(objWorkBook) = False Then
                ' The workbook is closed without saving the changes made here.
                objWorkBook.Close(False)                            '//Bookを閉じる
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objWorkBook)
                objWorkBook = Nothing
            End If
            ' Each shared COM field that is not Nothing is released and reset, whichever method
            ' assigned it, so the next run starts from empty references.
            If IsNothing(objWorkBooks) = False Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objWorkBooks)
                objWorkBooks = Nothing
            End If
            If IsNothing(objSheet) = False Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objSheet)
                objSheet = Nothing
            End If
            If IsNothing(objShape) = False Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objShape)
                objShape = Nothing
            End If
            If IsNothing(objShapes) = False Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objShapes)
                objShapes = Nothing
            End If
            If IsNothing(objRange) = False Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objRange)
                objRange = Nothing
            End If
            If IsNothing(objRows) = False Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objRows)
                objRows = Nothing
            End If
            ' Excel is quit only after the other references are released, and GC.Collect then
            ' collects any leftover COM wrappers.
            If IsNothing(objExcel) = False Then
                objExcel.Quit                                       '//Excelを終了する
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)
                objExcel = Nothing
            End If
            GC.Collect()                                            '//オブジェクトを明示的に破棄
        End Try
        System.Windows.Forms.Cursor.Current = Cursors.Default
        ' An "ERR" code falls through, so the function keeps its "NG" result.
        If RtnCode = "OK" Then
            Excel_UsageGuidePrint = "OK"
        End If


        wCommon = Nothing
    End Function

    ''' <summary>
    ''' Starts a new page and adds one to Page on both paths. With ParaIdx 0, it copies sheet 1 in
    ''' front of itself, so the copy becomes sheet 1 and receives the output, while the former sheet
    ''' 1 becomes sheet 2 and serves as the page source; Stline is left unchanged. Otherwise, it
    ''' moves Stline down by 頁行, sets a page break there and pastes rows 1 to 頁行 of sheet 2 at that
    ''' row.
    ''' </summary>
    Public Sub UsageGuidePrint_NewPage(ParaIdx As Integer)
        '// ２頁目以降処理用サブルーチン
        '--------------------------------------------------------------------------------
        If ParaIdx = 0 Then
            objSheet = objWorkBook.sheets(1)
            objSheet.copy(before:=objSheet)
            ' After the copy the new sheet sits at index 1, so the reference is fetched again.
            objSheet = objWorkBook.sheets(1)
            Page = Page + 1
            Exit Sub
        End If
        Stline = Stline + 頁行
        ' The break is placed on the row where the new page begins.
        objRange = objSheet.Range("A" & CStr(Stline))
        objRange.PageBreak = 垂直改頁
        ' Sheet 2 is the sheet that was sheet 1 before the first call made its copy.
        objSheet = objWorkBook.sheets(2)                 '//ヘッダー部分をコピー
        objRows = objSheet.Rows("1:" & 頁行)
        objRows.Copy

        objSheet = objWorkBook.sheets(1)                 '//元のシートに貼り付け
        objRange = objSheet.Range("A" & CStr(Stline))
        objSheet.Paste(objRange)
        ' Clearing the print area lets the printout cover every page block pasted so far.
        objSheet.PageSetup.PrintArea = ""

        Page = Page + 1
    End Sub

End Class
