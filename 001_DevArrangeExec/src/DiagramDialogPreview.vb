' Shows the floor-plan JPEG files from a start folder as a strip of checkable thumbnails, and lets
' the user open one in a preview form, print or export the checked ones, or list the department
' diagrams linked to a chosen floor. Load reads defaults and config, lays out the panels, builds
' the floor strip and caches the list of diagram files. Label clicks store FloorIdx or DetailIdx
' first, and the context-menu handlers then use that index into jpgFiles or the parallel wDiagram
' arrays. Each time a plan is shown, printed or exported, the shared cDevArrangeFloorPreview
' reference is closed and replaced with a new preview form.
Imports System.Drawing.Imaging
Imports DevClassLib

Public Class DiagramDialogPreview

    ''' <summary>
    ''' Size of the primary screen's working area, read once when the form is constructed; it caps
    ''' the form width and sets the default placement on first load.
    ''' </summary>
    Private Sagyou_heigth As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Private Sagyou_width As Integer = Screen.PrimaryScreen.WorkingArea.Width
    ''' <summary>
    ''' Minimum height and width that ResizeEnd enforces.
    ''' </summary>
    Private Form_Height As Integer = 554
    Private Form_Width As Integer = 760
    ''' <summary>
    ''' New sets this to an empty string, and no other method here assigns it.
    ''' </summary>
    Public RetPath As String
    Private StartDir As String
    ''' <summary>
    ''' Full paths under StartDir that match "*.jp*". Index i is the TabIndex of the i-th panel's
    ''' checkbox and label, and also the slot CheckTbl(i).
    ''' </summary>
    Private jpgFiles() As String
    ''' <summary>
    ''' Files in the DiagramPath folder; Detail_Disp uses them only to check that a department
    ''' diagram path exists.
    ''' </summary>
    Private jpgFilesDetail() As String
    Private FilePath As String
    Private FloorIdx As Integer
    Private DetailIdx As Integer
    ''' <summary>
    ''' Holds 1 for a checked floor thumbnail and 0 otherwise, indexed like jpgFiles.
    ''' </summary>
    Private CheckTbl() As Integer

    Private wDepart_Cnt As Short
    Private wDevArrange_Cnt As Short
    ''' <summary>
    ''' wDiagram, wDiagramDepartCD and wDiagramDepart are parallel arrays filled by
    ''' DepartDiagramName, with wDiagram_Cnt entries.
    ''' </summary>
    Private wDiagram() As String
    Private wDiagram_Cnt As Short
    Private wDiagramDepartCD() As String
    Private wDiagramDepart() As String

    Dim p_Width As Integer 'フォームの表示幅
    Dim p_Height As Integer

    ''' <summary>
    ''' Fixed height of the floor strip; the panels inside are 230 high, which leaves room for the
    ''' horizontal scroll bar.
    ''' </summary>
    Const flp_Height As Integer = 256 + 4
    Const flp_ImageHeight As Integer = 160
    Const flp_Imagewidth As Integer = 200
    ''' <summary>
    ''' Each floor panel (240x230) holds a checkbox and a 230x195 label that carries a thumbnail
    ''' fitted into 200x160.
    ''' </summary>
    Const flp_PanelHeight = 230
    Const flp_Panelwidth = 240
    Const flp_LblHeight As Integer = 195
    Const flp_Lblwidth As Integer = 230

    '=====================================================================
    Public Sub New(Optional ByVal ParaDir As String = "")
        InitializeComponent()

        ' An empty ParaDir makes Load fall back to the configured default folder.
        StartDir = ParaDir
        RetPath = ""

    End Sub
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        'デフォルト値の読込
        Dim aClassCommon As New ClassCommon

        Cursor.Current = Cursors.WaitCursor

        ' The form stays hidden while it is placed and filled; Floor_Disp shows it again as
        ' thumbnails arrive.
        Me.Visible = False
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.Text = "フロア図面(Preview)選択"

        aClassCommon.All_load(Me, TxtDir)
        ' A position of (-1,-1) after All_load means there is no saved placement, so the form goes
        ' just under cMenu at the full working width. For example, a working height of 1040 and a
        ' Top of 100 give 1040-100-260+25 = 705.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = cMenu.Top + cMenu.Height - 40
            Me.Left = 2
            Me.Width = Sagyou_width - 2
            Me.Height = Sagyou_heigth - Me.Top - flp_Height + 25
        End If


        ' Select_Config_Floor always leaves M90_yobi9 non-blank; its first "|" field is used as a
        ' color name, and any exception from converting or assigning it is ignored, so the
        ' designer color stays.
        Select_Config_Floor()
        Try
            Me.BackColor = Color.FromName(GetTargetSplitData(0, DevArrangeFloor_config(0).M90_yobi9, "|"))
        Catch ex As Exception
        End Try

        ' With no folder passed in, the start folder is the configured document root joined with
        ' the JPEG sub-path.
        If Trim(StartDir) = "" Then
            StartDir = aClassCommon.Get_Default("資料先Path") & aClassCommon.Get_Default("JpegPath")
        End If

        '初期設定
        Frm_InitialConfig()

        '一覧
        Floor_Disp()

        Dim wPath As String
        wPath = aClassCommon.Get_Default("資料先Path") & aClassCommon.Get_Default("DiagramPath")
        ' Cached once here, so diagram files added later are not seen until the form is loaded
        ' again.
        jpgFilesDetail = System.IO.Directory.GetFiles(wPath, "*.jp*")

        aClassCommon = Nothing

        Me.Visible = True
        Cursor.Current = Cursors.Default


    End Sub
    ''' <summary>
    ''' Lays out the button panel at the top right, the floor strip at a fixed height below it, and
    ''' the detail list filling the rest; Load and ResizeEnd call it.
    ''' </summary>
    Private Sub Frm_InitialConfig()


        '初期設定
        If Me.Width > Sagyou_width Then
            Me.Width = Sagyou_width - 2
        End If

        ' In tablet mode only the Close button stays; it moves to the left edge, and the button
        ' panel shrinks to fit it.
        If AppExecMode.Contains("Tablet") Then
            Pf_Print.Hide()
            Pf_JpegOutput.Hide()
            Pf_Close.Left = 2
            Panel_button.Width = Pf_Close.Width + 8
        End If

        ' The right margin also subtracts the scroll bar thumb width plus 5 pixels, so the buttons
        ' stay clear of the window edge.
        Panel_button.Left = Me.Width - Panel_button.Width - SystemInformation.HorizontalScrollBarThumbWidth - 5
        Panel_button.Top = 2

        flpDialogList.Top = Panel_button.Bottom + 5
        flpDialogList.Left = 2
        flpDialogList.Height = flp_Height
        flpDialogList.Width = Me.Width - 25

        flpDetailList.Top = flpDialogList.Bottom + 5
        flpDetailList.Left = flpDialogList.Left
        ' The detail list takes the remaining height. For example, a form height of 800 and a top
        ' of 300 give 800-300-45 = 455.
        flpDetailList.Height = Me.Height - flpDetailList.Top - 45
        flpDetailList.Width = flpDialogList.Width

    End Sub
    ''' <summary>
    ''' Clamps the form to at least 760x554 and then reruns the layout; the thumbnails already added
    ''' are moved with their containers, not rebuilt.
    ''' </summary>
    Private Sub DiagramDialog_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        Cursor.Current = Cursors.WaitCursor
        '初期設定値以下にならない
        If Me.Height < Form_Height Then
            Me.Height = Form_Height
        End If
        If Me.Width < Form_Width Then
            Me.Width = Form_Width
        End If

        Frm_InitialConfig()


        Cursor.Current = Cursors.Default


    End Sub
    ''' <summary>
    ''' Builds one panel per floor file. The source image is disposed as soon as its thumbnail
    ''' exists, and each panel's checkbox and label get TabIndex = i so the handlers can map back to
    ''' jpgFiles(i).
    ''' </summary>
    Private Sub Floor_Disp()
        flpDialogList.FlowDirection = System.Windows.Forms.FlowDirection.LeftToRight
        flpDialogList.AutoScroll = True
        flpDialogList.WrapContents = False

        Dim Sagyou_Imgwidth As Integer = flp_Imagewidth
        Dim Sagyou_Imgheight As Integer = flp_ImageHeight

        Dim wPath As String
        wPath = StartDir
        jpgFiles = System.IO.Directory.GetFiles(wPath, "*.jp*")
        ' The upper bound is Length, so the array holds Length+1 slots; the loops use only 0 to
        ' Length-1.
        ReDim CheckTbl(jpgFiles.Length)

        For i As Integer = 0 To jpgFiles.Length - 1

            Dim Img As System.Drawing.Image = CreateImage(jpgFiles(i))

            '縮小画像作成
            Dim thumbnail As Image = createThumbnail(Img, Sagyou_Imgwidth, Sagyou_Imgheight)
            Img.Dispose()

            Dim Panel1 As New Panel
            Dim Lb1 As New Label
            Dim Chk1 As New CheckBox

            'パネルを作る
            Panel1 = New Panel
            Panel1.BackColor = Color.White
            Panel1.BorderStyle = BorderStyle.FixedSingle
            Panel1.Size = New Size(flp_Panelwidth, flp_PanelHeight)
            Panel1.Margin = New Padding(1, 1, 1, 1)
            Panel1.TabIndex = i

            Chk1 = New CheckBox
            ' Positions are relative to the new panel, whose Top and Left are still 0, so the
            ' checkbox sits at x = 240/2 = 120, y = 2, and the label sits just under it at x = 4.
            Chk1.Top = Panel1.Top + 2
            Chk1.Left = Panel1.Left + Panel1.Width / 2
            Chk1.TabIndex = i
            Panel1.Controls.Add(Chk1)
            Lb1 = New Label
            Lb1.Top = Chk1.Top + Chk1.Height
            Lb1.Left = Panel1.Left + 4
            Lb1.Image = thumbnail
            Lb1.Text = Get_FileName(jpgFiles(i))
            Lb1.TextAlign = ContentAlignment.BottomCenter
            Lb1.Size = New Size(flp_Lblwidth, flp_LblHeight)
            Lb1.BorderStyle = BorderStyle.None
            Lb1.TabIndex = i
            Lb1.BackColor = Color.Honeydew
            Panel1.Controls.Add(Lb1)

            ' All three handlers read the sender's TabIndex to learn which file was hit.
            AddHandler Lb1.Click, AddressOf Lbl_Dialog_Click
            AddHandler Chk1.CheckedChanged, AddressOf Check_CheckedChanged
            AddHandler Lb1.DoubleClick, AddressOf Lbl_Dialog_DoubleClick
            flpDialogList.Controls.Add(Panel1)
            CheckTbl(i) = 0

            ' Showing and repainting after each thumbnail makes the form visible during Load and
            ' lets the strip fill in while files are read.
            Me.Show()
            Me.Refresh()
        Next
    End Sub
    ''' <summary>
    ''' Returns a new w x h bitmap with a white background and the image scaled to fit, keeping its
    ''' aspect ratio and centered; the caller owns the returned bitmap.
    ''' </summary>
    Public Function createThumbnail(ByVal image As Image, ByVal w As Integer, ByVal h As Integer) _
        As Image

        ' 作成するBitmapの幅と高さの設定
        Dim dst As Bitmap = New Bitmap(w, h)
        ' Graphicsオブジェクトの作成
        Dim g As Graphics = Graphics.FromImage(dst)

        ' 作成するbitmapを白で塗りつぶす
        g.FillRectangle(New SolidBrush(Color.White), 0, 0, w, h)

        ' 縮小率の計算
        Dim rw As Double = CDbl(w) / CDbl(image.Width)
        Dim rh As Double = CDbl(h) / CDbl(image.Height)

        ' The smaller ratio makes both sides fit. For example, 1600x900 into 200x160 gives rw =
        ' 0.125 and rh ≈ 0.178, so r = 0.125 and the scaled size is 200x112, because CInt rounds
        ' 112.5 to the even number.
        Dim r As Double = Math.Min(rw, rh)

        ' 画像の幅と高さを縮小率にあわせて変更
        Dim scaledW As Integer = CInt(image.Width * r)
        Dim scaledH As Integer = CInt(image.Height * r)
        ' 描画位置
        Dim x As Integer = (w - scaledW) \ 2
        ' Centering offsets; in the example above, x = 0 and y = (160-112)\2 = 24, and the image
        ' is drawn 3 pixels smaller on each side, at 197x109.
        Dim y As Integer = (h - scaledH) \ 2
        ' 縮小画像の描画
        g.DrawImage(image, x, y, scaledW - 3, scaledH - 3)

        g.Dispose()

        Return dst
    End Function

    ''' <summary>
    ''' Returns the text after the last system directory separator, or the whole string if there is
    ''' none; for example, "D:\plans\3F.jpg" gives "3F.jpg" on Windows.
    ''' </summary>
    Public Function Get_FileName(ByVal PassName As String) As String
        Dim wFN As String = ""

        Dim strPostfix As Char = System.IO.Path.DirectorySeparatorChar
        Dim strArray As String()
        strArray = PassName.Split(strPostfix)

        wFN = strArray(UBound(strArray))

        Return wFN
    End Function
    ''' <summary>
    ''' Menu items are told apart by their displayed text, so renaming an item in the designer
    ''' breaks its case here.
    ''' </summary>
    Private Sub ContextMenuStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked

        Me.ContextMenuStrip1.Visible = False
        Me.ContextMenuStrip1.Close()
        Me.ContextMenuStrip2.Close()

        Dim wDiagramName As String = e.ClickedItem.Text
        Select Case wDiagramName
            Case "フロア図面"
                If AppExecMode.Contains("Tablet") Then
                    ShowMessagePanel("画面作成中です。しばらくお待ちください。")
                End If
                ' Any open preview is closed through its own Close button first. The second check
                ' covers the case where the handler run by PerformClick has already cleared the
                ' shared reference.
                If Not cDevArrangeFloorPreview Is Nothing Then
                    cDevArrangeFloorPreview.Pf_Close.PerformClick()
                    If Not cDevArrangeFloorPreview Is Nothing Then
                        cDevArrangeFloorPreview.Close()
                        cDevArrangeFloorPreview.Dispose()
                    End If
                End If
                ' FloorIdx was set by the label click that opened this menu. Setting TopMost and
                ' then clearing it brings the new preview to the front without pinning it there.
                cDevArrangeFloorPreview = New DevArrangeFloorPreview("", "", jpgFiles(FloorIdx), "")
                cDevArrangeFloorPreview.TopMost = True
                cDevArrangeFloorPreview.Show()
                cDevArrangeFloorPreview.TopMost = False


            Case "部署図面"
                'フロアに紐づいた部署図面検索
                FilePath = jpgFiles(FloorIdx)
                Dim wFloorDiagramName As String = Get_FileName(FilePath)
                DepartDiagramName(wFloorDiagramName)

                ' Disposing a control removes it from its parent, so Count falls on every pass;
                ' each label's thumbnail is captured first, so it can be disposed as well.
                Do While flpDetailList.Controls.Count > 0
                    Dim wOld As Control = flpDetailList.Controls(0)
                    Dim wOldImg As Image = Nothing
                    If TypeOf wOld Is Label Then wOldImg = DirectCast(wOld, Label).Image
                    wOld.Dispose()
                    If wOldImg IsNot Nothing Then wOldImg.Dispose()
                Loop
                flpDetailList.Controls.Clear()
                ' A count of zero, meaning no department record names this floor file, gives a
                ' message instead of an empty list.
                If wDiagram_Cnt > 0 Then
                    Detail_Disp()
                Else
                    MsgBox("選択されたフロア図面に関連する図面は見つかりませんでした。")
                End If


        End Select

    End Sub

    Private Sub ContextMenuStrip2_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip2.ItemClicked
        Me.ContextMenuStrip2.Visible = False
        Me.ContextMenuStrip1.Close()
        Me.ContextMenuStrip2.Close()

        Dim wDiagramName As String = e.ClickedItem.Text
        Select Case wDiagramName
            ' Reuses the open DevArrange form if there is one, then shows the department at
            ' DetailIdx using the parallel code and name arrays.
            Case "端末配置"
                If cDevArrange Is Nothing Then
                    cDevArrange = New DevArrange(cDevArrange.UserCode, "DevArrange")
                    cDevArrange.Show()
                Else
                    cDevArrange.Show()
                End If
                cDevArrange.Diagram_Dsp(wDiagramDepartCD(DetailIdx), wDiagramDepart(DetailIdx), "")

            Case "フロア図面（仮）"

        End Select

    End Sub
    ''' <summary>
    ''' The checkbox's TabIndex equals the index of its file, so the matching CheckTbl slot is
    ''' flipped.
    ''' </summary>
    Private Sub Check_CheckedChanged(sender As Object, e As EventArgs)
        Dim wChk As CheckBox

        wChk = sender
        If wChk.Checked Then
            CheckTbl(wChk.TabIndex) = 1
        Else
            CheckTbl(wChk.TabIndex) = 0
        End If
    End Sub
    ''' <summary>
    ''' The index is stored on any button press; only a right click opens the floor menu at the
    ''' cursor, and that menu's handler then reads FloorIdx.
    ''' </summary>
    Private Sub Lbl_Dialog_Click(sender As Object, e As MouseEventArgs)
        Dim wLbl As Label

        wLbl = sender

        FloorIdx = wLbl.TabIndex

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim posi As Point = Cursor.Position
            ContextMenuStrip1.Show(posi)
        End If

    End Sub
    ''' <summary>
    ''' A left double-click does the same as the "フロア図面" menu item and opens the floor in a fresh
    ''' preview.
    ''' </summary>
    Private Sub Lbl_Dialog_DoubleClick(sender As Object, e As MouseEventArgs)
        Dim wLbl As Label

        wLbl = sender


        FloorIdx = wLbl.TabIndex
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If AppExecMode.Contains("Tablet") Then
                ShowMessagePanel("画面作成中です。しばらくお待ちください。")
            End If
            If Not cDevArrangeFloorPreview Is Nothing Then
                cDevArrangeFloorPreview.Pf_Close.PerformClick()
                If Not cDevArrangeFloorPreview Is Nothing Then
                    cDevArrangeFloorPreview.Close()
                    cDevArrangeFloorPreview.Dispose()
                End If
            End If
            cDevArrangeFloorPreview = New DevArrangeFloorPreview("", "", jpgFiles(FloorIdx), "")
            cDevArrangeFloorPreview.TopMost = True
            cDevArrangeFloorPreview.Show()
            cDevArrangeFloorPreview.TopMost = False

        End If

    End Sub
    Private Sub Lbl_Detail_Click(sender As Object, e As MouseEventArgs)
        Dim wLbl As Label

        wLbl = sender

        ' TabIndex is the position in the wDiagram arrays, so DetailIdx stays aligned with them
        ' even when missing diagrams were skipped.
        DetailIdx = wLbl.TabIndex

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim posi As Point = Cursor.Position
            ContextMenuStrip2.Show(posi)
        End If
    End Sub
    Private Sub Lbl_Detail_DoubleClick(sender As Object, e As MouseEventArgs)
        Dim wLbl As Label

        wLbl = sender


        DetailIdx = wLbl.TabIndex
        ' Same action as the "端末配置" item in ContextMenuStrip2.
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
        Dim aClassCommon As New ClassCommon
        ' All_UNload receives the current StartDir along with the form before it closes; the
        ' shared cDiagramDialogPreview reference is then cleared.
        aClassCommon.All_UNload(Me, "Close", "", StartDir, 0, 0, 0, 0, 0, 0, "")

        Me.Close()
        cDiagramDialogPreview = Nothing


    End Sub
    ''' <summary>
    ''' For each checked floor, after confirmation, a preview form in "DiagramDialog" mode is opened
    ''' and the save dialog is shown. The actual writing happens in the FileOk handler while
    ''' ShowDialog is running, and the preview is closed again before the next file.
    ''' </summary>
    Private Sub Pf_JpegOutput_Click(sender As Object, e As EventArgs) Handles Pf_JpegOutput.Click
        Dim aClassCommon As New ClassCommon
        Dim wResult As DialogResult

        For i As Integer = 0 To jpgFiles.Length - 1
            If CheckTbl(i) = 1 Then
                wResult = MessageBox.Show(Get_FileName(jpgFiles(i)) & "を出力します。",
                      "処理確認",
                      MessageBoxButtons.OKCancel,
                      MessageBoxIcon.None)

                If wResult = System.Windows.Forms.DialogResult.OK Then

                    If Not cDevArrangeFloorPreview Is Nothing Then
                        cDevArrangeFloorPreview.Close()
                        cDevArrangeFloorPreview.Dispose()
                    End If

                    cDevArrangeFloorPreview = New DevArrangeFloorPreview("", "", jpgFiles(i), "DiagramDialog")
                    cDevArrangeFloorPreview.Show()
                    CreateImage(jpgFiles(i)).Dispose()


                    'Jpegファイル保存
                    Dim wArray() As String = jpgFiles(i).Split("\")
                    ' The suggested name is the part before the first "." of the file name,
                    ' followed by "-フロア図面"; for example, "3F.plan.jpg" gives "3F-フロア図面". The path
                    ' is split on "\" here, not on the system separator.
                    Dim wMax As Integer = wArray.Length
                    Dim wJpeg() As String = wArray(wMax - 1).Split(".")

                    Dim wPath As String = ""
                    SaveFileDialog1.Title = "PNG,TIF,JPEGファイルの保存"
                    wPath = aClassCommon.Get_Default("資料先Path") & aClassCommon.Get_Default("JpegOutPath")
                    ' GetFullPath turns a relative configured path into an absolute one, based on
                    ' the current directory.
                    SaveFileDialog1.InitialDirectory = System.IO.Path.GetFullPath(wPath)
                    SaveFileDialog1.FileName = wJpeg(0) & "-" & "フロア図面"
                    SaveFileDialog1.AddExtension = True
                    SaveFileDialog1.Filter = "PNG,TIF,JPEGファイル(*.png;*.tif;*.jpg;*.jpeg)|*.png;*.tif;*.jpg;*.jpeg"
                    SaveFileDialog1.RestoreDirectory = True
                    SaveFileDialog1.CreatePrompt = False
                    SaveFileDialog1.OverwritePrompt = True
                    SaveFileDialog1.ShowDialog()
                    SaveFileDialog1.Dispose()

                    '保存したファイルを開く
                    Try
                        ' Opens the file name left in the dialog with its associated program; any
                        ' exception is ignored.
                        System.Diagnostics.Process.Start(SaveFileDialog1.FileName)
                    Catch ex As Exception
                    End Try

                    cDevArrangeFloorPreview.Close()
                    cDevArrangeFloorPreview.Dispose()


                End If

            End If
        Next
        aClassCommon = Nothing

    End Sub
    ''' <summary>
    ''' The file is encoded in the format of the chosen extension, JPEG at quality 100.
    ''' </summary>
    Private Sub SaveFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        'Jpegファイルに出力
        ' quality: 0～100の間
        Dim quality As Long = 100

        ' 現在パソコンにインストールされているイメージコーデックの中から、
        ' JPEG を表すイメージコーデックを探す
        Dim myImageCodecInfo As ImageCodecInfo = Nothing
        ' Takes the first installed encoder whose format is JPEG; if none is found, Nothing is
        ' passed on to SaveImageAs.
        For Each ici As ImageCodecInfo In ImageCodecInfo.GetImageEncoders()
            If ici.FormatID = ImageFormat.Jpeg.Guid Then
                myImageCodecInfo = ici
                Exit For
            End If
        Next ici

        ' EncoderParameters を作成
        ' Encoder に指定した値を設定
        Dim myEncoderParameter As New EncoderParameter(Encoder.Quality, quality)
        ' A single-entry parameter set carrying quality 100 as a Long.
        Dim myEncoderParameters As New EncoderParameters(1)
        myEncoderParameters.Param(0) = myEncoderParameter

        ' SaveControlImage on the preview's split picture box runs first, and MyImage is then
        ' handed to SaveImageAs with the path the user chose.
        cDevArrangeFloorPreview.SaveControlImage(cDevArrangeFloorPreview.PictureBox_Split)
        SaveImageAs(cDevArrangeFloorPreview.MyImage, SaveFileDialog1.FileName, myImageCodecInfo, myEncoderParameters)

    End Sub

    ''' <summary>
    ''' Mirrors the export loop: after confirmation, each checked floor gets a fresh preview that is
    ''' shown, runs Perform_Shown, captures its split picture box, prints through Image_PrintSize,
    ''' and is closed before the next file.
    ''' </summary>
    Private Sub Pf_Print_Click(sender As Object, e As EventArgs) Handles Pf_Print.Click
        Dim wResult As DialogResult

        For i As Integer = 0 To jpgFiles.Length - 1
            If CheckTbl(i) = 1 Then
                wResult = MessageBox.Show(Get_FileName(jpgFiles(i)) & "を印刷します。",
                      "処理確認",
                      MessageBoxButtons.OKCancel,
                      MessageBoxIcon.None)

                If wResult = System.Windows.Forms.DialogResult.OK Then

                    If Not cDevArrangeFloorPreview Is Nothing Then
                        cDevArrangeFloorPreview.Close()
                        cDevArrangeFloorPreview.Dispose()
                    End If

                    cDevArrangeFloorPreview = New DevArrangeFloorPreview("", "", jpgFiles(i), "DiagramDialog")
                    cDevArrangeFloorPreview.Show()

                    cDevArrangeFloorPreview.Perform_Shown()

                    cDevArrangeFloorPreview.SaveControlImage(cDevArrangeFloorPreview.PictureBox_Split)
                    cDevArrangeFloorPreview.Image_PrintSize(cDevArrangeFloorPreview.PictureBox_Split)

                    cDevArrangeFloorPreview.Close()
                    cDevArrangeFloorPreview.Dispose()

                End If

            End If
        Next

    End Sub
    ''' <summary>
    ''' Loads the departments and keeps only those with a non-blank M10_yobi1, packed to the front
    ''' of wDepart. wDepart_Cnt ends as the last kept index, or -1 when the query fails or nothing
    ''' is kept.
    ''' </summary>
    Private Sub DataIn()

        '============================================================
        '                  データ入力
        '============================================================
        Dim aClassDepart As New ClassDepart
        Dim ret As String
        Dim i As Integer
        Dim j As Integer

        wDepart_Cnt = -1

        ret = aClassDepart.DepartSelect(10, "")

        '　検索処理
        j = 0
        If ret = "OK" Then
            ' GetDepart_Cnt is used as the last index. For example, a value of 4 reads 5 records;
            ' if 2 of them have a blank M10_yobi1, then j = 3 and wDepart_Cnt = 2.
            wDepart_Cnt = aClassDepart.GetDepart_Cnt()
            ReDim wDepart(wDepart_Cnt)
            For i = 0 To wDepart_Cnt
                If Not aClassDepart.Get_Back_Depart(i).M10_yobi1.Trim = "" Then
                    wDepart(j) = aClassDepart.Get_Back_Depart(i)
                    j += 1
                End If
            Next
            wDepart_Cnt = j - 1
        End If
        aClassDepart = Nothing

    End Sub
    ''' <summary>
    ''' Refills the parallel diagram arrays with every department whose last "|" field of M10_yobi5
    ''' equals the floor file name once both are trimmed; for example, "A|B|3F.jpg" matches
    ''' "3F.jpg".
    ''' </summary>
    Private Sub DepartDiagramName(ByVal FloorDiagramName As String)
        DataIn()

        ' An upper bound of -1 gives zero-length arrays, so an earlier floor's matches are never
        ' carried over.
        ReDim wDiagram(-1)
        ReDim wDiagramDepartCD(-1)
        ReDim wDiagramDepart(-1)
        wDiagram_Cnt = 0

        Dim Temp() As String
        For i As Integer = 0 To wDepart_Cnt
            Temp = wDepart(i).M10_yobi5.Split("|")
            If Trim(Temp(Temp.Length - 1)) = Trim(FloorDiagramName) Then
                ReDim Preserve wDiagram(wDiagram_Cnt)
                ReDim Preserve wDiagramDepartCD(wDiagram_Cnt)
                ReDim Preserve wDiagramDepart(wDiagram_Cnt)

                ' Only the first "|" field of M10_DiagramAddress is kept as the diagram path.
                Temp = wDepart(i).M10_DiagramAddress.Split("|")
                wDiagram(wDiagram_Cnt) = Temp(0)
                wDiagramDepartCD(wDiagram_Cnt) = wDepart(i).M10_DepartCode
                wDiagramDepart(wDiagram_Cnt) = wDepart(i).M10_DepartName
                wDiagram_Cnt += 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adds one label per diagram whose path appears in the cached diagram file list, with layout
    ''' suspended and the list hidden so it is redrawn once. Each missing path produces its own
    ''' message box.
    ''' </summary>
    Private Sub Detail_Disp()

        flpDetailList.Visible = False

        flpDetailList.FlowDirection = System.Windows.Forms.FlowDirection.LeftToRight
        flpDetailList.AutoScroll = True
        flpDetailList.WrapContents = True
        flpDetailList.SuspendLayout()

        Dim Sagyou_Imgwidth As Integer = flp_Imagewidth
        Dim Sagyou_Imgheight As Integer = flp_ImageHeight
        Dim DiagramEx As String = "NG"

        Dim wPath As String
        wPath = StartDir

        For i As Integer = 0 To wDiagram_Cnt - 1

            DiagramEx = "NG"
            For j As Integer = 0 To jpgFilesDetail.Length - 1
                ' The match compares whole trimmed paths. The first field of M10_DiagramAddress is
                ' stored with "\" and read with the system's separator, as GetFiles returns paths.
                If Trim(wDiagram(i)).Replace("\"c, IO.Path.DirectorySeparatorChar) = Trim(jpgFilesDetail(j)) Then
                    DiagramEx = "OK"
                    Exit For
                End If
            Next

            If DiagramEx = "OK" Then

                ' The image is loaded from the stored path as written, not the separator-adjusted
                ' form used for the match above.
                Dim Img As System.Drawing.Image = CreateImage(wDiagram(i))

                '縮小画像作成
                Dim thumbnail As Image = createThumbnail(Img, Sagyou_Imgwidth, Sagyou_Imgheight)
                Img.Dispose()

                Dim Lb2 As New Label
                Lb2.Image = thumbnail
                Lb2.Text = wDiagramDepart(i)
                Lb2.TextAlign = ContentAlignment.BottomCenter
                Lb2.Size = New Size(flp_Lblwidth, flp_LblHeight)
                Lb2.BorderStyle = BorderStyle.FixedSingle
                ' TabIndex keeps the array position i, not the label's position in the list,
                ' because missing diagrams add no label.
                Lb2.TabIndex = i
                Lb2.BackColor = Color.LightCyan
                AddHandler Lb2.Click, AddressOf Lbl_Detail_Click
                AddHandler Lb2.DoubleClick, AddressOf Lbl_Detail_DoubleClick
                flpDetailList.Controls.Add(Lb2)
            Else
                MsgBox("図面が見つかりませんでした。" & vbCrLf & " パス名:" & wDiagram(i), , Me.Name)
            End If
        Next

        flpDetailList.ResumeLayout()
        flpDetailList.Visible = True
    End Sub
    Private Sub Select_Config_Floor(Optional ByVal w_diviceChange As String = "")
        ' Resets the shared config array to a single slot.
        ReDim DevArrangeFloor_config(0)
        Dim aClass As New ClassConfig
        aClass.KeyD_Config.M90_configname = "DevArrangeFloor"
        If aClass.ConfigSelect(15, aClass.KeyD_Config, w_diviceChange) = "NG" Then
            DevArrangeFloor_config(0).M90_yobi9 = ""
        Else
            DevArrangeFloor_config(0) = aClass.Get_Back_Config(0)
        End If
        ' A failed query or a blank value falls back to "Lime|Cyan|LightGreen", so Load's
        ' first-field lookup always has a color name.
        If DevArrangeFloor_config(0).M90_yobi9.Trim = "" Then
            DevArrangeFloor_config(0).M90_yobi9 = "Lime|Cyan|LightGreen"
        End If
    End Sub
    ''' <summary>
    ''' Returns the field at targetIndex, or an empty string when the index is past the end or any
    ''' exception occurs; for example, index 0 of "Lime|Cyan" gives "Lime", and index 5 gives "".
    ''' </summary>
    Private Function GetTargetSplitData(ByVal targetIndex As Integer, ByVal srcString As String, Optional delimiter As String = "|") As String
        Dim wComp As String = ""
        Try
            Dim aryTemp As String() = srcString.Split(delimiter)
            Dim Tmax As Integer = aryTemp.Length
            If targetIndex < Tmax Then
                wComp = aryTemp(targetIndex)
            End If
        Catch ex As Exception
        End Try
        Return wComp
    End Function
    Public Shared Function CreateImage(ByVal filename As String) As Image
        Dim image As Image
        ' Reading all bytes first releases the file at once. The MemoryStream is left open because
        ' a GDI+ image created from a stream needs that stream for its whole lifetime.
        Dim fs As New System.IO.MemoryStream(System.IO.File.ReadAllBytes(filename))
        image = Image.FromStream(fs)

        Return image
    End Function
    ''' <summary>
    ''' Places the message panel at the cursor and keeps it at least 10 pixels inside the client
    ''' area. For example, with a client width of 1000, a panel width of 300 and the cursor at x =
    ''' 900, Left becomes 690. Refresh paints the text before the slow preview creation that
    ''' follows.
    ''' </summary>
    Private Sub ShowMessagePanel(ByVal msg As String)

        LblMsg.Text = msg

        PnlMsg.Location = Me.PointToClient(Cursor.Position)
        If PnlMsg.Right > Me.ClientRectangle.Width - 10 Then
            PnlMsg.Left = Me.ClientRectangle.Width - PnlMsg.Width - 10
        End If
        If PnlMsg.Bottom > Me.ClientRectangle.Height - 10 Then
            PnlMsg.Top = Me.ClientRectangle.Height - PnlMsg.Height - 10
        End If

        PnlMsg.Show()
        PnlMsg.BringToFront()
        LblMsg.Refresh()

    End Sub
    ''' <summary>
    ''' Other forms call this with "ClearMessage" to hide the message panel; any other command is
    ''' ignored, and senderName, sendValue and sendOption are not read here.
    ''' </summary>
    Public Sub NotifyProcess(ByVal senderName As String,
                             ByVal sendCommand As String,
                             Optional ByVal sendValue As Integer = -1,
                             Optional ByVal sendOption As String = "")

        Select Case sendCommand
            Case "ClearMessage"
                LblMsg.Text = ""
                PnlMsg.Hide()
        End Select

    End Sub

    ''' <summary>
    ''' Clicking the form background also dismisses the message panel.
    ''' </summary>
    Private Sub Me_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        PnlMsg.Hide()
    End Sub


End Class
