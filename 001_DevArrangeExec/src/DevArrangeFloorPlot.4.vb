' Looks up a device's asset or serial number in the database, caches images loaded from files, and
' declares the value-type records the form uses for plotted icons, position adjustments,
' department data, extra remark controls and a saved scroll position. The lookup connects the
' form's shared cnn, reads through the shared lobjDevice recordset and disconnects before
' returning. GetPicImage calls CreateImage only when a path is not yet cached. The cache is kept
' in PicImageList, PicImagePathList and PicImage_Cnt, which the rest of the class shares. The
' Clear methods set the -1 and empty-string defaults the records start from.
Imports ADODB
Imports System
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Windows.Forms

Partial Public Class DevArrangeFloorPlot
    Inherits Form

    ''' <summary>
    ''' Returns the asset number, or the serial number when w_mode is "serialno", for a non-deleted
    ''' row matching the department and device codes; any other mode, including the default empty
    ''' one, gives the asset number.
    ''' </summary>
    Private Function Select_DevArrangeAssetno(ByVal w_DepartCode As String, ByVal w_Devicecode As String, Optional ByVal w_mode As String = "") As String
        Dim lcls As New DevClassLib.ClassDB
        lcls.DB_Connect(cnn, HiKg, HiKan)
        lstrSQL = "SELECT serialno,assetno "
        lstrSQL = lstrSQL & " FROM M01_DevArrange "
        lstrSQL = lstrSQL & " Where delflg   = '0'"
        ' Single quotes are doubled so that a code containing an apostrophe stays inside its SQL
        ' string literal.
        lstrSQL = lstrSQL & " And   departcode = '" & Replace(w_DepartCode, "'", "''") & "'"
        lstrSQL = lstrSQL & " And   devicecode = '" & Replace(w_Devicecode, "'", "''") & "'"
        lobjDevice.Open(lstrSQL, cnn, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)
        ' With no matching row the loop never runs, so the caller gets an empty string.
        Select_DevArrangeAssetno = ""
        ' Every row overwrites the result, so when several rows match, the last one read is
        ' returned.
        While lobjDevice.EOF = False
            Select Case w_mode
                Case "assetno"
                    Select_DevArrangeAssetno = Type_Null(lobjDevice.Fields("assetno").Value)
                Case "serialno"
                    Select_DevArrangeAssetno = Type_Null(lobjDevice.Fields("serialno").Value)
                Case Else
                    Select_DevArrangeAssetno = Type_Null(lobjDevice.Fields("assetno").Value)
            End Select
            lobjDevice.MoveNext()
        End While
        ' The connection is closed on each call, so every lookup opens a fresh connection through
        ' DB_Connect.
        lcls.DB_Disconnect(cnn)
        lcls = Nothing
    End Function

    ''' <summary>
    ''' Reads the whole file into memory and closes the file before decoding it, so the file stays
    ''' free to be replaced or deleted while the image is in use.
    ''' </summary>
    Public Shared Function CreateImage(filename As String) As Image
        Dim fs As New FileStream(filename, FileMode.Open, FileAccess.Read)
        Dim ms As New MemoryStream()
        Try
            ' If the copy throws, Finally still closes the file, and the exception reaches the
            ' caller.
            fs.CopyTo(ms)
        Finally
            fs.Close()
        End Try
        ' The stream must be rewound after CopyTo; otherwise FromStream would start reading at the
        ' end and find no image data.
        ms.Position = 0
        ' The memory stream is left open because GDI+ may read from it for as long as the image
        ' exists.
        Dim setImage As Image = Image.FromStream(ms)
        Return setImage
    End Function

    ''' <summary>
    ''' Returns the cached image for a path, or loads and caches it on first use; any failure gives
    ''' Nothing rather than an exception.
    ''' </summary>
    Private Function GetPicImage(ByVal filePath As String) As Image
        Dim idx As Integer
        Try
            ' The count check keeps Contains from running on the path array before anything has
            ' been stored. Paths are matched exactly, so the same file spelled differently is
            ' loaded again.
            If PicImage_Cnt > 0 AndAlso PicImagePathList.Contains(filePath) Then
                '画像がすでに読み込まれている場合はそれを返す
                Dim i As Integer = Array.IndexOf(PicImagePathList, filePath)
                Return PicImageList(i)
            End If

            ' Both arrays grow by one in step so that index i holds the path and the image
            ' together. For example, with PicImage_Cnt = 2 both arrays are resized to indexes
            ' 0..2, the new entry goes in slot 2, and the count becomes 3.
            ReDim Preserve PicImageList(PicImage_Cnt)
            ReDim Preserve PicImagePathList(PicImage_Cnt)
            PicImagePathList(PicImage_Cnt) = filePath
            PicImageList(PicImage_Cnt) = CreateImage(filePath)
            idx = PicImage_Cnt
            PicImage_Cnt += 1
            Return PicImageList(idx)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Holds six extra remark controls for one entry; Status = 1 marks that they have been created.
    ''' </summary>
    Private Structure RemarksInfoType
        Public Status As Integer
        ''' <summary>
        '''  追加コントロール
        ''' </summary>
        Public LblRemarks As Label
        Public LblRemarksBack As Label
        Public PicTate As PictureBox
        Public PicTateBack As PictureBox
        Public PicYoko As PictureBox
        Public PicYokoBack As PictureBox
        ''' <summary>
        ''' 追加コントロールを生成する
        ''' </summary>
        Public Sub NewCtrl(idx As Integer)
            If Not HasCtrl() Then
                Status = 1
                LblRemarks = New Label With {.Name = "Label_Remarks" & idx, .Visible = False}
                LblRemarksBack = New Label With {.Name = "Label_RemarksBack" & idx, .Visible = False}
                PicTate = New PictureBox With {.Name = "PictureBox_Tate" & idx, .Visible = False}
                PicTateBack = New PictureBox With {.Name = "PictureBox_TateBack" & idx, .Visible = False}
                PicYoko = New PictureBox With {.Name = "PictureBox_Yoko" & idx, .Visible = False}
                PicYokoBack = New PictureBox With {.Name = "PictureBox_YokoBack" & idx, .Visible = False}
            End If
        End Sub

        ''' <summary>
        ''' 追加コントロールをもっているならTrue
        ''' </summary>
        Public Function HasCtrl() As Boolean
            ' Status 1 alone is not enough; the label must also exist. A default instance with
            ' Status 0 therefore reports no controls.
            Return Status = 1 AndAlso LblRemarks IsNot Nothing
        End Function

        ''' <summary>
        ''' データ属性からデータを取得する
        ''' </summary>
        Public Function GetText() As String

            If HasCtrl() Then
                Return LblRemarks.Text
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' 非表示にする
        ''' </summary>
        Public Sub HideCtrl()
            ' Hides or shows all six controls together and skips entries whose controls were never
            ' created.
            If HasCtrl() Then
                LblRemarks.Hide()
                LblRemarksBack.Hide()
                PicTate.Hide()
                PicTateBack.Hide()
                PicYoko.Hide()
                PicYokoBack.Hide()

            End If
        End Sub
        ''' <summary>
        ''' 表示
        ''' </summary>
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

    ''' <summary>
    ''' Carries one plotted item: where it came from in the grid, its label, its icon and position,
    ''' and its device details.
    ''' </summary>
    Public Structure PlotInfo_Type
        ''' <summary>ソースとなったデータグリッドの行インデックス</summary>
        Public SrcRowIndex As Integer
        ''' <summary>印刷するテキスト</summary>
        Public LabelText As String
        ''' <summary>データ属性</summary>
        Public LabelTag As String
        ''' <summary>区切り文字</summary>
        Public Delimiter As String
        ''' <summary>更新リスト</summary>
        Public UpdateList() As String
        '' アイコン情報
        ''' <summary>ImageListのインデックス</summary>
        Public IconIndex As Integer
        Public IconTag As String
        Public ArrangeCode As String
        Public OldLocationName As String
        Public OldAssetNo As String
        Public DepartCode As String
        Public RidgeCode As String        '追加（2015.08.28)
        Public LocationName As String     '追加（2015.08.28)
        Public AssetNo As String
        Public DeviceName As String
        Public DeviceType As String       '追加（2015.08.28)
        Public DeviceModel As String      '追加（2015.08.28)
        Public Other As String
        Public Yobi0 As String
        ''' <summary>アイコンの上位置(フロアプラン左上からの(px/96dpi)</summary>
        Public IconTop As Integer
        ''' <summary>アイコンの左位置(フロアプラン左上からの(px/96dpi)</summary>
        Public IconLeft As Integer
        Public SplitIconTop As Integer
        Public SplitIconLeft As Integer
        ''' <summary>プロット種別(一覧)[1:一覧][2:一覧＋指定資産(1件目)][3:一覧＋指定資産(全部)][4:一覧＋指定資産]</summary>
        Public AllListPlotType As Integer
        ''' <summary>旧資産番号(プリンタ)</summary>
        Public OldAssetNoPRT As String
        ''' <summary>旧資産番号(ラベルプリンタ)</summary>
        Public OldAssetNoLBLP As String
        ''' <summary>旧資産番号(スキャナー)</summary>
        Public OldAssetNoSCN As String

        ''' <summary>キャプチャーインデックス　Startup</summary>
        Public CaptureIndex As Integer
        ''' <summary>デバイスサブ種別[]</summary>
        Public DevicesubType() As String
        ''' <summary>デバイスサブ種別[] 数量</summary>
        Public DevicesubCount As Integer

        ''' <summary>すべてクリアする</summary>
        Public Sub Clear()
            ' -1 marks the row index, icon index, positions and capture index as unset.
            SrcRowIndex = -1
            LabelText = ""
            LabelTag = ""
            Delimiter = ""
            ' Leaves one empty element so code can read UpdateList(0) without checking for
            ' Nothing.
            ReDim UpdateList(0)
            UpdateList(0) = ""
            IconIndex = -1
            IconTag = ""
            ArrangeCode = ""
            OldLocationName = ""
            OldAssetNo = ""
            DepartCode = ""
            RidgeCode = ""        '追加（2015.08.28)
            LocationName = ""     '追加（2015.08.28)
            AssetNo = ""
            DeviceName = ""
            DeviceType = ""       '追加（2015.08.28)
            DeviceModel = ""      '追加（2015.08.28)
            Other = ""
            Yobi0 = ""
            IconTop = -1
            IconLeft = -1
            SplitIconTop = -1
            SplitIconLeft = -1
            ' A cleared item defaults to plot type 1, the list-only type.
            AllListPlotType = 1
            OldAssetNoPRT = ""
            OldAssetNoLBLP = ""
            OldAssetNoSCN = ""
            CaptureIndex = -1
            ' The array keeps one empty element while DevicesubCount stays 0, so the count, not
            ' the array length, tells how many subtypes are really set.
            ReDim DevicesubType(0)
            DevicesubType(0) = ""
            DevicesubCount = 0
        End Sub
    End Structure

    ''' <summary>
    ''' Holds the state of one icon being positioned: its department area, the positions read from
    ''' the database and where it started.
    ''' </summary>
    Private Structure AdjustmentInfo_Type
        Public Mode As String
        Public IconIndex As Integer
        Public IconTag As String
        Public ArrangeCode As String
        Public PicturePath As String
        Public DepartCode As String
        Public DepartLeft As Integer
        Public DepartTop As Integer
        Public DepartWidth As Integer
        Public DepartHeight As Integer
        Public RidgeCode As String        '追加（2015.08.28)
        Public DB_IconTop As Integer
        Public DB_IconLeft As Integer
        Public DB_SplitIconTop As Integer
        Public DB_SplitIconLeft As Integer
        Public StartPositionTop As Integer
        Public StartPositionLeft As Integer
        Public IsHighlight As Boolean

        Public Sub Clear()
            Mode = ""
            IconIndex = -1
            IconTag = ""
            ArrangeCode = ""
            PicturePath = ""
            DepartCode = ""
            ' Unknown positions are -1, while an unknown size is 0.
            DepartLeft = -1
            DepartTop = -1
            DepartWidth = 0
            DepartHeight = 0
            RidgeCode = ""
            DB_IconTop = -1
            DB_IconLeft = -1
            DB_SplitIconTop = -1
            DB_SplitIconLeft = -1
            StartPositionTop = -1
            StartPositionLeft = -1
            IsHighlight = False
        End Sub
    End Structure
    ''' <summary>
    ''' Holds one department's codes, names and base image file as loaded for the form.
    ''' </summary>
    Private Structure DepartMaster_Type
        Public DepartCode As String
        Public DepartName As String
        Public ShortName1 As String
        Public RidgeCode As String            '追加（2015.08.28)
        Public Yobi4 As String
        Public Yobi5 As String
        Public BaseImageFile As String            '追加（2015.08.28)
    End Structure

    ''' <summary>
    ''' フロアマップの比率を保存
    ''' </summary>
    Private Structure FloorScrollIni_Type
        ''' <summary>
        ''' Ties a saved Left/Top scroll position to the image file it was recorded for.
        ''' </summary>
        Public ImageFileName As String
        Public Left As Integer
        Public Top As Integer
    End Structure

    Private Sub Label_GenData_Click(sender As Object, e As EventArgs) Handles Label_GenData.Click

    End Sub


End Class
