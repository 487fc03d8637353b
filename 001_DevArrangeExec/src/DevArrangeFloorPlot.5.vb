Imports DevClassLib

Partial Public Class DevArrangeFloorPlot
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' フロア図面：情報設定を開く。ParaDiagramName はフロア図面（画像ファイル）、ParaProc は呼出し元。
    ''' 端末一覧（DevArrangeAllListPlot / Plot2）の行をアイコンに置くと、その資産情報で端末を更新する。
    ''' </summary>
    Public Sub New(ByVal ParaArrangeCode As String, ByVal ParaDevChange As String, ByVal ParaDiagramName As String, ByVal ParaProc As String)
        FLoad_sw = "On"                         'InitializeComponent の既定値で選択の処理が動かないように
        InitializeComponent()
        R_ParaArrangeCode = ParaArrangeCode
        R_ParaDevChange = ParaDevChange
        R_ParaDiagramName = ParaDiagramName.Replace(IO.Path.DirectorySeparatorChar, "\"c)
        strRetPath = R_ParaDiagramName
        R_Proc = ParaProc
        lobjDevice = New ADODB.Recordset
        lobjRoom = New ADODB.Recordset
        lobjConfig = New ADODB.Recordset
    End Sub

    ''' <summary>図面、部署枠、アイコン（資産番号のあるものは強調）をデータベースから表示する</summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Cursor.Current = Cursors.WaitCursor
        Sagyou_heigth = Screen.PrimaryScreen.WorkingArea.Height
        Sagyou_width = Screen.PrimaryScreen.WorkingArea.Width
        Floor_ConfigLoad()
        Icon_config_Cnt = Icon_config.Length - 1
        Icon_config_Cnt2 = Icon_config2.Length - 1
        Dim cCom As New ClassCommon
        cCom.All_load(Me, TextBox2)
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = cMenu.Top + cMenu.Height - 40
            Me.Left = 2
            Me.Width = Sagyou_width - 4
            Me.Height = Sagyou_heigth - Me.Top
        End If
        R_MATRIX00 = Diagram_config(0).M90_yobi34 : R_MATRIX11 = Diagram_config(0).M90_yobi35
        R_MATRIX22 = Diagram_config(0).M90_yobi36 : R_MATRIX33 = Diagram_config(0).M90_yobi37

        Dev_Count = 999
        Icon_Count = -1
        ReDim Label_Depart(R_DepartCount), PicBox_DepartSquare(R_DepartCount * 4 + 3), R_SplitDepart(R_DepartCount), R_Splitleft(R_DepartCount), R_SplitTop(R_DepartCount)
        ReDim PicBox_DepartSquare_Left(R_DepartCount), PicBox_DepartSquare_Left_Wid(R_DepartCount), PicBox_DepartSquare_Width(R_DepartCount)
        ReDim PicBox_DepartSquare_Top(R_DepartCount), PicBox_DepartSquare_Top_Hig(R_DepartCount), PicBox_DepartSquare_Height(R_DepartCount)
        For i As Integer = 0 To R_DepartCount
            Label_Depart(i) = New Label With {.Name = "Label_Depart" & i, .Text = "", .Visible = False, .AutoSize = True, .BackColor = Color.FromName(Diagram_config(0).M90_yobi19)}
        Next
        For i As Integer = 0 To PicBox_DepartSquare.Length - 1
            PicBox_DepartSquare(i) = New PictureBox With {.Name = "PicBox_DepartSquare" & i, .Visible = False, .BackColor = Color.FromName(Diagram_config(0).M90_yobi28)}
        Next
        ReDim PictureBox_DevArrange(Dev_Count), Label_DevCode(Dev_Count), RemarksInfo(Dev_Count), R_DevArrangeCode(Dev_Count), R_SplitIconleft(Dev_Count), R_SplitIconTop(Dev_Count)
        ReDim R_RemarksTop(3), R_RemarksLeft(3), R_RemarksName(3)
        cm = New Imaging.ColorMatrix
        ia = New Imaging.ImageAttributes
        PlotInfo.Clear()
        PlotRemarksInfo.Clear()
        AdjustmentInfo.Clear()

        Cmb_DeviceChange.Items.AddRange({"ｱｲｺﾝ切替1", "ｱｲｺﾝ切替2", "ｱｲｺﾝ切替3", "ｱｲｺﾝ切替4"})
        Cmb_DeviceChange.SelectedIndex = Math.Max(0, Math.Min(3, CInt(Val(R_ParaDevChange)) - 1))
        R_DeviceChange = If(R_ParaDevChange = "", "", Mid(Cmb_DeviceChange.Text, 7, 1))
        Cmb_DevCode.Items.Clear()
        Cmb_DevCode.Items.AddRange({"端末CD", "資産番号", "連続番号", "空白"})
        Cmb_DevCode.Text = If(Trim(Diagram_config(0).M90_yobi22) = "", "空白", Trim(Diagram_config(0).M90_yobi22))
        Cmb_RemarksDisp.Items.AddRange({"コメントなし", "コメント１", "コメント２", "コメント３"})
        Cmb_RemarksDisp.SelectedIndex = 1
        R_M90_yobi33 = Val(Diagram_config(0).M90_yobi33)
        R_M90_yobi42 = Val(Diagram_config(0).M90_yobi42)

        GetDepartMaster()
        R_SplitName = Split(strRetPath, "\").Last
        R_RidgeCode = GetRidgeCodeFromImage(R_SplitName)
        Me.Text = "フロア図面：情報設定 - " & R_SplitName
        Label_GenData.Hide()
        Label_Diagram.Hide()
        LocationName_DispCtrl(False)
        Panel_Base2.Bounds = New Rectangle(2, Panel_button.Bottom + 5, Me.ClientSize.Width - 4, Me.ClientSize.Height - Panel_button.Bottom - 7)
        Panel_Base2.Visible = True
        Disp_DiagramSplit(strRetPath)
        Depart_Square()
        Disp_DiagramIcon()
        FLoad_sw = "Off"
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        If IsInputWaiting("", True) Then Exit Sub
        If DevArrangeTreeViewInstance IsNot Nothing AndAlso Not DevArrangeTreeViewInstance.IsDisposed Then DevArrangeTreeViewInstance.Close()
        Dim cCom As New ClassCommon
        cCom.All_UNload(Me)
        Me.Close()
        cDevArrangeFloorPlot = Nothing
    End Sub

    ''' <summary>一覧：この連棟の端末一覧を開く（行を図面のアイコンに置く）</summary>
    Private Sub pf_search_Click(sender As Object, e As EventArgs) Handles pf_search.Click
        Open_Form(cDevArrangeAllListPlot, Function() New DevArrangeAllListPlot(R_RidgeCode))
    End Sub

    ''' <summary>取込：全部署の端末一覧を開く（行を図面のアイコンに置く）</summary>
    Private Sub Pf_ListPlot_Click(sender As Object, e As EventArgs) Handles Pf_ListPlot.Click
        Open_Form(cDevArrangeAllListPlot2, Function() New DevArrangeAllListPlot2())
    End Sub

    ''' <summary>図面の画像を PictureBox_Split に原寸で描く（DevArrangeFloorCircle と同じ）</summary>
    Private Sub Disp_DiagramSplit(ByVal w_Path As String)
        cm.Matrix00 = Val(R_MATRIX00) : cm.Matrix11 = Val(R_MATRIX11) : cm.Matrix22 = Val(R_MATRIX22) : cm.Matrix33 = Val(R_MATRIX33)
        cm.Matrix44 = Val(Diagram_config(0).M90_yobi38)
        ia.SetColorMatrix(cm)
        Try
            Using img As Image = CreateImage(w_Path)
                R_SplitWidth = img.Width
                R_SplitHeight = img.Height
                R_SplitRatio = 1
                PictureBox_Split.Bounds = New Rectangle(2, 2, img.Width, img.Height)
                Dim bit As New Bitmap(img.Width, img.Height)
                Using g As Graphics = Graphics.FromImage(bit)
                    g.DrawImage(img, New Rectangle(0, 0, img.Width, img.Height), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, ia)
                End Using
                PictureBox_Split.Image = bit
            End Using
            Panel_Base2.Controls.Add(PictureBox_Split)
        Catch ex As Exception
            MsgBox("図面が選択されていません。", MsgBoxStyle.OkOnly, Name)
        End Try
    End Sub

    ''' <summary>図面の部署（部署マスタ yobi4 の枠＋yobi5 の位置）を4本の線と部署名で描く（DevArrangeFloorCircle と同じ）</summary>
    Private Sub Depart_Square()
        Dim cDep As New ClassDepart
        If cDep.DepartSelect(17, "", "", R_SplitName) = "NG" Then
            MsgBox("図面「" & R_SplitName & "」の部署はありません。")
            Exit Sub
        End If
        R_SplitDepartCnt = cDep.Depart_Cnt
        Dim wFont As New Font(Trim(Diagram_config(0).M90_yobi41), If(R_M90_yobi42 = 0, 9, R_M90_yobi42), FontStyle.Regular)
        For i As Integer = 0 To Math.Min(cDep.Depart_Cnt, R_DepartCount)
            With cDep.Back_Depart(i)
                Dim wBra As String = Trim(Diagram_config(0).M90_yobi43)
                R_SplitDepart(i) = .M10_DepartCode & If(wBra = "", " " & .M10_DepartName, Mid(wBra, 1, 1) & .M10_DepartName & Mid(wBra, 2, 1))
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
            If R_M90_yobi33 = 0 Or R_M90_yobi42 = 0 Then Continue For
            ' 上・下・左・右の線（太さ yobi33）
            Dim L As Integer = PicBox_DepartSquare_Left(i), T As Integer = PicBox_DepartSquare_Top(i)
            Dim W As Integer = PicBox_DepartSquare_Width(i), H As Integer = PicBox_DepartSquare_Height(i), B As Integer = R_M90_yobi33
            Dim wLines() As Rectangle = {New Rectangle(L, T, W, B), New Rectangle(L, T + H, W, B), New Rectangle(L, T, B, H), New Rectangle(L + W, T, B, H)}
            For k As Integer = 0 To 3
                PicBox_DepartSquare(i * 4 + k).Bounds = wLines(k)
                PictureBox_Split.Controls.Add(PicBox_DepartSquare(i * 4 + k))
                PicBox_DepartSquare(i * 4 + k).Show()
            Next
            Label_Depart(i).Font = wFont
            Label_Depart(i).Text = R_SplitDepart(i)
            Label_Depart(i).Location = New Point(L, T)
            PictureBox_Split.Controls.Add(Label_Depart(i))
            Label_Depart(i).Show()
            Label_Depart(i).BringToFront()
        Next
    End Sub

    ''' <summary>図面の全アイコンを置く。資産番号のある端末は強調する</summary>
    Private Sub Disp_DiagramIcon(Optional ByVal para_syori As String = "", Optional ByVal para_XPosZen As Integer = 0, Optional ByVal para_YPosZen As Integer = 0)
        Dim cDev As New ClassDevArrange
        Me.SuspendLayout()
        IconLabel_Clear()
        If cDev.DeviceSelect(272, cDev.KeyD_DevArrange, R_DeviceChange, 0, 0, 0, 0, R_SplitName) = "OK" Then
            For i As Integer = 0 To cDev.Device_Cnt
                If i > Dev_Count Then
                    MsgBox("この部署(図面全体)の端末アイコンが、" & Dev_Count + 1 & "を超えました。")
                    Exit For
                End If
                With cDev.Back_DevArrange(i)
                    Dim wInfo As String = .M01_Assetno & "|" & .M01_yobi(15) & "|" & .M01_yobi(17) & "|" & .M01_yobi(9) & "|" & .M01_DeviceCode & "|" & .M01_yobi(5)
                    Icon_Disp(i, .M01_other, .M01_SplitIconLeft + para_XPosZen, .M01_SplitIconTop + para_YPosZen, R_SplitLeft_ScrollBarMoving, R_SplitTop_ScrollBarMoving, .M01_DepartCode, .M01_DeviceCode, wInfo)
                    If .M01_Assetno.Trim <> "" Then Icon_Highlight("Load", i, DevArrangeFloor_config(0).M90_yobi1.Trim, Val(DevArrangeFloor_config(0).M90_yobi2))
                    R_DevArrangeCode(i) = .M01_ArrangeCode
                    R_SplitIconleft(i) = .M01_SplitIconLeft
                    R_SplitIconTop(i) = .M01_SplitIconTop
                End With
            Next
            R_SplitIconCnt = cDev.Device_Cnt
            DevCode_BringToFront()
        End If
        Me.ResumeLayout()
    End Sub

    Private Sub Icon_Disp(ByVal ix As Integer, ByVal iconTag As String, ByVal iconLeft As Integer, ByVal iconTop As Integer,
                          ByVal leftAdj As Integer, ByVal topAdj As Integer, ByVal departCode As String, ByVal deviceCode As String, ByVal iconInfo As String)
        If PictureBox_DevArrange(ix) Is Nothing Then
            PictureBox_DevArrange(ix) = New PictureBox With {.Name = "PictureBox_DevArrange" & ix}
            Label_DevCode(ix) = New Label With {.Name = "Label_DevCode" & ix}
        End If
        If ix > Icon_Count Then Icon_Count = ix
        Dim pic As PictureBox = PictureBox_DevArrange(ix)
        Floor_IconPicture(pic, iconTag, GetPicImage(GetTargetSplitData(18, iconTag).Trim))
        pic.Location = New Point(iconLeft - leftAdj, iconTop - topAdj)
        pic.IsAccessible = True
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

    ''' <summary>端末が既に updateList（項目名と値の組）のとおりになっているか</summary>
    Private Function IsAlreadyUpdate(ByVal arrangeCode As String, ByVal updateList() As String) As Boolean
        Dim cDev As New ClassDevArrange
        cDev.KeyD_DevArrange.M01_ArrangeCode = arrangeCode
        If updateList Is Nothing OrElse updateList.Length < 2 OrElse cDev.DeviceSelect(13, cDev.KeyD_DevArrange, "") <> "OK" Then Return False
        For i As Integer = 0 To updateList.Length \ 2 - 1
            If cDev.DataGridView_DataGet(updateList(i * 2), cDev.Back_DevArrange(0)).Trim <> updateList(i * 2 + 1).Trim Then Return False
        Next
        Return True
    End Function

    Private Function IsAlreadyRegist_Remarks(ByVal arrangeCode As String, ByVal remarksIndex As Integer) As Boolean
        Dim cDev As New ClassDevArrange
        cDev.KeyD_DevArrange.M01_ArrangeCode = arrangeCode
        If cDev.DeviceSelect(13, cDev.KeyD_DevArrange, "") <> "OK" Then Return False
        With cDev.Back_DevArrange(0)
            PlotRemarksInfo.Yobi0 = .M01_yobi(0)
            PlotRemarksInfo.DeviceName = .M01_DeviceName.Trim
            PlotRemarksInfo.IconTop = .M01_IconTop : PlotRemarksInfo.IconLeft = .M01_IconLeft
            PlotRemarksInfo.SplitIconTop = .M01_SplitIconTop : PlotRemarksInfo.SplitIconLeft = .M01_SplitIconLeft
        End With
        Return remarksIndex > 0 AndAlso GetTargetSplitData((remarksIndex - 1) * 3 + 2, PlotRemarksInfo.Yobi0).Trim <> ""
    End Function

    Public Sub Use_Remarks(ByVal w_RemarksInfo As String)
        For i As Integer = 0 To 3
            R_RemarksTop(i) = GetTargetSplitData(i * 3, w_RemarksInfo)
            R_RemarksLeft(i) = GetTargetSplitData(i * 3 + 1, w_RemarksInfo)
            R_RemarksName(i) = GetTargetSplitData(i * 3 + 2, w_RemarksInfo)
        Next
    End Sub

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
        Use_IconInfo(paraIconInfo)
        With RemarksInfo(paraIcon_Count)
            If paraRemarks = "" Then
                .HideCtrl()
                Return
            End If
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

End Class
