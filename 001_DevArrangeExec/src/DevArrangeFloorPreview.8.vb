Imports DevClassLib

Partial Public Class DevArrangeFloorPreview
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the icon targeted by detailed input. Me_Load resets it with Clear, so its index fields
    ''' start at -1 and its strings start empty.
    ''' </summary>
    Private PlotInfo As PlotInfo_Type               '詳細入力中のアイコン
    ''' <summary>
    ''' IsAlreadyRegist_Remarks fills this. TextBox1_KeyDown reads it back, and an IconIndex of -1
    ''' there means no icon is chosen, so nothing is saved.
    ''' </summary>
    Private PlotRemarksInfo As PlotInfo_Type        'コメント操作中のアイコン
    ''' <summary>
    ''' Shape_Load sets this True only around its own Shape_Add calls. While it is True, Shape_Save
    ''' returns at once, so shapes read back from the room master are not written again.
    ''' </summary>
    Private Shape_Loading As Boolean                '保存済み図形の読込中（保存しない）

    ''' <summary>
    ''' フロア図面(Preview)を開く。ParaDiagramName はフロア図面（画像ファイル）、ParaProc は呼出し元
    ''' （"DiagramDialog" は出力・印刷用）。ParaArrangeCode の端末が画面の中央に来る。
    ''' </summary>
    Public Sub New(ByVal ParaArrangeCode As String, ByVal ParaDevChange As String, ByVal ParaDiagramName As String, ByVal ParaProc As String)
        ' The switch stays "On" until the end of Me_Load. Check_Depart, Cmb_DispScaling and
        ' Cmb_DeviceChange check it and exit, so the SelectedIndex and Text values set during
        ' loading do not start a redraw.
        FLoad_sw = "On"                         'InitializeComponent の既定値で選択の処理が動かないように
        InitializeComponent()
        R_ParaArrangeCode = ParaArrangeCode
        R_ParaDevChange = ParaDevChange
        ' The path is normalised to backslashes because Me_Load splits strRetPath on "\" to take
        ' the last segment as the diagram name.
        R_ParaDiagramName = ParaDiagramName.Replace(IO.Path.DirectorySeparatorChar, "\"c)
        strRetPath = R_ParaDiagramName
        R_Proc = ParaProc
        lobjDevice = New ADODB.Recordset
        lobjRoom = New ADODB.Recordset
        lobjConfig = New ADODB.Recordset
    End Sub

    ''' <summary>図面、部署枠、ルーム、アイコン、コメント、図形をデータベースから表示する</summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The wait cursor covers the whole load sequence and is set back to the default at the end
        ' of Me_Load.
        Cursor.Current = Cursors.WaitCursor
        Sagyou_heigth = Screen.PrimaryScreen.WorkingArea.Height
        Sagyou_width = Screen.PrimaryScreen.WorkingArea.Width
        Floor_ConfigLoad()
        Icon_config_Cnt = Icon_config.Length - 1
        Icon_config_Cnt2 = Icon_config2.Length - 1
        Dim cCom As New ClassCommon
        cCom.All_load(Me, TextBox2)
        ' After All_load, a Top and Left of -1 both count as "no stored position". The form is
        ' then placed just under cMenu and fills the working area, for example with a 1920x1040
        ' area and cMenu at 0 with height 100: Top 60, Left 2, Width 1916, Height 980.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = cMenu.Top + cMenu.Height - 40
            Me.Left = 2
            Me.Width = Sagyou_width - 4
            Me.Height = Sagyou_heigth - Me.Top
        End If
        ' The four colour-matrix values start from the diagram configuration. Pf_SetBack_Click
        ' copies the same four fields to restore them.
        R_MATRIX00 = Diagram_config(0).M90_yobi34 : R_MATRIX11 = Diagram_config(0).M90_yobi35
        R_MATRIX22 = Diagram_config(0).M90_yobi36 : R_MATRIX33 = Diagram_config(0).M90_yobi37

        ' Dev_Count 999 gives every icon array 1000 slots (0 to 999). Icon_Count -1 means no icon
        ' has been shown yet. Icon_Disp raises it to the highest slot used, and the loops in this
        ' class run 0 to Icon_Count.
        Dev_Count = 999
        Icon_Count = -1
        Label_Small_Count = Dev_Count
        ' There are four frame boxes per department: with R_DepartCount 2, the upper bound is
        ' 2*4+3 = 11, which gives 12 boxes, four each for departments 0 to 2.
        ReDim Label_Depart(R_DepartCount), PicBox_DepartSquare(R_DepartCount * 4 + 3), R_SplitDepart(R_DepartCount), R_Splitleft(R_DepartCount), R_SplitTop(R_DepartCount)
        ReDim PicBox_DepartSquare_Left(R_DepartCount), PicBox_DepartSquare_Left_Wid(R_DepartCount), PicBox_DepartSquare_Width(R_DepartCount)
        ReDim PicBox_DepartSquare_Top(R_DepartCount), PicBox_DepartSquare_Top_Hig(R_DepartCount), PicBox_DepartSquare_Height(R_DepartCount)
        For i As Integer = 0 To R_DepartCount
            Label_Depart(i) = New Label With {.Name = "Label_Depart" & i, .Text = "", .Visible = False, .BackColor = Color.FromName(Diagram_config(0).M90_yobi19)}
        Next
        ' Every frame box is created up front, hidden, in the configured frame colour.
        ' Depart_Square shows and positions them later.
        For i As Integer = 0 To PicBox_DepartSquare.Length - 1
            PicBox_DepartSquare(i) = New PictureBox With {.Name = "PicBox_DepartSquare" & i, .Visible = False, .BackColor = Color.FromName(Diagram_config(0).M90_yobi28)}
        Next
        ReDim PictureBox_DevArrange(Dev_Count), Label_DevCode(Dev_Count), RemarksInfo(Dev_Count), R_DevArrangeCode(Dev_Count), R_SplitIconleft(Dev_Count), R_SplitIconTop(Dev_Count)
        ReDim Label_Small_DevArrange(Dev_Count), Label_Small_DevArrangeBack(Dev_Count), Label_Small_DevArrangeOther(Dev_Count), Label_Small_DevArrangeOtherBack(Dev_Count)
        ' Disp_Room_Init runs only after the room arrays have been sized for R_RoomCount.
        ReDim Label_Room(R_RoomCount), R_RoomCode(R_RoomCount), PictureBox_Frame(FrameCount), Config_Room(R_RoomCount)
        Disp_Room_Init()
        ' The remarks position arrays get slots 0 to 3. TextBox1_KeyDown reads R_RemarksName at
        ' R_RemarksPos - 1, so it uses slots 0 to 2 when R_RemarksPos is 1 to 3.
        ReDim Label_SearchRemarks(SearchRemarksCount), R_RemarksTop(3), R_RemarksLeft(3), R_RemarksName(3)
        ' The search-remark labels are built once, hidden, with their drag handlers attached. They
        ' are added to the form itself, not to PictureBox_Split, so they do not move when the
        ' floor is dragged or rescaled.
        For i As Integer = 0 To SearchRemarksCount
            Label_SearchRemarks(i) = New Label With {.Name = "Label_SearchRemarks" & i, .Visible = False}
            AddHandler Label_SearchRemarks(i).MouseDown, AddressOf Label_SearchRemarks_MouseDown
            AddHandler Label_SearchRemarks(i).MouseMove, AddressOf Label_SearchRemarks_MouseMove
            AddHandler Label_SearchRemarks(i).MouseUp, AddressOf Label_SearchRemarks_MouseUp
        Next
        Me.Controls.AddRange(Label_SearchRemarks)
        cm = New Imaging.ColorMatrix
        ia = New Imaging.ImageAttributes
        ShapeMinSize = 30
        ' Clear puts -1 in every index and coordinate field and "" in every string, which gives a
        ' known empty state before any icon is chosen.
        PlotInfo.Clear()
        PlotRemarksInfo.Clear()
        AdjustmentInfo.Clear()

        Cmb_DeviceChange.Items.AddRange({"ｱｲｺﾝ切替1", "ｱｲｺﾝ切替2", "ｱｲｺﾝ切替3", "ｱｲｺﾝ切替4"})
        ' Val turns "" or non-numeric text into 0, and the clamp keeps the index between 0 and 3.
        ' For example, "3" selects index 2, "" selects 0, and "9" selects 3. FLoad_sw is still
        ' "On", so the change handler exits.
        Cmb_DeviceChange.SelectedIndex = Math.Max(0, Math.Min(3, CInt(Val(R_ParaDevChange)) - 1))
        ' The 7th character of each item text is its digit, so "ｱｲｺﾝ切替3" gives "3". With no
        ' parameter, R_DeviceChange stays "".
        R_DeviceChange = If(R_ParaDevChange = "", "", Mid(Cmb_DeviceChange.Text, 7, 1))
        Cmb_DevCode.Items.Clear()
        Cmb_DevCode.Items.AddRange({"端末CD", "資産番号", "連続番号", "空白"})
        ' A blank configured display type falls back to the "空白" entry.
        Cmb_DevCode.Text = If(Trim(Diagram_config(0).M90_yobi22) = "", "空白", Trim(Diagram_config(0).M90_yobi22))
        Cmb_RemarksDisp.Items.AddRange({"コメントなし", "コメント１", "コメント２", "コメント３"})
        ' Index 1 selects the first comment as the displayed one. The change is made while loading
        ' is still flagged.
        Cmb_RemarksDisp.SelectedIndex = 1
        Cmb_DispScaling.Items.AddRange({"50%", "100%", "150%", "200%"})
        R_M90_yobi33 = Val(Diagram_config(0).M90_yobi33)
        R_M90_yobi42 = Val(Diagram_config(0).M90_yobi42)

        GetDepartMaster()
        ' The diagram name is the last path segment. For "C:\a\b\floor1.png", UBound of the split
        ' is 3, so segment 3, "floor1.png", is taken. Shapes and saved images are keyed by this
        ' name.
        R_SplitName = GetTargetSplitData(UBound(Split(strRetPath, "\")), strRetPath, "\")
        R_RidgeCode = GetRidgeCodeFromImage(R_SplitName)
        ' Frm_Btnconfig("Load") reads these values to place the floor at (2,2) inside Panel_Base2.
        R_FloorLeft = 2
        R_FloorTop = 2
        ' The order matters. The panel and picture box must be sized before the diagram is drawn.
        ' Department frames, rooms, icons, shapes and comments are added afterwards so they sit on
        ' top. Trim runs last, once the final size is known.
        Frm_Btnconfig("Load")
        Disp_DiagramSplit(strRetPath, "Load")
        Depart_Square()
        Disp_Room()
        Disp_DiagramIcon()
        Shape_Load()
        Disp_Remarks()
        PictureBox_Split_Trim()
        ' Turning FLoad_sw "Off" enables the change handlers. FLoad_Cmb_MATRIX33 "On" keeps
        ' Cmb_MATRIX33 changes ignored until the user clicks that combo or the transparency menu.
        FLoad_sw = "Off"
        FLoad_Cmb_MATRIX33 = "On"
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        ' If IsInputWaiting returns True, the close is abandoned. Otherwise the tree view (if
        ' still alive) and the shape selector are closed, All_UNload pairs with the All_load from
        ' Me_Load, and the shared form reference is cleared.
        If IsInputWaiting("", True) Then Exit Sub
        If DevArrangeTreeViewInstance IsNot Nothing AndAlso Not DevArrangeTreeViewInstance.IsDisposed Then DevArrangeTreeViewInstance.Close()
        If MainProc.cShapeSelector IsNot Nothing Then MainProc.cShapeSelector.Close()
        Dim cCom As New ClassCommon
        cCom.All_UNload(Me)
        Me.Close()
        cDevArrangeFloorPreview = Nothing
    End Sub

    ''' <summary>アイコン1つを表示する（位置は分割画面の座標 － 補正値、画面の縮尺を掛ける）</summary>
    Private Sub Icon_Disp(ByVal ix As Integer, ByVal iconTag As String, ByVal iconLeft As Integer, ByVal iconTop As Integer,
                          ByVal leftAdj As Integer, ByVal topAdj As Integer, ByVal departCode As String, ByVal deviceCode As String, ByVal iconInfo As String)
        ' The picture box, its context menu and its code label are created only the first time
        ' slot ix is used. Later calls reuse them, so the menu is attached once.
        If PictureBox_DevArrange(ix) Is Nothing Then
            PictureBox_DevArrange(ix) = New PictureBox With {.Name = "PictureBox_DevArrange" & ix}
            Floor_IconMenu(PictureBox_DevArrange(ix), ContextMenuStrip3)
            Label_DevCode(ix) = New Label With {.Name = "Label_DevCode" & ix}
        End If
        ' Icon_Count tracks the highest slot ever shown. GetIconIndex, Icon_Filtering and
        ' Cmb_DeviceChange loop up to it.
        If ix > Icon_Count Then Icon_Count = ix
        Dim pic As PictureBox = PictureBox_DevArrange(ix)
        ' Piece 18 of the icon tag is the image path. GetPicImage caches the image, so icons
        ' sharing a file share one Image.
        Floor_IconPicture(pic, iconTag, GetPicImage(GetTargetSplitData(18, iconTag).Trim))
        ' Stored split coordinates minus the adjustment are scaled by the display ratio. For
        ' example, iconLeft 500, leftAdj 100 and ratio 1.5 put the icon at X 600.
        pic.Location = New Point(CInt((iconLeft - leftAdj) * R_SplitRatio), CInt((iconTop - topAdj) * R_SplitRatio))
        pic.IsAccessible = True
        PictureBox_Split.Controls.Add(pic)
        pic.Show()
        pic.BringToFront()
        ToolTip1.SetToolTip(pic, Floor_IconToolTip(departCode, deviceCode, iconInfo))
        ' The code label is placed from pic.Top and pic.Left, so it must follow the Location
        ' assignment above.
        Disp_Label_DevCode(ix, departCode, pic.Top, pic.Left, deviceCode, GetTargetSplitData(0, iconInfo).Trim, 0, "SelectOff")
    End Sub

    ''' <summary>アイコンを小さな文字ラベル（"上下"/"種別"：種別の文字）で表示する</summary>
    Private Sub Disp_SmallLabel(ByVal ix As Integer, ByVal iconTag As String, ByVal iconLeft As Integer, ByVal iconTop As Integer, ByVal leftAdj As Integer, ByVal topAdj As Integer,
                                ByVal deviceCode As String, ByVal iconInfo As String, ByVal para1 As String, ByVal para2 As String, ByVal departCode As String, ByVal dispType As String)
        ' The label is created once per slot with AutoSize, so its width follows the text set
        ' below.
        If Label_Small_DevArrange(ix) Is Nothing Then Label_Small_DevArrange(ix) = New Label With {.Name = "Label_Small_DevArrange" & ix, .AutoSize = True}
        ' The summary of Use_IconInfo says it breaks the tag into R_ fields. R_DMoji and the two
        ' colours read below are taken after this call.
        Use_IconInfo(iconTag)
        With Label_Small_DevArrange(ix)
            .Text = If(dispType = "種別", R_DMoji, deviceCode)
            ' Empty configured colours fall back to White on Black.
            .BackColor = Color.FromName(If(R_IconBackColor = "", "White", R_IconBackColor))
            .ForeColor = Color.FromName(If(R_IconForeColor = "", "Black", R_IconForeColor))
            .Location = New Point(CInt((iconLeft - leftAdj) * R_SplitRatio), CInt((iconTop - topAdj) * R_SplitRatio))
            .Tag = iconTag
            PictureBox_Split.Controls.Add(Label_Small_DevArrange(ix))
            .Show()
            .BringToFront()
        End With
        ToolTip1.SetToolTip(Label_Small_DevArrange(ix), "資産番号：" & GetTargetSplitData(0, iconInfo))
    End Sub

    Private Sub DispNot_DepartSquareSmallLabel()
        ' All four small-label arrays are sized for every icon slot but filled lazily, so empty
        ' slots are skipped.
        For Each wLabels() As Label In {Label_Small_DevArrange, Label_Small_DevArrangeBack, Label_Small_DevArrangeOther, Label_Small_DevArrangeOtherBack}
            For Each wLabel As Label In wLabels
                If wLabel IsNot Nothing Then wLabel.Hide()
            Next
        Next
    End Sub

    ''' <summary>アイコン情報（M01 other）を R_～ に分解する</summary>
    Private Sub Use_IconInfo(ByVal iconInfo As String)
        Floor_UseIconInfo(Me, iconInfo)
    End Sub

    Public Function GetIconIndex(ByVal arrangeCode As String) As Integer
        ' This is a linear search over the shown slots. The arrange code is piece 0 of the tag
        ' split on "|". The function returns -1 when no slot matches or a slot has no tag.
        For ii As Integer = 0 To Icon_Count
            If PictureBox_DevArrange(ii) IsNot Nothing AndAlso PictureBox_DevArrange(ii).Tag IsNot Nothing AndAlso
               GetTargetSplitData(0, PictureBox_DevArrange(ii).Tag.ToString, "|") = arrangeCode Then Return ii
        Next
        Return -1
    End Function

    ''' <summary>ツールチップを端末配置マスタの内容で更新する</summary>
    Public Sub Icon_ToolTipUpdate(ByVal updateMode As String, ByVal iconIndex As Integer, Optional ByVal arrangeCode As String = "")
        ' An index outside 0 to Icon_Count is ignored, so no control array is touched.
        If iconIndex < 0 OrElse iconIndex > Icon_Count Then Return
        Dim wAssetNo As String = ""
        ' Floor_DeviceToolTip returns "" when it cannot build the text. In that case the code
        ' label keeps its old text and the tooltip shows the "redisplay" message instead.
        Dim wText As String = Floor_DeviceToolTip(arrangeCode, wAssetNo)
        If wText <> "" AndAlso Cmb_DevCode.Text = "資産番号" Then Label_DevCode(iconIndex).Text = GetAssetNoDispText(wAssetNo)
        ToolTip1.SetToolTip(PictureBox_DevArrange(iconIndex), If(wText = "", "ツールチップ情報を更新できませんでした。画面を再表示してください。", wText))
    End Sub

    ''' <summary>
    ''' PicImagePathList and PicImageList are parallel arrays of PicImage_Cnt entries. For example,
    ''' the first "a.png" goes to slot 0 with count 1, and a later "a.png" returns slot 0. A file
    ''' that fails to load is still recorded with a Nothing image, so later calls return Nothing
    ''' without trying again.
    ''' </summary>
    Private Function GetPicImage(ByVal filePath As String) As Image
        If filePath = "" Then Return Nothing
        If PicImage_Cnt > 0 AndAlso PicImagePathList.Contains(filePath) Then Return PicImageList(Array.IndexOf(PicImagePathList, filePath))
        ReDim Preserve PicImageList(PicImage_Cnt), PicImagePathList(PicImage_Cnt)
        PicImagePathList(PicImage_Cnt) = filePath
        Try
            PicImageList(PicImage_Cnt) = CreateImage(filePath)
        Catch ex As Exception
        End Try
        PicImage_Cnt += 1
        Return PicImageList(PicImage_Cnt - 1)
    End Function

    ''' <summary>アイコン絞込（DevArrangeTreeView から）："Search" は選んだ種別・資産番号のアイコンだけ、"Cancel" は全部を表示</summary>
    Public Function Icon_Filtering(Optional ByVal filterMode As String = "Search", Optional ByVal targetDeviceType As String = "") As Integer
        Dim wCnt As Integer = 0
        Dim wTree As DevArrangeTreeView = DevArrangeTreeViewInstance
        ' Filtering applies only in "Search" mode with the tree view open. "Cancel" or a closed
        ' tree shows every icon.
        Dim wSearch As Boolean = filterMode = "Search" AndAlso wTree IsNot Nothing AndAlso Not wTree.IsDisposed
        Dim wTypes As New List(Of String)
        If wSearch Then
            ' The accepted device types come from the tree, indices 0 to GetDevicetype_Cnt
            ' inclusive.
            For i As Short = 0 To wTree.GetDevicetype_Cnt
                wTypes.Add(wTree.Get_Devicetype(i))
            Next
        End If
        For ii As Integer = 0 To Icon_Count
            If PictureBox_DevArrange(ii).Tag Is Nothing Then Continue For
            ' An icon is shown when tag piece 11 is one of the chosen types and its tooltip
            ' contains "資産番号：" plus the tree's asset number. When the trimmed asset number is
            ' empty, any tooltip with that prefix matches.
            Dim wShow As Boolean = Not wSearch OrElse (wTypes.Contains(GetTargetSplitData(11, PictureBox_DevArrange(ii).Tag.ToString)) AndAlso
                        ToolTip1.GetToolTip(PictureBox_DevArrange(ii)).Contains("資産番号：" & wTree.GetAssetno.Trim))
            Icon_SetVisible(ii, wShow)
            If wShow Then wCnt += 1
        Next
        ' The count of icons left visible is returned to the caller.
        Return wCnt
    End Function

    ''' <summary>コメントがあればその位置を PlotRemarksInfo に取り、選んでいるコメント欄に文字があるかを返す</summary>
    Private Function IsAlreadyRegist_Remarks(ByVal arrangeCode As String, ByVal remarksIndex As Integer) As Boolean
        Dim cDev As New ClassDevArrange
        cDev.KeyD_DevArrange.M01_ArrangeCode = arrangeCode
        ' When the lookup does not return "OK", the function returns False and PlotRemarksInfo
        ' keeps its previous values.
        If cDev.DeviceSelect(13, cDev.KeyD_DevArrange, "") <> "OK" Then Return False
        With cDev.Back_DevArrange(0)
            PlotRemarksInfo.Yobi0 = .M01_yobi(0)
            PlotRemarksInfo.DeviceName = .M01_DeviceName.Trim
            PlotRemarksInfo.IconTop = .M01_IconTop : PlotRemarksInfo.IconLeft = .M01_IconLeft
            PlotRemarksInfo.SplitIconTop = .M01_SplitIconTop : PlotRemarksInfo.SplitIconLeft = .M01_SplitIconLeft
        End With
        ' Yobi0 holds comments in groups of three pieces, and comment n's text is piece (n-1)*3+2:
        ' comment 1 is piece 2, comment 2 is piece 5, comment 3 is piece 8. Index 0 ("no comment")
        ' always gives False.
        Return remarksIndex > 0 AndAlso GetTargetSplitData((remarksIndex - 1) * 3 + 2, PlotRemarksInfo.Yobi0).Trim <> ""
    End Function

    ''' <summary>アイコン paraIcon_Count のコメント札を置く（位置は縮尺を掛ける）。コメントが空なら隠す</summary>
    Private Sub Disp_Label_RemarksSetMain(ByVal syori As String, ByVal paraIcon_Count As Integer, ByVal paraIconInfo As String, ByVal paraRemarks As String,
                                          Optional ByVal Label_Pos_Top As Integer = 0, Optional ByVal Label_Pos_Left As Integer = 0)
        ' Use_IconInfo runs first because R_IconBackColor and R_IconForeColor below come from it.
        Use_IconInfo(paraIconInfo)
        With RemarksInfo(paraIcon_Count)
            ' An empty comment hides any existing controls for this slot and stops before anything
            ' is created.
            If paraRemarks = "" Then
                .HideCtrl()
                Return
            End If
            ' The six controls and their mouse handlers are made once per slot. Adding the
            ' handlers only at creation keeps them from being attached twice on redraw.
            If Not .HasCtrl() Then
                .NewCtrl(paraIcon_Count)
                AddHandler .LblRemarks.MouseDown, AddressOf Label_Remarks_MouseDown
                AddHandler .LblRemarks.MouseMove, AddressOf Label_Remarks_MouseMove
                AddHandler .LblRemarks.MouseUp, AddressOf Label_Remarks_MouseUp
            End If
            ' Stored label positions are unscaled, so they are multiplied by the ratio here. For
            ' example, Top 200 at 50% becomes 100.
            Floor_RemarksLabel(PictureBox_Split, PictureBox_DevArrange(paraIcon_Count), .LblRemarks, .LblRemarksBack, .PicTate, .PicTateBack, .PicYoko, .PicYokoBack,
                               paraRemarks, CInt(Label_Pos_Top * R_SplitRatio), CInt(Label_Pos_Left * R_SplitRatio), R_IconBackColor, R_IconForeColor)
        End With
    End Sub

    ''' <summary>部署移動モード：部署名を引きずる</summary>
    Private Sub Label_Depart_MouseMove(sender As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Return
        ' The pointer position is converted into PictureBox_Split client coordinates, so the
        ' label's top-left corner follows the pointer while the left button is held.
        CType(sender, Label).Location = PictureBox_Split.PointToClient(Cursor.Position)
    End Sub

    ''' <summary>部署移動モード：離した所までの移動量で部署枠とアイコンを描き直す（「移動情報の更新」で保存）</summary>
    Private Sub Label_Depart_MouseUp(sender As Object, e As MouseEventArgs)
        ' Array.IndexOf returns -1 for a sender that is not a department label, and nothing is
        ' moved then.
        Dim ix As Integer = Array.IndexOf(Label_Depart, sender)
        If ix < 0 Then Return
        ' The offset is measured from the frame's recorded left and top. For example, a frame at
        ' 100 with the label dropped at 160 gives X_PosZen 60. Frames and icons are then redrawn
        ' shifted by it.
        X_PosZen = CType(sender, Label).Left - PicBox_DepartSquare_Left(ix)
        Y_PosZen = CType(sender, Label).Top - PicBox_DepartSquare_Top(ix)
        Depart_Square_Main(R_SplitDepartCnt, 0, 0, X_PosZen, Y_PosZen)
        Disp_DiagramIcon("Off", X_PosZen, Y_PosZen)
    End Sub

    Private Sub PictureBox_Split_Trim()
        Dim wPanel As Rectangle = Panel_Base2.ClientRectangle
        ' A picture narrower than the panel is kept fully inside it. For example, panel 800,
        ' picture 600 and Left 300 become Left 200.
        If PictureBox_Split.Width <= wPanel.Width Then
            PictureBox_Split.Left = Math.Max(0, Math.Min(PictureBox_Split.Left, wPanel.Width - PictureBox_Split.Width))
        Else
            ' A picture wider than the panel may move left only until half the panel is still
            ' covered. For example, panel 800, picture 2000 and Left -1800 become -1600. It never
            ' goes further right than 2.
            PictureBox_Split.Left = Math.Min(2, Math.Max(PictureBox_Split.Left, wPanel.Width \ 2 - PictureBox_Split.Width))
        End If
        ' The vertical clamp follows the same two cases as the horizontal one.
        If PictureBox_Split.Height <= wPanel.Height Then
            PictureBox_Split.Top = Math.Max(0, Math.Min(PictureBox_Split.Top, wPanel.Height - PictureBox_Split.Height))
        Else
            PictureBox_Split.Top = Math.Min(2, Math.Max(PictureBox_Split.Top, wPanel.Height \ 2 - PictureBox_Split.Height))
        End If
    End Sub

    Private Sub Frm_Btnconfig(ByVal w_process As String, Optional ByVal w_mode As String = "")
        ' Layout is suspended so the bounds changes below apply together. TextBox5 is hidden by
        ' moving it to -100, the same way TextBox5_KeyDown hides it.
        Me.SuspendLayout()
        TextBox1.Text = "" : TextBox1.Visible = False
        TextBox5.Text = "" : TextBox5.Top = -100
        Select Case w_process
            Case "Load"
                ' The panel starts 5 pixels under the button panel and is sized from the form. The
                ' floor picture starts at the panel's size before the diagram sets its real size.
                Panel_Base2.Bounds = New Rectangle(2, Panel_button.Height + 5, Me.Width - 20, Me.Height - SystemInformation.CaptionHeight - 55)
                Panel_Base2.BackColor = Color.LightCyan
                Panel_Base2.Visible = True
                Panel_Base2.BringToFront()
                PictureBox_Split.Bounds = New Rectangle(R_FloorLeft, R_FloorTop, Panel_Base2.Width, Panel_Base2.Height)
                PictureBox_Split.Visible = True
                PictureBox_Remarks.Hide()
                PictureBox_Remarks.Height = Val(Diagram_config(0).M90_yobi5)
                ' The remarks picture is at least 150 wide whatever the configuration holds.
                PictureBox_Remarks.Width = Math.Max(150, CInt(Val(Diagram_config(0).M90_yobi6)))
                Panel_button.BringToFront() : Panel_button2.BringToFront() : Panel_button3.BringToFront()
            ' Remark search swaps the comment combo for the three comment buttons and the close
            ' button. The "_Close" case swaps them back.
            Case "Pf_RemarksSearch"
                Cmb_RemarksDisp.Hide()
                Pf_Remarks1.Show() : Pf_Remarks2.Show() : Pf_Remarks3.Show() : Pf_RemarksClose.Show()
            Case "Pf_RemarksSearch_Close"
                Cmb_RemarksDisp.Show()
                Pf_Remarks1.Hide() : Pf_Remarks2.Hide() : Pf_Remarks3.Hide() : Pf_RemarksClose.Hide()
        End Select
        Me.ResumeLayout()
        Me.Refresh()
    End Sub

    Private Function SaveFloorImageClient(Optional ByVal saveMode As String = "Floor", Optional ByVal msgFlg As Boolean = True) As Boolean
        ' Panel_Base2 holds only the visible part of the floor. SaveFloorImageMap saves the whole
        ' PictureBox_Split.
        Return SaveFloorImage(Panel_Base2, FloorImageName(R_RidgeCode, R_SplitName, "Client"), msgFlg)
    End Function

    ''' <summary>図面全体（PictureBox_Split）をJPEGに保存する</summary>
    Private Function SaveFloorImageMap(Optional ByVal saveMode As String = "Floor", Optional ByVal msgFlg As Boolean = True) As Boolean
        Return SaveFloorImage(PictureBox_Split, FloorImageName(R_RidgeCode, R_SplitName, "Map"), msgFlg)
    End Function

    ''' <summary>コントロールの姿を MyImage に取る（出力・印刷用）</summary>
    Public Sub SaveControlImage(ByVal c As Control)
        ' MyImage is shared with Image_PrintSize and PrintDocument1_PrintPage, so this must run
        ' before printing.
        MyImage = New Bitmap(c.Width, c.Height)
        MonoCapture.DrawToBitmap(c, MyImage, New Rectangle(0, 0, c.Width, c.Height))
    End Sub

    ''' <summary>表示直後の処理（描画を済ませる）。出力・印刷の前に呼ばれる</summary>
    Public Sub Perform_Shown()
        ' OnShown is called directly to raise the Shown handling. Refresh and DoEvents then let
        ' pending paints finish before a caller captures the form.
        MyBase.OnShown(EventArgs.Empty)
        Me.Refresh()
        Application.DoEvents()
    End Sub

    ''' <summary>MyImage を A3 横の1ページに収まる大きさ（p_Width, p_Height）にして印刷する（DevStokFloorPreview と同じ）</summary>
    Public Sub Image_PrintSize(ByVal c As Control)
        Using pd As New Printing.PrintDocument()
            ' プリンタが無いと用紙サイズの読み出しが例外になる：端末配置の印刷と同じくメッセージを出して続ける
            Try
            ' Margins are in hundredths of an inch. When the printer lists no A3 size, its default
            ' paper is kept.
            pd.DefaultPageSettings.Margins = New Printing.Margins(100, 0, 100, 0)
            pd.DefaultPageSettings.Landscape = True
            For Each pkSize As Printing.PaperSize In pd.PrinterSettings.PaperSizes
                If pkSize.Kind = Printing.PaperKind.A3 Then pd.DefaultPageSettings.PaperSize = pkSize : Exit For
            Next
            AddHandler pd.PrintPage, AddressOf PrintDocument1_PrintPage
            Dim wWidth As Integer = pd.DefaultPageSettings.Bounds.Width - pd.DefaultPageSettings.Margins.Left - pd.DefaultPageSettings.Margins.Right
            Dim wHeight As Integer = pd.DefaultPageSettings.Bounds.Height - pd.DefaultPageSettings.Margins.Top - pd.DefaultPageSettings.Margins.Bottom
            ' 縦横比を保って印字範囲に収める（小さい画像はそのまま）
            Dim wScale As Double = Math.Min(1, Math.Min(wWidth / MyImage.Width, wHeight / MyImage.Height))
            p_Width = CInt(Math.Floor(MyImage.Width * wScale))
            p_Height = CInt(Math.Floor(MyImage.Height * wScale))
            Using pdInstance As New PrintDialog With {.Document = pd}
                ' Printing happens only when the dialog returns OK, using the printer the user
                ' chose there.
                If pdInstance.ShowDialog = DialogResult.OK Then
                    pd.PrinterSettings = pdInstance.PrinterSettings
                    pd.Print()
                End If
            End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message, "印刷", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' The image is drawn at (60,40) page units in the size worked out by Image_PrintSize.
        e.Graphics.DrawImage(MyImage, New Rectangle(60, 40, p_Width, p_Height))
    End Sub

    ''' <summary>保存した図形（ルームマスタ：部署コード＝図面名、ルームコード＝図形番号）を表示する</summary>
    Private Sub Shape_Load()
        Dim cRoom As New ClassRoom
        cRoom.KeyD_Room.M02_DepartCode = R_SplitName
        ' Shapes are read from the room master by diagram name. When the select does not return
        ' "OK", no shape is loaded.
        If cRoom.RoomSelect(12, cRoom.KeyD_Room) <> "OK" Then Return
        Shape_Loading = True
        ' Room_Cnt is used as the last index, so the loop is inclusive.
        For i As Integer = 0 To cRoom.Room_Cnt
            With cRoom.Back_Room(i)
                Shape_Add(.M02_RoomName, .M02_remarks, .M02_RoomLeft, .M02_RoomTop, .M02_RoomWidth, .M02_RoomHeigth)
                ' The shape just added is the last one in ShapeArrange. It gets its stored room
                ' code, and its Status is set to "".
                ShapeArrange(ShapeArrangeCnt - 1).RoomCode = .M02_RoomCode
                ShapeArrange(ShapeArrangeCnt - 1).Status = ""
            End With
        Next
        Shape_Loading = False
    End Sub

    ''' <summary>図形の追加・移動・色・大きさ・削除をルームマスタに保存する</summary>
    Private Sub Shape_Save(ByVal shapeIndex As Integer)
        ' Saves are skipped while Shape_Load is replaying stored shapes.
        If Shape_Loading Then Return
        With ShapeArrange(shapeIndex)
            ' The null-conditional passes Nothing as the user code when cDevArrange is not set.
            Floor_ShapeSave(R_SplitName, .RoomCode, .Status, .ShapeName, .ShapeColor, .ShapeLeft, .ShapeTop, .ShapeWidth, .ShapeHeight, cDevArrange?.UserCode)
        End With
    End Sub

    ''' <summary>図面を左ドラッグで動かす</summary>
    Private Sub PictureBox_Split_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseDown
        ' The grab point is kept in the picture's own coordinates.
        If e.Button = MouseButtons.Left Then bDrag = True : ptDragStart = e.Location
    End Sub

    Private Sub PictureBox_Split_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseMove
        ' Because e.Location is relative to the moving picture, each move adds only the pointer
        ' travel since the last event. For example, grabbed at (50,50) and moved 10 right, e.X is
        ' 60, so Location gains 10.
        If bDrag AndAlso e.Button = MouseButtons.Left Then PictureBox_Split.Location += New Size(e.X - ptDragStart.X, e.Y - ptDragStart.Y)
    End Sub

    Private Sub PictureBox_Split_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseUp
        bDrag = False
    End Sub

    ''' <summary>右クリック：表示イメージ出力のメニュー（Shift を押しながらは部署移動、Ctrl を押しながらは図面の色のメニュー）</summary>
    Private Sub PictureBox_Split_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseClick
        ' The modifier test is exact. Shift alone opens menu 1 and Ctrl alone opens menu 2; no
        ' modifier or a combination opens the image-output menu.
        If e.Button = MouseButtons.Right Then Call If(Control.ModifierKeys = Keys.Shift, ContextMenuStrip1, If(Control.ModifierKeys = Keys.Control, ContextMenuStrip2, ContextMenuStrip4)).Show(Cursor.Position)
    End Sub

    ''' <summary>部署囲い非表示：部署名と囲いを隠す。外すと描き直す</summary>
    Private Sub Check_Depart_CheckedChanged(sender As Object, e As EventArgs) Handles Check_Depart.CheckedChanged
        ' During loading the change is ignored. Unchecking redraws the frames, and checking hides
        ' every department label and frame box.
        If FLoad_sw = "On" Then Exit Sub
        If Not Check_Depart.Checked Then Depart_Square() : Exit Sub
        For Each c As Control In Label_Depart.Cast(Of Control).Concat(PicBox_DepartSquare)
            c.Visible = False
        Next
    End Sub

    ''' <summary>出力：右クリックの「表示イメージ出力」と同じ（見えている範囲と図面全体をJPEGに）</summary>
    Private Sub Pf_JpegOutput_Click(sender As Object, e As EventArgs) Handles Pf_JpegOutput.Click
        ' The menu handler is called directly with a synthesised click on the save item, so both
        ' paths run the same code.
        ContextMenuStrip4_ItemClicked(ContextMenuStrip4, New ToolStripItemClickedEventArgs(画像を保存ToolStripMenuItem))
    End Sub

    ''' <summary>印刷：図面全体を取り込んで印刷する（DevStokFloorPreview の Pf_Print_Click と同じ）</summary>
    Private Sub Pf_Print_Click(sender As Object, e As EventArgs) Handles Pf_Print.Click
        SaveControlImage(PictureBox_Split)
        Image_PrintSize(PictureBox_Split)
    End Sub

    ''' <summary>表示倍率：図面をその倍率で描き直し、部署枠・ルーム・アイコン・コメントを置き直す（DevStokFloorPreview と同じ）</summary>
    Private Sub Cmb_DispScaling_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DispScaling.SelectedIndexChanged
        If FLoad_sw = "On" OrElse IsInputWaiting("", True) Then Exit Sub
        ' Val reads the leading number, so "150%" gives 1.5. A 1200x800 base floor then becomes
        ' 1800x1200 before everything is redrawn in the Load order.
        R_SplitRatio = Val(Cmb_DispScaling.Text) / 100
        PictureBox_Split.Size = New Size(CInt(R_SplitWidth * R_SplitRatio), CInt(R_SplitHeight * R_SplitRatio))
        Disp_DiagramSplit(strRetPath)
        Depart_Square()
        Disp_Room("Redisp")
        Disp_DiagramIcon("Off")
        Disp_Remarks()
        PictureBox_Split_Trim()
    End Sub

    ''' <summary>アイコン切替：選んだ切替のアイコンとコメントで描き直す（DevArrangeFloorCircle と同じ）</summary>
    Private Sub Cmb_DeviceChange_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DeviceChange.SelectedIndexChanged
        If FLoad_sw = "On" OrElse IsInputWaiting("", True) Then Exit Sub
        R_DeviceChange = Mid(Cmb_DeviceChange.Text, 7, 1)
        ' Every shown icon is hidden first, so icons missing from the new set do not remain. The
        ' null-conditional skips slots never created.
        For i As Integer = 0 To Icon_Count
            PictureBox_DevArrange(i)?.Hide()
        Next
        Disp_DiagramIcon("Off")
        Disp_Remarks()
    End Sub

    ''' <summary>選んだファイルに図面全体をJPEGで保存する</summary>
    Private Sub SaveFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        SaveFloorImage(PictureBox_Split, SaveFileDialog1.FileName, False)
    End Sub

    ''' <summary>図面色設定：選んだ色で図面を描き直す</summary>
    Private Sub Pf_Color_Click(sender As Object, e As EventArgs) Handles Pf_Color.Click
        ' Floor_ColorMatrix returns Nothing when no colour is chosen. Only the three colour values
        ' change; transparency is kept.
        Dim w() As String = Floor_ColorMatrix()
        If w Is Nothing Then Exit Sub
        R_MATRIX00 = w(0) : R_MATRIX11 = w(1) : R_MATRIX22 = w(2)
        Disp_DiagramSplit(strRetPath)
    End Sub

    ''' <summary>透過率設定：透過率の一覧を開く（選ぶと描き直す）</summary>
    Private Sub Pf_MatrixOnly_Click(sender As Object, e As EventArgs) Handles Pf_MatrixOnly.Click
        ' The flag is set "Off" so the next selection from the opened list is accepted.
        Cmb_MATRIX33.DroppedDown = True
        FLoad_Cmb_MATRIX33 = "Off"
    End Sub

    ''' <summary>設定を戻す：図面設定の色・透過率で描き直す</summary>
    Private Sub Pf_SetBack_Click(sender As Object, e As EventArgs) Handles Pf_SetBack.Click
        R_MATRIX00 = Diagram_config(0).M90_yobi34 : R_MATRIX11 = Diagram_config(0).M90_yobi35
        R_MATRIX22 = Diagram_config(0).M90_yobi36 : R_MATRIX33 = Diagram_config(0).M90_yobi37
        Disp_DiagramSplit(strRetPath)
    End Sub

    Private Sub Cmb_MATRIX33_MouseClick(sender As Object, e As MouseEventArgs) Handles Cmb_MATRIX33.MouseClick
        FLoad_Cmb_MATRIX33 = "Off"
    End Sub

    ''' <summary>透過率を選んだら（利用者の操作のときだけ）図面を描き直す</summary>
    Private Sub Cmb_MATRIX33_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_MATRIX33.SelectedIndexChanged
        ' Only a selection made after a click or the transparency menu redraws. The flag goes back
        ' to "On" at once, so later programmatic changes are ignored.
        If FLoad_Cmb_MATRIX33 <> "Off" Then Exit Sub
        FLoad_Cmb_MATRIX33 = "On"
        R_MATRIX33 = Cmb_MATRIX33.Text
        Disp_DiagramSplit(strRetPath)
    End Sub

    ''' <summary>図面の色のメニュー（設定マスタ登録は今の色・透過率を図面設定に保存する）</summary>
    Private Sub ContextMenuStrip2_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip2.ItemClicked
        ' The dispatch is by item text, so these strings must match the menu item texts exactly.
        Select Case e.ClickedItem.Text
            Case "図面色設定" : Pf_Color_Click(sender, e)
            Case "透過率設定" : Pf_MatrixOnly_Click(sender, e)
            Case "設定を戻す" : Pf_SetBack_Click(sender, e)
            Case "設定マスタ登録" : Floor_SaveMatrix(R_MATRIX00, R_MATRIX11, R_MATRIX22, R_MATRIX33)
        End Select
    End Sub

    ''' <summary>フロア：フロア図面の選択（DiagramDialogPreview）を開く</summary>
    Private Sub Pf_Floor_Click(sender As Object, e As EventArgs) Handles Pf_Floor.Click
        Open_Form(cDiagramDialogPreview, Function() New DiagramDialogPreview(""))
    End Sub

    ''' <summary>ダブルクリックで図面を左上に戻す</summary>
    Private Sub Panel_Base2_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles Panel_Base2.MouseDoubleClick
        ' Double-click puts the floor at (0,0), not at the (2,2) used when loading.
        PictureBox_Split.Location = Point.Empty
    End Sub

    ''' <summary>コメント入力：Enter で選んでいる欄に保存（空なら消す。新しい欄はアイコンの右下に置く）、Esc でやめる</summary>
    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        ' Only Enter and Esc act, and both end by hiding the box and redrawing the comments.
        If e.KeyCode <> Keys.Enter AndAlso e.KeyCode <> Keys.Escape Then Exit Sub
        ' Saving needs comment mode, a chosen icon and a comment slot of 1 or more.
        If e.KeyCode = Keys.Enter AndAlso Remarks_Room_Flg = "Remarks" AndAlso PlotRemarksInfo.IconIndex <> -1 AndAlso R_RemarksPos > 0 Then
            Use_Remarks(PlotRemarksInfo.Yobi0)
            Dim pic As PictureBox = PictureBox_DevArrange(PlotRemarksInfo.IconIndex)
            ' Empty trimmed text saves three empty pieces. Otherwise the label is placed two icon
            ' sizes below and right of the icon: an icon at top 300, left 200 and 32x32 gives top
            ' 364, left 264. "Upd" is passed when the slot already has a name.
            Update_Remarks(PlotRemarksInfo.ArrangeCode, "yobi0", If(Floor_RemarksText(TextBox1).Trim = "", Set_Remarks("", "", ""),
                           Set_Remarks(PlotRemarksInfo.IconTop + pic.Height * 2, PlotRemarksInfo.IconLeft + pic.Width * 2, TextBox1.Text, If(R_RemarksName(R_RemarksPos - 1) = "", "", "Upd"))))
        End If
        TextBox1.Hide()
        Disp_Remarks()
    End Sub

    ''' <summary>定型文の変更：Enter で名称マスタに保存して一覧を出し直す、Esc でやめる</summary>
    Private Sub TextBox5_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox5.KeyDown
        ' Piece 2 of the box's tag identifies the name record. After Enter or Esc, the list is
        ' rebuilt for the comment shown in the combo.
        If e.KeyCode = Keys.Enter Then Update_Name(GetTargetSplitData(2, TextBox5.Tag.ToString), "namename", Floor_RemarksText(TextBox5))
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Escape Then TextBox5.Top = -100 : Select_LabelSearchRemarks(Cmb_RemarksDisp.SelectedIndex)
    End Sub

    ''' <summary>付箋の残りの部分（DevArrangeFloorCircle と同じ）</summary>
    Partial Private Structure RemarksInfoType
        ''' <summary>
        ''' Status 1 marks that NewCtrl has built the controls. HasCtrl also requires the label to
        ''' exist.
        ''' </summary>
        Dim Status As Integer

        ''' <summary>
        ''' A slot that already has controls is left untouched. New controls start hidden with names
        ''' carrying the slot index.
        ''' </summary>
        Public Sub NewCtrl(ByVal idx As Integer)
            If Not HasCtrl() Then
                Status = 1
                LblRemarks = New Label() With {.Name = "Label_Remarks" & idx, .Visible = False}
                LblRemarksBack = New Label() With {.Name = "Label_RemarksBack" & idx, .Visible = False}
                PicTate = New PictureBox() With {.Name = "PictureBox_Tate" & idx, .Visible = False}
                PicTateBack = New PictureBox() With {.Name = "PictureBox_TateBack" & idx, .Visible = False}
                PicYoko = New PictureBox() With {.Name = "PictureBox_Yoko" & idx, .Visible = False}
                PicYokoBack = New PictureBox() With {.Name = "PictureBox_YokoBack" & idx, .Visible = False}
            End If
        End Sub

        Public Function HasCtrl() As Boolean
            Return Status = 1 AndAlso LblRemarks IsNot Nothing
        End Function

        ''' <summary>
        ''' A slot without controls reads as an empty comment.
        ''' </summary>
        Public Function GetText() As String
            Return If(HasCtrl(), LblRemarks.Text, "")
        End Function
    End Structure

    ''' <summary>コメント・詳細入力の対象アイコン（DevArrangeFloorCircle の PlotInfo_Type と同じ項目）</summary>
    Private Structure PlotInfo_Type
        Dim SrcRowIndex As Integer
        Dim LabelText As String
        Dim LabelTag As String
        Dim IconIndex As Integer
        Dim IconTag As String
        Dim ArrangeCode As String
        Dim OldAssetNo As String
        Dim DepartCode As String
        Dim DeviceName As String
        Dim Other As String
        Dim Yobi0 As String
        Dim IconTop As Integer
        Dim IconLeft As Integer
        Dim SplitIconTop As Integer
        Dim SplitIconLeft As Integer

        ''' <summary>
        ''' -1 in the index and coordinate fields marks "no icon". Callers test IconIndex against
        ''' -1.
        ''' </summary>
        Public Sub Clear()
            SrcRowIndex = -1 : IconIndex = -1 : IconTop = -1 : IconLeft = -1 : SplitIconTop = -1 : SplitIconLeft = -1
            LabelText = "" : LabelTag = "" : IconTag = "" : ArrangeCode = "" : OldAssetNo = "" : DepartCode = "" : DeviceName = "" : Other = "" : Yobi0 = ""
        End Sub
    End Structure

End Class
