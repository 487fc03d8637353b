' Lets the user drag device icons on a floor plan and edit device data through a scan-input panel
' and a grid. A plain left-button drag moves a PictureBox_DevArrange icon, and on release
' Icon_MoveSet reloads the device record, applies the drag offset to its stored coordinates, and
' either saves them or puts the icon back. Icon_AssetNoInputStart fills the shared PlotInfo from a
' device record and opens PnlScanInput beside the icon. In that panel, Enter moves focus from the
' asset-number box to the IP address box, then to the gateway box, then back. Asset numbers are
' looked up by GridScan_Disp into ScanInfo, and grid name cells are edited through a
' DevStokNameTreeView window that NameTreeView_Set writes back from.
Partial Class DevStokFloorPreview
    Inherits System.Windows.Forms.Form

    Private Sub PictureBox_DevArrange_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim CursorPos As Point = Cursor.Position
        ' Converts the screen cursor position into coordinates inside PictureBox_Split, adjusted
        ' by the grab offset. For example, cursor X 500, form Left 100, split Left 50 and
        ' Grab_X_Pos -10 give PosX 340.
        Dim PosX As Integer = CursorPos.X - Me.Left - PictureBox_Split.Left + Grab_X_Pos
        Dim PosY As Integer = CursorPos.Y - Me.Top - PictureBox_Split.Top + Grab_Y_Pos

        ' Only a left drag with no modifier key moves the icon. Shift, Control, Alt and the right
        ' button deliberately do nothing. With no button pressed, the hand cursor is shown as a
        ' hover hint.
        Select Case e.Button
            Case MouseButtons.Left
                Select Case Control.ModifierKeys
                    Case Keys.Shift
                    Case Keys.Control
                    Case Keys.Alt
                    Case Else
                        ' A negative Icon_Pos means no icon is being dragged, so nothing is moved.
                        If Icon_Pos >= 0 Then
                            Cursor.Current = Cursors.Hand
                            PictureBox_DevArrange(Icon_Pos).Location = New Point(PosX, PosY)
                        End If
                End Select
            Case MouseButtons.Right
            Case Else
                Cursor.Current = Cursors.Hand
        End Select
    End Sub

    ''' <summary>
    ''' On release of a plain left drag, hands off to Icon_MoveSet to validate and persist the new
    ''' position. The cursor is reset for every button.
    ''' </summary>
    Private Sub PictureBox_DevArrange_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim ClsCommon As New DevClassLib.ClassCommon
        Dim ClsConfig As New DevClassLib.ClassConfig
        Dim ClsDB As New DevClassLib.ClassDB
        Dim ClsDevArrange As New DevClassLib.ClassDevArrange

        Cursor.Current = Cursors.Default
        Select Case e.Button
            Case MouseButtons.Left
                Select Case Control.ModifierKeys
                    Case Keys.Shift
                    Case Keys.Control
                    Case Keys.Alt
                    Case Else
                        Icon_MoveSet()
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Commits a finished drag for the icon at Icon_Pos. The move is judged on the icon's
    ''' displacement from X_IconPosSt/Y_IconPosSt and on the cursor-derived position. If the device
    ''' record cannot be read, nothing further happens and the icon stays where it was dropped.
    ''' </summary>
    Public Sub Icon_MoveSet()
        Dim ClsCommon As New DevClassLib.ClassCommon
        Dim ClsConfig As New DevClassLib.ClassConfig
        Dim ClsDevArrange As New DevClassLib.ClassDevArrange
        Dim CursorPos As Point = Cursor.Position
        Dim PosX As Integer = CursorPos.X - Me.Left - PictureBox_Split.Left + Grab_X_Pos
        Dim PosY As Integer = CursorPos.Y - Me.Top - PictureBox_Split.Top + Grab_Y_Pos
        Dim CaptionHeight As Integer = SystemInformation.CaptionHeight

        ' The icon's current position is the drag end point; its difference from the start point
        ' is the offset applied to the stored coordinates.
        X_IconPosEd = PictureBox_DevArrange(Icon_Pos).Left
        Y_IconPosEd = PictureBox_DevArrange(Icon_Pos).Top

        ClsDevArrange.KeyD_DevArrange.M01_ArrangeCode = R_ParaArrangeCode
        ' Re-reads the device record for R_ParaArrangeCode with query 13, so the offset is added
        ' to the stored values rather than to screen positions.
        If ClsDevArrange.DeviceSelect(13, ClsDevArrange.KeyD_DevArrange, "", 0, 0, 0, 0, "") = "OK" Then
            Data_DevArrange = ClsDevArrange.Back_DevArrange(0)
            R_DepartCode = ClsDevArrange.Back_DevArrange(0).M01_DepartCode.Trim()

            ' Both the floor and the split-view coordinates move by the same delta. For example,
            ' stored IconLeft 200, start X 100 and end X 130 give NewIconLeft 230.
            Dim NewIconLeft As Integer = CInt(Data_DevArrange.M01_IconLeft + (X_IconPosEd - X_IconPosSt))
            Dim NewIconTop As Integer = CInt(Data_DevArrange.M01_IconTop + (Y_IconPosEd - Y_IconPosSt))
            Dim NewSplitIconLeft As Integer = CInt(Data_DevArrange.M01_SplitIconLeft + (X_IconPosEd - X_IconPosSt))
            Dim NewSplitIconTop As Integer = CInt(Data_DevArrange.M01_SplitIconTop + (Y_IconPosEd - Y_IconPosSt))
            Dim DepartLeft As Integer = 0
            Dim DepartTop As Integer = 0
            Dim DepartLeftWid As Integer = 0
            Dim DepartTopHig As Integer = 0
            Dim IconPath As String
            Dim IconImage As Bitmap
            Dim IconBox As PictureBox
            Dim IconTag As String

            ' Finds the bounding square of the department whose code matches the first four
            ' characters of a split entry. If no entry matches, all four bounds stay 0, so any
            ' position beyond the origin is rejected below.
            For Idx As Integer = 0 To R_SplitDepartCnt
                If Mid(R_SplitDepart(Idx), 1, 4) = Data_DevArrange.M01_DepartCode Then
                    DepartLeft = PicBox_DepartSquare_Left(Idx)
                    DepartTop = PicBox_DepartSquare_Top(Idx)
                    DepartLeftWid = PicBox_DepartSquare_Left_Wid(Idx)
                    DepartTopHig = PicBox_DepartSquare_Top_Hig(Idx)
                End If
            Next

            ' Rejects the move if any stored coordinate would become negative, or if the cursor
            ' position falls outside the department square. A rejected move shows a message and
            ' snaps the icon back to its start point without saving.
            If NewIconLeft < 0 Or NewIconTop < 0 Or NewSplitIconLeft < 0 Or NewSplitIconTop < 0 Or (PosX < DepartLeft Or PosY < DepartTop) Or (PosX > DepartLeftWid Or PosY > DepartTopHig) Then
                MsgBox("アイコンの移動位置がフロア外又は部署外に出ました。" & vbCrLf & "アイコンを元の位置に戻します。", MsgBoxStyle.OkOnly)
                PictureBox_DevArrange(Icon_Pos).Left = X_IconPosSt
                PictureBox_DevArrange(Icon_Pos).Top = Y_IconPosSt
            Else
                ' Update_Device takes alternating column-name and value pairs.
                Dim UpdateItems() As String = {"IconLeft", CStr(NewIconLeft), "IconTop", CStr(NewIconTop), "SplitIconLeft", CStr(NewSplitIconLeft), "SplitIconTop", CStr(NewSplitIconTop)}
                Update_Device(R_ParaArrangeCode, UpdateItems)
            End If

            ' Field 18 of the pipe-separated icon tag holds the image file path. The image is
            ' copied into a new Bitmap so that the file stream can be closed right away; an Image
            ' kept from FromStream would need the stream to stay open.
            IconPath = GetTargetSplitData(18, PictureBox_DevArrange(Icon_Pos).Tag.ToString(), "|")
            Using IconStream As New IO.FileStream(IconPath, IO.FileMode.Open, IO.FileAccess.Read)
                Using SrcImage As Image = Image.FromStream(IconStream)
                    IconImage = New Bitmap(SrcImage)
                End Using
            End Using
            PictureBox_DevArrange(Icon_Pos).Image = IconImage
            PictureBox_DevArrange(Icon_Pos).SizeMode = PictureBoxSizeMode.Zoom
            PictureBox_DevArrange(Icon_Pos).BorderStyle = BorderStyle.None
            PictureBox_DevArrange(Icon_Pos).BackColor = Color.FromName(R_IconBackColor)
            PictureBox_DevArrange(Icon_Pos).ForeColor = Color.FromName(R_IconForeColor)
            PictureBox_DevArrange(Icon_Pos).BringToFront()

            IconBox = PictureBox_DevArrange(Icon_Pos)
            IconTag = CStr(PictureBox_DevArrange(Icon_Pos).Tag)
            ' Keeps the device-code label just above the icon. Its top is the icon top minus the
            ' label height divided by the configured M90_yobi13 value; for example, height 20 and
            ' value 2 place it 10 pixels above. A Size is cast to Point because both carry the
            ' same two coordinates.
            Label_DevCode(Icon_Pos).Location = CType(New Size(IconBox.Left, CInt(IconBox.Top - Label_DevCode(Icon_Pos).Height / Val(DevArrangeFloor_config(0).M90_yobi13))), Point)
            Label_DevCode(Icon_Pos).BringToFront()

            ' Redraws the remarks label at its current spot, so it is restacked with the moved
            ' icon. This only happens when a remark exists.
            If RemarksInfo(Icon_Pos).GetText() <> "" Then
                Disp_Label_RemarksSetMain("Label", Icon_Pos, IconTag, Remarks_CrLfRemove(RemarksInfo(Icon_Pos).LblRemarks.Text), RemarksInfo(Icon_Pos).LblRemarks.Top, RemarksInfo(Icon_Pos).LblRemarks.Left)
            End If

            Cursor.Current = Cursors.Default
            ClsDevArrange = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Opens a name tree view for the selected grid row, first closing any tree view that is
    ''' already open. Row 0 never opens one. Rows 1–3 get a kind of "S" followed by the formatted
    ''' row index, which NameTreeView_Set later reads back as the target row. Rows 4–5 get kind "R".
    ''' With several cells selected, the last one enumerated decides.
    ''' </summary>
    Private Sub GridScan_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles GridScan.CellMouseClick
        Dim ClsCommon As New DevClassLib.ClassCommon
        Dim NameData As String = ""
        Dim NameKbn As String = ""

        If MainProc.cDevStokNameTreeView IsNot Nothing Then
            MainProc.cDevStokNameTreeView.Close()
            MainProc.cDevStokNameTreeView.Dispose()
        End If

        R_RidgeCode = GetRidgeCodeFromImage(R_SplitName)

        For Each Cell As DataGridViewCell In MainProc.cDevStokFloorPreview.GridScan.SelectedCells
            Select Case Cell.RowIndex
                Case 0
                    ClsCommon = Nothing
                    Exit Sub
                Case 1 To 3
                    NameData = CStr(GridScan.Rows(Cell.RowIndex).Cells(0).Value)
                    NameKbn = "S" & ClsCommon.Cobol_Format(CStr(Cell.RowIndex), "99")
                Case 4 To 5
                    NameData = CStr(GridScan.Rows(Cell.RowIndex).Cells(0).Value)
                    NameKbn = "R"
            End Select
        Next

        MainProc.cDevStokNameTreeView = New DevStokNameTreeView("DevStokFloorPreview", R_RidgeCode, NameData, NameKbn, RUserCode)
        MainProc.cDevStokNameTreeView.Show()
        ' After the tree view opens, the grid only enters edit mode on F2, so names are picked
        ' from the tree instead of typed.
        GridScan.EditMode = DataGridViewEditMode.EditOnF2
        ClsCommon = Nothing
    End Sub

    ''' <summary>
    ''' Writes a name chosen in the tree view back into column 1 of the grid. For an "S" kind, the
    ''' two characters after the prefix give the row; for example, "S02" updates row 2 whatever is
    ''' selected.
    ''' </summary>
    Public Sub NameTreeView_Set(ByVal para_DepartCode As String, ByVal para_NameKbn As String, ByVal para_Name As String)
        Dim ClsCommon As New DevClassLib.ClassCommon
        Dim ClsConfig As New DevClassLib.ClassConfig
        Dim NameKbnHead As String = Mid(para_NameKbn, 1, 1)

        If NameKbnHead = "S" Then
            GridScan.Rows(CInt(Val(Mid(para_NameKbn, 2, 2)))).Cells(1).Value = para_Name
            GridScan.EndEdit()
            Exit Sub
        End If

        ' For other kinds, every selected row receives the name. If row 0 is met, the loop stops
        ' with a message and reselects row 0. Rows handled before that point keep their new value.
        For Each Cell As DataGridViewCell In MainProc.cDevStokFloorPreview.GridScan.SelectedCells
            If Cell.RowIndex = 0 Then
                GridScan.Rows(0).Cells(1).Selected = True
                MsgBox("端末情報を変更することはできません。", MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            GridScan.Rows(Cell.RowIndex).Cells(1).Value = para_Name
            GridScan.EndEdit()
        Next
    End Sub

    ''' <summary>
    ''' Enter with a non-blank asset number looks it up, except in "NewPlot" mode, and then moves to
    ''' the IP address box. Escape cancels and F5 confirms, through the panel's buttons.
    ''' </summary>
    Private Sub TxtScanInput_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TxtScanInput.KeyDown
        Select Case e.KeyCode
            Case Keys.Return
                If TxtScanInput.Text.Trim() <> "" Then
                    TxtScanInput.SelectAll()
                    If R_BtnScanOkFg <> "NewPlot" Then
                        GridScan_Disp(TxtScanInput.Text)
                    End If
                    TxtIPAddress.Focus()
                Else
                    MsgBox("資産番号で空白の入力はできません。", MsgBoxStyle.OkOnly)
                End If
            Case Keys.Escape
                BtnScanClose.PerformClick()
            Case Keys.F5
                BtnScanOK.PerformClick()
        End Select
    End Sub

    ''' <summary>
    ''' Enter validates the typed IP address with Address_Check against the address shown in
    ''' Lbl_IPAddress. On "NG" the box is cleared and focus stays; otherwise the returned text
    ''' replaces the input and focus moves to the gateway box. An empty box just moves focus on.
    ''' </summary>
    Private Sub TxtIPAddress_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TxtIPAddress.KeyDown
        Dim ClsCommon As New DevClassLib.ClassCommon
        Dim AddressParts(3) As String

        For Idx As Integer = 0 To 3
            AddressParts(Idx) = ClsCommon.Cobol_Format(CStr(Val(GetTargetSplitData(Idx, Lbl_IPAddress.Text, "."))), "999")
        Next

        Dim WorkParts(3) As String
        Dim CheckResult As String = ""

        Select Case e.KeyCode
            Case Keys.Return
                If TxtIPAddress.Text <> "" Then
                    CheckResult = Address_Check(Lbl_IPAddress.Text.Trim(), TxtIPAddress.Text.Trim())
                    If CheckResult = "NG" Then
                        TxtIPAddress.Text = ""
                        Exit Sub
                    End If
                    TxtIPAddress.Text = CheckResult
                End If
                TxtDefaultGateway.Focus()
            Case Keys.Escape
                BtnScanClose.PerformClick()
            Case Keys.F5
                BtnScanOK.PerformClick()
        End Select

        ClsCommon = Nothing
    End Sub

    ''' <summary>
    ''' Same flow as the IP box, but the gateway is checked against the IP address typed in
    ''' TxtIPAddress. Focus then cycles back to the asset-number box.
    ''' </summary>
    Private Sub TxtDefaultGateway_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TxtDefaultGateway.KeyDown
        Dim ClsCommon As New DevClassLib.ClassCommon
        Dim AddressParts(3) As String

        For Idx As Integer = 0 To 3
            AddressParts(Idx) = ClsCommon.Cobol_Format(CStr(Val(GetTargetSplitData(Idx, TxtDefaultGateway.Text, "."))), "999")
        Next

        Dim WorkParts(3) As String
        Dim CheckResult As String = ""

        Select Case e.KeyCode
            Case Keys.Return
                If TxtDefaultGateway.Text <> "" Then
                    CheckResult = Address_Check(TxtIPAddress.Text.Trim(), TxtDefaultGateway.Text.Trim())
                    If CheckResult = "NG" Then
                        TxtDefaultGateway.Text = ""
                        Exit Sub
                    End If
                    TxtDefaultGateway.Text = CheckResult
                End If
                TxtScanInput.Focus()
            Case Keys.Escape
                BtnScanClose.PerformClick()
            Case Keys.F5
                BtnScanOK.PerformClick()
        End Select

        ClsCommon = Nothing
    End Sub

    ''' <summary>
    ''' Prepares the scan panel for the icon whose tag is iconInfo. Nothing happens while
    ''' IsInputWaiting reports that another input is pending. Field 0 of the pipe-separated tag is
    ''' the arrangement code; a record that cannot be read ends the method silently. Any exception
    ''' is reported with that code, using the title chosen for the mode.
    ''' </summary>
    Private Sub Icon_AssetNoInputStart(ByVal iconInfo As String, Optional ByVal mode As String = "AssetNo")
        Dim ClsCommon As New DevClassLib.ClassCommon
        Dim MsgTitle As String
        Dim ArrangeCode As String
        Dim ClsDevArrange As DevClassLib.ClassDevArrange

        If Not IsInputWaiting("", True) Then
            MsgTitle = ""
            Select Case mode
                Case "AssetNo"
                    MsgTitle = "資産番号入力"
            End Select

            If R_BtnScanOkFg <> "NewPlot" Then
                GridScan_Init("Clear")
            End If

            ArrangeCode = GetTargetSplitData(0, iconInfo, "|")
            ClsDevArrange = New DevClassLib.ClassDevArrange
            Try
                ClsDevArrange.KeyD_DevArrange.M01_ArrangeCode = ArrangeCode
                If ClsDevArrange.DeviceSelect(13, ClsDevArrange.KeyD_DevArrange, "", 0, 0, 0, 0, "") <> "OK" Then
                    ClsDevArrange = Nothing
                    Exit Sub
                End If

                Dim IconBox As PictureBox
                Dim PanelX As Integer
                Dim PanelY As Integer

                ' PlotInfo is cleared and refilled so that no field carries over from a previous
                ' icon. IP address and gateway come from M01_yobi slots 6 and 7.
                With PlotInfo
                    .Clear()
                    .IconTag = iconInfo
                    .ArrangeCode = ArrangeCode
                    .IconIndex = GetIconIndex(.ArrangeCode)
                    .DepartCode = ClsDevArrange.Back_DevArrange(0).M01_DepartCode.Trim()
                    Lbl_DepartCode.Text = .DepartCode
                    .OldAssetNo = ClsDevArrange.Back_DevArrange(0).M01_Assetno.Trim()
                    .DeviceName = ClsDevArrange.Back_DevArrange(0).M01_DeviceName.Trim()
                    .DeviceCode = ClsDevArrange.Back_DevArrange(0).M01_DeviceCode.Trim()
                    .DeviceType = ClsDevArrange.Back_DevArrange(0).M01_DeviceType.Trim()
                    .DeviceSubType = ClsDevArrange.Back_DevArrange(0).M01_DeviceSubtype.Trim()
                    .IPAddress = ClsDevArrange.Back_DevArrange(0).M01_yobi(6).Trim()
                    .DGateway = ClsDevArrange.Back_DevArrange(0).M01_yobi(7).Trim()
                    Use_IconInfo(ClsDevArrange.Back_DevArrange(0).M01_other)
                    .Other = ClsDevArrange.Back_DevArrange(0).M01_other
                    .IconimagePath = R_PicturePath
                    .DevArrangeRec = ClsDevArrange.Back_DevArrange(0)
                    .LabelText = ""

                    ' A blank old asset number is padded to 8 spaces and a blank subtype to 2,
                    ' which keeps both fields a fixed width.
                    If Trim(PlotInfo.OldAssetNo) = "" Then
                        PlotInfo.OldAssetNo = Space(8)
                    End If
                    If Trim(.DeviceSubType) = "" Then
                        .DeviceSubType = Space(2)
                    End If

                    Lbl_ScanCurrent.Text = PlotInfo.OldAssetNo

                    If .IPAddress.Trim() <> "" Then
                        Lbl_IPAddress.Text = .IPAddress.Trim()
                        TxtIPAddress.Text = .IPAddress.Trim()
                    Else
                        TxtIPAddress.Text = ""
                    End If

                    If .DGateway.Trim() <> "" Then
                        TxtDefaultGateway.Text = .DGateway.Trim()
                    Else
                        TxtDefaultGateway.Text = ""
                    End If

                    ' In "NewPlot" mode the old asset number and the address inputs are blanked,
                    ' and the grid is neither cleared nor refilled, so the icon's existing values
                    ' are not offered.
                    If R_BtnScanOkFg = "NewPlot" Then
                        .OldAssetNo = Space(8)
                        Lbl_ScanCurrent.Text = ""
                        TxtIPAddress.Text = ""
                        TxtDefaultGateway.Text = ""
                    End If
                End With

                If R_BtnScanOkFg <> "NewPlot" Then
                    With ClsDevArrange.Back_DevArrange(0)
                        ' The grid's device cell is code, type, subtype and name joined with " |".
                        ' GridScan_Disp splits the same layout to read the type at field 1.
                        Dim DeviceInfo As String = .M01_DeviceCode.Trim() & " |" & .M01_DeviceType.Trim() & " |" & .M01_DeviceSubtype.Trim() & " |" & .M01_DeviceName.Trim()
                        Grid_disp(DeviceInfo, .M01_yobi(15), .M01_yobi(16), .M01_yobi(17), .M01_yobi(9), .M01_yobi(14), .M01_ArrangeCode)
                    End With
                End If

                LblScanMsg.Text = "↓新資産番号をスキャン又は入力してください "
                TxtScanInput.Text = ""

                IconBox = PictureBox_DevArrange(PlotInfo.IconIndex)
                ' Centres the panel on the icon's centre, then flips it left or up if it would
                ' overflow the client area. For example, PanelX 700 with width 200 in an 800-wide
                ' client becomes 500.
                PanelX = CInt(Panel_Base2.Left + PictureBox_Split.Left + IconBox.Left + IconBox.Width / 2)
                PanelY = CInt(Panel_Base2.Top + PictureBox_Split.Top + IconBox.Top + IconBox.Height / 2)
                If PanelX + PnlScanInput.Width > Me.ClientRectangle.Width Then
                    PanelX = PanelX - PnlScanInput.Width
                End If
                If PanelY + PnlScanInput.Height > Me.ClientRectangle.Height Then
                    PanelY = PanelY - PnlScanInput.Height
                End If
                PnlScanInput.Location = New Point(PanelX, PanelY)
                PnlScanInput.Show()
                PnlScanInput.BringToFront()
                TxtScanInput.Focus()
            Catch ex As Exception
                MessageBox.Show("デバイス " & ArrangeCode & " は処理できません。フロア図面を再表示してから、もう一度実行してください。(" & ex.Message & ")", MsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try

            ClsDevArrange = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Looks up an asset number with query 331 and, failing that, query 332, and records the result
    ''' in ScanInfo. Returns the match count; 0 when nothing is found or a mode or type check ends
    ''' early; -1 on an exception. RecCnt starts at -1 so that a miss skips the display code.
    ''' </summary>
    Private Function GridScan_Disp(ByVal assetNo As String) As Integer
        Dim RetCnt As Integer = 0

        ScanInfo.AssetNo = assetNo.Trim()
        Dim ClsDevArrange As New DevClassLib.ClassDevArrange
        Try
            ScanInfo.RecCnt = -1
            ClsDevArrange.KeyD_DevArrange.M01_Assetno = ScanInfo.AssetNo
            If ClsDevArrange.DeviceSelect(331, ClsDevArrange.KeyD_DevArrange, "", 0, 0, 0, 0, "") = "OK" Then
                ScanInfo.RecCnt = ClsDevArrange.GetRecordCount()
                ScanInfo.DevArrangeRec = ClsDevArrange.Get_Back_DevArrange(0)
            ElseIf ClsDevArrange.DeviceSelect(332, ClsDevArrange.KeyD_DevArrange, "", 0, 0, 0, 0, "") = "OK" Then
                ScanInfo.RecCnt = ClsDevArrange.GetRecordCount()
                ScanInfo.DevArrangeRec = ClsDevArrange.Get_Back_DevArrange(0)
            End If

            PlotInfo.NewAssetNo = ""
            Dim DeviceInfo As String = ""

            If ScanInfo.RecCnt >= 1 Then
                With ScanInfo.DevArrangeRec
                    ScanInfo.ArrangeCode = .M01_ArrangeCode.Trim()
                    TxtScanInput.Text = .M01_Assetno
                    ' PlotInfo.NewAssetNo is set before the mode check, so "IconChange" and
                    ' "NewPlot" keep the found number while the grid is left untouched.
                    PlotInfo.NewAssetNo = TxtScanInput.Text

                    If R_BtnScanOkFg = "IconChange" Or R_BtnScanOkFg = "NewPlot" Then
                        Return RetCnt
                    End If

                    R_DeviceType_New = .M01_DeviceType.Trim()
                    ' The old device type is re-read from grid row 0 only when the record has no
                    ' department or RadioDeviceCk is checked. Otherwise R_DeviceType_Old keeps its
                    ' earlier value for the comparison below.
                    If .M01_DepartCode.Trim() = "" Or RadioDeviceCk.Checked Then
                        DeviceInfo = CStr(GridScan.Rows(0).Cells(1).Value)
                        R_DeviceType_Old = GetTargetSplitData(1, DeviceInfo, "|")
                    Else
                        DeviceInfo = .M01_DeviceCode.Trim() & " |" & .M01_DeviceType.Trim() & " |" & .M01_DeviceSubtype.Trim() & " |" & .M01_DeviceName.Trim()
                    End If

                    ' Grid rows 1–3 are filled from M01_yobi slots 15–17 only when they are blank,
                    ' so names the user already set are kept.
                    If Trim(CStr(GridScan.Rows(1).Cells(1).Value)) = "" Then
                        GridScan.Rows(1).Cells(1).Value = .M01_yobi(15)
                    End If
                    If Trim(CStr(GridScan.Rows(2).Cells(1).Value)) = "" Then
                        GridScan.Rows(2).Cells(1).Value = .M01_yobi(16)
                    End If
                    If Trim(CStr(GridScan.Rows(3).Cells(1).Value)) = "" Then
                        GridScan.Rows(3).Cells(1).Value = .M01_yobi(17)
                    End If

                    ' On a device-type mismatch the user chooses: OK keeps the scanned number and
                    ' Cancel clears it. Both paths return 0.
                    If R_DeviceType_New <> R_DeviceType_Old Then
                        If MsgBox("利用する資産番号の端末種別が異なり" & vbCrLf & "Clicされたアイコンの資産番号の端末種別＝" & R_DeviceType_Old & vbCrLf & "        　　入力した資産番号の端末種別＝" & R_DeviceType_New & vbCrLf & "資産番号を利用する(OK)、利用しない(ｷｬﾝｾﾙ)", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                            Return RetCnt
                        End If
                        TxtScanInput.Text = ""
                        Return RetCnt
                    End If

                    ' When several devices share the asset number, each one's department is listed
                    ' in brackets, with blank departments shown as empty brackets, so the user
                    ' sees the duplicates. The first record is still the one used.
                    If ScanInfo.RecCnt > 1 Then
                        ReDim ScanInfo.RecKeyList(ScanInfo.RecCnt - 1)
                        ReDim ScanInfo.DepartKeyList(ScanInfo.RecCnt - 1)
                        For Idx As Integer = 0 To ScanInfo.RecCnt - 1
                            ScanInfo.RecKeyList(Idx) = ClsDevArrange.Get_Back_DevArrange(CShort(Idx)).M01_Assetno.Trim()
                            If ClsDevArrange.Get_Back_DevArrange(CShort(Idx)).M01_DepartCode.Trim() = "" Then
                                ScanInfo.DepartKeyList(Idx) = "[    ]"
                            Else
                                ScanInfo.DepartKeyList(Idx) = "[" & ClsDevArrange.Get_Back_DevArrange(CShort(Idx)).M01_DepartCode.Trim() & "]"
                            End If
                        Next
                        MessageBox.Show("同一の資産番号 " & ScanInfo.AssetNo & " が " & CStr(ScanInfo.RecCnt) & " 件の機器に設定されています。" & vbCrLf & "（重複機器の資産番号：" & String.Join(", ", ScanInfo.DepartKeyList) & "）", "資産番号の重複", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If

                    RetCnt = ScanInfo.RecCnt
                End With
            End If
        Catch ex As Exception
            MessageBox.Show("資産番号 " & ScanInfo.AssetNo & " を検索できませんでした。(" & ex.Message & ")", "資産番号入力", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Return -1
        Finally
            ClsDevArrange = Nothing
        End Try

        Return RetCnt
    End Function
End Class
