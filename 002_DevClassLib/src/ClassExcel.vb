' Fills an Excel label template with values from one device-arrangement record, then previews or
' prints it through late-bound COM automation. Configuration entries named "DevArrangeName" each
' give a target row and column. For each entry with a usable position, the matching value is
' fetched from the record and written into the template's second sheet. The Finally block quits
' Excel and releases the class-level COM references, whether or not an error occurred.
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public Class ClassExcel

#Region "Excel クラス 変数"

    ''' <summary>
    ''' Late-bound Excel objects are held at class level so the cleanup block can reach them; each
    ''' is released and reset to Nothing after use.
    ''' </summary>
    Private objExcel As Object = Nothing
    Private objWorkBooks As Object = Nothing
    Private objWorkBook As Object = Nothing

    Private objIconSheet As Object = Nothing
    Private objDrawSheet As Object = Nothing
    Private objSheet As Object = Nothing

    Private objRange As Object = Nothing
    Private objShape As Object = Nothing
    Private objShapes As Object = Nothing
    Private objRows As Object = Nothing

    Private objFile As String = ""
    Private DspFile As String = ""

    Private Printer As String = ""

    Private 頁行 As Integer = 36

    Dim Stline As Integer = 0
    Dim cnt As Integer = 0
    Dim Page As Integer = 0

    Private Const 細い罫線 As Integer = 2
    Private Const 太い罫線 As Integer = -4138
    Private Const 細い点線 As Integer = 1
    Private Const 点線 As Integer = -4118
    Private Const 破線 As Integer = -4115

    Private Const 実線 As Integer = 1
    Private Const 極細 As Integer = 1
    Private Const 中 As Integer = -4138 '中罫線
    Private Const 細 As Integer = 2 '細線
    Private Const 太 As Integer = 4  '太

    Private Const 上罫線 As Integer = 8 '上罫線
    Private Const 下罫線 As Integer = 9 '下罫線
    Private Const 右罫線 As Integer = 10 '右罫線
    Private Const 内側罫線 As Integer = 11 '内枠罫線

    Private Const 罫線なし As Integer = -4142 ''行列罫線を消す

    Private Const 位置中央 As Integer = -4108
    Private Const 下移動 As Integer = -4121
    Private Const 上移動 As Integer = -4162
    Private Const 位置左 As Integer = -4131
    Private Const 位置右 As Integer = -4152
    Private Const 垂直改頁 As Integer = -4135

    Private Const 灰色 As Integer = 15
    Private Const 濃灰色 As Integer = 16

    Private Row_Num() As Integer
    Private Col_Pos() As Integer
    Private Row_Pos() As Integer

    Private Row_Use() As Integer

    Private Icon1_Col() As String
    Private Icon2_Col() As String
    Private Icon3_Col() As String
    Private Icon4_Col() As String
    Private Icon5_Col() As String

    Private Col_Cnt As Integer

    Private wDeviceIcon() As ClassConfig.TYPE_Config
    Private wDeviceIcon_Cnt As Short

    Private wDeviceIcon2() As ClassConfig.TYPE_Config
    Private wDeviceIcon2_Cnt As Short

    Private wDeviceInf As ClassConfig.TYPE_Config


    Private wUsageGuidePrint() As ClassConfig.TYPE_Config
    Private wUsageGuidePrint_Cnt As Short

    Private wNameConfig() As ClassConfig.TYPE_Config
    Private wNameConfig_Cnt As Short
#End Region


#Region "Excel関連 Method"
    ''' <summary>
    ''' Printer "" shows a preview, "1" prints, and any other value does neither but still returns
    ''' "OK". The result is "NG" if the template is missing or any exception is raised.
    ''' </summary>
    Public Function Excel_LabelPrint(Printer As String, wDevArrange As ClassDevArrange.Type_DevArrange, Optional Form As Object = Nothing) As String
        Dim wRtn As String = "NG"

        Dim wClassCom As New ClassCommon
        Dim wRet As String = "OK"

        ' The template folder is two default settings joined directly, so the second setting must
        ' carry any separator it needs.
        Dim XslPath As String = wClassCom.Get_Default("資料先Path") & wClassCom.Get_Default("XslPath")
        Dim FileRtn As String = ""

        Dim wFileLabel As String = "端末ラベル.xlsx"
        Dim FileObj As New System.IO.FileInfo(XslPath & "\" & wFileLabel)
        Dim FileIn As String = IO.Path.Combine(FileObj.DirectoryName, FileObj.Name)

        ' Returning here happens before Excel is created, so there is nothing to clean up.
        If FileObj.Exists = False Then
            MsgBox("【" & wFileLabel & "】がありません。" & vbNewLine & "処理を中止します。", MsgBoxStyle.OkOnly, "処理結果")
            wClassCom = Nothing
            Return wRtn
        End If

        Cursor.Current = Cursors.WaitCursor

        Try

            objExcel = CreateObject("Excel.Application", "")

            FileRtn = System.IO.Path.GetFullPath(FileIn)

            ' Excel stays hidden and raises no dialogs, so the workbook can later be closed
            ' without saving and without a prompt.
            objExcel.Visible = False
            objExcel.DisplayAlerts = False

            objWorkBooks = objExcel.Workbooks
            objWorkBook = objWorkBooks.Open(FileRtn)

            ' Excel sheet indexes start at 1, so this is the workbook's second sheet.
            objSheet = objWorkBook.Sheets(2)   '端末ラベル

            Dim wClassConfig As New ClassConfig
            ' -1 makes the loop below run zero times when the config lookup returns "NG", so no
            ' cells are written.
            wNameConfig_Cnt = -1
            '名前ファイル
            wClassConfig.KeyD_Config.M90_configname = "DevArrangeName"
            If wClassConfig.ConfigSelect(CStr(14), wClassConfig.KeyD_Config) <> "NG" Then
                wNameConfig_Cnt = wClassConfig.GetConfig_Cnt()
                ' The count is used as the last index, so the array has count+1 slots to match the
                ' 0-to-count loop.
                ReDim wNameConfig(wNameConfig_Cnt)
                For i = 0 To wNameConfig_Cnt
                    wNameConfig(i) = wClassConfig.Get_Back_Config(CShort(i))
                Next
            End If

            wClassConfig = Nothing

            Dim CellPrintNG As Boolean
            Dim wClassDevArrange As ClassDevArrange

            Dim wRow As Integer
            Dim wCol As Integer

            Dim wData As String

            For i = 0 To wNameConfig_Cnt
                CellPrintNG = False
                ' A blank row becomes 999 and a blank column becomes 0, and both mean skip. For
                ' example, "3" and "5" write to row 3, column 5, while a row of "0" is also
                ' skipped. Non-numeric text makes CInt throw, which ends the run with "NG".
                wRow = If(wNameConfig(i).M90_yobi45.Trim <> "", CInt(wNameConfig(i).M90_yobi45), 999)
                wCol = If(wNameConfig(i).M90_yobi46.Trim <> "", CInt(wNameConfig(i).M90_yobi46), 0)
                If wRow <> 999 AndAlso wRow <> 0 AndAlso wCol > 0 Then
                    CellPrintNG = True
                End If

                If CellPrintNG = True Then
                    wClassDevArrange = New ClassDevArrange
                    ' The value is looked up in the passed record using the entry's M90_value as
                    ' the key.
                    wData = wClassDevArrange.DataGridView_DataGet(wNameConfig(i).M90_value, wDevArrange)
                    objSheet.Cells(wRow, wCol).Value = wData
                End If

            Next

            With objSheet
                Select Case Printer
                    Case ""
                        ' Preview needs Excel visible; the calling form is hidden so it does not
                        ' cover the preview, and it is shown again once PrintPreview returns.
                        objExcel.Visible = True     'プレビュー時
                        If IsNothing(Form) = False Then
                            Form.Hide()
                        End If
                        .PrintPreview()     'プレビュー時
                        If IsNothing(Form) = False Then
                            Form.Show()
                        End If
                    Case "1"
                        ' Printer acts only as a mode flag, because PrintOut is called without
                        ' naming a printer.
                        .PrintOut()     '印刷時
                End Select
            End With

        Catch ex As Exception
            MsgBox(ex.Message)
            ' Setting "ERR" keeps wRtn at "NG" below.
            wRet = "ERR"
        Finally
            If IsNothing(objWorkBook) = False Then
                ' Closing with False discards the written values, so the template file on disk
                ' stays unchanged.
                objWorkBook.Close(False)
                Marshal.ReleaseComObject(objWorkBook)
                objWorkBook = Nothing
            End If

            If IsNothing(objWorkBooks) = False Then
                Marshal.ReleaseComObject(objWorkBooks)
                objWorkBooks = Nothing
            End If

            If IsNothing(objSheet) = False Then
                Marshal.ReleaseComObject(objSheet)
                objSheet = Nothing
            End If

            If IsNothing(objShape) = False Then
                Marshal.ReleaseComObject(objShape)
                objShape = Nothing
            End If

            If IsNothing(objShapes) = False Then
                Marshal.ReleaseComObject(objShapes)
                objShapes = Nothing
            End If

            If IsNothing(objRange) = False Then
                Marshal.ReleaseComObject(objRange)
                objRange = Nothing
            End If

            If IsNothing(objExcel) = False Then
                ' Quit must come before ReleaseComObject, because the released reference can no
                ' longer be called.
                objExcel.Quit()
                Marshal.ReleaseComObject(objExcel)
                objExcel = Nothing
            End If

            ' The collection lets the runtime finalize any leftover COM wrappers so the Excel
            ' process can exit.
            GC.Collect()

        End Try

        ' The cursor is restored after cleanup on both the success path and the error path.
        Cursor.Current = Cursors.Default

        If wRet = "OK" Then
            wRtn = "OK"
        End If

        wClassCom = Nothing

        Return wRtn
    End Function


#End Region


End Class
