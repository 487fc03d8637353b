' Builds the relocation drawing report by driving Excel through late binding, which Option Strict
' Off permits. It finds a template workbook and opens it in a hidden Excel instance, then lets the
' image and text helpers fill the sheet's print area. In "Print" mode it saves a timestamped copy
' and prints the sheet. The Finally block releases the form's COM fields, quits Excel and sets
' each field back to Nothing. The same partial class also shapes controls into arrow or ring
' regions, caches icon images by file path, and declares the structures that hold remark controls,
' move plots, adjustment state, output paths and master records.
Option Strict Off
Option Explicit On

Imports DevClassLib.ClassCommon

Partial Public Class DevArrangeFloorCircle
    Inherits System.Windows.Forms.Form

#Region " 共通変数宣言 "

#End Region

#Region " 帳票（移設図面）出力処理 "
    '--------------------------------------------------------------------------------
    '   機能：帳票（移設図面）の出力処理をｴｸｾﾙに出力する。
    ' 
    '   引数：arrangeCode
    '           (IN)出力する配置コード
    '   戻値：True  -成功、False  -失敗
    '--------------------------------------------------------------------------------
    Private Function RelocationListPrint_Excel(ByVal arrangeCode As String, Optional ByVal mode As String = "Print") As Boolean

        ' rtn stays True unless the general Catch runs. Every early Return inside the method sets
        ' its own result instead.
        Dim rtn As Boolean = True

        'ｴｸｾﾙ出力中かのチェック
        Dim cls As New DevClassLib.ClassCommon
        Dim myValue As Object = System.Diagnostics.Process.GetProcessesByName("EXCEL")

        If myValue.Length > 0 Then
        End If

        Dim myTemplateExcelPath As String = ""

        Dim outputExcelName As String = ""

        ' The template name is the M90_yobi9 field of the first config record. GetFiles uses it as
        ' a search pattern, so any wildcard in it can match several files, and only the first
        ' match is used.
        Dim myTemplateExcelName As String = RelocationList_config(0).M90_yobi9

        '●テンプレートExcelファイルのフルパスを取得
        Try
            ' baseDirName and inputDirName are joined with no separator added, so one of them must
            ' already carry the trailing or leading backslash.
            Dim templateFiles As String() = System.IO.Directory.GetFiles(RelocationInfo.baseDirName & RelocationInfo.inputDirName, myTemplateExcelName)

            ' With no match the method stops before Excel is started, so there are no COM objects
            ' to release.
            If templateFiles.Length = 0 Then
                MessageBox.Show(myTemplateExcelName & "がありません。" & vbCrLf & "処理を中止します。", "処理結果", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            ' Opening the file for read with ReadWrite sharing tests that it can be opened, and
            ' fs.Name supplies the full path that Workbooks.Open later receives.
            Dim fs As New System.IO.FileStream(templateFiles(0),
                                               IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)

            myTemplateExcelPath = fs.Name

            fs.Close()
        Catch ex As System.Exception
            ' Every exception in the lookup is reported as the template being in use by another
            ' user, including a missing input directory.
            MessageBox.Show("テンプレートファイル(" & myTemplateExcelName & ")は他のユーザーが使用中です。", "移設図面出力", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        Try
            'Excel起動
            objExcel = CreateObject("Excel.Application")

            ' Excel is hidden and its alerts are turned off, so Close(False) and SaveCopyAs in
            ' this method run without prompting the user.
            objExcel.Visible = False
            objExcel.DisplayAlerts = False

            'ブック操作のオブジェクトを取得
            objWorkBooks = objExcel.Workbooks

            'テンプレートファイル（ブック）を開く
            objWorkBook = objWorkBooks.Open(myTemplateExcelPath)

            'シートオブジェクトを取得
            objSheet = objWorkBook.Sheets(1)

            'テンプレートファイル（シート）の印刷範囲を取得する
            '（Excel標準の印刷範囲機能を利用）
            Dim setPrintArea As String = objSheet.PageSetup.PrintArea
            ' The template must define an Excel print area. rowCount is the number of rows in that
            ' area, and both the image helper and the text helper receive it.
            Dim setRange As Object = objSheet.Range(setPrintArea)
            Dim rowCount As Integer = setRange.Rows.Count

            'シート名の設定
            Try
                ' A failed rename is ignored, and output goes on under the sheet's existing name.
                objSheet.Name = "出力結果"
            Catch ex As Exception
            End Try

            'ｴｸｾﾙファイルを添付する
            '(保存先ディレクトリの設定)
            Dim mySaveDirPath As String = RelocationInfo.outputPath & "\Relocation_Tmp\" & RelocationInfo.departCode
            ' A path that starts with ".." is resolved against the current directory into a full
            ' path. Other relative forms are used as they are. This method does not create the
            ' directory.
            If mySaveDirPath.StartsWith("..") Then
                mySaveDirPath = System.IO.Path.GetFullPath(mySaveDirPath)
            End If

            'レイアウト図をテンプレートｴｸｾﾙの「レイアウト図」欄にイメージ出力する
            RelocationListOutput_SetExcelImage(-1, rowCount, mySaveDirPath, arrangeCode, "Client")

            'レイアウト図をテンプレートｴｸｾﾙの「レイアウト図」欄にイメージ出力する
            RelocationListOutput_SetExcelImage(-1, rowCount, mySaveDirPath, arrangeCode, "Map")

            'フリーテキストをテンプレートｴｸｾﾙの「フリーテキスト」欄に設定する
            RelocationListOutput_SetExcelText(-1, rowCount, arrangeCode)

            '印刷項目が選択されていた場合は、ファイルに保存・印刷を行う
            Select Case mode
                ' Only "Print" saves and prints. With any other mode the sheet is still filled,
                ' but Finally closes the workbook with Close(False), so that content is discarded.
                Case "Print"
                    '名前を付けて保存
                    '(保存時のファイル名の作成)
                    outputExcelName = RelocationList_config(0).M90_yobi8 & "_" & RelocationInfo.floorName & "_" & Now.ToString("yyyyMMddHHmmss") & ".xlsx"
                    ' The name is prefix M90_yobi8 + "_" + floorName + "_" + 14 timestamp digits +
                    ' ".xlsx". Two runs within the same second would give the same name. The full
                    ' path is kept in RelocationInfo for later use.
                    RelocationInfo.outputExcelFullPath = mySaveDirPath & "\" & outputExcelName
                    ' SaveCopyAs writes a copy of the workbook. The open workbook stays tied to
                    ' the template file and is never saved over it.
                    objWorkBook.SaveCopyAs(RelocationInfo.outputExcelFullPath)

                    '印刷を行う
                    'レポート指定箇所が複数箇所あり、「連携設定」'プリンタ名
                    'にて設定されていることもあり、初めにプリンター選択ダイ
                    'アログを表示しOKにてパラメーターにプリンタ名を格納する

                    If RelocationInfo.printerName = "" Then
                        'プリンタ選択ダイアログを表示
                        Dim prtDlg As New PrintDialog()

                        'ダイアログを表示する
                        If prtDlg.ShowDialog() = DialogResult.OK Then
                            'OKボタンがクリックされた時
                            RelocationInfo.printerName = prtDlg.PrinterSettings.PrinterName
                        Else
                            'キャンセルボタンが押された場合
                            BtnSubModeOk.Tag = "Stop"
                            ' When the printer dialog is cancelled, the button Tag is set to
                            ' "Stop" and the method returns True. The saved copy stays on disk,
                            ' and Finally still runs and closes Excel. Once a printer name has
                            ' been chosen it stays in RelocationInfo, so the dialog is shown again
                            ' only after printerName is cleared.
                            Return True
                        End If
                    End If

                    ' A print error shows no message. The result depends on the button Tag: "Stop"
                    ' gives True, and any other value gives False.
                    Try
                        'アクティブシートを印刷する
                        objSheet.PrintOut(ActivePrinter:=RelocationInfo.printerName)
                    Catch ex As Exception
                        If BtnSubModeOk.Tag.ToString() = "Stop" Then
                            Return True
                        Else
                            Return False
                        End If
                    End Try

            End Select

        Catch ex As Exception
            ' The message contains the method name, the exception text and the stack trace. rtn
            ' becomes False, and cleanup still follows in Finally.
            MessageBox.Show(Reflection.MethodBase.GetCurrentMethod().Name & "のExcel関連処理で想定外のエラーが発生しました" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
            rtn = False
        Finally
            'ブックを閉じる
            If Not IsNothing(objWorkBook) Then
                ' The workbook is closed without saving, so the template on disk never changes.
                ' Objects are released from the workbook outward, and the application is released
                ' last, after Quit.
                objWorkBook.Close(False)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objWorkBook)
                ' Each released field is set to Nothing, so the IsNothing checks in a later call
                ' do not release the same object again.
                objWorkBook = Nothing
            End If

            'ブック操作のオブジェクト解放
            If Not IsNothing(objWorkBooks) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objWorkBooks)
                objWorkBooks = Nothing
            End If

            'シートオブジェクト解放
            If Not IsNothing(objSheet) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objSheet)
                objSheet = Nothing
            End If

            'シェイプオブジェクト解放
            If Not IsNothing(objShape) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objShape)
                objShape = Nothing
            End If

            'シェイプ一覧オブジェクト解放
            If Not IsNothing(objShapes) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objShapes)
                objShapes = Nothing
            End If

            'レンジオブジェクト解放
            If Not IsNothing(objRange) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objRange)
                objRange = Nothing
            End If

            'Excel終了
            If Not IsNothing(objExcel) Then
                objExcel.Quit()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)
                objExcel = Nothing
            End If

            ' Collecting after the explicit releases lets the runtime finalize any remaining COM
            ' wrappers, so the hidden Excel process can end.
            GC.Collect()
        End Try

        Return rtn

    End Function

#End Region

#Region " サブモード用メニューパネル連携 "

    ''' <summary>
    ''' Only in the "RelocationList" process does a double-click swap the button caption between 印刷
    ''' and 出力. Any other caption is left unchanged.
    ''' </summary>
    Private Sub PnlSubModeMenu_DoubleClick(sender As Object, e As EventArgs) Handles PnlSubModeMenu.DoubleClick

        If R_Proc = "RelocationList" Then
            Select Case BtnSubModeOk.Text
                Case "印刷"
                    BtnSubModeOk.Text = "出力"

                Case "出力"
                    BtnSubModeOk.Text = "印刷"

            End Select
        End If

    End Sub
#End Region

#Region " 領域設定 "
    ''' <summary>
    ''' Clips the control to a shape scaled to its current size. For a PictureBox it also replaces
    ''' the image with a bitmap filled in fillColorName, so the visible part shows that color. Call
    ''' it again after a resize, because the shape is computed from Width and Height only here.
    ''' </summary>
    Private Sub Control_SetRegion(ByRef targetControl As Control, regionType As String, Optional fillColorName As String = "Red", Optional borderColorName As String = "Black", Optional borderWidth As Integer = 1)
        Dim tgtWidth As Integer = targetControl.Width
        Dim tgtHeight As Integer = targetControl.Height
        Dim path As Drawing2D.GraphicsPath

        Select Case regionType
            Case "Arrow"
                ' Each vertex is a fraction of the size, converted to Integer. For a 100x50
                ' control the vertices are (30,20), (0,50), (60,35), (50,30), (100,5), (90,0) and
                ' (40,25), which trace an arrow pointing to the upper right.
                Dim points As Point() = New Point() {
                    New Point(tgtWidth * 0.3, tgtHeight * 0.4),
                    New Point(tgtWidth * 0, tgtHeight * 1),
                    New Point(tgtWidth * 0.6, tgtHeight * 0.7),
                    New Point(tgtWidth * 0.5, tgtHeight * 0.6),
                    New Point(tgtWidth * 1, tgtHeight * 0.1),
                    New Point(tgtWidth * 0.9, tgtHeight * 0),
                    New Point(tgtWidth * 0.4, tgtHeight * 0.5)
                }
                ' Each of the seven vertices is joined by a straight line segment, one type per
                ' point, so this array must stay the same length as points.
                Dim pts As Byte() = New Byte() {
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line,
                    Drawing2D.PathPointType.Line
                }
                path = New Drawing2D.GraphicsPath(points, pts)

                If TypeOf targetControl Is PictureBox Then
                    Dim bmp As New Bitmap(targetControl.Width, targetControl.Height)
                    Dim g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.FromName(fillColorName))
                    Dim p As New Pen(Color.FromName(borderColorName), borderWidth)
                    ' Only the arrow draws an outline in borderColorName and borderWidth. The
                    ' Region clips the bitmap, so only the part of the stroke inside the shape
                    ' stays visible.
                    g.DrawPath(p, path)
                    p.Dispose()
                    g.Dispose()
                    Dim oldImage As Image = CType(targetControl, PictureBox).Image
                    CType(targetControl, PictureBox).Image = bmp
                    ' The old image is disposed after the new one is assigned, so the PictureBox
                    ' never holds a disposed image.
                    If oldImage IsNot Nothing Then oldImage.Dispose()
                End If

            Case "Ring"
                path = New Drawing2D.GraphicsPath()
                ' A new GraphicsPath uses the Alternate fill mode, so the area where the ellipses
                ' overlap is left out of the region. For 200x100 the inner ellipse is
                ' (20,10,160,80), which leaves a band 10% wide on each side.
                path.AddEllipse(New Rectangle(0, 0, tgtWidth, tgtHeight))
                path.AddEllipse(New Rectangle(tgtWidth * 0.1, tgtHeight * 0.1, tgtWidth * 0.8, tgtHeight * 0.8))

                If TypeOf targetControl Is PictureBox Then
                    Dim bmp As New Bitmap(targetControl.Width, targetControl.Height)
                    Dim g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.FromName(fillColorName))
                    g.Dispose()
                    Dim oldImage As Image = CType(targetControl, PictureBox).Image
                    CType(targetControl, PictureBox).Image = bmp
                    If oldImage IsNot Nothing Then oldImage.Dispose()
                End If

            Case "DoubleRing"
                path = New Drawing2D.GraphicsPath()
                path.AddEllipse(New Rectangle(0, 0, tgtWidth, tgtHeight))
                ' Four nested ellipses under alternate fill make two bands. For a width of 100 the
                ' outer band runs from 0 to 7 and the inner band from 15 to 22, with a gap between
                ' them and a hollow centre.
                path.AddEllipse(New Rectangle(tgtWidth * 0.07, tgtHeight * 0.07, tgtWidth * 0.86, tgtHeight * 0.86))
                path.AddEllipse(New Rectangle(tgtWidth * 0.15, tgtHeight * 0.15, tgtWidth * 0.7, tgtHeight * 0.7))
                path.AddEllipse(New Rectangle(tgtWidth * 0.22, tgtHeight * 0.22, tgtWidth * 0.56, tgtHeight * 0.56))

                If TypeOf targetControl Is PictureBox Then
                    Dim bmp As New Bitmap(targetControl.Width, targetControl.Height)
                    Dim g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.FromName(fillColorName))
                    g.Dispose()
                    Dim oldImage As Image = CType(targetControl, PictureBox).Image
                    CType(targetControl, PictureBox).Image = bmp
                    If oldImage IsNot Nothing Then oldImage.Dispose()
                End If

            ' An unknown regionType returns before the Region assignment, so the control keeps its
            ' current region and image.
            Case Else
                Exit Sub

        End Select

        targetControl.Region = New Region(path)

    End Sub
#End Region

#Region " アイコン画像取得 "
    ''' <summary>
    ''' Shared, so it needs no form instance. A missing or unreadable file throws to the caller.
    ''' </summary>
    Public Shared Function CreateImage(ByVal filename As String) As Drawing.Image
        ' The image is decoded from a copy of the file in memory, which stays with the image, so
        ' the file itself is not held open.
        Dim fs As New System.IO.MemoryStream(System.IO.File.ReadAllBytes(filename))
        Dim img As Drawing.Image = Drawing.Image.FromStream(fs)

        Return img
    End Function

    ''' <summary>
    ''' Caches images in the parallel arrays PicImagePathList and PicImageList, matched by the exact
    ''' path string and counted by PicImage_Cnt. A repeated path returns the same Image object, so
    ''' callers must not dispose it.
    ''' </summary>
    Private Function GetPicImage(ByVal filePath As String) As Drawing.Image

        Try
            Dim idx As Integer

            ' The count check skips the lookup while nothing has been cached yet. Lookup is a
            ' linear search by path string, so paths that differ only in case or form are cached
            ' as separate entries.
            If PicImage_Cnt > 0 AndAlso PicImagePathList.Contains(filePath) Then
                idx = Array.IndexOf(PicImagePathList, filePath)
                Return PicImageList(idx)
            End If

            ' Each new path grows both arrays by one. With PicImage_Cnt = 3 they are resized to
            ' indexes 0..3, the new entry goes at 3, and the count becomes 4.
            ReDim Preserve PicImageList(PicImage_Cnt)
            ReDim Preserve PicImagePathList(PicImage_Cnt)

            PicImagePathList(PicImage_Cnt) = filePath
            ' When loading fails the method returns Nothing and the count does not advance, so the
            ' next new path is written into the same slot.
            PicImageList(PicImage_Cnt) = CreateImage(filePath)

            idx = PicImage_Cnt
            PicImage_Cnt += 1

            Return PicImageList(idx)
        Catch ex As Exception '例外が発生した時の処理
            Return Nothing
        End Try

    End Function

#End Region

#Region " 構造体 "
    '----------------------------------------------------------------------------
    '構造体
    '----------------------------------------------------------------------------
    Private Structure RemarksInfoType

        ''' <summary>
        ''' Status 1 together with a non-Nothing label marks that the six controls exist. This is a
        ''' value type, so NewCtrl called on a copy, such as a loop variable or a returned value,
        ''' fills only that copy.
        ''' </summary>
        Public Status As Integer
        Public LblRemarks As System.Windows.Forms.Label
        Public LblRemarksBack As System.Windows.Forms.Label
        Public PicTate As System.Windows.Forms.PictureBox
        Public PicTateBack As System.Windows.Forms.PictureBox
        Public PicYoko As System.Windows.Forms.PictureBox
        Public PicYokoBack As System.Windows.Forms.PictureBox

        ''' <summary>
        ''' Creates six hidden controls only once, named with idx as a suffix. It does not add them
        ''' to any container.
        ''' </summary>
        Public Sub NewCtrl(ByVal idx As Integer)
            If Not HasCtrl() Then
                Status = 1
                LblRemarks = New System.Windows.Forms.Label() With {.Name = "Label_Remarks" & idx, .Visible = False}
                LblRemarksBack = New System.Windows.Forms.Label() With {.Name = "Label_RemarksBack" & idx, .Visible = False}
                PicTate = New System.Windows.Forms.PictureBox() With {.Name = "PictureBox_Tate" & idx, .Visible = False}
                PicTateBack = New System.Windows.Forms.PictureBox() With {.Name = "PictureBox_TateBack" & idx, .Visible = False}
                PicYoko = New System.Windows.Forms.PictureBox() With {.Name = "PictureBox_Yoko" & idx, .Visible = False}
                PicYokoBack = New System.Windows.Forms.PictureBox() With {.Name = "PictureBox_YokoBack" & idx, .Visible = False}
            End If
        End Sub

        Public Function HasCtrl() As Boolean
            ' A default structure, with Status 0 and no label, counts as empty, so GetText returns
            ' "" and HideCtrl and ShowCtrl do nothing.
            Return Status = 1 AndAlso LblRemarks IsNot Nothing
        End Function

        Public Function GetText() As String
            If HasCtrl() Then
                Return LblRemarks.Text
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Hides or shows all six controls together, so the label, its back label and both picture
        ''' pairs always share one visibility.
        ''' </summary>
        Public Sub HideCtrl()
            If HasCtrl() Then
                LblRemarks.Hide()
                LblRemarksBack.Hide()
                PicTate.Hide()
                PicTateBack.Hide()
                PicYoko.Hide()
                PicYokoBack.Hide()
            End If
        End Sub

        Public Sub ShowCtrl()
            If HasCtrl() Then
                LblRemarks.Show()
                LblRemarksBack.Show()
                PicTate.Show()
                PicTateBack.Show()
                PicYoko.Show()
                PicYokoBack.Show()
            End If
        End Sub

    End Structure

    '----------------------------------------------------------------------------
    '   機能：移動先座標等を格納する
    '----------------------------------------------------------------------------
    Structure PlotInfo_Type
        ''' <summary>
        ''' Clear marks an unset index or coordinate with -1 and unset text with "".
        ''' </summary>
        Public SrcRowIndex As Integer           '移動元のグリッド行位置
        Public LabelText As String             '移動先のラベル
        Public LabelTag As String               '移動先のキー
        Public UpdateList As String()          '更新対象のキーリスト
        Public IconIndex As Integer             '移動先のアイコンイメージ
        Public IconTag As String                '移動先のアイコンキー
        Public ArrangeCode As String            '配置コード
        Public OldLocationName As String        '旧設置場所
        Public OldAssetNo As String             '旧資産№

        'M174Excel用
        Public DepartCode As String            '部課コード
        Public RidgeCode As String             '系統コード
        Public LocationName As String          '新設置場所
        Public AssetNo As String               '資産№
        Public DeviceName As String            '機器名称
        Public DeviceType As String            '機種
        Public DeviceModel As String           '型式
        Public Other As String                 'その他
        Public Yobi0 As String                 '備考

        Public IconTop As Integer               '座標（Y軸）
        Public IconLeft As Integer              '座標（X軸）

        '共有アイコン用
        Public SplitIconTop As Integer          '座標（Y軸）
        Public SplitIconLeft As Integer         '座標（X軸）

        '--------------------------------------------------------------------------------
        '   機能：構造体をｸﾘｱする
        ' 
        '   引数：なし
        '--------------------------------------------------------------------------------
        Public Sub Clear()
            Me.SrcRowIndex = -1
            Me.LabelText = ""
            Me.LabelTag = ""
            ' After Clear, UpdateList holds one empty string, not zero items, so its Length is 1.
            Me.UpdateList = New String() {""}
            Me.IconIndex = -1
            Me.IconTag = ""
            Me.ArrangeCode = ""
            Me.OldLocationName = ""
            Me.OldAssetNo = ""

            Me.DepartCode = ""
            Me.RidgeCode = ""
            Me.LocationName = ""
            Me.AssetNo = ""
            Me.DeviceName = ""
            Me.DeviceType = ""
            Me.DeviceModel = ""
            Me.Other = ""
            Me.Yobi0 = ""

            ' -1 means no position set, for both the icon and the shared split icon.
            Me.IconTop = -1
            Me.IconLeft = -1

            Me.SplitIconTop = -1
            Me.SplitIconLeft = -1
        End Sub
    End Structure

    ''' <summary>
    ''' Holds the state of an icon adjustment. Clear sets positions and indexes to -1 but width and
    ''' height to 0.
    ''' </summary>
    Private Structure AdjustmentInfo_Type
        Public Mode As String              '処理モード
        Public IconIndex As Integer             '移動元のアイコンインデックス
        Public IconTag As String                '移動元のアイコンキー
        Public ArrangeCode As String            '配置コード
        Public PicturePath As String            'アイコンにセットされている画像のパス
        Public DepartCode As String             '部課コード
        Public DepartLeft As Integer            '表示座標（X軸）
        Public DepartTop As Integer             '表示座標（Y軸）
        Public DepartWidth As Integer           '表示幅
        Public DepartHeight As Integer          '表示高さ
        Public RidgeCode As String              '系統コード
        Public DB_IconTop As Integer            '座標（Y軸）
        Public DB_IconLeft As Integer           '座標（X軸）
        Public DB_SplitIconTop As Integer       '共有アイコンのY座標
        Public DB_SplitIconLeft As Integer      '共有アイコンのX座標
        Public StartPositionTop As Integer      '移動先の座標（Y軸）
        Public StartPositionLeft As Integer     '移動先の座標（X軸）
        Public IsHighlight As Boolean           'ハイライト設定中かを表す

        '--------------------------------------------------------------------------------
        '   機能：構造体をｸﾘｱする
        ' 
        '   引数：なし
        '--------------------------------------------------------------------------------
        Public Sub Clear()
            Me.Mode = ""
            Me.IconIndex = -1
            Me.IconTag = ""
            Me.ArrangeCode = ""
            Me.PicturePath = ""
            Me.DepartCode = ""
            Me.DepartLeft = -1
            Me.DepartTop = -1
            Me.DepartWidth = 0
            Me.DepartHeight = 0
            Me.RidgeCode = ""
            Me.DB_IconTop = -1
            Me.DB_IconLeft = -1
            Me.DB_SplitIconTop = -1
            Me.DB_SplitIconLeft = -1
            Me.StartPositionTop = -1
            Me.StartPositionLeft = -1
            Me.IsHighlight = False
        End Sub
    End Structure

    ''' <summary>
    ''' Holds the directories, floor, department, output path and printer used by the Excel output.
    ''' Clear resets every field except outputExcelFullPath, which keeps the last saved path.
    ''' Because Clear empties printerName, the next print shows the printer dialog again.
    ''' </summary>
    Private Structure RelocationInfo_Type

        Public baseDirName As String
        Public inputDirName As String
        Public outputDirName As String
        Public outputSubDirName As String
        Public outputPath As String
        Public floorFileName As String
        Public floorName As String
        Public departCode As String
        Public outputExcelFullPath As String
        Public printerName As String
        Public buttonName As String

        '--------------------------------------------------------------------------------
        '   機能：構造体定数をクリアする。
        ' 
        '   引数：なし
        '--------------------------------------------------------------------------------
        Public Sub Clear()
            Me.baseDirName = ""
            Me.inputDirName = ""
            Me.outputDirName = ""
            Me.outputSubDirName = ""
            Me.outputPath = ""
            Me.floorFileName = ""
            Me.floorName = ""
            Me.departCode = ""
            Me.printerName = ""
            Me.buttonName = ""
        End Sub

    End Structure

    ''' <summary>
    ''' A plain record of department master columns, with no behavior.
    ''' </summary>
    Private Structure DepartMaster_Type
        Public DepartCode As String
        Public DepartName As String
        Public ShortName1 As String
        Public RidgeCode As String
        Public Yobi4 As String
        Public Yobi5 As String
        Public BaseImageFile As String
    End Structure

    ''' <summary>
    ''' Holds an image file name and its Left and Top offsets.
    ''' </summary>
    Private Structure FloorScrollIni_Type
        Public ImageFileName As String
        Public Left As Integer
        Public Top As Integer
    End Structure

    ''' <summary>
    ''' A code and name pair from the ridge master.
    ''' </summary>
    Private Structure RidgeMaster_Type
        Public RidgeCode As String
        Public RidgeName As String
    End Structure

#End Region

End Class
