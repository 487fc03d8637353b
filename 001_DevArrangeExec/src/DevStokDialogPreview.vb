''' <summary>
''' A window that shows every JPEG in a floor-plan folder as a thumbnail with a checkbox, and opens
''' floor windows, stock lists, printing or image export for the floors the user picks. Me_Load
''' reads the floor config for the background colour, resolves StartDir and sizes the layout, then
''' Floor_Disp builds the thumbnails. Each thumbnail's panel, checkbox and label carry the file's
''' index into jpgFiles in TabIndex. The click handlers read that index back into FloorIdx or into
''' CheckTbl, and the buttons and menus act on it. Each window opened from here is held in a shared
''' variable, and any earlier window held there is closed and disposed before a new one is created.
''' </summary>
Public Class DevStokDialogPreview

    ''' <summary>
    ''' Primary-screen working area, read once when the form is constructed; it limits the form
    ''' width and sets the default height on first load.
    ''' </summary>
    Dim Sagyou_heigth As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Dim Sagyou_width As Integer = Screen.PrimaryScreen.WorkingArea.Width

    ''' <summary>
    ''' Minimum form size, restored by DiagramDialog_ResizeEnd when the user drags the form smaller.
    ''' </summary>
    Dim Form_Height As Integer = 554
    Dim Form_Width As Integer = 760

    Public RetPath As String

    Dim StartDir As String
    ''' <summary>
    ''' Full paths from Directory.GetFiles, in the order it returns them; a thumbnail's TabIndex is
    ''' its position in this array.
    ''' </summary>
    Dim jpgFiles() As String
    Dim jpgFilesDetail() As String
    Dim FilePath As String
    ''' <summary>
    ''' Index into jpgFiles of the thumbnail last clicked or double-clicked; the ContextMenuStrip1
    ''' items open that file.
    ''' </summary>
    Dim FloorIdx As Integer
    ''' <summary>
    ''' Index into the parallel arrays wDiagramDepartCD and wDiagramDepart, set by the detail label
    ''' handlers.
    ''' </summary>
    Dim DetailIdx As Integer

    ''' <summary>
    ''' One entry per thumbnail: 1 while its checkbox is checked, 0 otherwise; print, export and
    ''' stock list walk it in file order.
    ''' </summary>
    Dim CheckTbl() As Integer

    Dim RUser As String
    Dim wDepart_Cnt As Int16                            '部署名称マスタ用件数
    Dim wDevArrange_Cnt As Int16                        '端末配置マスタ用件数
    Dim wDiagram() As String                            '図面ファイル
    Dim wDiagram_Cnt As Int16                           '図面件数
    ''' <summary>
    ''' Filled in parallel with wDiagram and wDiagramDepart by DepartDiagramName, so the same index
    ''' describes one matching department in all three.
    ''' </summary>
    Dim wDiagramDepartCD() As String                    '図面に対する部署コード　２つ以上ある時
    Dim wDiagramDepart() As String                      '図面に対する部署名　２つ以上ある時

    Dim p_Width As Integer
    Dim p_Height As Integer

    ''' <summary>
    ''' flp_Height is subtracted from the screen height in the default layout; the other constants
    ''' fix the size of each thumbnail panel, its label and its image.
    ''' </summary>
    Const flp_Height As Integer = 260
    Const flp_ImageHeight As Integer = 160
    Const flp_Imagewidth As Integer = 200
    Const flp_PanelHeight As Integer = 200
    Const flp_Panelwidth As Integer = 210
    Const flp_LblHeight As Integer = 165
    Const flp_Lblwidth As Integer = 200

    ''' <summary>
    ''' An empty ParaDir makes Me_Load fall back to the default JPEG folder from settings.
    ''' </summary>
    Public Sub New(Optional ByVal ParaDir As String = "", Optional ByVal ParaUser As String = "")

        InitializeComponent()

        StartDir = ParaDir
        RetPath = ""
        RUser = ParaUser

    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim cCom As New DevClassLib.ClassCommon

        Cursor.Current = Cursors.WaitCursor

        ' Floor_Disp calls Me.Show for each thumbnail, so the form can become visible before the
        ' Visible = True at the end of Load.
        Me.Visible = False

        Me.ControlBox = False
        Me.MaximizeBox = False

        Me.Text = "棚卸管理（フロア図面選択）"
        cCom.All_load(Me, TxtDir, "", E_Config_Kbn.Kbn100)

        ' Default placement, used when Top and Left are both -1 after All_load: just under the
        ' cMenu window with 40 pixels of overlap, full work-area width. With a work area 1040 high
        ' and cMenu at Top 0 and Height 100, Top becomes 60 and Height becomes 1040 - 60 - 260 +
        ' 25 = 745.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = cMenu.Top + cMenu.Height - 40
            Me.Left = 2
            Me.Width = Sagyou_width - 2
            Me.Height = Sagyou_heigth - Me.Top - flp_Height + 25
        End If

        ' Must run before the colour line below, because it fills DevArrangeFloor_config(0), which
        ' that line reads.
        Select_Config_Floor()

        Try
            ' The background colour is the first "|" field of M90_yobi9, which is Lime for the
            ' default "Lime|Cyan|LightGreen"; any error here is ignored and the current colour is
            ' kept.
            Me.BackColor = Color.FromName(GetTargetSplitData(0, DevArrangeFloor_config(0).M90_yobi9, "|"))
        Catch ex As Exception
        End Try


        ' The two settings are joined with no separator added between them.
        If Trim(StartDir) = "" Then StartDir = cCom.Get_Default("資料先Path") + cCom.Get_Default("JpegPath")

        ' Layout is sized before Floor_Disp so that the flow panel already has its final size when
        ' the thumbnails are added.
        Call Frm_InitialConfig()

        Call Floor_Disp()

        Dim sDir As String = cCom.Get_Default("資料先Path") + cCom.Get_Default("DiagramPath")

        ' The "*.jp*" pattern matches both .jpg and .jpeg files.
        jpgFilesDetail = System.IO.Directory.GetFiles(sDir, "*.jp*")

        cCom = Nothing

        Me.Visible = True

        Cursor.Current = Cursors.Default

    End Sub

#Region "Size/Position Modification"

    Private Sub Frm_InitialConfig()

        ' Clamps the width to the screen; in Tablet mode the print and export buttons are hidden,
        ' and the button panel shrinks to fit only the Close button.
        If Me.Width > Sagyou_width Then Me.Width = Sagyou_width - 2

        If AppExecMode.Contains("Tablet") Then
            Pf_Print.Hide()
            Pf_JpegOutput.Hide()
            Pf_Close.Left = 2
            Panel_button.Width = Pf_Close.Width + 8
        End If

        'Floorの表示位置/大きさ
        flpDialogList.Top = Panel_button.Bottom + 5
        flpDialogList.Left = 2
        flpDialogList.Height = Me.Height - (Panel_button.Height + 50)
        flpDialogList.Width = Me.Width - 25


    End Sub

    Private Sub DiagramDialog_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd


        Cursor.Current = Cursors.WaitCursor

        ' The minimum size is applied first, so that Frm_InitialConfig lays out the list from the
        ' corrected size.
        If Me.Height < Form_Height Then Me.Height = Form_Height
        If Me.Width < Form_Width Then Me.Width = Form_Width

        Call Frm_InitialConfig()
        Cursor.Current = Cursors.Default


    End Sub

#End Region

    Private Sub Floor_Disp()

        Dim nColumn As Integer
        Dim nRow As Integer

        ' Left-to-right flow with wrapping and scrolling, so the number of thumbnails per row
        ' follows the panel width.
        flpDialogList.FlowDirection = FlowDirection.LeftToRight
        flpDialogList.AutoScroll = True
        flpDialogList.WrapContents = True

        Dim imgWidth As Integer = flp_Imagewidth
        Dim imgHeight As Integer = flp_ImageHeight

        Dim sDir As String = StartDir

        'jpgのファイル一覧を取得
        jpgFiles = System.IO.Directory.GetFiles(sDir, "*.jp*")
        ' ReDim takes an upper bound, so CheckTbl has jpgFiles.Length + 1 entries; all of them
        ' start at 0.
        ReDim CheckTbl(jpgFiles.Length)

        For i As Integer = 0 To jpgFiles.Length - 1
            nColumn = i \ 8
            nRow = i Mod 8

            '元画像の作成
            Dim orgImage As Image = CreateImage(jpgFiles(i))
            '縮小画像の作成
            Dim thumbnailImage As Image = createThumbnail(orgImage, imgWidth, imgHeight)
            orgImage.Dispose()

            Dim pnl As New Panel
            Dim lbl As New Label
            Dim Chk1 As New CheckBox

            pnl = New Panel
            pnl.BackColor = Color.White
            pnl.BorderStyle = BorderStyle.FixedSingle
            pnl.Size = New Size(flp_Panelwidth, 200)
            pnl.Margin = New Padding(1, 1, 1, 1)
            ' The same i goes into the TabIndex of the panel, checkbox and label; the handlers use
            ' it to find the file in jpgFiles and the entry in CheckTbl.
            pnl.TabIndex = i

            Chk1 = New CheckBox
            Chk1.Top = pnl.Top + 2
            ' The panel's Left is still 0 here, so with a panel width of 210 the checkbox starts
            ' at x = 105.
            Chk1.Left = pnl.Left + (pnl.Width / 2)
            Chk1.TabIndex = i
            pnl.Controls.Add(Chk1)

            lbl = New Label
            lbl.Top = Chk1.Top + Chk1.Height
            lbl.Left = pnl.Left + 4
            lbl.Image = thumbnailImage
            lbl.Text = Get_FileName(jpgFiles(i))
            lbl.TextAlign = ContentAlignment.BottomCenter
            lbl.Size = New Size(flp_Lblwidth, flp_LblHeight)
            lbl.BorderStyle = BorderStyle.None
            lbl.TabIndex = i
            lbl.BackColor = Color.Honeydew
            pnl.Controls.Add(lbl)

            AddHandler lbl.Click, AddressOf Lbl_Dialog_Click
            AddHandler Chk1.CheckedChanged, AddressOf Check_CheckedChanged
            AddHandler lbl.DoubleClick, AddressOf Lbl_Dialog_DoubleClick
            flpDialogList.Controls.Add(pnl)

            CheckTbl(i) = 0

            ' Showing and refreshing inside the loop paints each thumbnail as soon as it is added,
            ' while the remaining files are still loading.
            Me.Show()
            Me.Refresh()
        Next

    End Sub

    ''' <summary>
    ''' Fits the image into a w by h box on white, keeping its aspect ratio and centring it. For an
    ''' 800x600 image in 200x160, the ratios are 0.25 and 0.267, so 0.25 is used: the image becomes
    ''' 200x150, placed at (0, 5) and drawn 197x147 because 3 is taken off each side.
    ''' </summary>
    Public Function createThumbnail(ByVal image As Image, ByVal w As Integer, ByVal h As Integer) As Image

        Dim bmp As New Bitmap(w, h)
        ' Bitmapオブジェクトの作成
        Dim g As Graphics = Graphics.FromImage(bmp)
        ' Graphicsオブジェクトの作成

        g.FillRectangle(New SolidBrush(Color.White), 0, 0, w, h)
        ' 白で四角を描く

        Dim imgRatio As Double = CDbl(w) / CDbl(image.Width)
        Dim ratio_h As Double = CDbl(h) / CDbl(image.Height)

        Dim ratio As Double = Math.Min(imgRatio, ratio_h)
        ' 画像の縦横比率と変換後の縦横比率の小さい方を計算

        Dim w2 As Integer = CInt(Math.Round(CDbl(image.Width) * ratio))
        Dim h2 As Integer = CInt(Math.Round(CDbl(image.Height) * ratio))
        ' 計算した比率を画像の縦横比率にそれぞれ乗じる

        g.DrawImage(image, (w - w2) \ 2, (h - h2) \ 2, w2 - 3, h2 - 3)
        ' 画像を縮小して描画

        g.Dispose()
        Return bmp

    End Function

    ''' <summary>
    ''' Returns the text after the last platform directory separator, or the whole string when it
    ''' has none.
    ''' </summary>
    Public Function Get_FileName(ByVal PassName As String) As String

        Dim WorkName As String = ""

        Dim sepChar As Char
        Dim sArray() As String

        sepChar = System.IO.Path.DirectorySeparatorChar

        sArray = PassName.Split(CType(sepChar, Char))
        WorkName = sArray(UBound(sArray))

        Return WorkName

    End Function

    Private Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked

        ' Both menus are closed before any window is created, so neither stays on screen over the
        ' new window.
        ContextMenuStrip1.Visible = False
        ContextMenuStrip1.Close()
        ContextMenuStrip2.Close()

        Select Case e.ClickedItem.Text

            ' Each case clicks the existing window's Close button, then checks the variable again
            ' and closes and disposes it only if it is still set, before it opens
            ' jpgFiles(FloorIdx) in a new window.
            Case "フロア図面：棚卸チェック"

                If AppExecMode.Contains("Tablet") Then
                    ' In Tablet mode a wait message is shown at the cursor; NotifyProcess
                    ' "ClearMessage" or a click on the form hides it.
                    ShowMessagePanel("画面作成中です。しばらくお待ちください。")
                End If

                If cDevStokFloorPreview IsNot Nothing Then

                    cDevStokFloorPreview.Pf_Close.PerformClick()
                    If cDevStokFloorPreview IsNot Nothing Then
                        cDevStokFloorPreview.Close()
                        cDevStokFloorPreview.Dispose()
                    End If

                End If

                cDevStokFloorPreview = New DevStokFloorPreview("", "", jpgFiles(FloorIdx), "", RUser)

                ' TopMost is switched on and then off, which brings the new window to the front
                ' once without keeping it above other windows.
                cDevStokFloorPreview.TopMost = True
                cDevStokFloorPreview.Show()
                cDevStokFloorPreview.TopMost = False


            Case "フロア図面：情報設定"

                If cDevArrangeFloorPlot IsNot Nothing Then

                    cDevArrangeFloorPlot.Pf_Close.PerformClick()
                    If cDevArrangeFloorPlot IsNot Nothing Then
                        cDevArrangeFloorPlot.Close()
                        cDevArrangeFloorPlot.Dispose()
                    End If

                End If

                cDevArrangeFloorPlot = New DevArrangeFloorPlot("", "", jpgFiles(FloorIdx), "")
                cDevArrangeFloorPlot.TopMost = True
                cDevArrangeFloorPlot.Show()
                cDevArrangeFloorPlot.TopMost = False

            Case "フロア図面：Preview"

                If AppExecMode.Contains("Tablet") Then
                    ShowMessagePanel("画面作成中です。しばらくお待ちください。")
                End If

                If cDevArrangeFloorPreview IsNot Nothing Then

                    cDevArrangeFloorPreview.Pf_Close.PerformClick()
                    If cDevArrangeFloorPreview IsNot Nothing Then
                        cDevArrangeFloorPreview.Close()
                        cDevArrangeFloorPreview.Dispose()
                    End If

                End If

                cDevArrangeFloorPreview = New DevArrangeFloorPreview("", "", jpgFiles(FloorIdx), "")

                cDevArrangeFloorPreview.TopMost = True
                cDevArrangeFloorPreview.Show()
                cDevArrangeFloorPreview.TopMost = False

        End Select

    End Sub
    Private Sub ContextMenuStrip2_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip2.ItemClicked

        ContextMenuStrip2.Visible = False
        ContextMenuStrip1.Close()
        ContextMenuStrip2.Close()

        Select Case e.ClickedItem.Text

            ' Opens DevArrange, or shows the one already open, and shows the department diagram
            ' for DetailIdx.
            Case "端末配置"

                If cDevArrange Is Nothing Then
                    cDevArrange = New DevArrange(cDevArrange.UserCode, "DevArrange")
                    cDevArrange.Show()
                Else
                    cDevArrange.Show()
                End If
                cDevArrange.Diagram_Dsp(wDiagramDepartCD(DetailIdx), wDiagramDepart(DetailIdx), "")

            ' This item has no action.
            Case "フロア図面（仮）"

        End Select

    End Sub

    ''' <summary>
    ''' The sender's TabIndex is the thumbnail index, so this keeps CheckTbl in step with the
    ''' checkboxes.
    ''' </summary>
    Private Sub Check_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim chk1 As CheckBox = CType(sender, CheckBox)

        If chk1.Checked Then
            CheckTbl(chk1.TabIndex) = 1
        Else
            CheckTbl(chk1.TabIndex) = 0
        End If

    End Sub

    ''' <summary>
    ''' Any click records FloorIdx; a right click also opens the floor menu at the screen cursor
    ''' position.
    ''' </summary>
    Private Sub Lbl_Dialog_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim cLblDiagram As Label = CType(sender, Label)
        FloorIdx = cLblDiagram.TabIndex
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim pt As New Point
            pt = Cursor.Position
            ContextMenuStrip1.Show(pt)
        End If

    End Sub
    ''' <summary>
    ''' A left double-click opens the stock-check floor window directly, the same as the first item
    ''' of the floor menu.
    ''' </summary>
    Private Sub Lbl_Dialog_DoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim cLblDiagram As Label = CType(sender, Label)
        FloorIdx = cLblDiagram.TabIndex
        If e.Button = Windows.Forms.MouseButtons.Left Then

            If AppExecMode.Contains("Tablet") Then
                ShowMessagePanel("画面作成中です。しばらくお待ちください。")
            End If

            If cDevStokFloorPreview IsNot Nothing Then

                cDevStokFloorPreview.Pf_Close.PerformClick()
                If cDevStokFloorPreview IsNot Nothing Then
                    cDevStokFloorPreview.Close()
                    cDevStokFloorPreview.Dispose()
                End If

            End If

            cDevStokFloorPreview = New DevStokFloorPreview("", "", jpgFiles(FloorIdx), "", RUser)

            cDevStokFloorPreview.TopMost = True
            cDevStokFloorPreview.Show()
            cDevStokFloorPreview.TopMost = False

        End If

    End Sub

    ''' <summary>
    ''' Same pattern as Lbl_Dialog_Click, but for DetailIdx and ContextMenuStrip2.
    ''' </summary>
    Private Sub Lbl_Detail_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim cLblDiagram As Label = CType(sender, Label)
        DetailIdx = cLblDiagram.TabIndex
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim pt As New Point
            pt = Cursor.Position
            ContextMenuStrip2.Show(pt)
        End If

    End Sub

    Private Sub Lbl_Detail_DoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim cLblDiagram As Label = CType(sender, Label)
        DetailIdx = cLblDiagram.TabIndex
        If e.Button = Windows.Forms.MouseButtons.Left Then

            If cDevArrange Is Nothing Then
                cDevArrange = New DevArrange(cDevArrange.UserCode, "DevArrange")
                cDevArrange.Show()
            Else
                cDevArrange.Show()
            End If
            cDevArrange.Diagram_Dsp(wDiagramDepartCD(DetailIdx), wDiagramDepart(DetailIdx), "")

        End If

    End Sub

    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click

        Dim cCom As New DevClassLib.ClassCommon

        cCom.All_UNload(Me, "Close", "", StartDir, 0, 0, 0, 0, 0, 0, "")
        Me.Close()
        ' The floor opened from here stays open and keeps cDevStokFloorPreview, through which its
        ' tools reach it; the next floor opened from here closes it first.

    End Sub

#Region "出力毎にファイル名を選択"

    ''' <summary>
    ''' Goes through the checked files in order and asks for confirmation for each one; Cancel skips
    ''' only that file.
    ''' </summary>
    Private Sub Pf_JpegOutput_Click(sender As Object, e As EventArgs) Handles Pf_JpegOutput.Click

        Dim cCom As New DevClassLib.ClassCommon

        For i As Integer = 0 To jpgFiles.Length - 1

            If CheckTbl(i) = 1 Then

                If MessageBox.Show(Get_FileName(jpgFiles(i)) & "を出力します。", "処理確認",
                          MessageBoxButtons.OKCancel,
                          MessageBoxIcon.None) = Windows.Forms.DialogResult.OK Then

                    If cDevStokFloorPreview IsNot Nothing Then
                        cDevStokFloorPreview.Close()
                        cDevStokFloorPreview.Dispose()
                    End If

                    ' A fresh preview window is created for each file, so that the FileOk handler
                    ' captures the image of the file that is currently being saved.
                    cDevStokFloorPreview = New DevStokFloorPreview("", "", jpgFiles(i), "DiagramDialog", RUser)
                    cDevStokFloorPreview.Show()
                    CreateImage(jpgFiles(i)).Dispose()
                    ' The path is split on both separator kinds, and the default file name is the
                    ' part before the first dot. For example, "3F.main.jpg" gives "3F" followed by
                    ' the floor-plan suffix.
                    Dim myString() As String = jpgFiles(i).Split("\"c, "/"c)

                    Dim cnt As Integer = myString.Length
                    Dim aFileName() As String = myString(cnt - 1).Split(".")
                    Dim sDir As String = ""

                    SaveFileDialog1.Title = "PNG,TIF,JPEGファイルの保存"
                    sDir = cCom.Get_Default("資料先Path") + cCom.Get_Default("JpegOutPath")
                    ' GetFullPath turns a relative setting into an absolute folder for the dialog.
                    SaveFileDialog1.InitialDirectory = System.IO.Path.GetFullPath(sDir)
                    SaveFileDialog1.FileName = aFileName(0) + "-フロア図面"
                    SaveFileDialog1.AddExtension = True
                    SaveFileDialog1.Filter = "PNG,TIF,JPEGファイル(*.png;*.tif;*.jpg;*.jpeg)|*.png;*.tif;*.jpg;*.jpeg"

                    SaveFileDialog1.RestoreDirectory = True
                    SaveFileDialog1.CreatePrompt = False
                    SaveFileDialog1.OverwritePrompt = True
                    ' The result of ShowDialog is not checked; the file is written only in FileOk,
                    ' and errors from the Process.Start that opens FileName afterwards are
                    ' ignored.
                    SaveFileDialog1.ShowDialog()
                    SaveFileDialog1.Dispose()
                    Try
                        System.Diagnostics.Process.Start(SaveFileDialog1.FileName)
                    Catch ex As Exception
                    End Try

                    cDevStokFloorPreview.Close()
                    cDevStokFloorPreview.Dispose()
                End If

            End If

        Next

        cCom = Nothing

    End Sub

    ''' <summary>
    ''' Raised during ShowDialog in Pf_JpegOutput_Click, which is why that loop creates
    ''' cDevStokFloorPreview before opening the dialog. The image is encoded in the format of the
    ''' chosen extension, JPEG at quality 100.
    ''' </summary>
    Private Sub SaveFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk

        ' Picks the first installed encoder whose FormatID is JPEG; jEncoder stays Nothing if
        ' there is none.
        Dim quality As Long = 100
        Dim jEncoder As System.Drawing.Imaging.ImageCodecInfo = Nothing
        Dim myEncoders() As System.Drawing.Imaging.ImageCodecInfo = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
        Dim i As Integer

        For i = 0 To myEncoders.Length() - 1
            If myEncoders(i).FormatID = System.Drawing.Imaging.ImageFormat.Jpeg.Guid Then
                jEncoder = myEncoders(i)
                Exit For
            End If
        Next

        Dim myEncoderParameter As New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, quality)
        Dim myEncoderParameters As New System.Drawing.Imaging.EncoderParameters(1)
        myEncoderParameters.Param(0) = myEncoderParameter

        ' SaveControlImage captures the picture box into MyImage, which SaveImageAs then writes to
        ' the chosen file.
        cDevStokFloorPreview.SaveControlImage(cDevStokFloorPreview.PictureBox_Split)
        SaveImageAs(cDevStokFloorPreview.MyImage, SaveFileDialog1.FileName, jEncoder, myEncoderParameters)

    End Sub

#End Region

#Region "印刷"

    Private Sub Pf_Print_Click(sender As Object, e As EventArgs) Handles Pf_Print.Click

        ' For each checked and confirmed file, a preview window is created, Perform_Shown is run,
        ' the picture box is captured and printed at print size, and the window is closed before
        ' the next file.
        For i As Integer = 0 To jpgFiles.Length - 1

            If CheckTbl(i) = 1 Then

                If MessageBox.Show(Get_FileName(jpgFiles(i)) & "を印刷します。", "処理確認",
                          MessageBoxButtons.OKCancel,
                          MessageBoxIcon.None) = Windows.Forms.DialogResult.OK Then

                    If cDevStokFloorPreview IsNot Nothing Then
                        cDevStokFloorPreview.Close()
                        cDevStokFloorPreview.Dispose()
                    End If

                    cDevStokFloorPreview = New DevStokFloorPreview("", "", jpgFiles(i), "DiagramDialog", RUser)
                    cDevStokFloorPreview.Show()

                    cDevStokFloorPreview.Perform_Shown()
                    cDevStokFloorPreview.SaveControlImage(cDevStokFloorPreview.PictureBox_Split)
                    cDevStokFloorPreview.Image_PrintSize(cDevStokFloorPreview.PictureBox_Split)
                    cDevStokFloorPreview.Close()
                    cDevStokFloorPreview.Dispose()
                End If
            End If
        Next

    End Sub

#End Region

    ''' <summary>
    ''' Loads the departments and moves the ones with a non-blank M10_yobi1 to the front of wDepart.
    ''' wDepart_Cnt ends as the last kept index, or -1 when none are kept or the select fails. For
    ''' example, rows 0 to 4 with three kept give wDepart_Cnt = 2.
    ''' </summary>
    Private Sub DataIn()
        Dim cDptOpe As New DevClassLib.ClassDepart

        wDepart_Cnt = -1

        Dim myCnt As Integer = 0
        If cDptOpe.DepartSelect(E_Config_Kbn.Kbn10) = "OK" Then
            wDepart_Cnt = cDptOpe.GetDepart_Cnt()
            ' Sized with the count as the upper bound; the entries after the last kept one keep
            ' whatever was copied into them.
            ReDim wDepart(wDepart_Cnt)                                 '部署ファイル作成
            For i As Integer = 0 To wDepart_Cnt
                If cDptOpe.Get_Back_Depart(i).M10_yobi1.Trim <> "" Then
                    wDepart(myCnt) = cDptOpe.Get_Back_Depart(i)
                    myCnt = myCnt + 1
                End If
            Next
            wDepart_Cnt = myCnt - 1
        End If
        cDptOpe = Nothing
    End Sub

    'ファイル名と一致するマスタを取得
    Private Sub DepartDiagramName(FloorDiagramName As String)
        ' Reloads the departments on every call, then clears the three arrays and grows them by
        ' one for each department whose diagram name matches FloorDiagramName.
        DataIn()
        wDiagram = Nothing
        wDiagramDepartCD = Nothing
        wDiagramDepart = Nothing
        wDiagram_Cnt = 0
        For i As Integer = 0 To wDepart_Cnt
            Dim strDgrs() As String
            strDgrs = wDepart(i).M10_yobi5.Split("|")
            ' Only the last "|" field of M10_yobi5 is compared, with spaces trimmed on both sides.
            ' For example, "A|B|3F.jpg" is compared as "3F.jpg".
            If Trim(strDgrs(strDgrs.Length - 1)) = Trim(FloorDiagramName) Then
                Dim strDgms() As String
                ReDim Preserve wDiagram(wDiagram_Cnt)
                ReDim Preserve wDiagramDepartCD(wDiagram_Cnt)
                ReDim Preserve wDiagramDepart(wDiagram_Cnt)
                strDgms = wDepart(i).M10_DiagramAddress.Split("|")
                ' Only the first "|" field of M10_DiagramAddress is kept.
                wDiagram(wDiagram_Cnt) = strDgms(0)
                wDiagramDepartCD(wDiagram_Cnt) = wDepart(i).M10_DepartCode
                wDiagramDepart(wDiagram_Cnt) = wDepart(i).M10_DepartName
                wDiagram_Cnt = wDiagram_Cnt + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replaces DevArrangeFloor_config with one entry; a result of "NG" from ConfigSelect leaves
    ''' M90_yobi9 blank, and a blank value is then given the default colour list.
    ''' </summary>
    Private Sub Select_Config_Floor(Optional ByVal w_diviceChange As String = "")

        ReDim DevArrangeFloor_config(0)
        Dim cDept As New DevClassLib.ClassConfig

        cDept.KeyD_Config.M90_configname = "DevArrangeFloor"
        If cDept.ConfigSelect(E_Config_Kbn.Kbn15, cDept.KeyD_Config, w_diviceChange) = "NG" Then
            DevArrangeFloor_config(0).M90_yobi9 = ""
        Else
            DevArrangeFloor_config(0) = cDept.Get_Back_Config(0)
        End If
        If DevArrangeFloor_config(0).M90_yobi9.Trim = "" Then DevArrangeFloor_config(0).M90_yobi9 = "Lime|Cyan|LightGreen"
    End Sub

    ''' <summary>
    ''' Returns field targetIndex, or "" when the index is past the last field or the split throws.
    ''' For example, index 1 of "Lime|Cyan" gives "Cyan", and index 5 gives "".
    ''' </summary>
    Private Function GetTargetSplitData(ByVal targetIndex As Integer, ByVal srcString As String, Optional ByVal delimiter As String = "|") As String
        Dim editStr As String = ""
        Try
            Dim srcSplitData() As String = srcString.Split(delimiter)
            If targetIndex < srcSplitData.Length() Then editStr = srcSplitData(targetIndex)

        Catch ex As Exception
            '何もしない
        End Try
        GetTargetSplitData = editStr
    End Function

    '指定されたファイル名の画像ファイルから画像データを作成する
    Public Shared Function CreateImage(ByVal filename As String) As Image
        ' The whole file is read into memory so that it is not held open. The stream is not
        ' disposed, because GDI+ needs the stream to stay open for the lifetime of an image made
        ' with FromStream.
        Dim fs As New System.IO.MemoryStream(System.IO.File.ReadAllBytes(filename))

        '画像ファイルを読み込む
        CreateImage = Image.FromStream(fs)
    End Function

    Private Sub ShowMessagePanel(ByVal msg As String)
        LblMsg.Text = msg
        ' Puts the panel at the cursor, then pulls it back so that it stays 10 pixels inside the
        ' client area. With a client width of 1000, a panel width of 300 and the cursor at x =
        ' 900, Right is 1200 > 990, so Left becomes 690.
        PnlMsg.Location = Me.PointToClient(Cursor.Position)
        If PnlMsg.Right > Me.ClientRectangle.Width - 10 Then PnlMsg.Left = Me.ClientRectangle.Width - PnlMsg.Width - 10
        If PnlMsg.Bottom > Me.ClientRectangle.Height - 10 Then PnlMsg.Top = Me.ClientRectangle.Height - PnlMsg.Height - 10
        PnlMsg.Show()
        PnlMsg.BringToFront()
        ' Refreshed now so that the message is painted before the window creation that follows
        ' blocks the UI.
        LblMsg.Refresh()
    End Sub

    ''' <summary>
    ''' Only the "ClearMessage" command does anything; all other commands are ignored.
    ''' </summary>
    Public Sub NotifyProcess(ByVal senderName As String, ByVal sendCommand As String, Optional ByVal sendValue As Integer = -1, Optional ByVal sendOption As String = "")
        Select Case sendCommand

            Case "ClearMessage"
                LblMsg.Text = ""
                PnlMsg.Hide()

        End Select
    End Sub

    Private Sub Me_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        PnlMsg.Hide()
    End Sub

    ''' <summary>
    ''' Acts only on the first checked file: Exit For runs whether or not that file has a
    ''' department. LastName stays "Ng" only when no file is checked.
    ''' </summary>
    Private Sub Pf_StokList_Click(sender As Object, e As EventArgs) Handles Pf_StokList.Click

        Dim cDptOpe As New DevClassLib.ClassDepart
        Dim LastName As String = "Ng"
        Dim OrgCode As String
        For i As Integer = 0 To jpgFiles.Length - 1

            If CheckTbl(i) = 1 Then

                ' Looks up departments by the file name; "NG" means the floor has no department.
                If cDptOpe.DepartSelect(E_Config_Kbn.Kbn17, "", "", Get_FileName(jpgFiles(i))) = "NG" Then
                    MsgBox("「" & jpgFiles(i) & "」" & "の図面に部署はありません。" & vbNewLine & "部署の設定があるフロア図面を選択して下さい。")
                    LastName = "Ok"
                Else

                    ' The name has no directory part left, so sText(0) is the whole name, and the
                    ' block name is the text before its first dot.
                    Dim sText() As String = Get_FileName(jpgFiles(i)).Split("\")
                    Dim sBlockName As String = ""

                    Try
                        sBlockName = sText(0).Split(".")(0)
                    Catch ex As Exception
                    End Try

                    LastName = "Ok"
                    ' OrgCode is the first two characters of the first department code returned
                    ' for this floor.
                    OrgCode = Mid(cDptOpe.Back_Depart(0).M10_DepartCode, 1, 2)

                    If cDevStokList IsNot Nothing Then
                        cDevStokList.Close()
                        cDevStokList.Dispose()
                    End If
                    cDevStokList = New DevStokList(OrgCode, 0, sBlockName, "1")
                    cDevStokList.Show()

                End If
                Exit For
            End If
        Next

        If LastName = "Ng" Then
            MsgBox("フロア図面を選択して下さい。")
        End If

        cDptOpe = Nothing

    End Sub

    ''' <summary>
    ''' Replaces any open full-list window with a new one in "Stok" mode.
    ''' </summary>
    Private Sub Pf_StokAllList_Click(sender As Object, e As EventArgs) Handles Pf_StokAllList.Click

        If cDevArrangeAllList2 IsNot Nothing Then
            cDevArrangeAllList2.Close()
            cDevArrangeAllList2.Dispose()
        End If
        cDevArrangeAllList2 = New DevArrangeAllList2(0, "Stok", "")
        cDevArrangeAllList2.Show()

    End Sub

    ''' <summary>
    ''' Replaces any open total window with a new one.
    ''' </summary>
    Private Sub Pf_StokTotalList_Click(sender As Object, e As EventArgs) Handles Pf_StokTotalList.Click

        If cDevStokTotal IsNot Nothing Then
            cDevStokTotal.Close()
            cDevStokTotal.Dispose()
        End If
        cDevStokTotal = New DevStokTotal("")
        cDevStokTotal.Show()

    End Sub

End Class
