Imports DevClassLib

Partial Public Class FacilityAssets
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DevArrangeIn fills this once per icon set. A tab change only refilters it through
    ''' MeisaiDevArrangeCopy, and DataIn_Total counts from it, so the totals never depend on the
    ''' selected tab.
    ''' </summary>
    Private wDevArrangeAll() As ClassDevArrange.Type_DevArrange     'アイコン切替の全端末（タブで wDevArrange に絞る）

    ''' <summary>資産管理（メニューから開く）</summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' 端末種別ごとのタブに端末の一覧（明細、列は設定 FacilityAssetsName）を、下に種別ごとの台数（集計、設定 FacilityAssetsTotal）を出す
    ''' </summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MonoGrid.Join(MeisaiGridView)
        MonoGrid.Join(TotalGridView)
        MonoGrid.Join(PrintGridView)
        Cursor.Current = Cursors.WaitCursor
        ' FLoad_sw stays "On" until the end of Load, so the combo and tab change handlers return
        ' early while the controls are being filled.
        FLoad_sw = "On"
        PLoad_sw = "Off"
        Sagyou_heigth = Screen.PrimaryScreen.WorkingArea.Height
        Sagyou_width = Screen.PrimaryScreen.WorkingArea.Width
        Dim wScale As String = "", wSave As String = ""
        Dim cCom As New ClassCommon
        cCom.All_load(Me, TextBox1, "", wScale, "", "", 0, 0, 0, 0, 0, 0, wSave)
        ' A stored position of -1,-1 puts the form at left 2, overlapping the bottom 40 pixels of
        ' the menu form.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = cMenu.Top + cMenu.Height - 40
            Me.Left = 2
        End If
        ' Only the first "|" field of the saved scale is used. Zero, blank or non-numeric gives
        ' "100"; "120|x" gives "120".
        r_scale = If(Val(Split(wScale, "|")(0)) > 0, Split(wScale, "|")(0), "100")
        Set_DispType = Val(Split(wSave, "|")(0))
        Me.Text = "資産管理"
        Lbl_利用者.Text = cDevArrange.UserName
        Panel_Print.Visible = False

        Call GetAssetNameMaster()
        Call DepartRoomInSet()
        Call ConfigIn()
        ' Both icon-set combos get the same four entries and start at index 0, which matches
        ' R_Devicechange "1" below. The change event this raises is ignored because FLoad_sw is
        ' "On".
        For Each wCmb As ComboBox In {Cmb_DeviceChange, Cmb_PrintDeviceChange}
            wCmb.Items.Clear()
            wCmb.Items.AddRange({"ｱｲｺﾝ切替1", "ｱｲｺﾝ切替2", "ｱｲｺﾝ切替3", "ｱｲｺﾝ切替4"})
            wCmb.SelectedIndex = 0
        Next
        Cmb_DispScaling.Items.AddRange({"80%", "100%", "120%", "150%"})
        Cmb_DispScaling.Text = r_scale & "%"
        R_Devicechange = "1"
        Call TabControl_TitleSet()
        ' 端末種別（DevIcon）ごとのタブ。集計は「全体」1つ
        TabControl.TabPages.Clear()
        ' Tabs follow the icon entries in order and stop at the first blank remarks. Tab index i
        ' therefore matches MainDeviceIcon(i), which MeisaiDevArrangeCopy relies on.
        For Each wMain As MainDeviceIcon_type In DeviceIcon(R_Devicechange).MainDeviceIcon
            If Trim(wMain.remarks) = "" Then Exit For
            TabControl.TabPages.Add(wMain.remarks)
        Next
        TabControl_T.TabPages.Clear()
        TabControl_T.TabPages.Add("全体")
        TabControlTotal_SelIdx = 0
        Check_Syousai.Checked = True

        ' DevArrangeIn must run first because both grids read its data. The detail grid is drawn
        ' before the totals so its scaled font exists to be copied.
        Call DevArrangeIn()
        Call MeisaiGrid_Disp("On")
        Call DataIn_Total()
        TotalGridView.RowTemplate.DefaultCellStyle.Font = MeisaiGridView.Font
        Call TotalGridView_Disp("On")
        FLoad_sw = "Off"
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>アイコン切替（R_Devicechange）の全端末を読み込み、選んでいるタブの端末に絞る</summary>
    Private Sub DevArrangeIn()
        ' The department key is left empty. On any result other than "OK" the full array stays
        ' empty, and every tab shows no rows.
        Dim cDev As New ClassDevArrange
        cDev.KeyD_DevArrange.M01_DepartCode = ""
        wDevArrangeAll = {}
        If cDev.DeviceGetRows(102, cDev.KeyD_DevArrange, R_Devicechange) = "OK" Then
            ' Copies Device_Cnt + 1 rows starting at 0; with Device_Cnt 2 it copies rows 0, 1 and
            ' 2.
            wDevArrangeAll = Enumerable.Range(0, cDev.Device_Cnt + 1).Select(Function(i) cDev.Back_DevArrange(i)).ToArray
        End If
        Call MeisaiDevArrangeCopy()
    End Sub

    ''' <summary>選んでいるタブの端末種別の端末を wDevArrange に写す（wDevice_Cnt は最後の番号、無ければ -1）</summary>
    Private Sub MeisaiDevArrangeCopy()
        Dim wKind As String = ""
        ' With no tab selected, wKind stays "" and every device passes the filter.
        If TabControl.SelectedIndex >= 0 Then wKind = DeviceIcon(R_Devicechange).MainDeviceIcon(TabControl.SelectedIndex).kinds.Trim
        wDevArrange = wDevArrangeAll.Where(Function(d) wKind = "" OrElse d.M01_DeviceType.Trim = wKind).ToArray
        ' This is the last index, not the count. An empty result gives -1, so the row loops run
        ' zero times.
        wDevice_Cnt = CShort(wDevArrange.Length - 1)
    End Sub

    ''' <summary>
    ''' 明細を表示する。"On" は列（MeisaiCol_～ の位置・見出し・幅）も作り直す。最後の列（MeisaiGrid_Col）は
    ''' その行の wDevArrange の番号で、見せない。2段目の列（位置 101～）は出さない。
    ''' </summary>
    Private Sub MeisaiGrid_Disp(ByVal w_syori As String)
        Dim cDev As New ClassDevArrange
        If w_syori = "On" Then
            If TabControl.SelectedIndex >= 0 Then ConfigInSet()
            ' 端末種別（DevIcon）が無ければ列の設定も無い：明細は空のまま
            If MeisaiCol_Use Is Nothing Then Return
            MeisaiGridView.Columns.Clear()
            ' ColumnCount is MeisaiGrid_Col + 1, so setting positions 1..MeisaiGrid_Col map to
            ' columns 0..MeisaiGrid_Col - 1. That leaves index MeisaiGrid_Col for the key read by
            ' DevArrangeReDisp and MeisaiGridView_CheckRow.
            MeisaiGridView.ColumnCount = MeisaiGrid_Col + 1
            MeisaiGridView.Columns(MeisaiGrid_Col).Visible = False
            MeisaiGridView.AllowUserToAddRows = False
            MeisaiGridView.ReadOnly = True
            MeisaiGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            ' The font size scales with r_scale; size 10 at "120" gives 12.
            MeisaiGridView.Font = New Font(MeisaiGrid_FontName, CSng(MeisaiGrid_FontSize * Val(r_scale) / 100))
            MeisaiGridView.RowTemplate.DefaultCellStyle.Font = MeisaiGridView.Font
            For i As Integer = 0 To wDevArrangeName_Cnt
                ' A setting makes a column only if it is used (1), on the first tier (Pos1 below
                ' 100) and within 1..MeisaiGrid_Col. The same test is repeated when filling and
                ' redisplaying rows, so cells land in the configured columns.
                If MeisaiCol_Use(i) = 1 AndAlso MeisaiCol_Pos1(i) < 100 AndAlso MeisaiCol_Pos(i) >= 1 AndAlso MeisaiCol_Pos(i) <= MeisaiGrid_Col Then
                    With MeisaiGridView.Columns(MeisaiCol_Pos(i) - 1)
                        .HeaderText = MeisaiCol_Ttl(i)
                        ' Width scales like the font but never drops below 20 pixels; width 15 at
                        ' 80% gives 12, which is raised to 20.
                        .Width = Math.Max(20, CInt(MeisaiCol_wid(i) * Val(r_scale) / 100))
                    End With
                End If
            Next
        End If
        MeisaiGridView.Rows.Clear()
        If MeisaiGrid_Col = 0 Then Return
        For r As Integer = 0 To wDevice_Cnt
            ' Cells that no setting maps stay Nothing and show blank.
            Dim wCells(MeisaiGrid_Col) As Object
            For i As Integer = 0 To wDevArrangeName_Cnt
                If MeisaiCol_Use(i) = 1 AndAlso MeisaiCol_Pos1(i) < 100 AndAlso MeisaiCol_Pos(i) >= 1 AndAlso MeisaiCol_Pos(i) <= MeisaiGrid_Col Then
                    wCells(MeisaiCol_Pos(i) - 1) = cDev.DataGridView_DataGet(MeisaiCol_Val(i), wDevArrange(r))
                End If
            Next
            ' Later handlers find the device from this stored index, not from the row's position
            ' in the grid.
            wCells(MeisaiGrid_Col) = r
            MeisaiGridView.Rows.Add(wCells)
        Next
        MeisaiGridView.CurrentCell = Nothing
    End Sub

    ''' <summary>集計：端末種別ごとの台数と、そのサブ種別ごとの台数（金額は資産の単価が無いので 0）</summary>
    Private Sub DataIn_Total()
        ' Takes the icon entries up to the first blank remarks, the same cut-off used for the tabs
        ' in Load.
        Dim wMains As MainDeviceIcon_type() = DeviceIcon(R_Devicechange).MainDeviceIcon.TakeWhile(Function(m) Trim(m.remarks) <> "").ToArray
        ' The total arrays must be wide enough for both the sub-type columns and the Col_Ip column
        ' that holds each type's overall count.
        Dim wCols As Integer = Math.Max(Col_Ip, TotalGrid_YokoCnt)
        ReDim TotalType(0)
        TotalType(0).TotalTab = "全体"
        ' TotalDataCnt is a last index. With no icon entries it is -1, while Math.Max still sizes
        ' the arrays below to one row.
        TotalType(0).TotalDataCnt = CShort(wMains.Length - 1)
        ReDim TotalType(0).TotalData(Math.Max(0, wMains.Length - 1))
        ReDim Meisai_SuryouKei(Math.Max(0, wMains.Length - 1), wCols), Meisai_KingakuKei(Math.Max(0, wMains.Length - 1), wCols)
        For r As Integer = 0 To wMains.Length - 1
            Dim wKind As String = wMains(r).kinds.Trim
            ' Counts come from wDevArrangeAll, not the tab-filtered wDevArrange, so they cover
            ' every type in the icon set.
            Dim wDevs = wDevArrangeAll.Where(Function(d) d.M01_DeviceType.Trim = wKind).ToArray
            Dim wSubs = wMains(r).SubDeviceIcon.Where(Function(s) Trim(s.remarks) <> "").ToArray
            With TotalType(0).TotalData(r)
                .DeviceType = wKind
                .DeviceName = wMains(r).remarks
                .TotalNumber = wDevs.Length
                .DetailName = wSubs.Select(Function(s) s.remarks).ToArray
                ' For each non-blank sub-icon, counts this type's devices whose trimmed subtype
                ' equals the sub-icon kind. A device with no matching sub-icon is counted only in
                ' TotalNumber.
                .DetailNumber = wSubs.Select(Function(s) CDec(wDevs.Count(Function(d) d.M01_DeviceSubtype.Trim = s.kinds.Trim))).ToArray
            End With
            ' Every cell starts at "0", and the amount array is never changed after this.
            For c As Integer = 0 To wCols
                Meisai_SuryouKei(r, c) = "0" : Meisai_KingakuKei(r, c) = "0"
            Next
            Meisai_SuryouKei(r, Col_Ip) = CStr(wDevs.Length)
            ' Sub-type counts fill columns from 0, capped at TotalGrid_YokoCnt; with three
            ' sub-icons, columns 0 to 2 get their counts.
            For j As Integer = 0 To Math.Min(wSubs.Length - 1, TotalGrid_YokoCnt)
                Meisai_SuryouKei(r, j) = CStr(TotalType(0).TotalData(r).DetailNumber(j))
            Next
        Next
    End Sub

    ''' <summary>詳細入力を閉じた後、その端末を読み直して明細の行を書き直す</summary>
    Private Sub DevArrangeReDisp(ByVal arrangeCode As String, ByVal rowIndex As Integer)
        ' Returns quietly for a row index outside the grid, or when the device can no longer be
        ' read by its arrange code.
        If rowIndex < 0 OrElse rowIndex >= MeisaiGridView.Rows.Count Then Return
        Dim cDev As New ClassDevArrange
        cDev.KeyD_DevArrange.M01_ArrangeCode = arrangeCode
        If cDev.DeviceSelect(13, cDev.KeyD_DevArrange, "") <> "OK" Then Return
        ' The hidden key column gives the wDevArrange slot, so the array entry and the visible row
        ' are updated together.
        Dim wIndex As Integer = CInt(MeisaiGridView.Item(MeisaiGrid_Col, rowIndex).Value)
        wDevArrange(wIndex) = cDev.Back_DevArrange(0)
        For i As Integer = 0 To wDevArrangeName_Cnt
            If MeisaiCol_Use(i) = 1 AndAlso MeisaiCol_Pos1(i) < 100 AndAlso MeisaiCol_Pos(i) >= 1 AndAlso MeisaiCol_Pos(i) <= MeisaiGrid_Col Then
                MeisaiGridView.Item(MeisaiCol_Pos(i) - 1, rowIndex).Value = cDev.DataGridView_DataGet(MeisaiCol_Val(i), wDevArrange(wIndex))
            End If
        Next
    End Sub

    ''' <summary>選んでいる行の端末（配置コードを "|" でつなぐ）。無ければ知らせて False</summary>
    Private Function MeisaiGridView_CheckRow(ByRef Position As String) As Boolean
        ' Joins the arrange codes of every selected row. With no selection the result is "", which
        ' triggers the prompt.
        Position = String.Join("|", MeisaiGridView.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) wDevArrange(CInt(r.Cells(MeisaiGrid_Col).Value)).M01_ArrangeCode))
        If Position = "" Then MessageBox.Show("端末の行を選んでください。", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return Position <> ""
    End Function

    ''' <summary>端末コードの端末のアイコン切替（一覧に無ければ表示中のアイコン切替）</summary>
    Private Function Get_Devicechange(ByVal deviceCode As String) As String
        ' Searches only the devices of the current tab, and the first match wins.
        For i As Integer = 0 To wDevice_Cnt
            If wDevArrange(i).M01_DeviceCode = deviceCode Then Return wDevArrange(i).M01_DeviceChange
        Next
        Return R_Devicechange
    End Function

    ''' <summary>行メニューの「補充処理」「接続機器」を選んでいる行に行う</summary>
    Private Sub Pf_Replenish_Click(sender As Object, e As EventArgs) Handles Pf_Replenish.Click, Pf_DevConfig.Click
        Dim Position As String = ""
        If MeisaiGridView_CheckRow(Position) Then
            ' Reuses the row menu's handler by raising a click on the matching item. Pf_Replenish
            ' maps to 補充処理; any other sender maps to 接続機器.
            ContextMenuStrip1_ItemClicked(ContextMenuStrip1, New ToolStripItemClickedEventArgs(If(sender Is Pf_Replenish, 補充処理ToolStripMenuItem, 接続機器ToolStripMenuItem)))
        End If
    End Sub

    ''' <summary>明細の行を全選択／全解除</summary>
    Private Sub Pf_ChoiceL_Click(sender As Object, e As EventArgs) Handles Pf_ChoiceL.Click, Pf_ReleaseL.Click
        If sender Is Pf_ChoiceL Then MeisaiGridView.SelectAll() Else MeisaiGridView.ClearSelection()
    End Sub

    ''' <summary>詳細表示（明細）と集計表示（集計）の切替</summary>
    Private Sub Check_Syousai_CheckedChanged(sender As Object, e As EventArgs) Handles Check_Syousai.CheckedChanged, Check_Syukei.CheckedChanged
        Panel_Meisai.Visible = Check_Syousai.Checked
        Panel_Total.Visible = Check_Syukei.Checked
        Set_DispType = If(Check_Syukei.Checked, 1, 0)
    End Sub

    ''' <summary>表示倍率を変えて明細と集計を出し直す</summary>
    Private Sub Cmb_DispScaling_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DispScaling.SelectedIndexChanged
        If FLoad_sw = "On" Then Return
        ' Val drops the "%" suffix, so "150%" gives "150".
        r_scale = CStr(Val(Cmb_DispScaling.Text))
        ' Passing "On" rebuilds the columns, so widths and fonts pick up the new scale.
        Call MeisaiGrid_Disp("On")
        Call TotalGridView_Disp("On")
    End Sub

    ''' <summary>アイコン切替を変えると、その端末種別のタブを作り直し、端末を読み直す</summary>
    Private Sub Cmb_DeviceChange_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DeviceChange.SelectedIndexChanged
        If FLoad_sw = "On" OrElse Cmb_DeviceChange.SelectedIndex < 0 Then Return
        ' Combo index 0..3 becomes icon set "1".."4".
        R_Devicechange = CStr(Cmb_DeviceChange.SelectedIndex + 1)
        ' FLoad_sw is raised while the tabs are rebuilt. This stops the tab change events fired by
        ' Clear and Add from refiltering against a half-built tab list.
        FLoad_sw = "On"
        TabControl.TabPages.Clear()
        For Each wMain As MainDeviceIcon_type In DeviceIcon(R_Devicechange).MainDeviceIcon.TakeWhile(Function(m) Trim(m.remarks) <> "")
            TabControl.TabPages.Add(wMain.remarks)
        Next
        ' Restores the earlier tab position only if the new icon set has enough tabs.
        If TabControl_SelIdx < TabControl.TabCount Then TabControl.SelectedIndex = TabControl_SelIdx
        FLoad_sw = "Off"
        Call Pf_ReDisp_Click(sender, e)
    End Sub

    ''' <summary>タブの端末種別の明細を出す（出力中 sw_TabControl "Off" の間は出さない）</summary>
    Private Sub TabControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl.SelectedIndexChanged
        ' Refilters before rebuilding, because MeisaiGrid_Disp reads the wDevArrange and
        ' wDevice_Cnt that MeisaiDevArrangeCopy sets.
        If FLoad_sw = "On" OrElse sw_TabControl = "Off" Then Return
        Call MeisaiDevArrangeCopy()
        Call MeisaiGrid_Disp("On")
    End Sub

    Private Sub TabControl_T_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl_T.SelectedIndexChanged
        ' Remembers the selected total tab so the total grid redraws for it; Load creates only the
        ' one tab, "全体".
        If FLoad_sw = "On" OrElse TabControl_T.SelectedIndex < 0 Then Return
        TabControlTotal_SelIdx = TabControl_T.SelectedIndex
        Call TotalGridView_Disp("On")
    End Sub

End Class
