Imports DevClassLib

Partial Public Class DevArrangeFloorPlot
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' フロア図面：情報設定を開く。ParaDiagramName はフロア図面（画像ファイル）、ParaProc は呼出し元。
    ''' 端末一覧（DevArrangeAllListPlot / Plot2）の行をアイコンに置くと、その資産情報で端末を更新する。
    ''' </summary>
    Public Sub New(ByVal ParaArrangeCode As String, ByVal ParaDevChange As String, ByVal ParaDiagramName As String, ByVal ParaProc As String)
        ' FLoad_sw stays "On" through the rest of the constructor and all of Me_Load. The
        ' Check_Depart, Cmb_DeviceChange and Cmb_RemarksDisp change handlers test it and exit, so
        ' setting SelectedIndex and Text while loading redraws nothing. Me_Load sets it to "Off"
        ' only after the diagram, frames and icons exist.
        FLoad_sw = "On"                         'InitializeComponent の既定値で選択の処理が動かないように
        InitializeComponent()
        R_ParaArrangeCode = ParaArrangeCode
        R_ParaDevChange = ParaDevChange
        ' Each directory separator becomes "\" so that Me_Load's Split(strRetPath, "\").Last
        ' yields the bare image file name. That name is R_SplitName, the key for every department,
        ' device and comment lookup.
        R_ParaDiagramName = ParaDiagramName.Replace(IO.Path.DirectorySeparatorChar, "\"c)
        ' strRetPath keeps the path so the colour and transparency handlers can call
        ' Disp_DiagramSplit again without the constructor arguments.
        strRetPath = R_ParaDiagramName
        R_Proc = ParaProc
        lobjDevice = New ADODB.Recordset
        lobjRoom = New ADODB.Recordset
        lobjConfig = New ADODB.Recordset
    End Sub

    ''' <summary>図面、部署枠、アイコン（資産番号のあるものは強調）をデータベースから表示する</summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Floor_ConfigLoad must run first, because everything below reads Diagram_config,
        ' Icon_config or DevArrangeFloor_config.
        Cursor.Current = Cursors.WaitCursor
        Sagyou_heigth = Screen.PrimaryScreen.WorkingArea.Height
        Sagyou_width = Screen.PrimaryScreen.WorkingArea.Width
        Floor_ConfigLoad()
        ' These counts are upper indexes (Length - 1), so an empty array gives -1.
        Icon_config_Cnt = Icon_config.Length - 1
        Icon_config_Cnt2 = Icon_config2.Length - 1
        Dim cCom As New ClassCommon
        cCom.All_load(Me, TextBox2)
        ' Top and Left both at -1 after All_load mean there is no stored position. The form then
        ' sits below cMenu, overlapping it by 40 px, and fills the remaining work area with a 2 px
        ' margin at each side. Example: cMenu.Top 0 and Height 100 give Top 60, Width = work width
        ' - 4, Height = work height - 60.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = cMenu.Top + cMenu.Height - 40
            Me.Left = 2
            Me.Width = Sagyou_width - 4
            Me.Height = Sagyou_heigth - Me.Top
        End If
        ' The colour matrix values are kept as strings and converted with Val in
        ' Disp_DiagramSplit. Pf_SetBack_Click reloads these same four fields.
        R_MATRIX00 = Diagram_config(0).M90_yobi34 : R_MATRIX11 = Diagram_config(0).M90_yobi35
        R_MATRIX22 = Diagram_config(0).M90_yobi36 : R_MATRIX33 = Diagram_config(0).M90_yobi37

        ' Dev_Count is the highest icon index, so the icon arrays hold 1000 entries (0 to 999).
        ' Icon_Count -1 means no icon control exists yet, so the loops from 0 To Icon_Count run
        ' zero times.
        Dev_Count = 999
        Icon_Count = -1
        ' Each department uses four line boxes at indexes i*4 to i*4+3. Example: R_DepartCount 2
        ' gives an upper index of 11, which is 12 boxes for departments 0 to 2.
        ReDim Label_Depart(R_DepartCount), PicBox_DepartSquare(R_DepartCount * 4 + 3), R_SplitDepart(R_DepartCount), R_Splitleft(R_DepartCount), R_SplitTop(R_DepartCount)
        ReDim PicBox_DepartSquare_Left(R_DepartCount), PicBox_DepartSquare_Left_Wid(R_DepartCount), PicBox_DepartSquare_Width(R_DepartCount)
        ReDim PicBox_DepartSquare_Top(R_DepartCount), PicBox_DepartSquare_Top_Hig(R_DepartCount), PicBox_DepartSquare_Height(R_DepartCount)
        For i As Integer = 0 To R_DepartCount
            ' The labels and line boxes are only created here, hidden. Depart_Square sets their
            ' text, bounds and parent.
            Label_Depart(i) = New Label With {.Name = "Label_Depart" & i, .Text = "", .Visible = False, .AutoSize = True, .BackColor = Color.FromName(Diagram_config(0).M90_yobi19)}
        Next
        For i As Integer = 0 To PicBox_DepartSquare.Length - 1
            PicBox_DepartSquare(i) = New PictureBox With {.Name = "PicBox_DepartSquare" & i, .Visible = False, .BackColor = Color.FromName(Diagram_config(0).M90_yobi28)}
        Next
        ' The comment arrays have upper index 3, giving four comment slots. Each slot is a
        ' top|left|name triplet in the stored string.
        ReDim PictureBox_DevArrange(Dev_Count), Label_DevCode(Dev_Count), RemarksInfo(Dev_Count), R_DevArrangeCode(Dev_Count), R_SplitIconleft(Dev_Count), R_SplitIconTop(Dev_Count)
        ReDim R_RemarksTop(3), R_RemarksLeft(3), R_RemarksName(3)
        ' cm and ia are created once and reused by every Disp_DiagramSplit redraw.
        cm = New Imaging.ColorMatrix
        ia = New Imaging.ImageAttributes
        PlotInfo.Clear()
        PlotRemarksInfo.Clear()
        AdjustmentInfo.Clear()

        ' Mid(Text, 7, 1) in this file takes the seventh character of these items, which is the
        ' digit after the six-character prefix. Example: "ｱｲｺﾝ切替3" gives "3".
        Cmb_DeviceChange.Items.AddRange({"ｱｲｺﾝ切替1", "ｱｲｺﾝ切替2", "ｱｲｺﾝ切替3", "ｱｲｺﾝ切替4"})
        ' The parameter is clamped to an index from 0 to 3. "" gives Val 0, then -1, then 0. "7"
        ' gives 6, then 3.
        Cmb_DeviceChange.SelectedIndex = Math.Max(0, Math.Min(3, CInt(Val(R_ParaDevChange)) - 1))
        ' An empty parameter leaves R_DeviceChange empty even though the combo shows item 1.
        ' Otherwise R_DeviceChange is the item's digit, which is passed to DeviceSelect in
        ' Disp_DiagramIcon.
        R_DeviceChange = If(R_ParaDevChange = "", "", Mid(Cmb_DeviceChange.Text, 7, 1))
        Cmb_DevCode.Items.Clear()
        Cmb_DevCode.Items.AddRange({"端末CD", "資産番号", "連続番号", "空白"})
        ' A blank yobi22 shows the "空白" choice.
        Cmb_DevCode.Text = If(Trim(Diagram_config(0).M90_yobi22) = "", "空白", Trim(Diagram_config(0).M90_yobi22))
        Cmb_RemarksDisp.Items.AddRange({"コメントなし", "コメント１", "コメント２", "コメント３"})
        ' Index 0 ("コメントなし") means no slot. Set_Remarks returns "" and the Enter handler saves
        ' nothing for it.
        Cmb_RemarksDisp.SelectedIndex = 1
        ' R_M90_yobi33 is the frame line thickness and R_M90_yobi42 the label font size. If either
        ' is 0 (Val of a blank or non-numeric value), Depart_Square computes positions but draws
        ' no frames.
        R_M90_yobi33 = Val(Diagram_config(0).M90_yobi33)
        R_M90_yobi42 = Val(Diagram_config(0).M90_yobi42)

        ' R_SplitName and R_RidgeCode must be set before the drawing calls below, which query by
        ' file name. pf_search_Click later passes R_RidgeCode to the list form.
        GetDepartMaster()
        R_SplitName = Split(strRetPath, "\").Last
        R_RidgeCode = GetRidgeCodeFromImage(R_SplitName)
        Me.Text = "フロア図面：情報設定 - " & R_SplitName
        Label_GenData.Hide()
        Label_Diagram.Hide()
        LocationName_DispCtrl(False)
        ' Panel_Base2 fills the client area below Panel_button: 2 px margins left and right, a 5
        ' px gap on top and 2 px at the bottom (7 - 5).
        Panel_Base2.Bounds = New Rectangle(2, Panel_button.Bottom + 5, Me.ClientSize.Width - 4, Me.ClientSize.Height - Panel_button.Bottom - 7)
        Panel_Base2.Visible = True
        ' The order matters. PictureBox_Split must be sized and added before frames and icons
        ' become its child controls, and the icons are added last so BringToFront keeps them above
        ' the frame lines.
        Disp_DiagramSplit(strRetPath)
        Depart_Square()
        Disp_DiagramIcon()
        ' The handler exits while FLoad_sw is "On", so it is called directly once loading is done,
        ' to draw the comments of the default slot 1.
        FLoad_sw = "Off"
        Cmb_RemarksDisp_SelectedIndexChanged(Nothing, Nothing)
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        ' Closing goes ahead only when IsInputWaiting returns False.
        If IsInputWaiting("", True) Then Exit Sub
        If DevArrangeTreeViewInstance IsNot Nothing AndAlso Not DevArrangeTreeViewInstance.IsDisposed Then DevArrangeTreeViewInstance.Close()
        Dim cCom As New ClassCommon
        cCom.All_UNload(Me)
        Me.Close()
        ' The shared reference is cleared after closing.
        cDevArrangeFloorPlot = Nothing
    End Sub

    ''' <summary>一覧：この連棟の端末一覧を開く（行を図面のアイコンに置く）</summary>
    Private Sub pf_search_Click(sender As Object, e As EventArgs) Handles pf_search.Click
        ' The constructor is passed as a lambda, so a list form is built only if Open_Form invokes
        ' it.
        Open_Form(cDevArrangeAllListPlot, Function() New DevArrangeAllListPlot(R_RidgeCode))
    End Sub

    ''' <summary>取込：全部署の端末一覧を開く（行を図面のアイコンに置く）</summary>
    Private Sub Pf_ListPlot_Click(sender As Object, e As EventArgs) Handles Pf_ListPlot.Click
        Open_Form(cDevArrangeAllListPlot2, Function() New DevArrangeAllListPlot2())
    End Sub

    ''' <summary>図面の画像を PictureBox_Split に原寸で描く（DevArrangeFloorCircle と同じ）</summary>
    Private Sub Disp_DiagramSplit(ByVal w_Path As String)
        ' These are the diagonal entries of the colour matrix. Matrix00, 11 and 22 scale red,
        ' green and blue, Matrix33 scales alpha, and Matrix44 is the homogeneous term. A blank
        ' value becomes 0 through Val, which zeroes that channel. Matrix33 at 0.5 draws the
        ' diagram half transparent.
        cm.Matrix00 = Val(R_MATRIX00) : cm.Matrix11 = Val(R_MATRIX11) : cm.Matrix22 = Val(R_MATRIX22) : cm.Matrix33 = Val(R_MATRIX33)
        cm.Matrix44 = Val(Diagram_config(0).M90_yobi38)
        ia.SetColorMatrix(cm)
        Try
            ' The source image is disposed when the Using ends; only the copy in bit stays on
            ' screen. R_SplitRatio 1 records that the diagram is drawn at actual pixel size.
            Using img As Image = CreateImage(w_Path)
                R_SplitWidth = img.Width
                R_SplitHeight = img.Height
                R_SplitRatio = 1
                PictureBox_Split.Bounds = New Rectangle(2, 2, img.Width, img.Height)
                Dim bit As New Bitmap(img.Width, img.Height)
                Using g As Graphics = Graphics.FromImage(bit)
                    g.DrawImage(img, New Rectangle(0, 0, img.Width, img.Height), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, ia)
                End Using
                ' The old bitmap is disposed only after the new one is assigned, so the box never
                ' shows a disposed image. Repeated colour redraws then do not keep old bitmaps.
                Dim oldImage As Image = PictureBox_Split.Image
                PictureBox_Split.Image = bit
                If oldImage IsNot Nothing Then oldImage.Dispose()
            End Using
            ' Any exception while loading or drawing, a missing file included, is reported as no
            ' diagram selected. In that case PictureBox_Split is not added here.
            Panel_Base2.Controls.Add(PictureBox_Split)
        Catch ex As Exception
            MsgBox("図面が選択されていません。", MsgBoxStyle.OkOnly, Name)
        End Try
    End Sub

    ''' <summary>図面の部署（部署マスタ yobi4 の枠＋yobi5 の位置）を4本の線と部署名で描く（DevArrangeFloorCircle と同じ）</summary>
    Private Sub Depart_Square()
        Dim cDep As New ClassDepart
        ' Mode 17 looks up departments by diagram file name. On "NG" the existing frames and
        ' labels are left as they are.
        If cDep.DepartSelect(17, "", "", R_SplitName) = "NG" Then
            MsgBox("図面「" & R_SplitName & "」の部署はありません。")
            Exit Sub
        End If
        R_SplitDepartCnt = cDep.Depart_Cnt
        Dim wFont As New Font(Trim(Diagram_config(0).M90_yobi41), If(R_M90_yobi42 = 0, 9, R_M90_yobi42), FontStyle.Regular)
        ' Depart_Cnt is used as an upper index (the loop is inclusive). Math.Min keeps i within
        ' the arrays sized by R_DepartCount.
        For i As Integer = 0 To Math.Min(cDep.Depart_Cnt, R_DepartCount)
            With cDep.Back_Depart(i)
                Dim wBra As String = Trim(Diagram_config(0).M90_yobi43)
                ' yobi43 supplies a bracket pair: its first character goes before the name and its
                ' second after it. Blank gives a space. Example: code "A01", name "総務", yobi43
                ' "()" give "A01(総務)".
                R_SplitDepart(i) = .M10_DepartCode & If(wBra = "", " " & .M10_DepartName, Mid(wBra, 1, 1) & .M10_DepartName & Mid(wBra, 2, 1))
                ' yobi4 holds the frame as left|top|width|height, and yobi5 holds a left|top
                ' offset added to it. Example: "100|50|200|80" with "10|5" give left 110, top 55,
                ' right 310, bottom 135.
                Dim wBase() As String = Split(.M10_yobi4, "|"), wPos() As String = Split(.M10_yobi5, "|")
                R_Splitleft(i) = Val(wPos(0))
                R_SplitTop(i) = Val(GetTargetSplitData(1, .M10_yobi5))
                PicBox_DepartSquare_Left(i) = Val(wBase(0)) + R_Splitleft(i)
                PicBox_DepartSquare_Top(i) = Val(GetTargetSplitData(1, .M10_yobi4)) + R_SplitTop(i)
                PicBox_DepartSquare_Width(i) = Val(GetTargetSplitData(2, .M10_yobi4))
                PicBox_DepartSquare_Height(i) = Val(GetTargetSplitData(3, .M10_yobi4))
                PicBox_DepartSquare_Left_Wid(i) = PicBox_DepartSquare_Left(i) + PicBox_DepartSquare_Width(i)
                PicBox_DepartSquare_Top_Hig(i) = PicBox_DepartSquare_Top(i) + PicBox_DepartSquare_Height(i)
            End With
            ' Positions are stored for every department even when drawing is skipped because the
            ' thickness or font size is 0.
            If R_M90_yobi33 = 0 Or R_M90_yobi42 = 0 Then Continue For
            ' 上・下・左・右の線（太さ yobi33）
            Dim L As Integer = PicBox_DepartSquare_Left(i), T As Integer = PicBox_DepartSquare_Top(i)
            Dim W As Integer = PicBox_DepartSquare_Width(i), H As Integer = PicBox_DepartSquare_Height(i), B As Integer = R_M90_yobi33
            ' The four rectangles are top, bottom, left and right edges, each B thick. The bottom
            ' and right lines start at T+H and L+W, so they lie just outside the area. Example:
            ' L=110, T=55, W=200, H=80, B=2 give a right line of Rectangle(310, 55, 2, 80).
            Dim wLines() As Rectangle = {New Rectangle(L, T, W, B), New Rectangle(L, T + H, W, B), New Rectangle(L, T, B, H), New Rectangle(L + W, T, B, H)}
            For k As Integer = 0 To 3
                PicBox_DepartSquare(i * 4 + k).Bounds = wLines(k)
                PictureBox_Split.Controls.Add(PicBox_DepartSquare(i * 4 + k))
                PicBox_DepartSquare(i * 4 + k).Show()
            Next
            Label_Depart(i).Font = wFont
            Label_Depart(i).Text = R_SplitDepart(i)
            ' The name label sits on the frame's top-left corner and is brought to front so it
            ' covers the lines.
            Label_Depart(i).Location = New Point(L, T)
            PictureBox_Split.Controls.Add(Label_Depart(i))
            Label_Depart(i).Show()
            Label_Depart(i).BringToFront()
        Next
    End Sub

    ''' <summary>図面の全アイコンを置く。資産番号のある端末は強調する</summary>
    Private Sub Disp_DiagramIcon(Optional ByVal para_syori As String = "", Optional ByVal para_XPosZen As Integer = 0, Optional ByVal para_YPosZen As Integer = 0)
        ' The X and Y offsets are added to every stored icon position.
        Dim cDev As New ClassDevArrange
        Me.SuspendLayout()
        ' Existing icons and labels are cleared before the selected icon set is loaded.
        IconLabel_Clear()
        ' Mode 272 selects this diagram's rows for the chosen icon set (R_DeviceChange).
        ' Device_Cnt is treated as an upper index.
        If cDev.DeviceSelect(272, cDev.KeyD_DevArrange, R_DeviceChange, 0, 0, 0, 0, R_SplitName) = "OK" Then
            For i As Integer = 0 To cDev.Device_Cnt
                ' Stops at index 1000 with a message showing Dev_Count + 1 (1000); later rows are
                ' not shown.
                If i > Dev_Count Then
                    MsgBox("この部署(図面全体)の端末アイコンが、" & Dev_Count + 1 & "を超えました。")
                    Exit For
                End If
                With cDev.Back_DevArrange(i)
                    ' The pipe-joined info has the asset number first and the device code fifth
                    ' (field 4). Icon_Disp reads field 0 for the code label.
                    Dim wInfo As String = .M01_Assetno & "|" & .M01_yobi(15) & "|" & .M01_yobi(17) & "|" & .M01_yobi(9) & "|" & .M01_DeviceCode & "|" & .M01_yobi(5)
                    ' The scroll adjustments are subtracted in Icon_Disp, so screen position =
                    ' stored position + offset - scroll.
                    Icon_Disp(i, .M01_other, .M01_SplitIconLeft + para_XPosZen, .M01_SplitIconTop + para_YPosZen, R_SplitLeft_ScrollBarMoving, R_SplitTop_ScrollBarMoving, .M01_DepartCode, .M01_DeviceCode, wInfo)
                    ' Only icons with a non-blank asset number are highlighted, using
                    ' DevArrangeFloor_config yobi1 and yobi2.
                    If .M01_Assetno.Trim <> "" Then Icon_Highlight("Load", i, DevArrangeFloor_config(0).M90_yobi1.Trim, Val(DevArrangeFloor_config(0).M90_yobi2))
                    R_DevArrangeCode(i) = .M01_ArrangeCode
                    ' The stored positions are kept without the offsets.
                    R_SplitIconleft(i) = .M01_SplitIconLeft
                    R_SplitIconTop(i) = .M01_SplitIconTop
                End With
            Next
            ' Code labels are brought to front after all icons, so they stay above the pictures.
            R_SplitIconCnt = cDev.Device_Cnt
            DevCode_BringToFront()
        End If
        Me.ResumeLayout()
    End Sub

    Private Sub Icon_Disp(ByVal ix As Integer, ByVal iconTag As String, ByVal iconLeft As Integer, ByVal iconTop As Integer,
                          ByVal leftAdj As Integer, ByVal topAdj As Integer, ByVal departCode As String, ByVal deviceCode As String, ByVal iconInfo As String)
        ' Controls are created once per index and reused on redraws, so the context menu is wired
        ' only once per icon.
        If PictureBox_DevArrange(ix) Is Nothing Then
            PictureBox_DevArrange(ix) = New PictureBox With {.Name = "PictureBox_DevArrange" & ix}
            Floor_IconMenu(PictureBox_DevArrange(ix), ContextMenuStrip3)
            Label_DevCode(ix) = New Label With {.Name = "Label_DevCode" & ix}
        End If
        ' Icon_Count keeps the highest index ever shown, not the current count. Hide loops
        ' therefore also reach icons left over from a larger earlier set.
        If ix > Icon_Count Then Icon_Count = ix
        Dim pic As PictureBox = PictureBox_DevArrange(ix)
        ' Field 18 of the tag string names the icon image.
        Floor_IconPicture(pic, iconTag, GetPicImage(GetTargetSplitData(18, iconTag).Trim))
        pic.Location = New Point(iconLeft - leftAdj, iconTop - topAdj)
        pic.IsAccessible = True
        PictureBox_Split.Controls.Add(pic)
        pic.Show()
        pic.BringToFront()
        ToolTip1.SetToolTip(pic, Floor_IconToolTip(departCode, deviceCode, iconInfo))
        ' The code label is placed from the icon's final position and shows field 0 of iconInfo.
        Disp_Label_DevCode(ix, departCode, pic.Top, pic.Left, deviceCode, GetTargetSplitData(0, iconInfo).Trim, 0, "SelectOff")
    End Sub

    ''' <summary>アイコン情報（M01 other）を R_～ に分解する</summary>
    Private Sub Use_IconInfo(ByVal iconInfo As String)
        Floor_UseIconInfo(Me, iconInfo)
    End Sub

    ''' <summary>
    ''' 端末が既に updateList（項目名と値の組）のとおりになっているか。置く前の資産番号・設置場所（yobi[DevArrangeFloor yobi3]）・
    ''' 名称・部署を PlotInfo に取る（上書きの確認と設置場所の初期値）
    ''' </summary>
    Private Function IsAlreadyUpdate(ByVal arrangeCode As String, ByVal updateList() As String) As Boolean
        ' If the row is not found, the function returns False and PlotInfo is untouched.
        Dim cDev As New ClassDevArrange
        cDev.KeyD_DevArrange.M01_ArrangeCode = arrangeCode
        If cDev.DeviceSelect(13, cDev.KeyD_DevArrange, "") <> "OK" Then Return False
        ' PlotInfo is filled before updateList is checked, so it is captured even when the list is
        ' empty or short.
        PlotInfo.OldAssetNo = cDev.Back_DevArrange(0).M01_Assetno.Trim
        ' The location column name is built from config. Example: yobi3 "12" reads column
        ' "yobi12".
        PlotInfo.OldLocationName = cDev.DataGridView_DataGet("yobi" & DevArrangeFloor_config(0).M90_yobi3, cDev.Back_DevArrange(0)).Trim
        PlotInfo.DeviceName = cDev.Back_DevArrange(0).M01_DeviceName.Trim
        PlotInfo.DepartCode = cDev.Back_DevArrange(0).M01_DepartCode.Trim
        ' updateList holds name/value pairs at even and odd indexes. With an odd length the last
        ' name is ignored (Length \ 2). The result is True only if every pair matches after
        ' trimming. Example: {"yobi2","A","yobi7","B"} checks two columns.
        If updateList Is Nothing OrElse updateList.Length < 2 Then Return False
        For i As Integer = 0 To updateList.Length \ 2 - 1
            If cDev.DataGridView_DataGet(updateList(i * 2), cDev.Back_DevArrange(0)).Trim <> updateList(i * 2 + 1).Trim Then Return False
        Next
        Return True
    End Function

    Private Function IsAlreadyRegist_Remarks(ByVal arrangeCode As String, ByVal remarksIndex As Integer) As Boolean
        Dim cDev As New ClassDevArrange
        cDev.KeyD_DevArrange.M01_ArrangeCode = arrangeCode
        ' On "OK", PlotRemarksInfo is filled from the row before the slot is checked.
        If cDev.DeviceSelect(13, cDev.KeyD_DevArrange, "") <> "OK" Then Return False
        With cDev.Back_DevArrange(0)
            PlotRemarksInfo.Yobi0 = .M01_yobi(0)
            PlotRemarksInfo.DeviceName = .M01_DeviceName.Trim
            PlotRemarksInfo.IconTop = .M01_IconTop : PlotRemarksInfo.IconLeft = .M01_IconLeft
            PlotRemarksInfo.SplitIconTop = .M01_SplitIconTop : PlotRemarksInfo.SplitIconLeft = .M01_SplitIconLeft
        End With
        ' Slot k (1-based) has its name at field (k-1)*3+2 of yobi(0). Example: slot 2 reads field
        ' 5. Slot 0 always gives False.
        Return remarksIndex > 0 AndAlso GetTargetSplitData((remarksIndex - 1) * 3 + 2, PlotRemarksInfo.Yobi0).Trim <> ""
    End Function

    ''' <summary>
    ''' Loads all four stored slots, fields 0 to 11. It must run before Set_Remarks so the unedited
    ''' slots keep their stored values.
    ''' </summary>
    Public Sub Use_Remarks(ByVal w_RemarksInfo As String)
        For i As Integer = 0 To 3
            R_RemarksTop(i) = GetTargetSplitData(i * 3, w_RemarksInfo)
            R_RemarksLeft(i) = GetTargetSplitData(i * 3 + 1, w_RemarksInfo)
            R_RemarksName(i) = GetTargetSplitData(i * 3 + 2, w_RemarksInfo)
        Next
    End Sub

    ''' <summary>
    ''' Only the slot chosen in Cmb_RemarksDisp is replaced. With mode "Upd" its stored position is
    ''' kept and only the text changes. Each slot ends in "|", so slot 1 = 10, 20, "abc" with the
    ''' rest empty gives "10|20|abc|" followed by nine "|".
    ''' </summary>
    Public Function Set_Remarks(ByVal para_RemarksTop As String, ByVal para_RemarksLeft As String, ByVal para_Remarksname As String, Optional ByVal mode As String = "") As String
        R_RemarksPos = Cmb_RemarksDisp.SelectedIndex
        If R_RemarksPos <= 0 Then Return ""
        If mode <> "Upd" Then
            R_RemarksTop(R_RemarksPos - 1) = para_RemarksTop
            R_RemarksLeft(R_RemarksPos - 1) = para_RemarksLeft
        End If
        R_RemarksName(R_RemarksPos - 1) = para_Remarksname
        Return String.Concat(Enumerable.Range(0, 4).Select(Function(i) R_RemarksTop(i) & "|" & R_RemarksLeft(i) & "|" & R_RemarksName(i) & "|"))
    End Function

    Private Sub Disp_Label_RemarksSetMain(ByVal syori As String, ByVal paraIcon_Count As Integer, ByVal paraIconInfo As String, ByVal paraRemarks As String,
                                          Optional ByVal Label_Pos_Top As Integer = 0, Optional ByVal Label_Pos_Left As Integer = 0)
        ' Use_IconInfo runs first so R_IconBackColor and R_IconForeColor come from this icon's
        ' info.
        Use_IconInfo(paraIconInfo)
        With RemarksInfo(paraIcon_Count)
            If paraRemarks = "" Then
                .HideCtrl()
                Return
            End If
            ' Mouse handlers are attached only when the controls are first created, so redraws do
            ' not add duplicate subscriptions.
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

    ''' <summary>図面を左ドラッグで動かす</summary>
    Private Sub PictureBox_Split_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseDown
        ' The start point is in the picture's own coordinates. MouseMove shifts the box by the
        ' delta, which keeps the grab point under the cursor.
        If e.Button = MouseButtons.Left Then bDrag = True : ptDragStart = e.Location
    End Sub

    Private Sub PictureBox_Split_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseMove
        If bDrag AndAlso e.Button = MouseButtons.Left Then PictureBox_Split.Location += New Size(e.X - ptDragStart.X, e.Y - ptDragStart.Y)
    End Sub

    Private Sub PictureBox_Split_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseUp
        bDrag = False
    End Sub

    ''' <summary>右クリック：表示イメージ出力のメニュー（Shift を押しながらは部署移動、Ctrl を押しながらは図面の色のメニュー）</summary>
    Private Sub PictureBox_Split_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseClick
        ' Only Shift alone gives menu 1 and only Ctrl alone gives menu 2. Any other state,
        ' Shift+Ctrl included, gives menu 4.
        If e.Button = MouseButtons.Right Then Call If(Control.ModifierKeys = Keys.Shift, ContextMenuStrip1, If(Control.ModifierKeys = Keys.Control, ContextMenuStrip2, ContextMenuStrip4)).Show(Cursor.Position)
    End Sub

    ''' <summary>部署囲い非表示：部署名と囲いを隠す。外すと描き直す</summary>
    Private Sub Check_Depart_CheckedChanged(sender As Object, e As EventArgs) Handles Check_Depart.CheckedChanged
        If FLoad_sw = "On" Then Exit Sub
        ' Unchecking redraws through Depart_Square, which shows frames only when thickness and
        ' font size are non-zero. Checking hides every label and line box.
        If Not Check_Depart.Checked Then Depart_Square() : Exit Sub
        For Each c As Control In Label_Depart.Cast(Of Control).Concat(PicBox_DepartSquare)
            c.Visible = False
        Next
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' MyImage, p_Width and p_Height are read as they stand and drawn at offset 60, 40 on the
        ' page.
        e.Graphics.DrawImage(MyImage, New Rectangle(60, 40, p_Width, p_Height))
    End Sub

    ''' <summary>出力：右クリックの「表示イメージ出力」と同じ（DevArrangeFloorPreview と同じ）</summary>
    Private Sub Pf_JpegOutput_Click(sender As Object, e As EventArgs) Handles Pf_JpegOutput.Click
        ' The handler acts only when the clicked item's Text is "表示イメージ出力", so the output depends
        ' on that menu item's text.
        ContextMenuStrip4_ItemClicked(ContextMenuStrip4, New ToolStripItemClickedEventArgs(画像を保存ToolStripMenuItem))
    End Sub

    ''' <summary>選んだファイルに図面全体をJPEGで保存する</summary>
    Private Sub SaveFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        ' Saves PictureBox_Split, the whole diagram with its child icons and labels, to the chosen
        ' file.
        SaveFloorImage(PictureBox_Split, SaveFileDialog1.FileName, False)
    End Sub

    Private Sub Cmb_DeviceChange_MouseClick(sender As Object, e As MouseEventArgs) Handles Cmb_DeviceChange.MouseClick
        IsInputWaiting("", True)
    End Sub

    ''' <summary>アイコン切替：選んだ切替のアイコンとコメントで描き直す</summary>
    Private Sub Cmb_DeviceChange_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DeviceChange.SelectedIndexChanged
        ' Ignored while loading or when IsInputWaiting returns True.
        If FLoad_sw = "On" OrElse IsInputWaiting("", True) Then Exit Sub
        R_DeviceChange = Mid(Cmb_DeviceChange.Text, 7, 1)
        ' Every icon up to Icon_Count is hidden, because the new set may have fewer icons.
        ' Icon_Disp shows again those it places.
        For i As Integer = 0 To Icon_Count
            PictureBox_DevArrange(i).Hide()
        Next
        ' Comments are redrawn after the icons because the comment labels are positioned against
        ' PictureBox_DevArrange.
        Disp_DiagramIcon("Off")
        Cmb_RemarksDisp_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>コメント欄の切替：選んだ欄のコメントを各アイコンに出す</summary>
    Private Sub Cmb_RemarksDisp_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_RemarksDisp.SelectedIndexChanged
        If FLoad_sw = "On" Then Exit Sub
        For i As Integer = 0 To Icon_Count
            RemarksInfo(i).HideCtrl()
        Next
        ' Each row from Floor_Remarks is used as icon index, icon info, comment text, top and
        ' left.
        For Each r As Object() In Floor_Remarks(R_SplitName, R_DeviceChange, Cmb_RemarksDisp.SelectedIndex)
            Disp_Label_RemarksSetMain("Label", r(0), r(1), r(2), r(3), r(4))
        Next
    End Sub

    ''' <summary>コメント入力：Enter で選んでいる欄に保存（空なら消す。新しい欄はアイコンの右下に置く）、Esc でやめる</summary>
    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode <> Keys.Enter AndAlso e.KeyCode <> Keys.Escape Then Exit Sub
        ' Enter saves only in comment mode, with an icon chosen and a slot above 0. Use_Remarks
        ' first loads yobi0 so the other slots survive.
        If e.KeyCode = Keys.Enter AndAlso Remarks_Room_Flg = "Remarks" AndAlso PlotRemarksInfo.IconIndex <> -1 AndAlso Cmb_RemarksDisp.SelectedIndex > 0 Then
            Use_Remarks(PlotRemarksInfo.Yobi0)
            Dim pic As PictureBox = PictureBox_DevArrange(PlotRemarksInfo.IconIndex)
            ' Blank text clears the slot. A slot without a name is new and is placed at the icon
            ' top + 2×height and left + 2×width. Example: a 32×32 icon at 100, 200 puts it at 164,
            ' 264. A named slot passes "Upd" and keeps its position.
            Update_Remarks(PlotRemarksInfo.ArrangeCode, "yobi0", If(Floor_RemarksText(TextBox1).Trim = "", Set_Remarks("", "", ""),
                           Set_Remarks(PlotRemarksInfo.IconTop + pic.Height * 2, PlotRemarksInfo.IconLeft + pic.Width * 2, TextBox1.Text, If(R_RemarksName(Cmb_RemarksDisp.SelectedIndex - 1) = "", "", "Upd"))))
        End If
        ' Enter and Esc both close the box and redraw comments.
        TextBox1.Hide()
        Cmb_RemarksDisp_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>図面色設定：選んだ色で図面を描き直す</summary>
    Private Sub Pf_Color_Click(sender As Object, e As EventArgs) Handles Pf_Color.Click
        Dim w() As String = Floor_ColorMatrix()
        ' Nothing means no colour was chosen. Only red, green and blue change; transparency stays.
        If w Is Nothing Then Exit Sub
        R_MATRIX00 = w(0) : R_MATRIX11 = w(1) : R_MATRIX22 = w(2)
        Disp_DiagramSplit(strRetPath)
    End Sub

    ''' <summary>透過率設定：透過率の一覧を開く（選ぶと描き直す）</summary>
    Private Sub Pf_MatrixOnly_Click(sender As Object, e As EventArgs) Handles Pf_MatrixOnly.Click
        Cmb_MATRIX33.DroppedDown = True
        ' The "Off" flag lets the next user selection redraw. Cmb_MATRIX33_SelectedIndexChanged
        ' sets it back to "On", so programmatic changes are ignored.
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
        If FLoad_Cmb_MATRIX33 <> "Off" Then Exit Sub
        ' The flag is reset before redrawing, so one selection causes exactly one redraw.
        FLoad_Cmb_MATRIX33 = "On"
        R_MATRIX33 = Cmb_MATRIX33.Text
        Disp_DiagramSplit(strRetPath)
    End Sub

    ''' <summary>図面の色のメニュー（設定マスタ登録は今の色・透過率を図面設定に保存する）</summary>
    Private Sub ContextMenuStrip2_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip2.ItemClicked
        Select Case e.ClickedItem.Text
            Case "図面色設定" : Pf_Color_Click(sender, e)
            Case "透過率設定" : Pf_MatrixOnly_Click(sender, e)
            Case "設定を戻す" : Pf_SetBack_Click(sender, e)
            ' Saves the values currently in use, including changes not yet saved.
            Case "設定マスタ登録" : Floor_SaveMatrix(R_MATRIX00, R_MATRIX11, R_MATRIX22, R_MATRIX33)
        End Select
    End Sub

    ''' <summary>部署移動のメニュー：この画面は部署を動かさないので、元に戻すは描き直すだけ</summary>
    Private Sub ContextMenuStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        ' Frames and icons are reloaded from the database.
        If e.ClickedItem.Text = "移動を元に戻す" Then Depart_Square() : Disp_DiagramIcon()
    End Sub

    ''' <summary>アイコンのメニュー：詳細入力（ContextMenuStrip3.Tag のアイコン）</summary>
    Private Sub ContextMenuStrip3_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip3.ItemClicked
        If e.ClickedItem.Text <> "詳細入力" OrElse IsInputWaiting("", True) Then Exit Sub
        ' An earlier detail window is closed first. The target is field 0 of the menu's Tag
        ' string.
        cDetailInput?.Close()
        cDetailInput = New DetailInput With {.TargetDevice = GetTargetSplitData(0, ContextMenuStrip3.Tag.ToString)}
        cDetailInput.Show()
    End Sub

    ''' <summary>表示イメージ出力：見えている範囲と図面全体をJPEGに保存する</summary>
    Private Sub ContextMenuStrip4_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip4.ItemClicked
        If e.ClickedItem.Text <> "表示イメージ出力" Then Exit Sub
        ' Writes two files: the visible area of Panel_Base2 ("Client") and the full diagram
        ' ("Map").
        SaveFloorImage(Panel_Base2, FloorImageName(R_RidgeCode, R_SplitName, "Client"), False)
        SaveFloorImage(PictureBox_Split, FloorImageName(R_RidgeCode, R_SplitName, "Map"), True)
    End Sub

    ''' <summary>コメントのメニュー：変更は入力欄を開き、削除は選んでいる欄を消す（DevArrangeFloorCircle と同じ）</summary>
    Private Sub ContextMenuStrip5_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip5.ItemClicked
        ' IconIndex -1 means no icon is chosen, so no menu item acts.
        If PlotRemarksInfo.IconIndex = -1 Then Exit Sub
        Select Case e.ClickedItem.Text
            Case "アイコンコメント変更"
                Dim pic As PictureBox = PictureBox_DevArrange(PlotRemarksInfo.IconIndex)
                TextBox1.Text = Remarks_CrLfRemove(RemarksInfo(PlotRemarksInfo.IconIndex).LblRemarks.Text)
                ' The input box position is converted to form coordinates by adding the panel,
                ' diagram and icon offsets, 2 px right of the icon. The old label is cleared while
                ' editing.
                Input_Remarks("Remarks", Panel_Base2.Top + PictureBox_Split.Top + pic.Top, Panel_Base2.Left + PictureBox_Split.Left + pic.Right + 2, 50, 400)
                Label_Remarks_Clear(PlotRemarksInfo.IconIndex)
            Case "アイコンコメント削除"
                ' Stored slots are loaded first so only the chosen slot is cleared.
                Use_Remarks(PlotRemarksInfo.Yobi0)
                Update_Remarks(PlotRemarksInfo.ArrangeCode, "yobi0", Set_Remarks("", "", ""))
                Label_Remarks_Clear(PlotRemarksInfo.IconIndex)
        End Select
    End Sub

    Private Sub Label_GenData_MouseDown(sender As Object, e As MouseEventArgs) Handles Label_GenData.MouseDown
        ' The grab offset inside the label is kept so MouseMove holds that point under the cursor.
        Lbl_GenDataNewSize = New Size(e.X, e.Y)
    End Sub

    Private Sub Label_GenData_MouseMove(sender As Object, e As MouseEventArgs) Handles Label_GenData.MouseMove
        If e.Button = MouseButtons.Left Then Label_GenData.Location = PointToClient(Cursor.Position) - Lbl_GenDataNewSize
    End Sub

    ''' <summary>一覧の行のラベルを離した所のアイコンに置く</summary>
    Private Sub Label_GenData_MouseUp(sender As Object, e As MouseEventArgs) Handles Label_GenData.MouseUp
        ' Only a left release places the row on an icon; the label hides after any button.
        If e.Button = MouseButtons.Left Then Label_GenData_To_Device()
        Label_GenData_Hide()
    End Sub

End Class
