Imports DevClassLib

Partial Public Class DevStokFloorPreview
    Inherits System.Windows.Forms.Form

    Public PlotInfo As PlotInfo_Type                '資産番号入力・プロット中のアイコン
    Private PlotRemarksInfo As PlotInfo_Type        'コメント操作中のアイコン
    Private ScanInfo As ScanInfo_Type               'スキャンした資産番号の検索結果
    ''' <summary>
    ''' Copied from MainProc in Me_Load. Entry 0 gives the colour name (yobi1) and line width
    ''' (yobi2) that Icon_Disp uses to frame icons already counted in stocktaking.
    ''' </summary>
    Private DevArrangeFloor_config() As ClassConfig.TYPE_Config
    ''' <summary>
    ''' Shape_Save checks this flag, so shapes rebuilt by Shape_Load are not written back to the
    ''' room master while they are being loaded.
    ''' </summary>
    Private Shape_Loading As Boolean                '保存済み図形の読込中（保存しない）
    Friend WithEvents pf_search As New Button With {.Text = "端末一覧", .Bounds = New Rectangle(160, 3, 75, 29)}
    Friend WithEvents Pf_Floor As New Button With {.Text = "フロア図面", .Bounds = New Rectangle(240, 3, 75, 29)}

    ''' <summary>
    ''' 棚卸チェック画面を開く。ParaDiagramName はフロア図面（画像ファイル）、ParaProc は呼出し元
    ''' （"DiagramDialog" は出力・印刷用）、ParaUser は利用者（"コード：名前"）。
    ''' </summary>
    Public Sub New(ByVal ParaArrangeCode As String, ByVal ParaDevChange As String, ByVal ParaDiagramName As String,
                   ByVal ParaProc As String, Optional ByVal ParaUser As String = "")
        ' Must be "On" before InitializeComponent. Setting designer defaults can raise events such
        ' as Cmb_DispScaling's, and those handlers return early while this is "On". Me_Load sets
        ' it to "Off" as its last step.
        FLoad_sw = "On"                         'InitializeComponent の既定値で選択の処理が動かないように
        InitializeComponent()
        Controls.AddRange({pf_search, Pf_Floor})
        '棚卸管理は試用版（架空の施設）では使えない（DevStokTotal の試用版制御と同じ施設名で判定）
        Dim wDepartInfo As New ClassConfig
        wDepartInfo.KeyD_Config.M90_configname = "DepartInfo"
        ' The result of ConfigSelect is not checked; entry 0 is read either way.
        wDepartInfo.ConfigSelect(19, wDepartInfo.KeyD_Config, "")
        ' R_StokSyori becomes "" when the facility name in yobi1 equals 架空の施設, and "On" otherwise.
        R_StokSyori = If(wDepartInfo.Get_Back_Config(0).M90_yobi1 = "架空の施設", "", "On")
        R_ParaArrangeCode = ParaArrangeCode
        R_ParaDevChange = ParaDevChange
        ' Uses backslashes throughout, so Me_Load can split the path on "\" to get the diagram
        ' file name.
        R_ParaDiagramName = ParaDiagramName.Replace(IO.Path.DirectorySeparatorChar, "\"c)
        strRetPath = R_ParaDiagramName
        R_Proc = ParaProc
        ' Splits on the full-width colon. For example, "A01：Name" gives code "A01" and name
        ' "Name". An empty ParaUser gives one empty element, so both values end up "".
        Dim wUser() As String = Split(ParaUser, "：")
        RUserCode = wUser(0)
        RUserName = If(wUser.Length > 1, wUser(1), "")
        lobjDevice = New ADODB.Recordset
        lobjRoom = New ADODB.Recordset
        lobjConfig = New ADODB.Recordset
    End Sub

    ''' <summary>図面、部署枠、ルーム、アイコン、コメント、図形をデータベースから表示する</summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Cursor.Current = Cursors.WaitCursor
        Sagyou_heigth = Screen.PrimaryScreen.WorkingArea.Height
        Sagyou_width = Screen.PrimaryScreen.WorkingArea.Width
        Floor_ConfigLoad()
        DevArrangeFloor_config = MainProc.DevArrangeFloor_config
        ' Stored as last indexes (length minus 1), for loops that run 0 To the value.
        Icon_config_Cnt = Icon_config.Length - 1
        Icon_config_Cnt2 = Icon_config2.Length - 1

        Dim wRemarks As String = ""
        Dim cCom As New ClassCommon
        ' All_load restores the saved window position and returns the saved "name|value|…" string
        ' in wRemarks.
        cCom.All_load(Me, TextBox2, "", "", "", "", 0, 0, 0, 0, 0, 0, wRemarks)
        ' Top and Left both -1 means no position was saved. The form then sits just under the menu
        ' window, spans the working-area width minus 4 pixels and fills the height down to the
        ' bottom.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = cMenu.Top + cMenu.Height - 40
            Me.Left = 2
            Me.Width = Sagyou_width - 4
            Me.Height = Sagyou_heigth - Me.Top
        End If
        ' 保存値は Local_Unload の「名前|値|…」
        Dim wSave() As String = Split(wRemarks, "|")
        ' The diagram's matrix values from Diagram_config are the defaults. A save string with
        ' more than 18 fields, so index 18 exists, overrides them from fields 11 to 14 and the
        ' code-display choice from field 16.
        R_MATRIX00 = Diagram_config(0).M90_yobi34 : R_MATRIX11 = Diagram_config(0).M90_yobi35
        R_MATRIX22 = Diagram_config(0).M90_yobi36 : R_MATRIX33 = Diagram_config(0).M90_yobi37
        R_cmb_DevCode_SelIdx = -1
        If wSave.Length > 18 Then
            R_MATRIX00 = wSave(11) : R_MATRIX11 = wSave(12) : R_MATRIX22 = wSave(13) : R_MATRIX33 = wSave(14)
            R_cmb_DevCode_SelIdx = Val(wSave(16))
        End If

        ' 部署枠・アイコン・ルーム・コメントのコントロール
        Dev_Count = 999
        ' -1 means no icon yet. Icon_Disp raises it to the highest slot it fills.
        Icon_Count = -1
        ' Four picture boxes are allocated per department frame. With R_DepartCount = 2 the upper
        ' bound is 11, which gives 12 boxes for 3 frames.
        ReDim Label_Depart(R_DepartCount), PicBox_DepartSquare(R_DepartCount * 4 + 3), R_SplitDepart(R_DepartCount), R_Splitleft(R_DepartCount), R_SplitTop(R_DepartCount)
        ReDim PicBox_DepartSquare_Left(R_DepartCount), PicBox_DepartSquare_Left_Wid(R_DepartCount), PicBox_DepartSquare_Width(R_DepartCount)
        ReDim PicBox_DepartSquare_Top(R_DepartCount), PicBox_DepartSquare_Top_Hig(R_DepartCount), PicBox_DepartSquare_Height(R_DepartCount)
        For i As Integer = 0 To R_DepartCount
            Label_Depart(i) = New Label With {.Name = "Label_Depart" & i, .Text = "", .Visible = False, .BackColor = Color.FromName(Diagram_config(0).M90_yobi19)}
        Next
        For i As Integer = 0 To PicBox_DepartSquare.Length - 1
            PicBox_DepartSquare(i) = New PictureBox With {.Name = "PicBox_DepartSquare" & i, .Visible = False, .BackColor = Color.FromName(Diagram_config(0).M90_yobi28)}
        Next
        ReDim PictureBox_DevArrange(Dev_Count), Label_DevCode(Dev_Count), RemarksInfo(Dev_Count), R_DevArrangeCode(Dev_Count), R_SplitIconleft(Dev_Count), R_SplitIconTop(Dev_Count)
        ReDim Label_Room(R_RoomCount), R_RoomCode(R_RoomCount), PictureBox_Frame(FrameCount), Config_Room(R_RoomCount)
        ' Runs after the room arrays are sized, since it works on them.
        Disp_Room_Init()
        ReDim Label_SearchRemarks(SearchRemarksCount), R_RemarksTop(3), R_RemarksLeft(3), R_RemarksName(3)
        For i As Integer = 0 To SearchRemarksCount
            Label_SearchRemarks(i) = New Label With {.Name = "Label_SearchRemarks" & i, .Visible = False}
            AddHandler Label_SearchRemarks(i).MouseDown, AddressOf Label_SearchRemarks_MouseDown
            AddHandler Label_SearchRemarks(i).MouseMove, AddressOf Label_SearchRemarks_MouseMove
            AddHandler Label_SearchRemarks(i).MouseUp, AddressOf Label_SearchRemarks_MouseUp
        Next
        ' The search-remark labels sit on the form itself, not on the diagram picture, and start
        ' hidden.
        Me.Controls.AddRange(Label_SearchRemarks)
        cm = New Imaging.ColorMatrix
        ia = New Imaging.ImageAttributes
        ShapeMinSize = 30
        PlotInfo.Clear()
        PlotRemarksInfo.Clear()
        ScanInfo.Clear()
        AdjustmentInfo.Clear()
        GridScan_Init()                         '資産番号入力の表
        Label_GenData.Hide()                    'アイコン設定で選んだ種別を出すまで隠す

        Cmb_DeviceChange.Items.AddRange({"アイコン切替1", "アイコン切替2", "アイコン切替3", "アイコン切替4"})
        ' FindStringExact returns -1 when the saved text (field 5) is missing or unknown, and
        ' Math.Max turns that into the first switch.
        Cmb_DeviceChange.SelectedIndex = Math.Max(0, Cmb_DeviceChange.FindStringExact(If(wSave.Length > 5, wSave(5), "")))
        ' Takes the 7th character of the item text: "アイコン切替3" gives "3". This one-based number is
        ' passed on as R_DeviceChange.
        R_DeviceChange = Mid(Cmb_DeviceChange.Text, 7, 1)
        Cmb_DevCode.Items.Clear()
        Cmb_DevCode.Items.AddRange({"端末CD", "資産番号", "連続番号", "空白"})
        ' The saved index is used only when it falls inside the four items. Otherwise the
        ' configured text is used, and a blank value shows "空白".
        If R_cmb_DevCode_SelIdx >= 0 AndAlso R_cmb_DevCode_SelIdx < Cmb_DevCode.Items.Count Then
            Cmb_DevCode.SelectedIndex = R_cmb_DevCode_SelIdx
        Else
            Cmb_DevCode.Text = If(Trim(Diagram_config(0).M90_yobi22) = "", "空白", Trim(Diagram_config(0).M90_yobi22))
        End If
        Cmb_RemarksDisp.Items.AddRange({"コメントなし", "コメント１", "コメント２", "コメント３"})
        ' A saved value above 0 is capped at 3. For example, 5 gives コメント３. A missing value or 0
        ' selects コメント１.
        Cmb_RemarksDisp.SelectedIndex = If(wSave.Length > 18 AndAlso Val(wSave(18)) > 0, Math.Min(3, CInt(Val(wSave(18)))), 1)
        Cmb_DispScaling.Items.AddRange({"50%", "100%", "150%", "200%"})
        R_M90_yobi33 = Val(Diagram_config(0).M90_yobi33)
        R_M90_yobi42 = Val(Diagram_config(0).M90_yobi42)
        ' アイコンコメントの文字数（DevArrange と同じく 行の文字数×行数、無ければ 50）
        R_iconCommenMoji = Val(Diagram_config(0).M90_yobi11) * Val(Diagram_config(0).M90_yobi12)
        If R_iconCommenMoji = 0 Then R_iconCommenMoji = 50

        ' 図面と連棟（連棟は図面の部署から）
        GetDepartMaster()
        ' Passes the last index of the backslash split, so the target is the final path segment.
        ' For example, "C:\img\F1.jpg" gives "F1.jpg".
        R_SplitName = GetTargetSplitData(UBound(Split(strRetPath, "\")), strRetPath, "\")
        R_RidgeCode = GetRidgeCodeFromImage(R_SplitName)
        ' The saved scroll position is read first, because R_FloorLeft and R_FloorTop are applied
        ' to PictureBox_Split at the end of this sequence.
        Local_Load_FloorScroll()
        Frm_Btnconfig("Load")
        Disp_DiagramSplit(strRetPath, "Load")
        Depart_Square()
        Disp_Room()
        Disp_DiagramIcon()
        Shape_Load()
        Disp_Remarks()
        PictureBox_Split.Left = R_FloorLeft
        PictureBox_Split.Top = R_FloorTop
        PictureBox_Split_Trim()
        ' Only from here on do the selection handlers react to user changes.
        FLoad_sw = "Off"
        FLoad_Cmb_MATRIX33 = "On"
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>表示倍率：図面をその倍率で描き直し、部署枠・ルーム・アイコン・コメントを置き直す</summary>
    Private Sub Cmb_DispScaling_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DispScaling.SelectedIndexChanged
        ' Ignored while loading, and when IsInputWaiting reports pending input.
        If FLoad_sw = "On" OrElse IsInputWaiting("", True) Then Exit Sub
        ' Val reads the leading digits, so "150%" gives 1.5. A diagram 800 wide then becomes 1200
        ' wide, and every overlay is placed again at that ratio.
        R_SplitRatio = Val(Cmb_DispScaling.Text) / 100
        PictureBox_Split.Size = New Size(CInt(R_SplitWidth * R_SplitRatio), CInt(R_SplitHeight * R_SplitRatio))
        Disp_DiagramSplit(strRetPath)
        Depart_Square()
        Disp_Room("Redisp")
        Disp_DiagramIcon("Off")
        Disp_Remarks()
        PictureBox_Split_Trim()
    End Sub

    ''' <summary>微調整中（KeyPreview）：矢印キーでアイコンを1ドットずつ動かし、Enter で保存して終える</summary>
    Private Sub Me_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Keys are handled only while AdjustmentInfo.Mode is "Icon". Enter fixes the position and
        ' any other key goes to Icon_AdjustmentMove. Handled keeps the focused control from also
        ' acting on the key.
        If AdjustmentInfo.Mode <> "Icon" Then Exit Sub
        If e.KeyCode = Keys.Enter Then Icon_AdjustmentFixed() Else Icon_AdjustmentMove(e)
        e.Handled = True
    End Sub

    ''' <summary>保存先を選んだら図面全体の姿をJPEGで書く</summary>
    Private Sub SaveFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        ' SaveControlImage fills MyImage first, then the chosen file is written as JPEG.
        SaveControlImage(PictureBox_Split)
        MyImage.Save(SaveFileDialog1.FileName, Imaging.ImageFormat.Jpeg)
    End Sub

    ''' <summary>アイコン1つを表示する（位置は分割画面の座標 － 補正値、画面の縮尺を掛ける）</summary>
    Private Sub Icon_Disp(ByVal ix As Integer, ByVal iconTag As String, ByVal iconLeft As Integer, ByVal iconTop As Integer,
                          ByVal leftAdj As Integer, ByVal topAdj As Integer, ByVal departCode As String, ByVal deviceCode As String, ByVal iconInfo As String)
        ' Each slot's picture box and label are created once, and their mouse handlers are
        ' attached once. Later calls, such as redraws after a scale change, reuse them without
        ' adding handlers again.
        If PictureBox_DevArrange(ix) Is Nothing Then
            PictureBox_DevArrange(ix) = New PictureBox With {.Name = "PictureBox" & ix}
            Label_DevCode(ix) = New Label With {.Name = "Label_DevCode" & ix}
            AddHandler PictureBox_DevArrange(ix).MouseDoubleClick, AddressOf PictureBox_DevArrange_MouseDoubleClick
            AddHandler PictureBox_DevArrange(ix).MouseDown, AddressOf PictureBox_DevArrange_MouseDown
            AddHandler PictureBox_DevArrange(ix).MouseMove, AddressOf PictureBox_DevArrange_MouseMove
            AddHandler PictureBox_DevArrange(ix).MouseUp, AddressOf PictureBox_DevArrange_MouseUp
        End If
        If ix > Icon_Count Then Icon_Count = ix
        Dim pic As PictureBox = PictureBox_DevArrange(ix)
        Icon_Picture(pic, iconTag)
        ' Subtracts the offset, then scales. For example, left 500, offset 100, ratio 1.5 gives
        ' 600.
        pic.Location = New Point(CInt((iconLeft - leftAdj) * R_SplitRatio), CInt((iconTop - topAdj) * R_SplitRatio))
        pic.IsAccessible = True
        ' Added to PictureBox_Split, so the location is relative to the diagram and moves with it.
        PictureBox_Split.Controls.Add(pic)
        pic.Show()
        pic.BringToFront()
        ToolTip1.SetToolTip(pic, Floor_IconToolTip(departCode, deviceCode, iconInfo))
        Disp_Label_DevCode(ix, departCode, pic.Top, pic.Left, deviceCode, GetTargetSplitData(0, iconInfo).Trim, 0, "SelectOff")
        ' 棚卸済み（yobi5）のアイコンは強調
        If GetTargetSplitData(5, iconInfo).Trim <> "" Then Icon_Highlight("Load", ix, DevArrangeFloor_config(0).M90_yobi1.Trim, Val(DevArrangeFloor_config(0).M90_yobi2))
    End Sub

    ''' <summary>
    ''' アイコンを描き、Tag にアイコン情報を置く。種別の画像が無ければ（18番目が空か読めない）描いたアイコンを
    ''' 一時フォルダに画像で置き、Tag の18番目をそのファイルにする（移動の後 Icon_MoveSet がそれを読み直す）
    ''' </summary>
    Private Sub Icon_Picture(ByVal pic As PictureBox, ByVal iconTag As String)
        ' Field 18 of the tag is the image path. GetPicImage gives Nothing when it is blank or
        ' cannot be read, and only then is a file made from the drawn icon.
        Dim wImage As Image = GetPicImage(GetTargetSplitData(18, iconTag).Trim)
        Floor_IconPicture(pic, iconTag, wImage)
        If wImage IsNot Nothing Then Return
        Dim w As List(Of String) = iconTag.Split("|"c).ToList
        ' Pads the field list to 19 entries, so index 18 exists even for short tags.
        Do While w.Count < 19 : w.Add("") : Loop
        ' The file name is the MD5 hex of the tag from its 9th character on, with hyphens removed.
        ' The same tag content always maps to the same file, so an existing file is reused instead
        ' of drawn again.
        w(18) = IO.Path.Combine(IO.Path.GetTempPath(), "DevStokIcon_" & BitConverter.ToString(System.Security.Cryptography.MD5.Create().ComputeHash(
                                System.Text.Encoding.UTF8.GetBytes(Mid(iconTag, 9)))).Replace("-", "") & ".png")
        If Not IO.File.Exists(w(18)) Then
            Using bmp As New Bitmap(pic.Width, pic.Height), g As Graphics = Graphics.FromImage(bmp)
                g.Clear(pic.BackColor)
                g.DrawImage(pic.Image, 0, 0)
                bmp.Save(w(18), Imaging.ImageFormat.Png)
            End Using
        End If
        ' The rewritten tag names the new file in field 18. A later Icon_Picture with this tag
        ' then loads the image through GetPicImage.
        pic.Tag = String.Join("|", w)
    End Sub

    ''' <summary>アイコン情報（M01 other）を R_～ に分解する</summary>
    Private Sub Use_IconInfo(ByVal iconInfo As String)
        Floor_UseIconInfo(Me, iconInfo)
    End Sub

    Public Function GetIconIndex(ByVal arrangeCode As String) As Integer
        ' Linear search up to Icon_Count, comparing field 0 of each tag with the arrangement code.
        ' Returns -1 when nothing matches.
        For ii As Integer = 0 To Icon_Count
            If PictureBox_DevArrange(ii) IsNot Nothing AndAlso PictureBox_DevArrange(ii).Tag IsNot Nothing AndAlso
               GetTargetSplitData(0, PictureBox_DevArrange(ii).Tag.ToString, "|") = arrangeCode Then Return ii
        Next
        Return -1
    End Function

    ''' <summary>
    ''' アイコンの強調。"Load"/"ScanInput"/"Plot" は画像アイコンを colorName の枠で囲み、文字アイコンは赤に、
    ''' "PlotCancel"/"Delete" は戻す。iconTag があればまずアイコンをその情報で描き直す。
    ''' </summary>
    Public Sub Icon_Highlight(ByVal highlightMode As String, ByVal iconIndex As Integer, Optional ByVal colorName As String = "Red",
                              Optional ByVal lineSize As Integer = 1, Optional ByVal iconTag As String = "")
        If iconIndex < 0 OrElse iconIndex > Icon_Count Then Return
        Dim pic As PictureBox = PictureBox_DevArrange(iconIndex)
        Try
            ' Redraws from the new tag but keeps the old location, so the icon does not jump.
            If iconTag <> "" Then
                Dim wLoc As Point = pic.Location
                Icon_Picture(pic, iconTag)
                pic.Location = wLoc
            End If
            ' A blank field 18 means a text icon, which is marked by background colour. Otherwise
            ' the image is framed by resizing.
            Dim wPicture As String = GetTargetSplitData(18, pic.Tag.ToString).Trim
            Select Case highlightMode
                Case "PlotCancel", "Delete"
                    If wPicture = "" Then
                        ' Field 1 of the tag holds the normal background colour name.
                        pic.BackColor = Color.FromName(GetTargetSplitData(1, pic.Tag.ToString))
                    Else
                        Dim oldImg As Image = pic.Image
                        pic.Image = GetPicImage(wPicture)
                        ' The old image is disposed only when it is not one of the cached images
                        ' in PicImageList, which other icons may share.
                        If oldImg IsNot Nothing AndAlso (PicImageList Is Nothing OrElse Array.IndexOf(PicImageList, oldImg) < 0) Then oldImg.Dispose()
                        ' Undoes the frame: size shrinks by twice lineSize and location moves by
                        ' lineSize. A framed 36×36 icon with lineSize 2 returns to 32×32 at +2,+2.
                        pic.Size = New Size(pic.Width - lineSize * 2, pic.Height - lineSize * 2)
                        pic.Location = New Point(pic.Left + lineSize, pic.Top + lineSize)
                    End If
                Case Else
                    If wPicture = "" Then
                        pic.BackColor = Color.Red
                    Else
                        ' The new bitmap is larger by lineSize on each side, filled with
                        ' colorName, and the icon snapshot is drawn at the inset. A 32×32 icon
                        ' with lineSize 2 becomes 36×36, moved -2,-2 so its image stays in place.
                        Dim bm As New Bitmap(pic.Width + lineSize * 2, pic.Height + lineSize * 2)
                        Using g As Graphics = Graphics.FromImage(bm), bmpIcon As New Bitmap(pic.Width, pic.Height)
                            g.Clear(Color.FromName(colorName))
                            pic.DrawToBitmap(bmpIcon, pic.ClientRectangle)
                            g.DrawImage(bmpIcon, lineSize, lineSize)
                        End Using
                        pic.Size = bm.Size
                        pic.Image = bm
                        pic.Location = New Point(pic.Left - lineSize, pic.Top - lineSize)
                    End If
            End Select
        Catch ex As Exception
            ' During "Load" errors are swallowed, so loading many icons never stops on a dialog.
            If highlightMode <> "Load" Then MessageBox.Show("ハイライト表示できません。" & ex.Message, "Icon_Highlight", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>ツールチップを端末配置マスタの内容で更新する</summary>
    Public Sub Icon_ToolTipUpdate(ByVal updateMode As String, ByVal iconIndex As Integer, Optional ByVal arrangeCode As String = "")
        If iconIndex < 0 OrElse iconIndex > Icon_Count Then Return
        Dim wAssetNo As String = ""
        ' wAssetNo is read after this call. The label shows it only when the text is non-blank and
        ' the display mode is 資産番号.
        Dim wText As String = Floor_DeviceToolTip(arrangeCode, wAssetNo)
        If wText <> "" AndAlso Cmb_DevCode.Text = "資産番号" Then Label_DevCode(iconIndex).Text = GetAssetNoDispText(wAssetNo)
        ToolTip1.SetToolTip(PictureBox_DevArrange(iconIndex), If(wText = "", "ツールチップ情報を更新できませんでした。画面を再表示してください。", wText))
    End Sub

    ''' <summary>アイコン画像（同じファイルは一度だけ読む）。読めなければ Nothing</summary>
    Private Function GetPicImage(ByVal filePath As String) As Image
        ' PicImage_Cnt is the number of cached paths. A known path returns its cached image.
        If filePath = "" Then Return Nothing
        If PicImage_Cnt > 0 AndAlso PicImagePathList.Contains(filePath) Then Return PicImageList(Array.IndexOf(PicImagePathList, filePath))
        ' The arrays grow by one per new path. The first call makes index 0 and raises the count
        ' to 1.
        ReDim Preserve PicImageList(PicImage_Cnt), PicImagePathList(PicImage_Cnt)
        PicImagePathList(PicImage_Cnt) = filePath
        Try
            ' A failed load leaves Nothing in the slot. The path stays cached, so the file is not
            ' read again.
            PicImageList(PicImage_Cnt) = CreateImage(filePath)
        Catch ex As Exception
        End Try
        PicImage_Cnt += 1
        Return PicImageList(PicImage_Cnt - 1)
    End Function

    ''' <summary>アイコン絞込（DevStokIconTree から）："Search" は選んだ種別・資産番号のアイコンだけ、"Cancel" は全部を表示</summary>
    Public Function Icon_Filtering(Optional ByVal filterMode As String = "Search", Optional ByVal targetDeviceType As String = "") As Integer
        Dim wCnt As Integer = 0
        Dim wTypes As New List(Of String)
        ' The chosen types come from the tag window. With no window, or with "Cancel", the list
        ' stays empty and every icon with a tag is shown.
        If filterMode = "Search" AndAlso cDevStokIconTree IsNot Nothing Then
            For i As Short = 0 To cDevStokIconTree.GetDevicetype_Cnt
                wTypes.Add(cDevStokIconTree.Get_Devicetype(i))
            Next
        End If
        For ii As Integer = 0 To Icon_Count
            If PictureBox_DevArrange(ii).Tag Is Nothing Then Continue For
            Dim wShow As Boolean = True
            If filterMode = "Search" AndAlso cDevStokIconTree IsNot Nothing Then
                ' An icon stays visible only if field 11 of its tag is a chosen type and its
                ' tooltip contains "資産番号：" followed by the entered number. A blank number matches
                ' any tooltip that has that prefix.
                wShow = wTypes.Contains(GetTargetSplitData(11, PictureBox_DevArrange(ii).Tag.ToString)) AndAlso
                        ToolTip1.GetToolTip(PictureBox_DevArrange(ii)).Contains("資産番号：" & cDevStokIconTree.GetAssetno.Trim)
            End If
            Icon_SetVisible(ii, wShow)
            If wShow Then wCnt += 1
        Next
        ' Returns how many icons were left visible.
        Return wCnt
    End Function

    ''' <summary>コメントがあればその位置を PlotRemarksInfo に取り、選んでいるコメント欄に文字があるかを返す</summary>
    Private Function IsAlreadyRegist_Remarks(ByVal arrangeCode As String, ByVal remarksIndex As Integer) As Boolean
        Dim cDev As New ClassDevArrange
        cDev.KeyD_DevArrange.M01_ArrangeCode = arrangeCode
        ' Returns False when the arrangement code is not found, and PlotRemarksInfo is then left
        ' as it was.
        If cDev.DeviceSelect(13, cDev.KeyD_DevArrange, "") <> "OK" Then Return False
        With cDev.Back_DevArrange(0)
            PlotRemarksInfo.Yobi0 = .M01_yobi(0)
            PlotRemarksInfo.DeviceName = .M01_DeviceName.Trim
            PlotRemarksInfo.IconTop = .M01_IconTop : PlotRemarksInfo.IconLeft = .M01_IconLeft
            PlotRemarksInfo.SplitIconTop = .M01_SplitIconTop : PlotRemarksInfo.SplitIconLeft = .M01_SplitIconLeft
        End With
        ' Remark 1, 2 or 3 is read from field 2, 5 or 8 of Yobi0, which is (index - 1) × 3 + 2. An
        ' index of 0 or less returns False.
        Return remarksIndex > 0 AndAlso GetTargetSplitData((remarksIndex - 1) * 3 + 2, PlotRemarksInfo.Yobi0).Trim <> ""
    End Function

    Private Sub DispNot_DepartSquareSmallLabel()
        ' この画面には部署の小ラベルがない（DevArrange にのみある）
    End Sub

    ''' <summary>見えている範囲（Panel_Base2）をJPEGに保存する</summary>
    Private Function SaveFloorImageClient(Optional ByVal saveMode As String = "Floor", Optional ByVal msgFlg As Boolean = True) As Boolean
        ' Saves the visible panel under a name built from the ridge code, the diagram name and
        ' "Client".
        Return SaveFloorImage(Panel_Base2, FloorImageName(R_RidgeCode, R_SplitName, "Client"), msgFlg)
    End Function

    ''' <summary>コントロールの姿を MyImage に取る（出力・印刷用）</summary>
    Public Sub SaveControlImage(ByVal c As Control)
        MyImage = New Bitmap(c.Width, c.Height)
        ' The bitmap is the control's full size, so the whole diagram is captured, including any
        ' part scrolled out of view.
        MonoCapture.DrawToBitmap(c, MyImage, New Rectangle(0, 0, c.Width, c.Height))
    End Sub

    ''' <summary>表示直後の処理（描画を済ませる）。出力・印刷の前に呼ばれる</summary>
    Public Sub Perform_Shown()
        ' Calls OnShown directly so that Shown handlers run, then Refresh and DoEvents finish
        ' painting before the caller captures the screen.
        MyBase.OnShown(EventArgs.Empty)
        Me.Refresh()
        Application.DoEvents()
    End Sub

    ''' <summary>図面ごとのスクロール位置を "&lt;ホスト&gt;-&lt;画面&gt;~Scroll.INI" に保存する（Local_Load_FloorScroll の逆）</summary>
    Private Sub Local_Unload_FloorScroll()
        Dim cCom As New ClassCommon
        Dim wList As New List(Of String)
        If FloorScrollIni IsNot Nothing Then
            For Each w As FloorScrollIni_Type In FloorScrollIni
                ' Other diagrams' entries are kept. The current diagram's old entry is dropped and
                ' written again at the end, so each file name appears once.
                If w.ImageFileName <> "" AndAlso w.ImageFileName <> R_SplitName Then wList.Add(w.ImageFileName & "|" & w.Left & "|" & w.Top)
            Next
        End If
        ' Each line is "name|left|top", for example "F1.jpg|120|40".
        wList.Add(R_SplitName & "|" & R_FloorLeft & "|" & R_FloorTop)
        Try
            Dim wDir As String = cCom.Get_Default("資料先Path") & cCom.Get_Default("ConfigPath")
            IO.Directory.CreateDirectory(wDir)
            ' One file per host and form name. Write errors are ignored, so closing the form never
            ' fails here.
            IO.File.WriteAllLines(wDir & "\" & System.Net.Dns.GetHostName & "-" & Me.Name & "~Scroll.INI", wList)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>保存した図形（ルームマスタ：部署コード＝図面名、ルームコード＝図形番号）を表示する</summary>
    Private Sub Shape_Load()
        Dim cRoom As New ClassRoom
        cRoom.KeyD_Room.M02_DepartCode = R_SplitName
        ' Rooms whose department code equals the diagram name are this diagram's shapes.
        If cRoom.RoomSelect(12, cRoom.KeyD_Room) <> "OK" Then Return
        ' Set before Shape_Add so Shape_Save skips the save it would otherwise make.
        Shape_Loading = True
        For i As Integer = 0 To cRoom.Room_Cnt
            With cRoom.Back_Room(i)
                Shape_Add(.M02_RoomName, .M02_remarks, .M02_RoomLeft, .M02_RoomTop, .M02_RoomWidth, .M02_RoomHeigth)
                ' The shape just added is the last one, at ShapeArrangeCnt - 1. It gets its room
                ' code, and Status is set to "".
                ShapeArrange(ShapeArrangeCnt - 1).RoomCode = .M02_RoomCode
                ShapeArrange(ShapeArrangeCnt - 1).Status = ""
            End With
        Next
        Shape_Loading = False
    End Sub

    ''' <summary>図形の追加・移動・色・大きさ・削除をルームマスタに保存する</summary>
    Private Sub Shape_Save(ByVal shapeIndex As Integer)
        If Shape_Loading Then Return
        Floor_ShapeSave(R_SplitName, ShapeArrange(shapeIndex).RoomCode, ShapeArrange(shapeIndex).Status, ShapeArrange(shapeIndex).ShapeName,
                        ShapeArrange(shapeIndex).ShapeColor, ShapeArrange(shapeIndex).ShapeLeft, ShapeArrange(shapeIndex).ShapeTop,
                        ShapeArrange(shapeIndex).ShapeWidth, ShapeArrange(shapeIndex).ShapeHeight, RUserCode)
    End Sub

#Region "構造体（DevArrangeFloorPreview / DevArrangeFloorCircle と同じ）"
    ''' <summary>
    ''' A value type. NewCtrl and the other members change the copy they are called on, so they must
    ''' be called on the array element itself for the change to stick.
    ''' </summary>
    Private Structure RemarksInfoType
        Public Status As Integer
        Public LblRemarks As System.Windows.Forms.Label
        Public LblRemarksBack As System.Windows.Forms.Label
        Public PicTate As System.Windows.Forms.PictureBox
        Public PicTateBack As System.Windows.Forms.PictureBox
        Public PicYoko As System.Windows.Forms.PictureBox
        Public PicYokoBack As System.Windows.Forms.PictureBox

        Public Sub NewCtrl(ByVal idx As Integer)
            ' Creates the six controls, all hidden, only once. Status 1 with LblRemarks set means
            ' they exist.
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
            Return Status = 1 AndAlso LblRemarks IsNot Nothing
        End Function

        Public Function GetText() As String
            Return If(HasCtrl(), LblRemarks.Text, "")
        End Function

        Public Sub HideCtrl()
            If HasCtrl() Then
                LblRemarks.Hide() : LblRemarksBack.Hide() : PicTate.Hide() : PicTateBack.Hide() : PicYoko.Hide() : PicYokoBack.Hide()
            End If
        End Sub

        Public Sub ShowCtrl()
            If HasCtrl() Then
                LblRemarks.Show() : LblRemarksBack.Show() : PicTate.Show() : PicTateBack.Show() : PicYoko.Show() : PicYokoBack.Show()
            End If
        End Sub
    End Structure

    Private Structure AdjustmentInfo_Type
        Dim Mode As String
        Dim IconIndex As Integer
        Dim IconTag As String
        Dim ArrangeCode As String
        Dim PicturePath As String
        Dim DepartCode As String
        Dim DepartLeft As Integer
        Dim DepartTop As Integer
        Dim DepartWidth As Integer
        Dim DepartHeight As Integer
        Dim RidgeCode As String
        Dim DB_IconTop As Integer
        Dim DB_IconLeft As Integer
        Dim DB_SplitIconTop As Integer
        Dim DB_SplitIconLeft As Integer
        Dim StartPositionTop As Integer
        Dim StartPositionLeft As Integer
        Dim IsHighlight As Boolean

        ''' <summary>
        ''' -1 marks an unset index or position; 0 marks an unset size.
        ''' </summary>
        Public Sub Clear()
            Mode = "" : IconIndex = -1 : IconTag = "" : ArrangeCode = "" : PicturePath = "" : DepartCode = ""
            DepartLeft = -1 : DepartTop = -1 : DepartWidth = 0 : DepartHeight = 0 : RidgeCode = ""
            DB_IconTop = -1 : DB_IconLeft = -1 : DB_SplitIconTop = -1 : DB_SplitIconLeft = -1
            StartPositionTop = -1 : StartPositionLeft = -1 : IsHighlight = False
        End Sub
    End Structure

    Private Structure ShapeArrange_Type
        Dim RoomCode As String
        Dim Picture As PictureBox
        Dim ShapeName As String
        Dim ShapeColor As String
        Dim IsFixedAspect As Boolean
        Dim Status As String
        Dim ShapeLeft As Integer
        Dim ShapeTop As Integer
        Dim ShapeWidth As Integer
        Dim ShapeHeight As Integer

        ''' <summary>
        ''' IsFixedAspect is True by default.
        ''' </summary>
        Public Sub Clear()
            RoomCode = "" : Picture = Nothing : ShapeName = "" : ShapeColor = "" : IsFixedAspect = True : Status = ""
            ShapeLeft = 0 : ShapeTop = 0 : ShapeWidth = 0 : ShapeHeight = 0
        End Sub
    End Structure

    Private Structure DepartMaster_Type
        Dim DepartCode As String
        Dim DepartName As String
        Dim ShortName1 As String
        Dim RidgeCode As String
        Dim Yobi4 As String
        Dim Yobi5 As String
        Dim BaseImageFile As String
    End Structure

    ''' <summary>
    ''' Lines of the scroll INI file; entries with a blank ImageFileName are not written back.
    ''' </summary>
    Private Structure FloorScrollIni_Type
        Dim ImageFileName As String
        Dim Left As Integer
        Dim Top As Integer
    End Structure

    ''' <summary>アイコンの資産番号入力・入替・コメントの対象（DevArrangeFloorCircle の PlotInfo_Type ＋ 棚卸の項目）</summary>
    Public Structure PlotInfo_Type
        Public SrcRowIndex As Integer
        Public LabelText As String
        Public LabelTag As String
        Public IconIndex As Integer
        Public IconTag As String
        Public ArrangeCode As String
        Public OldAssetNo As String
        Public NewAssetNo As String
        Public AssetNo As String
        Public DepartCode As String
        Public DeviceCode As String
        Public DeviceName As String
        Public DeviceType As String
        Public DeviceSubType As String
        Public IPAddress As String
        Public DGateway As String
        Public IconimagePath As String
        Public Other As String
        Public Yobi0 As String
        Public IconTop As Integer
        Public IconLeft As Integer
        Public SplitIconTop As Integer
        Public SplitIconLeft As Integer
        Public DevArrangeRec As ClassDevArrange.Type_DevArrange

        ''' <summary>
        ''' -1 marks no source row, icon or position; DevArrangeRec is reset to Nothing.
        ''' </summary>
        Public Sub Clear()
            SrcRowIndex = -1 : IconIndex = -1 : IconTop = -1 : IconLeft = -1 : SplitIconTop = -1 : SplitIconLeft = -1
            LabelText = "" : LabelTag = "" : IconTag = "" : ArrangeCode = "" : OldAssetNo = "" : NewAssetNo = "" : AssetNo = "" : DepartCode = ""
            DeviceCode = "" : DeviceName = "" : DeviceType = "" : DeviceSubType = "" : IPAddress = "" : DGateway = "" : IconimagePath = "" : Other = "" : Yobi0 = ""
            DevArrangeRec = Nothing
        End Sub
    End Structure

    ''' <summary>スキャンした資産番号で見つかった端末（RecCnt は件数、-1 は無し）</summary>
    Private Structure ScanInfo_Type
        Public AssetNo As String
        Public ArrangeCode As String
        Public RecCnt As Integer
        Public DevArrangeRec As ClassDevArrange.Type_DevArrange
        Public RecKeyList() As String
        Public DepartKeyList() As String

        Public Sub Clear()
            ' RecCnt -1 means nothing was found for the scanned asset number.
            AssetNo = "" : ArrangeCode = "" : RecCnt = -1
            DevArrangeRec = Nothing : RecKeyList = Nothing : DepartKeyList = Nothing
        End Sub
    End Structure
#End Region

End Class
