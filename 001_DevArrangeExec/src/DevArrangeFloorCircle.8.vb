Imports DevClassLib

Partial Public Class DevArrangeFloorCircle
    Inherits System.Windows.Forms.Form

    ''' <summary>アイコン情報（M01 other）の列：0 配置コード、1 背景色、2 文字色、18 画像</summary>
    Private Enum Icon_ColIndx
        ArrangeCode = 0
        BackColor = 1
        ForeColor = 2
        ''' <summary>
        ''' Icon_Disp reads this field from the icon tag to choose the picture.
        ''' </summary>
        Picture = 18
    End Enum

    ''' <summary>
    ''' 端末（ParaArrangeCode）のあるフロア図面を開き、その端末を中央に丸で示す。ParaDevChange はアイコン切替、
    ''' ParaDiagramName は図面（空ならその端末の図面）、ParaProc は処理（"RelocationList" は移設図面）。
    ''' </summary>
    Public Sub New(ByVal ParaArrangeCode As String, ByVal ParaDevChange As String, ByVal ParaDiagramName As String, ByVal ParaProc As String, ByVal ParaDispOption As String)
        ' Set before InitializeComponent so that the CheckedChanged and SelectedIndexChanged
        ' handlers, which test it, return early. Me_Load switches it to "Off" only after drawing.
        FLoad_sw = "On"                         'InitializeComponent の既定値で選択の処理が動かないように
        InitializeComponent()
        R_ParaArrangeCode = ParaArrangeCode
        R_ParaDevChange = ParaDevChange
        R_ParaDiagramName = ParaDiagramName
        R_Proc = ParaProc
        R_ParaDispOption = ParaDispOption
        lobjDevice = New ADODB.Recordset
        lobjRoom = New ADODB.Recordset
        lobjConfig = New ADODB.Recordset
    End Sub

    ''' <summary>図面、部署枠、ルーム、アイコンをデータベースから表示し、端末を丸で示す</summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Cursor.Current = Cursors.WaitCursor
        Sagyou_heigth = Screen.PrimaryScreen.WorkingArea.Height
        Sagyou_width = Screen.PrimaryScreen.WorkingArea.Width
        Floor_ConfigLoad()
        ' Both counts hold last indices, one less than the array lengths.
        Icon_config_Cnt = Icon_config.Length - 1
        Icon_config_Cnt2 = Icon_config2.Length - 1
        Dim cCom As New ClassCommon
        cCom.All_load(Me, TextBox2)
        ' When both Top and Left are -1, the form is placed under cMenu and spans the working
        ' area.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = cMenu.Top + cMenu.Height - 40
            Me.Left = 2
            Me.Width = Sagyou_width - 4
            Me.Height = Sagyou_heigth - Me.Top
        End If
        R_MATRIX00 = Diagram_config(0).M90_yobi34 : R_MATRIX11 = Diagram_config(0).M90_yobi35
        R_MATRIX22 = Diagram_config(0).M90_yobi36 : R_MATRIX33 = Diagram_config(0).M90_yobi37
        R_DeviceChange = R_ParaDevChange

        ' Sizes the per-icon arrays to 1000 slots, 0 to 999.
        Dev_Count = 999
        ' -1 means no icon has been shown yet. Icon_Disp raises it to the highest slot used, and
        ' the redraw loops run from 0 to this value.
        Icon_Count = -1
        ' Four boxes per department: for R_DepartCount 2 the upper bound is 11, which gives 12
        ' boxes for departments 0 to 2.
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
        ReDim Label_Room(R_RoomCount), R_RoomCode(R_RoomCount), PictureBox_Frame(FrameCount)
        Disp_Room_Init()
        ' One slot for each of the four "上|左|文字|" groups.
        ReDim R_RemarksTop(3), R_RemarksLeft(3), R_RemarksName(3)
        cm = New Imaging.ColorMatrix
        ia = New Imaging.ImageAttributes
        PlotInfo.Clear()
        PlotRemarksInfo.Clear()
        AdjustmentInfo.Clear()
        RelocationInfo.Clear()

        Cmb_DeviceChange.Items.AddRange({"ｱｲｺﾝ切替1", "ｱｲｺﾝ切替2", "ｱｲｺﾝ切替3", "ｱｲｺﾝ切替4"})
        ' Val(code) - 1, clamped to 0..3: "2" gives 1, "" gives 0, and "9" gives 3. The change
        ' handler is idle while FLoad_sw is "On".
        Cmb_DeviceChange.SelectedIndex = Math.Max(0, Math.Min(3, CInt(Val(R_ParaDevChange)) - 1))
        Cmb_DevCode.Items.Clear()
        Cmb_DevCode.Items.AddRange({"端末CD", "資産番号", "連続番号", "空白"})
        Cmb_DevCode.Text = If(Trim(Diagram_config(0).M90_yobi22) = "", "空白", Trim(Diagram_config(0).M90_yobi22))
        Cmb_RemarksDisp.Items.AddRange({"コメントなし", "コメント１", "コメント２", "コメント３"})
        Cmb_RemarksDisp.SelectedIndex = 1
        R_M90_yobi33 = Val(Diagram_config(0).M90_yobi33)
        R_M90_yobi42 = Val(Diagram_config(0).M90_yobi42)

        ' 図面：指定が無ければ端末の図面（M01 yobi3）、それも無ければその部署の図面（M10 yobi5 の最後）
        GetDepartMaster()
        GetRidgeMaster()
        Dim cDev As New ClassDevArrange
        cDev.KeyD_DevArrange.M01_ArrangeCode = R_ParaArrangeCode
        Dim wFloor As String = R_ParaDiagramName
        ' The device lookup by arrange code happens only when no diagram name was given.
        If wFloor = "" AndAlso cDev.DeviceSelect(13, cDev.KeyD_DevArrange, "") = "OK" Then
            wFloor = cDev.Back_DevArrange(0).M01_yobi(3).Trim
            For Each wDepart As DepartMaster_Type In DepartMaster
                ' Falls back to the last "|" part of the department's Yobi5 only when the device
                ' has no drawing in yobi 3. For example, "x|3F.jpg" gives "3F.jpg".
                If wFloor = "" AndAlso wDepart.DepartCode = cDev.Back_DevArrange(0).M01_DepartCode.Trim Then wFloor = Split(wDepart.Yobi5, "|").Last.Trim
            Next
        End If
        ' A value containing "\" or "/" is used as a path. A bare name is joined to 資料先Path,
        ' JpegPath and "\".
        strRetPath = If(wFloor.IndexOfAny({"\"c, "/"c}) >= 0, wFloor, cCom.Get_Default("資料先Path") & cCom.Get_Default("JpegPath") & "\" & wFloor).Replace(IO.Path.DirectorySeparatorChar, "\"c)
        R_SplitName = Split(strRetPath, "\").Last
        ' The ridge code is worked out from the image file name alone and is also used to name
        ' saved images.
        R_RidgeCode = GetRidgeCodeFromImage(R_SplitName)
        Me.Text = "フロア図面 - " & R_SplitName & "（" & GetRidgeName(R_RidgeCode) & "）"

        ' Fills the client area below the button panel, with a margin of 2 on each side.
        Panel_Base2.Bounds = New Rectangle(2, Panel_button.Bottom + 5, Me.ClientSize.Width - 4, Me.ClientSize.Height - Panel_button.Bottom - 7)
        Panel_Base2.Visible = True
        PictureBox_Split.Location = New Point(2, 2)
        Disp_DiagramSplit(strRetPath)
        ' 図面が無い（「図面が選択されていません。」のあと）：部署枠は描かず、画面を閉じる
        If PictureBox_Split.Image Is Nothing Then BeginInvoke(New MethodInvoker(Sub() Pf_Close_Click(Pf_Close, EventArgs.Empty))) : Exit Sub
        Depart_Square()
        Disp_Room()
        Disp_DiagramIcon()
        ' The handlers become active only from here.
        FLoad_sw = "Off"
        Cmb_RemarksDisp_SelectedIndexChanged(Nothing, Nothing)
        ' 移設図面（RelocationList）：部署 ParaDispOption の出力対象一覧を出力・印刷するパネル（ダブルクリックで出力／印刷を切り替える）
        If R_Proc = "RelocationList" Then
            ' The department passed by DevArrangeAllList2; it matches the Target<部署>.Txt file
            ' written there.
            R_ProcSub = R_ParaDispOption
            BtnSubModeOk.Text = "出力"
            LblSubModeMsg.Text = "移設図面（" & R_ProcSub & "）"
            PnlSubModeMenu.Show()
            PnlSubModeMenu.BringToFront()
        End If
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        ' When IsInputWaiting returns True, the close is cancelled.
        If IsInputWaiting("", True) Then Exit Sub
        If DevArrangeTreeViewInstance IsNot Nothing AndAlso Not DevArrangeTreeViewInstance.IsDisposed Then DevArrangeTreeViewInstance.Close()
        Dim cCom As New ClassCommon
        ' All_UNload runs before Close, while the form's controls are still alive.
        cCom.All_UNload(Me)
        Me.Close()
        ' Clears the shared reference that DevArrangeAllList2 checks before opening a new view.
        cDevArrangeFloorCircle = Nothing
    End Sub

    ''' <summary>アイコン1つを表示する（位置は分割画面の座標 － 補正値）</summary>
    Private Sub Icon_Disp(ByVal ix As Integer, ByVal iconTag As String, ByVal iconLeft As Integer, ByVal iconTop As Integer,
                          ByVal leftAdj As Integer, ByVal topAdj As Integer, ByVal departCode As String, ByVal deviceCode As String, ByVal iconInfo As String)
        ' Controls are created once per slot and reused on every redraw, as is the context menu.
        If PictureBox_DevArrange(ix) Is Nothing Then
            PictureBox_DevArrange(ix) = New PictureBox With {.Name = "PictureBox_DevArrange" & ix}
            Floor_IconMenu(PictureBox_DevArrange(ix), ContextMenuStrip3)
            Label_DevCode(ix) = New Label With {.Name = "Label_DevCode" & ix}
        End If
        ' Keeps the highest slot used so that hide and redraw loops cover every icon.
        If ix > Icon_Count Then Icon_Count = ix
        Dim pic As PictureBox = PictureBox_DevArrange(ix)
        Floor_IconPicture(pic, iconTag, GetPicImage(GetTargetSplitData(Icon_ColIndx.Picture, iconTag).Trim))
        ' Screen position is the split coordinate minus the adjustment. For example, 500 - 20
        ' gives Left 480.
        pic.Location = New Point(iconLeft - leftAdj, iconTop - topAdj)
        pic.IsAccessible = True
        ' Added to the drawing rather than the form, so the icon moves with the drawing when it is
        ' dragged.
        PictureBox_Split.Controls.Add(pic)
        pic.Show()
        pic.BringToFront()
        ToolTip1.SetToolTip(pic, Floor_IconToolTip(departCode, deviceCode, iconInfo))
        Disp_Label_DevCode(ix, departCode, pic.Top, pic.Left, deviceCode, GetTargetSplitData(0, iconInfo).Trim, 0, "SelectOff")
    End Sub

    ''' <summary>アイコン情報（M01 other）を R_～ に分解する</summary>
    Private Sub Use_IconInfo(ByVal iconInfo As String)
        Floor_UseIconInfo(Me, iconInfo)
    End Sub

    Private Sub DispNot_DepartSquareSmallLabel()
        ' この画面には部署の小ラベルがない（DevArrange にのみある）
    End Sub

    ''' <summary>端末の位置 (x, y) を中心に丸（PicCircle）をアイコンの後ろに出す</summary>
    Private Sub Icon_Circle(ByVal x As Integer, ByVal y As Integer)
        ' Control_SetRegion shapes PicCircle as a red ring.
        Control_SetRegion(PicCircle, "Ring", "Red")
        ' Centres the ring on (x, y). For example, x 300 with a width of 40 gives Left 280.
        PicCircle.Location = New Point(x - PicCircle.Width \ 2, y - PicCircle.Height \ 2)
        PictureBox_Split.Controls.Add(PicCircle)
        PicCircle.Show()
        ' Sent behind the icons inside PictureBox_Split, so the ring surrounds the icon without
        ' covering it.
        PicCircle.SendToBack()
    End Sub

    ''' <summary>コメントがあればその位置を PlotRemarksInfo に取り、選んでいるコメント欄に文字があるかを返す</summary>
    Private Function IsAlreadyRegist_Remarks(ByVal arrangeCode As String, ByVal remarksIndex As Integer) As Boolean
        Dim cDev As New ClassDevArrange
        cDev.KeyD_DevArrange.M01_ArrangeCode = arrangeCode
        ' If the device is not found, PlotRemarksInfo is left unchanged and False is returned.
        If cDev.DeviceSelect(13, cDev.KeyD_DevArrange, "") <> "OK" Then Return False
        With cDev.Back_DevArrange(0)
            PlotRemarksInfo.Yobi0 = .M01_yobi(0)
            PlotRemarksInfo.DeviceName = .M01_DeviceName.Trim
            PlotRemarksInfo.IconTop = .M01_IconTop : PlotRemarksInfo.IconLeft = .M01_IconLeft
            PlotRemarksInfo.SplitIconTop = .M01_SplitIconTop : PlotRemarksInfo.SplitIconLeft = .M01_SplitIconLeft
        End With
        ' Comment k's text is field (k-1)*3+2: fields 2, 5 and 8 for comments 1 to 3. An index of
        ' 0 always gives False.
        Return remarksIndex > 0 AndAlso GetTargetSplitData((remarksIndex - 1) * 3 + 2, PlotRemarksInfo.Yobi0).Trim <> ""
    End Function

    ''' <summary>コメント（"上|左|文字|" を4組）を R_Remarks～ に分ける</summary>
    Public Sub Use_Remarks(ByVal w_RemarksInfo As String)
        ' Group i takes fields i*3 to i*3+2. For example, group 2 reads fields 6, 7 and 8.
        For i As Integer = 0 To 3
            R_RemarksTop(i) = GetTargetSplitData(i * 3, w_RemarksInfo)
            R_RemarksLeft(i) = GetTargetSplitData(i * 3 + 1, w_RemarksInfo)
            R_RemarksName(i) = GetTargetSplitData(i * 3 + 2, w_RemarksInfo)
        Next
    End Sub

    ''' <summary>選んでいるコメント欄（R_RemarksPos）を変えて、4組の "上|左|文字|" を返す（欄 0 は ""）</summary>
    Public Function Set_Remarks(ByVal para_RemarksTop As String, ByVal para_RemarksLeft As String, ByVal para_Remarksname As String, Optional ByVal mode As String = "") As String
        ' Relies on Use_Remarks having filled the arrays first, so the other three groups are
        ' returned unchanged.
        R_RemarksPos = Cmb_RemarksDisp.SelectedIndex
        ' "コメントなし" (index 0) returns "" and leaves the arrays untouched.
        If R_RemarksPos <= 0 Then Return ""
        ' "Upd" keeps the stored position and changes only the text.
        If mode <> "Upd" Then
            R_RemarksTop(R_RemarksPos - 1) = para_RemarksTop
            R_RemarksLeft(R_RemarksPos - 1) = para_RemarksLeft
        End If
        R_RemarksName(R_RemarksPos - 1) = para_Remarksname
        ' Returns 12 fields, each ending in "|", for example "t0|l0|n0|t1|l1|n1|…|".
        Return String.Concat(Enumerable.Range(0, 4).Select(Function(i) R_RemarksTop(i) & "|" & R_RemarksLeft(i) & "|" & R_RemarksName(i) & "|"))
    End Function

    Private Sub Disp_Label_RemarksSetMain(ByVal syori As String, ByVal paraIcon_Count As Integer, ByVal paraIconInfo As String, ByVal paraRemarks As String,
                                          Optional ByVal Label_Pos_Top As Integer = 0, Optional ByVal Label_Pos_Left As Integer = 0)
        ' Fills the icon colours that Floor_RemarksLabel uses below, so it must run first.
        Use_IconInfo(paraIconInfo)
        With RemarksInfo(paraIcon_Count)
            ' An empty comment hides any label already shown for this icon.
            If paraRemarks = "" Then
                .HideCtrl()
                Return
            End If
            ' Mouse handlers are attached only when the controls are created, so a redraw never
            ' attaches them twice.
            If Not .HasCtrl() Then
                .NewCtrl(paraIcon_Count)
                AddHandler .LblRemarks.MouseDown, AddressOf Label_Remarks_MouseDown
                AddHandler .LblRemarks.MouseMove, AddressOf Label_Remarks_MouseMove
                AddHandler .LblRemarks.MouseUp, AddressOf Label_Remarks_MouseUp
            End If
            Floor_RemarksLabel(PictureBox_Split, PictureBox_DevArrange(paraIcon_Count), .LblRemarks, .LblRemarksBack, .PicTate, .PicTateBack, .PicYoko, .PicYokoBack,
                               paraRemarks, Label_Pos_Top, Label_Pos_Left, R_IconBackColor, R_IconForeColor)
        End With
    End Sub

    Private Sub Label_Depart_MouseMove(sender As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Return
        ' The label follows the cursor in drawing coordinates while the left button is held.
        CType(sender, Label).Location = PictureBox_Split.PointToClient(Cursor.Position)
    End Sub

    ''' <summary>部署移動モード：離した所までの移動量で部署枠とアイコンを描き直す（「移動情報の更新」で保存）</summary>
    Private Sub Label_Depart_MouseUp(sender As Object, e As MouseEventArgs)
        ' Finds which department label was dropped; an unknown sender is ignored.
        Dim ix As Integer = Array.IndexOf(Label_Depart, sender)
        If ix < 0 Then Return
        ' The offset from the frame's stored position. For example, a label at Left 350 over a
        ' frame at 300 gives 50.
        X_PosZen = CType(sender, Label).Left - PicBox_DepartSquare_Left(ix)
        Y_PosZen = CType(sender, Label).Top - PicBox_DepartSquare_Top(ix)
        Depart_Square_Main(R_SplitDepartCnt, 0, 0, X_PosZen, Y_PosZen)
        ' Icons are redrawn shifted by the same offset as the department frames.
        Disp_DiagramIcon("Off", X_PosZen, Y_PosZen)
    End Sub

    ''' <summary>見えている範囲（Panel_Base2）をJPEGに保存する。fileName が空なら画像出力先に</summary>
    Private Function SaveFloorImageClient(Optional ByVal saveMode As String = "Floor", Optional ByVal msgFlg As Boolean = True, Optional ByVal fileName As String = "") As Boolean
        ' "Client" saves only the visible panel area, while the map variant saves the whole
        ' drawing.
        Return SaveFloorImage(Panel_Base2, If(fileName = "", FloorImageName(R_RidgeCode, R_SplitName, "Client"), fileName), msgFlg)
    End Function

    ''' <summary>図面全体（PictureBox_Split）をJPEGに保存する。fileName が空なら画像出力先に</summary>
    Private Function SaveFloorImageMap(Optional ByVal saveMode As String = "Floor", Optional ByVal msgFlg As Boolean = True, Optional ByVal fileName As String = "") As Boolean
        Return SaveFloorImage(PictureBox_Split, If(fileName = "", FloorImageName(R_RidgeCode, R_SplitName, "Map"), fileName), msgFlg)
    End Function

    ''' <summary>図面を左ドラッグで動かす</summary>
    Private Sub PictureBox_Split_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseDown
        If e.Button = MouseButtons.Left Then bDrag = True : ptDragStart = e.Location
    End Sub

    Private Sub PictureBox_Split_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseMove
        ' The e coordinates are relative to the moving box, so a fixed start point works. For
        ' example, pressing at (100,100) and moving to (110,100) shifts the box by 10, and the
        ' cursor is back at (100,100) in the box.
        If bDrag AndAlso e.Button = MouseButtons.Left Then PictureBox_Split.Location += New Size(e.X - ptDragStart.X, e.Y - ptDragStart.Y)
    End Sub

    Private Sub PictureBox_Split_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseUp
        bDrag = False
    End Sub

    ''' <summary>右クリック：表示イメージ出力のメニュー（Shift を押しながらは部署移動のメニュー）</summary>
    Private Sub PictureBox_Split_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseClick
        ' The modifier must be exactly Shift; Shift+Ctrl opens menu 4.
        If e.Button = MouseButtons.Right Then Call If(Control.ModifierKeys = Keys.Shift, ContextMenuStrip1, ContextMenuStrip4).Show(Cursor.Position)
    End Sub

    ''' <summary>部署囲い非表示：部署名と囲いを隠す。外すと描き直す</summary>
    Private Sub Check_Depart_CheckedChanged(sender As Object, e As EventArgs) Handles Check_Depart.CheckedChanged
        If FLoad_sw = "On" Then Exit Sub
        ' Unchecking redraws the frames; checking hides every label and frame.
        If Not Check_Depart.Checked Then Depart_Square() : Exit Sub
        For Each c As Control In Label_Depart.Cast(Of Control).Concat(PicBox_DepartSquare)
            c.Visible = False
        Next
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Draws MyImage offset 60 by 40 on the page at p_Width × p_Height.
        e.Graphics.DrawImage(MyImage, New Rectangle(60, 40, p_Width, p_Height))
    End Sub

    ''' <summary>選んだファイルに図面全体をJPEGで保存する</summary>
    Private Sub SaveFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        ' False is passed for msgFlg.
        SaveFloorImage(PictureBox_Split, SaveFileDialog1.FileName, False)
    End Sub

    Private Sub Cmb_DeviceChange_MouseClick(sender As Object, e As MouseEventArgs) Handles Cmb_DeviceChange.MouseClick
        ' The result is ignored; only the call itself matters here.
        IsInputWaiting("", True)
    End Sub

    ''' <summary>アイコン切替：選んだ切替のアイコンとコメントで描き直す</summary>
    Private Sub Cmb_DeviceChange_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DeviceChange.SelectedIndexChanged
        If FLoad_sw = "On" OrElse IsInputWaiting("", True) Then Exit Sub
        ' The seventh character of the item text is the switch number: "ｱｲｺﾝ切替3" gives "3".
        R_DeviceChange = Mid(Cmb_DeviceChange.Text, 7, 1)
        ' Hides every slot so that icons missing from the new switch do not stay on screen.
        For i As Integer = 0 To Icon_Count
            PictureBox_DevArrange(i).Hide()
        Next
        Disp_DiagramIcon("Off")
        ' Comments depend on R_DeviceChange, so they are redrawn as well.
        Cmb_RemarksDisp_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>コメント欄の切替：選んだ欄のコメントを各アイコンに出す</summary>
    Private Sub Cmb_RemarksDisp_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_RemarksDisp.SelectedIndexChanged
        If FLoad_sw = "On" Then Exit Sub
        For i As Integer = 0 To Icon_Count
            RemarksInfo(i).HideCtrl()
        Next
        ' Each row holds the icon slot, icon info, comment text, top and left, in the order that
        ' Disp_Label_RemarksSetMain takes them.
        For Each r As Object() In Floor_Remarks(R_SplitName, R_DeviceChange, Cmb_RemarksDisp.SelectedIndex)
            Disp_Label_RemarksSetMain("Label", r(0), r(1), r(2), r(3), r(4))
        Next
    End Sub

    ''' <summary>コメント入力：Enter で選んでいる欄に保存（空なら消す。新しい欄はアイコンの右下に置く）、Esc でやめる</summary>
    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        ' Only Enter and Esc act. Esc closes the box without saving.
        If e.KeyCode <> Keys.Enter AndAlso e.KeyCode <> Keys.Escape Then Exit Sub
        If e.KeyCode = Keys.Enter AndAlso Remarks_Room_Flg = "Remarks" AndAlso PlotRemarksInfo.IconIndex <> -1 AndAlso Cmb_RemarksDisp.SelectedIndex > 0 Then
            ' Loads the icon's stored comments first so that Set_Remarks keeps the other three
            ' groups.
            Use_Remarks(PlotRemarksInfo.Yobi0)
            Dim pic As PictureBox = PictureBox_DevArrange(PlotRemarksInfo.IconIndex)
            ' Blank text clears the selected field, including its position. A new field is placed
            ' two icon sizes right and down: for example, IconTop 200 with a height of 32 gives
            ' 264. An existing field is updated with "Upd" and keeps its position.
            Update_Remarks(PlotRemarksInfo.ArrangeCode, "yobi0", If(Floor_RemarksText(TextBox1).Trim = "", Set_Remarks("", "", ""),
                           Set_Remarks(PlotRemarksInfo.IconTop + pic.Height * 2, PlotRemarksInfo.IconLeft + pic.Width * 2, TextBox1.Text, If(R_RemarksName(Cmb_RemarksDisp.SelectedIndex - 1) = "", "", "Upd"))))
        End If
        TextBox1.Hide()
        ' Runs for both keys, so the labels always reflect the stored comments.
        Cmb_RemarksDisp_SelectedIndexChanged(sender, e)
    End Sub

End Class
