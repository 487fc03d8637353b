' Writes relocation-list data into an Excel sheet, opens a workbook for viewing, and runs the
' batch that prints one relocation drawing per target device. RelocationListPrint reads the device
' list from a text file. For each device it centres the icon, saves a client image and a map
' image, and calls RelocationListPrint_Excel. RelocationListOutput_SetExcelText fills cells whose
' addresses come from RelocationList_config(0), shifted down for each page. The code shares
' RelocationInfo, objSheet and the objExcel/objWorkBooks/objWorkBook fields, and uses
' BtnSubModeOk.Tag as the running/stop flag that the print loop polls.
Imports System.IO
Imports DevClassLib
Imports DevClassLib.ClassCommon

Partial Public Class DevArrangeFloorCircle
    Inherits System.Windows.Forms.Form

    '020）移設一覧表エクセル


    ''' <summary>
    ''' 移設一覧表をExcelに書き込む
    ''' </summary>
    ''' <param name="pageIndex"></param>
    ''' <param name="pageRows"></param>
    ''' <param name="arrangeCode"></param>
    ''' <returns></returns>
    Private Function RelocationListOutput_SetExcelText(pageIndex As Integer, pageRows As Integer, ByVal arrangeCode As String) As Boolean
        Try
            Dim cellName As String
            Dim pageNo As Integer = pageIndex + 1       'ページ（左から数えて）
            Dim rowNo As Integer                        '行

            '設置一覧（印字開始位置）
            cellName = RelocationList_config(0).M90_yobi14

            'ページ数に応じて列を移動する
            If pageNo > 0 Then
                ' Offset moves rows, not columns. Because pageNo is pageIndex + 1, the shift
                ' applies whenever pageIndex is 0 or more: with pageIndex 0, pageRows 40 and a
                ' start cell of B3, the result is $B$43.
                cellName = objSheet.Range(cellName).Offset(pageNo * pageRows, 0).Address
            End If

            '配置コード出力
            objSheet.Range(cellName).Value = "'" & arrangeCode

            Dim clsDevArrange = New ClassDevArrange
            clsDevArrange.KeyD_DevArrange.M01_ArrangeCode = arrangeCode
            ' Cells past the arrange code are written only when the lookup returns "OK". Otherwise
            ' the method still returns True, leaving only the code cell filled.
            If clsDevArrange.DeviceSelect(13, clsDevArrange.KeyD_DevArrange, "", 0, 0, 0, 0, "") = "OK" Then
                '先頭の行で部署名を取得（選択種別に「部名」が選択された場合に利用する）
                If pageIndex <= 0 AndAlso RelocationInfo.departCode = "" Then
                    ' The department code is taken once, from the first page, and only if it is
                    ' still empty, so later pages never overwrite it.
                    RelocationInfo.departCode = clsDevArrange.Back_DevArrange(0).M01_DepartCode
                End If

                '設置一覧出力
                Dim arColL() As String = New String(12) {}
                Dim arColR() As String = New String(12) {}
                With RelocationList_config(0)
                    ' The two arrays pair by index: arColL holds the target cell address and
                    ' arColR holds a comma-separated list of field specs for that cell. The
                    ' earlier New String(12) allocations are replaced here.
                    arColL = New String() {
                        .M90_yobi15, .M90_yobi16, .M90_yobi17, .M90_yobi18, .M90_yobi19, .M90_yobi20, .M90_yobi21, .M90_yobi22, .M90_yobi23, .M90_yobi24, .M90_yobi25, .M90_yobi26
                    }
                    arColR = New String() {
                        .M90_yobi27, .M90_yobi28, .M90_yobi29, .M90_yobi30, .M90_yobi31, .M90_yobi32, .M90_yobi33, .M90_yobi34, .M90_yobi35, .M90_yobi36, .M90_yobi37, .M90_yobi38
                    }
                End With
                Dim col% : Dim val$
                For col = 0 To arColL.Length - 1
                    ' A pair is skipped when either its cell address or its field list is blank.
                    If arColL(col).Trim = "" OrElse arColR(col).Trim = "" Then Continue For
                    val = ""
                    ' Tokens are matched case-insensitively, and their values are joined with
                    ' single spaces. For example, "#depart,Name" gives the short department name,
                    ' a space, then the Name field's value.
                    For Each colVal As String In arColR(col).Split(",".ToCharArray)

                        Select Case colVal.ToLower
                            Case "#floor"
                                ' The floor name is derived from M01_yobi(3): it is turned into a
                                ' ridge code, and that code is turned into a name.
                                Dim ridgeCode As String = GetRidgeCodeFromImage(clsDevArrange.Back_DevArrange(0).M01_yobi(3).Trim)
                                val += GetRidgeName(ridgeCode)
                            Case "#depart"
                                '印字位置の部署名を求める
                                val += GetDepartName(clsDevArrange.Back_DevArrange(0).M01_DepartCode, "Short1")
                            Case Else
                                val += clsDevArrange.DataGridView_DataGet(colVal, clsDevArrange.Back_DevArrange(0)).Trim
                        End Select
                        val += " "

                    Next
                    ' Removes the separator added after the last token, along with any trailing
                    ' spaces of the last value.
                    val = val.TrimEnd(" ")


                    ' Each value cell gets the same page offset as the arrange-code cell, so all
                    ' of a page's cells move together.
                    cellName = arColL(col): If pageNo > 0 Then cellName = objSheet.Range(cellName).Offset(pageNo * pageRows, 0).Address
                    ' The leading apostrophe makes Excel store the value as text, so codes keep
                    ' leading zeros and are not reformatted.
                    objSheet.Range(cellName).Value = "'" & val

                Next


            End If
            clsDevArrange = Nothing

        Catch ex As Exception
            MessageBox.Show(System.Reflection.MethodBase.GetCurrentMethod().Name & "で想定外のエラーが発生しました" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
            ' Any exception is reported to the user and turned into a False result for the caller.
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' エクセルファイルを開く
    ''' </summary>
    ''' <param name="pathName"></param>
    Private Sub ExcelPreview(pathName As String)

        Try
            ' ワークブックをプレビューする
            objExcel = CreateObject("Excel.Application")

            ' Suppresses Excel's own prompts while the workbook opens.
            objExcel.DisplayAlerts = False
            objWorkBooks = objExcel.Workbooks

            objWorkBook = objWorkBooks.Open(pathName)

            'ワークブックの印刷プレビューを表示する
            objExcel.Visible = True

        Catch ex As Exception
            MessageBox.Show("Excelファイルを開けません。" & vbCrLf & ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' Only this program's COM references are released, in reverse order of creation.
            ' Nothing calls Close or Quit, so the visible Excel window stays open for the user.
            If Not IsNothing(objWorkBook) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objWorkBook)
                objWorkBook = Nothing
            End If

            If Not IsNothing(objWorkBooks) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objWorkBooks)
                objWorkBooks = Nothing
            End If

            If Not IsNothing(objExcel) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)
                objExcel = Nothing
            End If

        End Try

    End Sub

    Private Sub RelocationListPrint()

        ' Confirmation is asked only when an EXCEL process is already running; otherwise printing
        ' starts without a prompt.
        If System.Diagnostics.Process.GetProcessesByName("EXCEL").Length > 0 Then
            Dim result = MessageBox.Show("この処理を行うと、" & vbCrLf & "Excelを起動して移設図面を印刷します。" & vbCrLf & vbCrLf, "処理確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
            If result = DialogResult.Cancel Then
                Exit Sub
            End If
        End If

        With New ClassCommon

            'データ初期化
            RelocationInfo.Clear()

            'ディレクトリ基準取得(取得時に最後に"\"がついています)
            RelocationInfo.baseDirName = .Get_Default("資料先Path")
            ' Per the comment above, the base path already ends with a backslash, so the next
            ' segment is appended directly before "\" and the sub-folder.
            RelocationInfo.inputDirName = .Get_Default("XslPath")
            RelocationInfo.outputDirName = .Get_Default("XslOutPath")
            RelocationInfo.outputSubDirName = "移設"

            RelocationInfo.outputPath = RelocationInfo.baseDirName & RelocationInfo.outputDirName & "\" & RelocationInfo.outputSubDirName

            RelocationInfo.buttonName = BtnSubModeOk.Text

            ' departCode selects both the target list file and the temp sub-folder.
            RelocationInfo.departCode = R_ProcSub

        End With

        Dim targetListPath As String = ""
        Dim tmpDirName As String = "Relocation_Tmp"
        Dim targetDeviceCount As Integer = 0
        Dim targetDevice() As String = {""}

        ' For example, outputPath\Relocation_Tmp\Target<departCode>.Txt.
        targetListPath = RelocationInfo.outputPath & "\" & tmpDirName & "\Target" & RelocationInfo.departCode & ".Txt"

        Dim fileNo As Long
        Try
            fileNo = FreeFile()
            FileOpen(fileNo, targetListPath, OpenMode.Input)
            While Not EOF(fileNo)
                Dim data As String = LineInput(fileNo)
                If data.Length > 0 Then
                    ' Lines starting with "#" are not devices. Of these, only a "#|FileHeader"
                    ' line is read, to take the FloorImage value and its part before "." as the
                    ' floor name.
                    If data.Substring(0, 1) = "#" Then
                        If data.StartsWith("#|FileHeader") Then
                            RelocationInfo.floorFileName = GetTargetSplitData("FloorImage", data, "|")
                            RelocationInfo.floorName = GetTargetSplitData(0, RelocationInfo.floorFileName, ".")
                        End If

                    Else
                        ' Each non-empty, non-"#" line is one device code, and the array grows by
                        ' one per line.
                        ReDim Preserve targetDevice(targetDeviceCount)
                        targetDevice(targetDeviceCount) = data
                        targetDeviceCount += 1
                    End If

                End If

            End While

        Catch ex As Exception
            MessageBox.Show("出力対象一覧(" & targetListPath & ")を取得できませんでした。移設図面出力一覧画面に戻って、もう一度実行してください。" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, "移設図面出力", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub

        Finally
            ' Runs even after the Exit Sub in Catch, so the file handle is always closed.
            FileClose(fileNo)

        End Try

        ' When the list is empty, the method returns before any button or label changes.
        If targetDeviceCount = 0 Then
            MessageBox.Show("出力対象端末はありません。", "移設図面出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        '昇降リストに記録されている上り・下り情報の確認
        Call GetRidgeMaster()

        RelocationListOutput_BtnCtrl(False)
        ' The loop ends as soon as this Tag reads "Stop".
        BtnSubModeOk.Tag = "Start"       '中断機能(Stop)にする
        LblSubModeMsg.Text = "移設図面印刷中..."
        LblSubModeMsg.Refresh()
        Cursor.Current = Cursors.WaitCursor

        Dim pathName As String = ""
        Dim pathDir As String = tmpDirName & "\" & RelocationInfo.departCode
        Dim chk As Boolean = True
        Dim cnt As Integer = 0
        Dim cnErr As Integer = 0
        PicCircle.BringToFront()

        Try
            System.IO.Directory.CreateDirectory(RelocationInfo.outputPath)
            Dim allOutputPath As String = RelocationInfo.outputPath & "\" & pathDir
            System.IO.Directory.CreateDirectory(allOutputPath)
            ' The folder is deleted and recreated to clear images from earlier runs. A failed
            ' delete is ignored, because Finally recreates the folder either way.
            Try
                System.IO.Directory.Delete(allOutputPath, True)
            Catch ex As Exception
            Finally
                System.IO.Directory.CreateDirectory(allOutputPath)
            End Try

            Dim wk As String = ""
            For i As Integer = 0 To targetDeviceCount - 1

                If BtnSubModeOk.Tag.ToString = "Stop" Then Exit For
                ' Processing window messages here lets a stop click be seen between devices.
                System.Windows.Forms.Application.DoEvents() '強制的にウィンドウズメッセージを処理するメソッド

                LblSubModeMsg2.Text = (1 + i).ToString & " / " & targetDeviceCount.ToString
                LblSubModeMsg2.Refresh()

                'Excelファイル出力（フロア図の上に画像がある図面）
                If Not Disp_TargetIconToCenter(targetDevice(i), "RelocationList") Then

                    'V1.18 変更
                    '対象端末ファイルがない場合はエラーで停止していましたが、次の装置に進むように内容を変更してください。

                    cnErr = cnErr + 1

                    ' A device whose icon cannot be centred is counted in cnErr and skipped. chk
                    ' keeps its previous value.
                    Continue For

                End If

                Me.Refresh()

                ' This produces Client_0_<device>.jpg and Map_0_<device>.jpg. The map image is
                ' saved only if the client image succeeded.
                pathName = "0_" & targetDevice(i) & ".jpg"
                targetListPath = RelocationInfo.outputPath & "\" & pathDir & "\Client_" & pathName
                chk = SaveFloorImageClient("RelocationList", False, targetListPath)

                If chk Then
                    targetListPath = RelocationInfo.outputPath & "\" & pathDir & "\Map_" & pathName
                    chk = SaveFloorImageMap("RelocationList", False, targetListPath)
                End If

                If chk = False Then
                    wk = "画像ファイル(" & pathName & ")を保存できません。移設図面出力一覧画面に戻って、もう一度実行してください。"

                    ' A save failure ends the loop; its message is shown after the loop.
                    Exit For
                End If

                If BtnSubModeOk.Tag.ToString = "Stop" Then Exit For
                System.Windows.Forms.Application.DoEvents() '強制的にウィンドウズメッセージを処理するメソッド

                chk = RelocationListPrint_Excel(targetDevice(i), "Print")

                If chk = False Then
                    ' cnt counts completed prints, so 1 + cnt is the number of the sheet that
                    ' failed.
                    wk = (1 + cnt) & "枚目（" & targetDevice(i) & "）の移設図面を印刷できませんでした。移設図面出力一覧画面に戻って、もう一度実行してください。"
                    Exit For
                End If

                If BtnSubModeOk.Tag.ToString = "Stop" Then Exit For

                cnt = cnt + 1

            Next

            System.GC.Collect()
            ' Errors are reported only after the loop ends, and the method then returns before the
            ' completion messages.
            If Not chk Then
                MessageBox.Show(wk, "移設図面出力", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show((1 + cnt) & "枚目の印刷に失敗しました。移設図面出力一覧画面に戻って、もう一度実行してください。" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, "移設図面出力", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub

        Finally
            ' Runs on every path, including the Exit Sub calls above, so the buttons and cursor
            ' are always restored.
            LblSubModeMsg.Text = "移設図面印刷"
            RelocationListOutput_BtnCtrl(True)
            Cursor.Current = Cursors.Default

        End Try

        ' After a stop, only the label changes and the form stays open.
        If BtnSubModeOk.Tag.ToString = "Stop" Then
            LblSubModeMsg.Text = "移設図面印刷を中断しました"
        Else
            ' cnt is 0 when every device was skipped, and the same "no targets" message is shown.
            If cnt = 0 Then
                MessageBox.Show("出力対象端末はありません。", "移設図面出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                LblSubModeMsg.Text = "移設図面印刷完了"

                MessageBox.Show("移設図面の印刷が完了しました。（" & cnt & "枚）", "移設図面出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' Both the zero-count and completed paths end by triggering Pf_Close's click.
            Pf_Close.PerformClick()
        End If

    End Sub

End Class
