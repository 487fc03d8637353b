' Centers a chosen device icon in the floor view, and builds a relocation list workbook from an
' Excel template. The export opens the template through late-bound COM. For each target until
' stopped, it copies the template's print area below the original and fills that copy with two
' images and text through helper methods. It then deletes the original rows and, in Excel mode,
' saves a copy. The Excel application, workbook, sheet and shape objects live in shared form
' fields, so the image helper only works while the export holds them, and they are released only
' when the mode is not PrintPreview.
Option Explicit On

Imports System.IO
Imports DevClassLib.ClassCommon


Partial Public Class DevArrangeFloorCircle
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 対象機器位置を画面中央へ移動
    ''' </summary>
    ''' <param name="arrangeCode"></param>
    ''' <param name="mode"></param>
    ''' <returns></returns>
    Private Function Disp_TargetIconToCenter(arrangeCode As String, Optional mode As String = "") As Boolean

        ' This is a linear search over icons 0 through Icon_Count inclusive. The first icon whose
        ' Tag's first "|"-separated field equals arrangeCode wins, and icons with no Tag are
        ' skipped.
        Dim iconIdx As Int32 = -1
        For i As Int32 = 0 To Icon_Count
            If PictureBox_DevArrange(i).Tag IsNot Nothing AndAlso
                GetTargetSplitData(0, PictureBox_DevArrange(i).Tag.ToString, "|") = arrangeCode Then
                iconIdx = i
                Exit For
            End If
        Next
        ' When no icon matches, the view is left unchanged and False is returned.
        If iconIdx < 0 Then Return False

        Dim pic As PictureBox = PictureBox_DevArrange(iconIdx)
        Dim pichw As Double = pic.Width / 2
        Dim pichh As Double = pic.Height / 2
        ' Icon_Circle receives the icon's center point, in the same coordinates as pic.Left and
        ' pic.Top.
        Icon_Circle(CInt(pic.Left + pichw), CInt(pic.Top + pichh))

        ' ifl and ift are how far the icon's top-left lies past the middle of Panel_Base2.
        ' Negating them gives the PictureBox_Split offset that brings that point to the middle.
        Dim ifl As Double = pic.Left - Panel_Base2.Width / 2
        Dim ift As Double = pic.Top - Panel_Base2.Height / 2
        Dim fl As Int32 = CInt(-ifl)
        ' The offset is first capped at 0, then raised so the picture's far edge reaches the
        ' panel's client edge. The second check runs last, so it wins when the picture is narrower
        ' than the panel. Example: panel 800, split 1200, pic.Left 1000 gives fl = -600; since
        ' -600 + 1200 = 600 < 800, fl becomes 800 - 1200 = -400.
        If fl > 0 Then fl = 0
        If fl + PictureBox_Split.Width < Panel_Base2.ClientRectangle.Right Then
            fl = Panel_Base2.ClientRectangle.Right - PictureBox_Split.Width
        End If
        Dim ft As Int32 = CInt(-ift)
        If ft > 0 Then ft = 0
        If ft + PictureBox_Split.Height < Panel_Base2.ClientRectangle.Bottom Then
            ft = Panel_Base2.ClientRectangle.Bottom - PictureBox_Split.Height
        End If
        Me.PictureBox_Split.Left = fl
        Me.PictureBox_Split.Top = ft
        ' The applied offset is recorded in R_FloorLeft and R_FloorTop.
        Me.R_FloorLeft = Me.PictureBox_Split.Left
        Me.R_FloorTop = Me.PictureBox_Split.Top

        Return True

    End Function

    Private Function RelocationListOutput_Excel(targetList As String(), Optional mode As String = "Excel") As Boolean

        '移設ｱｲｺﾝ一覧
        If targetList.Length < 1 OrElse targetList(0) = "" Then Return False

        Dim common As New DevClassLib.ClassCommon

        '開いているExcel数を取得
        Dim getExcelVal As Object
        getExcelVal = Process.GetProcessesByName("EXCEL")
        If getExcelVal.Length > 0 Then
        End If

        Dim ExcelFullPath As String = ""
        ' M90_yobi9 is used as a search pattern in the input directory, and the first matching
        ' file becomes the template.
        Dim tmpFilePath As String = RelocationList_config(0).M90_yobi9

        Try
            Dim files() As String = Directory.GetFiles(Me.RelocationInfo.baseDirName & RelocationInfo.inputDirName, tmpFilePath)
            If files.Length = 0 Then
                MessageBox.Show(tmpFilePath & "がありません。" & vbCrLf & "処理を中止します。", "処理結果", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            ' The stream is opened only to resolve the full path and to prove the file can be
            ' read. Any failure in this Try, including a missing directory, is reported as the
            ' template being in use.
            Dim fs As New System.IO.FileStream(files(0), IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            ExcelFullPath = fs.Name '指定したExcelファイルのｼｪｱを取得する
            fs.Close()

        Catch ex As Exception
            Call MessageBox.Show("テンプレートファイル(" & tmpFilePath & ")は他のユーザーが使用中です。", "移設図面出力", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False

        End Try

        '装置ﾀｲﾌﾟ数等の登録がない場合は取得（手動指定の為起動中のマスタ取得は行わなず)
        Call GetRidgeMaster()

        Try
            '┏━━━━━━━━━━━┓
            '┃Excelアプリケーションオブジェクトの実体を作る　┃
            '┗━━━━━━━━━━━┛
            objExcel = CreateObject("Excel.Application")
            '表示／非表示プロパティをFalseにする
            objExcel.Visible = False
            '確認メッセージを表示しないようにする
            objExcel.DisplayAlerts = False

            'WorkBooksオブジェクトを取得（Excelファイルの集合体）
            objWorkBooks = objExcel.Workbooks

            'WorkBooksコレクションからWorkBookオブジェクトを取得（開いている個々のExcelファイル）
            objWorkBook = objWorkBooks.Open(ExcelFullPath)
            ' Only the first sheet is used. The row count of its print area becomes the page
            ' height that every offset below is measured in.
            objSheet = objWorkBook.Sheets(1)

            '印刷範囲を取得する
            Dim maxArea As String = objSheet.PageSetup.PrintArea
            Dim pageRows As Int32 = objSheet.Range(maxArea).Rows.Count

            Try
                ' A failed rename is ignored and the export continues.
                objSheet.Name = "出力結果"
            Catch ex As Exception
            End Try

            '画像・文字列コピー
            Dim copyDir As String = Me.RelocationInfo.outputPath & "\Relocation" & "_Tmp\" & Me.RelocationInfo.departCode

            'コピー
            For i As Int32 = 0 To targetList.Length - 1
                ' Setting BtnSubModeOk.Tag to "Stop" ends the loop early, and DoEvents lets that
                ' click be processed between pages. Pages already filled are kept and still saved.
                If BtnSubModeOk.Tag.ToString = "Stop" Then Exit For

                Application.DoEvents()
                LblSubModeMsg2.Text = (1 + i).ToString & " / " & targetList.Length.ToString
                LblSubModeMsg2.Refresh()

                ' Target i gets a copy of the template block placed (1+i)*pageRows rows down. With
                ' pageRows 40, the first target lands 40 rows down and the second 80. The image
                ' helper computes the same offset from i.
                objSheet.Range(maxArea).Copy(destination:=objSheet.Range(maxArea).Offset(((1 + i) * pageRows), 0))

                Call RelocationListOutput_SetExcelImage(i, pageRows, copyDir, targetList(i), "Client") 'Client
                Call RelocationListOutput_SetExcelImage(i, pageRows, copyDir, targetList(i), "Map") 'Map
                Call RelocationListOutput_SetExcelText(i, pageRows, targetList(i)) 'text

            Next

            '┏━━━━━━━━━━━━━┓
            '┃ｸﾘｱしたﾃﾝﾌﾟﾚｰﾄのｿｰｽｼｰﾄを削除する  ┃
            '┗━━━━━━━━━━━━━┛
            objSheet.Range(maxArea).EntireRow.Delete()

            ' Only "Excel" mode saves a file; any other mode leaves the workbook contents unsaved.
            Select Case mode
                Case "Excel"
                    '場所を保存する
                    If RelocationInfo.outputExcelFullPath = "" Then
                        ' The default name combines M90_yobi8, the department code and today's
                        ' date.
                        RelocationInfo.outputExcelFullPath = RelocationInfo.outputPath & "\" & RelocationList_config(0).M90_yobi8 & "_" & RelocationInfo.departCode & "_" & Now.ToString("yyyyMMdd") & ".xlsx"
                    End If
                    If RelocationInfo.outputExcelFullPath.StartsWith("..") Then
                        ' A path starting with ".." is resolved against the process's current
                        ' directory.
                        RelocationInfo.outputExcelFullPath = Path.GetFullPath(RelocationInfo.outputExcelFullPath)

                    End If

                    ' SaveCopyAs writes the filled workbook to a new file, and the Finally closes
                    ' the template without saving, so the template file stays unchanged.
                    objWorkBook.SaveCopyAs(RelocationInfo.outputExcelFullPath)

            End Select

        Catch ex As Exception
            ' After an error the Finally block still runs before False is returned.
            MessageBox.Show(System.Reflection.MethodBase.GetCurrentMethod().Name & "のExcel関連処理で想定外のエラーが発生しました" & vbCrLf &
                            ex.Message & vbCrLf &
                            ex.StackTrace)
            Return False
        Finally

            'プレビュー表示中は破棄しない
            If mode <> "PrintPreview" Then
                '後始末
                If Not IsNothing(objWorkBook) Then
                    ' Each COM object is closed or quit as needed, released, and its field is
                    ' cleared. This keeps a later export from reusing a released object.
                    objWorkBook.Close(False)
                    Runtime.InteropServices.Marshal.ReleaseComObject(objWorkBook)
                    objWorkBook = Nothing
                End If

                If Not IsNothing(objWorkBooks) Then
                    Runtime.InteropServices.Marshal.ReleaseComObject(objWorkBooks)
                    objWorkBooks = Nothing
                End If

                If Not IsNothing(objSheet) Then
                    Runtime.InteropServices.Marshal.ReleaseComObject(objSheet)
                    objSheet = Nothing
                End If

                If Not IsNothing(objShape) Then
                    Runtime.InteropServices.Marshal.ReleaseComObject(objShape)
                    objShape = Nothing
                End If

                If Not IsNothing(objShapes) Then
                    Runtime.InteropServices.Marshal.ReleaseComObject(objShapes)
                    objShapes = Nothing
                End If

                If Not IsNothing(objRange) Then
                    Runtime.InteropServices.Marshal.ReleaseComObject(objRange)
                    objRange = Nothing
                End If

                If Not IsNothing(objExcel) Then
                    objExcel.Quit()
                    Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)
                    objExcel = Nothing
                End If

                ' This forces collection of any remaining COM wrappers after the explicit
                ' releases.
                GC.Collect()

            End If


        End Try

        ' True means the Excel block finished without an error; in PrintPreview mode no file is
        ' saved.
        Return True


    End Function

    ''' <summary>
    ''' 図面、Excel用画像設定
    ''' </summary>
    ''' <param name="pageIndex"></param>
    ''' <param name="pageRows"></param>
    ''' <param name="imageDir"></param>
    ''' <param name="arrangeCode"></param>
    ''' <returns></returns>
    Private Function RelocationListOutput_SetExcelImage(pageIndex As Int32, pageRows As Int32,
                                                        imageDir As String,
                                                        arrangeCode As String,
                                                        mode As String) As Boolean


        Try

            ' index is the 1-based page number matching the caller's (1+i)*pageRows offset, and it
            ' also forms part of the image file name.
            Dim index As Int32 = 1 + pageIndex
            Dim imagePath As String = ""
            Dim tmpFullPath As String = ""

            Try
                Select Case mode
                    Case "Client"
                        ' Images are looked up in imageDir as Client_<index>_<code>.jpg or
                        ' Map_<index>_<code>.jpg.
                        imagePath = "Client_" & index.ToString & "_" & arrangeCode & ".jpg"

                    Case "Map"
                        imagePath = "Map_" & index.ToString & "_" & arrangeCode & ".jpg"

                End Select

                Dim files() As String = Directory.GetFiles(imageDir, imagePath)
                ' A missing image shows no message; False is returned and that page keeps the
                ' template's cells.
                If files.Length = 0 Then Return False

                Dim fs As New System.IO.FileStream(files(0), IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                tmpFullPath = fs.Name '指定したExcelファイルのｼｪｱを取得する
                fs.Close()

            Catch ex As Exception
                MessageBox.Show(arrangeCode & "の一時ファイルは他のユーザーが使用中です。" & ex.ToString, "処理結果", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False

            End Try

            '┏━━━━━━━━━━━┓
            '┃図面出力エリアの座標を取得  　┃
            '┗━━━━━━━━━━━┛
            Dim Excel_Left As String = ""
            Dim Excel_Top As String = ""

            ' Client pictures use the cells in M90_yobi12/13, and Map pictures use M90_yobi10/11.
            Select Case mode
                Case "Client"
                    Excel_Left = RelocationList_config(0).M90_yobi12 'イメージの貼り付け先の左上セル
                    Excel_Top = RelocationList_config(0).M90_yobi13 'イメージの貼り付け先の右下セル

                Case "Map"
                    Excel_Left = RelocationList_config(0).M90_yobi10 'イメージの貼り付け先の左上セル
                    Excel_Top = RelocationList_config(0).M90_yobi11 'イメージの貼り付け先の右下セル

                Case Else
                    Return False

            End Select

            'ページ位置へずらす
            If index > 0 Then

                Dim baseAddress As String 'イメージの貼り付け先の左上セル
                ' The corner cells are shifted down index*pageRows rows to this page's copy.
                ' Because the caller passes indices from 0, index is at least 1 and this branch
                ' always runs.
                baseAddress = objSheet.Range(Excel_Left).Offset(index * pageRows, 0).Address
                Excel_Left = baseAddress

                baseAddress = objSheet.Range(Excel_Top).Offset(index * pageRows, 0).Address
                Excel_Top = baseAddress

            End If

            '┏━━━━━━━━━━━━━┓
            '┃グラフィックを挿入後リサイズする　　 ┃
            '┗━━━━━━━━━━━━━┛
            If File.Exists(tmpFullPath) = True Then

                ' AddPicture is called with zero size. ScaleHeight and ScaleWidth(1, True) then
                ' restore the picture's original size, so ratio reflects the real image.
                objShape = objSheet.Shapes.AddPicture(tmpFullPath, True, True, 0, 0, 0, 0)

                ' ClearContents removes any text in the top-left anchor cell under the picture.
                Dim bike As Object = objSheet.Range(Excel_Left)
                'グラフィック内の文字列を削除

                Call bike.ClearContents()

                With objShape
                    .ScaleHeight(1, True)
                    .ScaleWidth(1, True)

                    '余白を〇でタイトル帯貼り付け範囲指定   
                    Dim margin As Int32 = 0
                    ' rngH holds the area's width and rngW holds its height.
                    Dim rngH As Single = objSheet.Range(Excel_Left & ":" & Excel_Top).Width 'タイトル枠
                    Dim rngW As Single = objSheet.Range(Excel_Left & ":" & Excel_Top).Height 'タイトル枠

                    Dim ratio As Single = .Height / .Width

                    '図面エリアの縦長の時
                    Dim fileWidth As Single
                    Dim fileHeight As Single

                    ' The image is fitted inside the area while keeping its aspect ratio: the
                    ' area's shorter side is filled first, then the image shrinks if the other
                    ' side overflows. Example: an area 400 wide and 300 high with ratio 0.5 gives
                    ' height 300 and width 600; 600 exceeds 400, so the result is width 400,
                    ' height 200.
                    If rngH > rngW Then
                        fileHeight = rngW
                        fileWidth = rngW / ratio
                        If fileWidth > rngH Then
                            fileWidth = rngH
                            fileHeight = rngH * ratio
                        End If
                    Else
                        fileWidth = rngH
                        fileHeight = rngH * ratio
                        If fileHeight > rngW Then
                            fileHeight = rngW
                            fileWidth = rngW / ratio
                        End If
                    End If

                    ' With margin 0, the picture sits exactly at the anchor cell's top-left
                    ' corner.
                    .Left = objSheet.Range(Excel_Left).Left + margin
                    .Top = objSheet.Range(Excel_Left).Top + margin
                    .Height = fileHeight - (margin * 2)
                    .Width = fileWidth - (margin * 2)

                End With

            End If


        Catch ex As Exception
            ' Unexpected errors, such as an invalid cell address from the config, are shown and
            ' reported as False.
            MessageBox.Show(System.Reflection.MethodBase.GetCurrentMethod().Name & "で想定外のエラーが発生しました" & vbCrLf &
                            ex.Message & vbCrLf &
                            ex.StackTrace)
            Return False
        End Try

        Return True

    End Function

End Class
