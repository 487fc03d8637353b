''' <summary>
''' Builds a stock-take summary grid that counts device placement rows per department and per shown
''' device type, with a subtotal row for each department-code prefix group and a closing grand
''' total. Me_Load reads this screen's config rows. DataIn then loads names, departments, placement
''' rows and icon settings, and DeviceIconDataIn turns the chosen icon group into wDeviceType and
''' the counts in wDepartDeviceTypeSuu. DepGrid_Disp lays out columns from the DepCol_* arrays and
''' writes the rows, and CellPainting draws two-band headers that assume that column layout. The
''' combo boxes redo this only after FLoad_sw turns Off, and the export button hands the grid to
''' Excel_Print before recounting.
''' </summary>
Public Class DevStokTotal
    ''' <summary>
    ''' Stays "On" for the whole of Me_Load and turns "Off" just before the form is shown. Both
    ''' combo handlers check it, so setting their starting selections during load does not recount
    ''' or rebuild the grid.
    ''' </summary>
    Dim FLoad_sw As String = "On"
    ''' <summary>
    ''' Scale text as picked in Cmb_DispScaling, such as "120%". Val reads the leading digits, so
    ''' widths and font size are multiplied by 120 / 100 = 1.2. The starting "100", which has no
    ''' percent sign, gives the same factor 1.
    ''' </summary>
    Dim r_scale As String = "100"
    ''' <summary>
    ''' Working area of the primary screen, read once when the form object is created. Me_Load and
    ''' Frm_InitialConfig shrink the form to fit it.
    ''' </summary>
    Dim Sagyou_heigth As Integer = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
    Dim Sagyou_width As Integer = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width
    ''' <summary>
    ''' Minimum form size enforced by Me_ResizeEnd, read in DataIn from the FormHeight and FormWidth
    ''' config entries.
    ''' </summary>
    Dim Form_Height As Integer
    Dim Form_Width As Integer
    ''' <summary>
    ''' Per-config-row arrays filled in DataIn and read in DepGrid_Disp at indices 1 to
    ''' wDepDeviceList_Cnt. DepCol_Num picks which of the four row kinds a row is. DepCol_Pos is a
    ''' one-based grid column, and the code subtracts 1 to get the grid index. DepCol_Use must be 1
    ''' for the row to be shown, and a DepCol_Ttl of "*" marks the row that expands into per-type
    ''' columns.
    ''' </summary>
    Dim DepCol_Num() As Integer
    Dim DepCol_Pos() As Integer
    Dim DepCol_Use() As Integer
    Dim DepCol_Ttl() As String
    Dim DepCol_Val() As String
    Dim DepCol_wid() As Integer
    Dim DepCol_InputYesNo() As Integer
    Dim DepCol_Arrangement() As Integer
    ''' <summary>
    ''' Comes from Row_Count in DataIn and is the base of the grid's column count.
    ''' </summary>
    Dim DepGrid_Col As Integer
    Dim DepGrid_Items As Integer
    Dim DepGrid_RowHeight As Integer
    Dim DepGrid_FontName As String
    Dim DepGrid_FontSize As Decimal
    ''' <summary>
    ''' Both are only passed through to Excel_Print.
    ''' </summary>
    Dim DepSleepTime As Integer
    Dim DepDspCount As Integer
    Dim wDevice_Cnt As Short
    Dim wDeviceDepart_Cnt As Short
    ''' <summary>
    ''' Type names by type index k, filled while DepGrid_Disp lays out the per-type columns.
    ''' CellPainting draws them in the upper header band, and the export call receives the same
    ''' array.
    ''' </summary>
    Dim rDeviceName() As String
    ''' <summary>
    ''' Number of primary icon rows, counted in DataIn. It sizes rDeviceName, which therefore has
    ''' room for every wDeviceType index, because only primary rows become types.
    ''' </summary>
    Dim rDevice_Cnt As Short
    Dim wDeviceIcon_Cnt As Short
    Dim wDeviceIcon2_Cnt As Short
    Dim wDeviceIconList_Cnt As Short
    Dim wDepDeviceList_Cnt As Short
    Dim wDepart_Cnt As Short
    Dim R_DemoDepart As String
    Dim wName_Cnt As Short
    ''' <summary>
    ''' Index of the last shown device type, where -1 means none. Every per-type loop runs from 0 to
    ''' this value.
    ''' </summary>
    Private wDeviceType_Cnt As Short = -1
    Private wDeviceType() As Type_DeviceType
    ''' <summary>
    ''' One shown device type. DeviceIconDataIn fills it only from primary icon rows, with Parent
    ''' "1", ChildCnt 0 and an empty DeviceSubtype. Devicetype is trimmed and compared with the
    ''' trimmed placement type.
    ''' </summary>
    Public Structure Type_DeviceType
        Dim Parent As String
        Dim ChildCnt As Integer
        Dim Devicetype As String
        Dim DeviceSubtype As String
        Dim DeviceTypeName As String
    End Structure
    ''' <summary>
    ''' -1 means no departments were counted; DepGrid_Disp writes body rows only when this is above
    ''' -1.
    ''' </summary>
    Private wDepartDeviceTypeSuu_Cnt As Short = -1
    Private wDepartDeviceTypeSuu() As Type_DepartDeviceTypeSuu
    ''' <summary>
    ''' Counts for one department, one entry per wDepart entry and in the same order. The three
    ''' per-type arrays are sized 0 to wDeviceType_Cnt, and each Total field is the sum of its
    ''' array, both built by DeviceIconDataIn.
    ''' </summary>
    Public Structure Type_DepartDeviceTypeSuu
        Dim DepartCode As String
        Dim DeviceTypeTotalSuu As Integer
        Dim DeviceAssetnoTotalSuu As Integer
        Dim DeviceStokCheckTotalSuu As Integer
        Dim DeviceTypeSuu() As Integer
        Dim DeviceAssetnoSuu() As Integer
        Dim DeviceStokCheckSuu() As Integer
    End Structure

    Dim StartDir As String
    Dim ProcName As String
    Dim 利用者CD As String
    Dim objExcel As Object = Nothing
    Dim objWorkBooks As Object = Nothing
    Dim objWorkBook As Object = Nothing
    Dim objSheet As Object = Nothing
    Dim xslFile As String = ""
    Const 位置中央 As Integer = -4108
    ''' <summary>
    ''' Set to DepGridView just before export and passed to Excel_Print.
    ''' </summary>
    Dim wDataGridView As DataGridView
    ''' <summary>
    ''' X position of header column 2, saved while that header cell is painted and used when header
    ''' column 9 is painted.
    ''' </summary>
    Dim wXpos As Integer
    ''' <summary>
    ''' Reset to "Off" after each DepGrid_Disp, so the next body-cell paint resizes the grid once.
    ''' </summary>
    Dim DrawSw As String = "Off"

    Sub New(Optional ByVal optMode As String = "")

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Loads everything and shows the form, and the order of steps matters. The icon-group combo
    ''' gets its selection before DataIn, because DataIn calls DeviceIconDataIn, which reads
    ''' Cmb_DeviceChange.SelectedIndex. The DevStokTotal config rows are read before DataIn, which
    ''' unpacks them into the DepCol_* arrays.
    ''' </summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim wAllLib As New DevClassLib.ClassCommon()
        Dim wDepartLib As New DevClassLib.ClassDepart()
        Dim wConfigLib As New DevClassLib.ClassConfig
        Cursor.Current = Cursors.WaitCursor
        ' The form stays hidden while controls are placed and the grid is built, and is made
        ' visible near the end.
        Me.Visible = False
        Me.ControlBox = False
        Me.MaximizeBox = False

        '画面共通設定（フォームロード時設定）
        Me.Text = "棚卸集計表（全フロア）"
        Label_Title.Text = "棚卸集計表（全フロア）"
        Dim Wk1 As String = ""
        Dim Wk4 As String = ""
        ' All_load gives back saved values in Wk1 and Wk4 as "|"-separated text. Only the first
        ' field of each is used below, as the scale text and the icon-group name. Pf_Close_Click
        ' writes them back in the same shape.
        wAllLib.All_load(Me, TextBox1, "", Wk1, , , , , , , , , Wk4)
        ' -1 means there are no config rows for this screen; the check after DataIn closes the
        ' form in that case.
        wDepDeviceList_Cnt = -1
        wConfigLib.KeyD_Config.M90_configname = "DevStokTotal"
        If wConfigLib.ConfigSelect(14, wConfigLib.KeyD_Config) <> "NG" Then
            wDepDeviceList_Cnt = wConfigLib.GetConfig_Cnt()
            ReDim wDepDeviceList(wDepDeviceList_Cnt)
            For iX1 As Integer = 0 To wDepDeviceList_Cnt
                wDepDeviceList(iX1) = wConfigLib.Get_Back_Config(CShort(iX1))
            Next
        End If

        ' Top and Left both at -1 is taken as no placed position. The form then goes just under
        ' the bottom of cMenu, less 40, and takes its height and width from yobi5 and yobi6 of the
        ' first config row, read as numbers with Val.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = cMenu.Top + cMenu.Height - 40
            Me.Left = 2
            Me.Height = Val(wDepDeviceList(0).M90_yobi5)
            Me.Width = Val(wDepDeviceList(0).M90_yobi6)
        End If

        ' Oversized forms are cut back to the working area. For height the result is the working
        ' height minus Top, so the bottom edge lands on the bottom of the working area.
        If Me.Width > Sagyou_width Then
            Me.Width = Sagyou_width - 2
        End If
        If Me.Height > Sagyou_heigth Then
            Me.Height = Sagyou_heigth - Me.Top
        End If

        '試用版制御
        wConfigLib.KeyD_Config.M90_configname = "DepartInfo"
        ' Yobi1 of the first DepartInfo row is kept in R_DemoDepart and checked after the grid is
        ' shown.
        wConfigLib.ConfigSelect(15, wConfigLib.KeyD_Config, "")
        R_DemoDepart = wConfigLib.Get_Back_Config(0).M90_yobi1

        Cmb_DispScaling.Items.Clear()
        ' Sixteen choices from 50% to 200% in steps of 10: iX1 = 0 gives 50, and iX1 = 15 gives 15
        ' * 10 + 50 = 200.
        For iX1 As Integer = 0 To 15
            Cmb_DispScaling.Items.Add(Trim(iX1 * 10 + 50) & "%")
        Next
        ' An empty saved scale, or a failure while reading it, falls back to "100%". Any other
        ' saved text becomes r_scale as it stands, whether or not it is one of the listed choices.
        Dim wToku() As String = Wk1.Split("|"c)

        Try
            If Trim(wToku(0)) <> "" Then
                r_scale = wToku(0)
            Else
                r_scale = "100%"
            End If
        Catch ex As Exception
            r_scale = "100%"
        End Try
        Cmb_DispScaling.Text = r_scale

        Cmb_DeviceChange.Items.Clear()
        ' Index 4, "全アイコン", is the choice DeviceIconDataIn treats as show-all. Indices 0 to 3
        ' select icon rows whose M90_devicechange is 1 to 4.
        Cmb_DeviceChange.Items.AddRange({"ｱｲｺﾝ切替1", "ｱｲｺﾝ切替2", "ｱｲｺﾝ切替3", "ｱｲｺﾝ切替4", "全アイコン"})
        Dim wToku4() As String = Split(Wk4, "|")
        Dim Wk41 As String
        Try
            If Trim(wToku4(0)) <> "" Then
                Wk41 = wToku4(0)
            Else
                Wk41 = "ｱｲｺﾝ切替1"
            End If
        Catch ex As Exception
            Wk41 = "ｱｲｺﾝ切替1"
        End Try
        ' FindStringExact gives -1 when the saved name is not in the list, which leaves no
        ' selection, and DeviceIconDataIn then looks for M90_devicechange 0. The change event this
        ' raises does nothing yet, because FLoad_sw is still "On".
        Cmb_DeviceChange.SelectedIndex = Cmb_DeviceChange.FindStringExact(Wk41)
        '
        Call Frm_InitialConfig()
        ' Reads the data and counts. The grid cannot be built before this, since DepGrid_Disp
        ' needs the DepCol_* arrays and the counts that this call produces.
        Call DataIn()
        ' Without config rows there is no column layout, so the form closes and the shared
        ' cDevStokTotal reference is cleared.
        If wDepDeviceList_Cnt < 0 Then
            MsgBox("棚卸集計表（全フロア）の設定データがありません。処理を終了します。", , "設定データエラー")
            Me.Close()
            cDevStokTotal = Nothing
            Exit Sub
        End If

        Call DepGrid_Disp()

        ' From here on, combo changes recount and rebuild.
        FLoad_sw = "Off"

        wConfigLib = Nothing
        Me.Visible = True
        Cursor.Current = Cursors.Default

        '試用版制御
        If R_DemoDepart = "架空の施設" Then
            ' Only the export button is switched off in this case, which is matched exactly
            ' against R_DemoDepart; the grid and both combos keep working.
            MsgBox("試用版は【集計出力】ボタンは使用できません。")
            Pf_Cnt.Enabled = False
        Else
            Pf_Cnt.Enabled = True
        End If


    End Sub
    ''' <summary>
    ''' Places controls relative to the current form size; it is called on load and after every
    ''' resize. The grid height and width set here are replaced by DepGrid_Disp and restored by the
    ''' first body-cell paint, which uses the same 45 and 25 margins.
    ''' </summary>
    Private Sub Frm_InitialConfig()
        DepGridView.Visible = False
        If Me.Width > Sagyou_width Then
            Me.Width = Sagyou_width - 2
        End If

        Cmb_DispScaling.Top = 8
        Cmb_DispScaling.Left = 10
        Cmb_DeviceChange.Top = 8
        Cmb_DeviceChange.Left = Cmb_DispScaling.Left + Cmb_DispScaling.Width + 2

        Label_Title.Top = Cmb_DeviceChange.Top - 4
        ' Centers the title: a 640-wide form and a 200-wide label give Left = 320 - 100 = 220.
        Label_Title.Left = Me.Width / 2 - Label_Title.Width / 2
        Label_Title.Visible = True

        ' The grid starts below the buttons, using the height of Pf_Close since both buttons sit
        ' at Top 1.
        DepGridView.Top = Pf_Close.Height + 5
        DepGridView.Left = 2
        DepGridView.Height = Me.Height - DepGridView.Top - 45
        DepGridView.Width = Me.Width - 25
        DepGridView.Visible = True

        Pf_Close.Top = 1
        ' Buttons are placed from the right edge. With a 640-wide form and a 75-wide Pf_Close,
        ' Pf_Close.Left is 545 and Pf_Cnt.Left is 545 - 75 - 40 = 430.
        Pf_Close.Left = Me.Width - Pf_Close.Width - 20
        Pf_Cnt.Top = 1
        Pf_Cnt.Left = Pf_Close.Left - Pf_Close.Width - 40
    End Sub
    ''' <summary>
    ''' Holds the form at no less than the configured minimum size after a user resize, then
    ''' re-places the controls. The grid itself is not rebuilt.
    ''' </summary>
    Private Sub Me_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        Cursor.Current = Cursors.WaitCursor
        If Me.Height < Form_Height Then
            Me.Height = Form_Height
        End If
        If Me.Width < Form_Width Then
            Me.Width = Form_Width
        End If
        Call Frm_InitialConfig()
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from scratch on every call. It creates columns from the DepCol_* arrays
    ''' and r_scale, then writes one detail row per named department, a subtotal row per
    ''' department-code prefix group and a grand total row. It reads wDeviceType and
    ''' wDepartDeviceTypeSuu as DeviceIconDataIn left them, so a recount must come first when the
    ''' icon group changes.
    ''' </summary>
    Private Sub DepGrid_Disp()
        DepGridView.Visible = False
        '列名設定
        '-----------------------------------------------------------------------------------------------------------
        Dim wAllLib As New DevClassLib.ClassCommon()
        Dim iX1 As Integer = 0
        'ループカウンタ
        Dim WLoopcnt As Integer
        Dim WLoopcnt1 As Integer

        Dim W_Pos_row As Integer
        DepGridView.AllowUserToDeleteRows = False

        ' Both are cleared because the column count depends on how many types are shown, which can
        ' change between calls.
        DepGridView.Columns.Clear()
        DepGridView.Rows.Clear()
        DepGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DepGridView.RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
        DepGridView.RowHeadersVisible = False
        ' Visual styles are turned off so that the header back colour set below is used.
        DepGridView.EnableHeadersVisualStyles = False
        '----列色設定
        DepGridView.ColumnHeadersDefaultCellStyle.BackColor = IIf(
                Trim(wDepDeviceList(0).M90_yobi26) = "", Color.FromName("Lime"), Color.FromName(wDepDeviceList(0).M90_yobi26))
        ' Colours come by name from yobi26 (header) and yobi27 (cells) of the first config row; a
        ' blank entry falls back to Lime and White.
        DepGridView.DefaultCellStyle.BackColor = IIf(
                Trim(wDepDeviceList(0).M90_yobi27) = "", Color.FromName("White"), Color.FromName(wDepDeviceList(0).M90_yobi27))


        ' Sums the widths of all shown columns at the current scale. Config row 3 counts three
        ' total columns plus 1 for its separator. The "*" row counts three columns plus 1 for each
        ' type, so width 60 at 100% with two types adds 2 * (180 + 1) = 362.
        Dim w_Size As Integer = 0
        For WLoopcnt = 1 To wDepDeviceList_Cnt
            If DepCol_Use(WLoopcnt) = 1 Then
                If DepCol_Ttl(WLoopcnt) <> "*" Then
                    If WLoopcnt <> 3 Then
                        w_Size = w_Size + DepCol_wid(WLoopcnt) * (Val(r_scale) / 100)
                    Else
                        w_Size = w_Size + DepCol_wid(WLoopcnt) * 3 * (Val(r_scale) / 100)
                        w_Size = w_Size + 1
                    End If
                Else
                    For WLoopcnt1 = 0 To wDeviceType_Cnt
                        w_Size = w_Size + DepCol_wid(WLoopcnt) * 3 * (Val(r_scale) / 100)
                        w_Size = w_Size + 1
                    Next
                End If
            End If
        Next
        ' The grid width is the summed width plus (wDepart_Cnt + 1) * 4 + 6. This width holds only
        ' until the first body-cell paint sets it from the form.
        DepGridView.Width = w_Size + (wDepart_Cnt + 1) * 4 + 6
        'セル位置配置
        '-----------------------------------------------------------------------------------------------------------
        Dim wToku(2) As String
        ' Header texts for the three data cells of each block. CellPainting draws them in the
        ' lower band, because they are prefixed with vbCrLf.
        wToku(0) = "台数"
        wToku(1) = "資産数"
        wToku(2) = "棚卸数"
        ' Sized by rDevice_Cnt rather than wDeviceType_Cnt. Slots past the shown types stay empty,
        ' and the array is rebuilt on every call.
        ReDim rDeviceName(rDevice_Cnt)
        ' The count is DepGrid_Col from Row_Count, plus four per shown type, plus two more.
        ' DepGrid_Col 5 with three types gives 5 + 12 + 2 = 19.
        DepGridView.ColumnCount = DepGrid_Col + (wDeviceType_Cnt + 1) * 4 + 1 + 1

        For iCol As Integer = 1 To wDepDeviceList_Cnt
            If DepCol_Use(iCol) = 1 Then
                If DepCol_Ttl(iCol) <> "*" Then
                    ' Config row 3 expands into three total columns plus a narrowest-width separator at
                    ' DepCol_Pos + 2. Headers start with vbCrLf so the text sits in the lower
                    ' band.
                    If iCol = 3 Then
                        For k As Integer = 0 To 2
                            Dim p As Integer = DepCol_Pos(iCol) - 1 + k
                            DepGridView.Columns(p).Width = DepCol_wid(iCol) * (Val(r_scale) / 100)
                            DepGridView.Columns(p).HeaderText = vbCrLf & wToku(k)
                            DepGridView.Columns(p).DefaultCellStyle.Alignment = DepCol_Arrangement(iCol)
                        Next
                        ' The fourth column of the totals block is set to its minimum width, as
                        ' the per-type separators are.
                        DepGridView.Columns(DepCol_Pos(iCol) - 1 + 3).Width = DepGridView.Columns(DepCol_Pos(iCol) - 1 + 3).MinimumWidth
                    Else
                        DepGridView.Columns(DepCol_Pos(iCol) - 1).Width = DepCol_wid(iCol) * (Val(r_scale) / 100)
                        DepGridView.Columns(DepCol_Pos(iCol) - 1).HeaderText = DepCol_Ttl(iCol)
                        DepGridView.Columns(DepCol_Pos(iCol) - 1).DefaultCellStyle.Alignment = DepCol_Arrangement(iCol)
                    End If
                Else
                    ' Each shown type k takes four columns from DepCol_Pos + 2 + k * 4: count,
                    ' asset, stock and a narrowest-width separator. With Col 4, type 0 uses 6 to 9 and
                    ' type 1 uses 10 to 13. CellPainting's fixed indices 5, 9 and 10 and its Mod 4
                    ' tests assume this start.
                    For k As Integer = 0 To wDeviceType_Cnt
                        Dim p As Integer = DepCol_Pos(iCol) + 2 + k * 4

                        DepGridView.Columns(p).Width = DepCol_wid(iCol) * (Val(r_scale) / 100)
                        DepGridView.Columns(p + 1).Width = DepCol_wid(iCol) * (Val(r_scale) / 100)
                        DepGridView.Columns(p + 2).Width = DepCol_wid(iCol) * (Val(r_scale) / 100)
                        DepGridView.Columns(p + 3).Width = DepGridView.Columns(p + 3).MinimumWidth

                        DepGridView.Columns(p).HeaderText = vbCrLf & wToku(0)
                        DepGridView.Columns(p + 1).HeaderText = vbCrLf & wToku(1)
                        DepGridView.Columns(p + 2).HeaderText = vbCrLf & wToku(2)
                        ' rDeviceName is filled only here, so it stays empty when no config row
                        ' has the "*" title.
                        rDeviceName(k) = wDeviceType(k).DeviceTypeName

                        DepGridView.Columns(p).DefaultCellStyle.Alignment = DepCol_Arrangement(iCol)
                        DepGridView.Columns(p + 1).DefaultCellStyle.Alignment = DepCol_Arrangement(iCol)
                        DepGridView.Columns(p + 2).DefaultCellStyle.Alignment = DepCol_Arrangement(iCol)
                        iX1 = iX1 + 1
                    Next
                    ' Freezing this column keeps it, and every column to its left, in view during
                    ' horizontal scrolling.
                    DepGridView.Columns(DepCol_Pos(iCol) + 1).Frozen = True
                End If
            End If
        Next
        ' The font size follows the scale too: 9.75 at "120%" gives 11.7.
        DepGridView.Font = New System.Drawing.Font(DepGrid_FontName, DepGrid_FontSize * (Val(r_scale) / 100))
        ' Mono の AutoSize は見出しを1行の高さのままにするので、.NET と同じく2行の見出し（vbCrLf & 台数 など）の高さにする
        If Type.GetType("Mono.Runtime") IsNot Nothing Then DepGridView.ColumnHeadersHeight = TextRenderer.MeasureText(vbCrLf & wToku(0), DepGridView.ColumnHeadersDefaultCellStyle.Font).Height + 4
        DepGridView.AllowUserToDeleteRows = False
        DepGridView.AllowUserToAddRows = False
        DepGridView.AllowUserToResizeRows = False
        DepGridView.MultiSelect = True
        ' Columns are made not sortable, since sorting would move detail rows away from their
        ' subtotal rows.
        For Each xCol As DataGridViewColumn In DepGridView.Columns
            xCol.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        ' Rows are allocated up front so cells can be written by row index i before the number of
        ' rows is known. The count is cut to i at the end, and all body rows must fit within these
        ' 999.
        DepGridView.RowCount = 999
        '表行設定
        '-----------------------------------------------------------------------------------------------------------
        Dim i As Integer = 0
        ' col_height adds each written row's height to the header height, giving the grid height.
        Dim col_height As Integer = DepGridView.ColumnHeadersHeight

        '部署集計
        Dim wDeviceSuuCheck As Integer = 0
        ' Detail rows are grouped by the first two characters of the department code, in wDepart
        ' order. Each DepartCode therefore needs at least two characters, and departments with one
        ' prefix must be next to each other to share one subtotal. wDeviceSuuCheck is 1 while the
        ' current group has a name.
        Dim WBefDepartcode As String = ""
        Dim WBefDepartname As String = ""
        If wDepartDeviceTypeSuu_Cnt > -1 Then
            For iX1 = 0 To wDepartDeviceTypeSuu_Cnt
                If WBefDepartcode <> wDepartDeviceTypeSuu(iX1).DepartCode.Substring(0, 2) Then
                    ' On a prefix change the previous group's subtotal row is written first, but
                    ' only if that group had a name. Unnamed groups therefore get neither detail
                    ' rows nor a subtotal row.
                    If WBefDepartcode <> "" And wDeviceSuuCheck = 1 Then
                        For WLoopcnt = 1 To wDepDeviceList_Cnt
                            If DepCol_Use(WLoopcnt) = 1 Then
                                Select Case DepCol_Num(WLoopcnt)
                                    Case 1
                                        DepGridView.Item(DepCol_Pos(WLoopcnt) - 1, i).Value = ""
                                    Case 2
                                        DepGridView.Item(DepCol_Pos(WLoopcnt) - 1, i).Value = "　　＜　部署計　＞"
                                    Case 3
                                        ' Subtotal cells get plain integer text from the total
                                        ' functions, while detail cells go through Cobol_Format.
                                        DepGridView.Item(DepCol_Pos(WLoopcnt) - 1, i).Value = DeviceSuAllTotal(WBefDepartcode)
                                        DepGridView.Item(DepCol_Pos(WLoopcnt), i).Value = DeviceAssetnoSuAllTotal(WBefDepartcode)
                                        DepGridView.Item(DepCol_Pos(WLoopcnt) + 1, i).Value = DeviceStokCheckSuAllTotal(WBefDepartcode)
                                    Case 4
                                        For j As Integer = 0 To wDeviceType_Cnt
                                            W_Pos_row = DepCol_Pos(WLoopcnt) + 2 + (j * 4)
                                            DepGridView.Item(W_Pos_row, i).Value = DeviceSuTotal(j, WBefDepartcode)
                                            DepGridView.Item(W_Pos_row + 1, i).Value = DeviceAssetnoSuTotal(j, WBefDepartcode)
                                            DepGridView.Item(W_Pos_row + 2, i).Value = DeviceStokCheckSuTotal(j, WBefDepartcode)
                                        Next
                                End Select
                            End If
                        Next
                        ' Subtotal rows are tinted LightCyan and the grand total row Cyan.
                        DepGridView.Rows(i).DefaultCellStyle.BackColor = Color.LightCyan
                        col_height = col_height + DepGridView.Rows(i).Height
                        i = i + 1
                    End If
                    ' The group name is looked up by prefix in the K05 name list; a blank result
                    ' marks the group as unnamed.
                    WBefDepartname = NameNameIn(wDepartDeviceTypeSuu(iX1).DepartCode.Substring(0, 2))
                    WBefDepartcode = wDepartDeviceTypeSuu(iX1).DepartCode.Substring(0, 2)
                    If Trim(WBefDepartname) = "" Then
                        wDeviceSuuCheck = 0
                    Else
                        wDeviceSuuCheck = 1
                    End If
                Else
                    ' Later departments of the same group clear the name, so the group name
                    ' appears only on the row of the group's first department. It does not appear
                    ' at all if that department's short name is blank and its row is skipped.
                    WBefDepartname = ""
                End If

                ' A detail row needs both a named group and a non-blank short name for the
                ' department, so DepartNameIn is looked up twice for each written row.
                If wDeviceSuuCheck = 1 And DepartNameIn(wDepartDeviceTypeSuu(iX1).DepartCode) <> "" Then
                    For WLoopcnt = 1 To wDepDeviceList_Cnt
                        If DepCol_Use(WLoopcnt) = 1 Then
                            Select Case DepCol_Num(WLoopcnt)
                                Case 1
                                    DepGridView.Item(DepCol_Pos(WLoopcnt) - 1, i).Value = WBefDepartname
                                Case 2 '事業体名　PK
                                    DepGridView.Item(DepCol_Pos(WLoopcnt) - 1, i).Value = DepartNameIn(wDepartDeviceTypeSuu(iX1).DepartCode)
                                Case 3
                                    ' Continue For moves on to the next config row. A department
                                    ' whose overall total is 0 therefore gets blank total cells,
                                    ' while its other columns are still written.
                                    If wDepartDeviceTypeSuu(iX1).DeviceTypeTotalSuu = 0 Then
                                        Continue For
                                    End If
                                    DepGridView.Item(DepCol_Pos(WLoopcnt) - 1, i).Value = wAllLib.Cobol_Format(CStr(wDepartDeviceTypeSuu(iX1).DeviceTypeTotalSuu), "ZZZZ")
                                    DepGridView.Item(DepCol_Pos(WLoopcnt), i).Value = wAllLib.Cobol_Format(CStr(wDepartDeviceTypeSuu(iX1).DeviceAssetnoTotalSuu), "ZZZZ")
                                    DepGridView.Item(DepCol_Pos(WLoopcnt) + 1, i).Value = wAllLib.Cobol_Format(CStr(wDepartDeviceTypeSuu(iX1).DeviceStokCheckTotalSuu), "ZZZZ")

                                Case 4
                                    For j As Integer = 0 To wDeviceType_Cnt
                                        W_Pos_row = DepCol_Pos(WLoopcnt) + 2 + (j * 4)
                                        ' The cells of type j sit at DepCol_Pos + 2 + j * 4,
                                        ' matching the column layout above; with Pos 4, type 1
                                        ' goes to columns 10, 11 and 12.
                                        DepGridView.Item(W_Pos_row, i).Value = wAllLib.Cobol_Format(CStr(wDepartDeviceTypeSuu(iX1).DeviceTypeSuu(j)), "ZZZZ")
                                        DepGridView.Item(W_Pos_row + 1, i).Value = wAllLib.Cobol_Format(CStr(wDepartDeviceTypeSuu(iX1).DeviceAssetnoSuu(j)), "ZZZZ")
                                        DepGridView.Item(W_Pos_row + 2, i).Value = wAllLib.Cobol_Format(CStr(wDepartDeviceTypeSuu(iX1).DeviceStokCheckSuu(j)), "ZZZZ")
                                    Next
                            End Select
                        End If
                    Next
                    col_height = col_height + DepGridView.Rows(i).Height
                    i = i + 1
                End If

            Next
            ' The in-loop subtotal fires only on a prefix change, so the last group's subtotal is
            ' written here. Like the in-loop subtotal, it is skipped when the last group has no
            ' name.
            If WBefDepartcode <> "" And wDeviceSuuCheck = 1 Then
                For WLoopcnt = 1 To wDepDeviceList_Cnt
                    If DepCol_Use(WLoopcnt) = 1 Then
                        Select Case DepCol_Num(WLoopcnt)
                            Case 1
                                DepGridView.Item(DepCol_Pos(WLoopcnt) - 1, i).Value = ""
                            Case 2
                                DepGridView.Item(DepCol_Pos(WLoopcnt) - 1, i).Value = "　　＜　部署計　＞"
                            Case 3
                                DepGridView.Item(DepCol_Pos(WLoopcnt) - 1, i).Value = DeviceSuAllTotal(WBefDepartcode)
                                DepGridView.Item(DepCol_Pos(WLoopcnt), i).Value = DeviceAssetnoSuAllTotal(WBefDepartcode)
                                DepGridView.Item(DepCol_Pos(WLoopcnt) + 1, i).Value = DeviceStokCheckSuAllTotal(WBefDepartcode)
                            Case 4
                                iX1 = 0
                                For k As Integer = 0 To wDeviceType_Cnt
                                    Dim p As Integer = DepCol_Pos(WLoopcnt) + 2 + k * 4
                                    DepGridView.Item(p, i).Value = DeviceSuTotal(k, WBefDepartcode)
                                    DepGridView.Item(p + 1, i).Value = DeviceAssetnoSuTotal(k, WBefDepartcode)
                                    DepGridView.Item(p + 2, i).Value = DeviceStokCheckSuTotal(k, WBefDepartcode)
                                Next
                        End Select
                    End If
                Next
                DepGridView.Rows(i).DefaultCellStyle.BackColor = Color.LightCyan
                col_height = col_height + DepGridView.Rows(i).Height
                i = i + 1
            End If

        End If

        '総合計集計
        If wDepartDeviceTypeSuu_Cnt > -1 Then
            ' The grand total passes an empty code, which the total functions read as all
            ' departments. It therefore also counts departments in unnamed groups or without a
            ' short name, which have no rows of their own, so it can exceed the sum of the
            ' subtotals shown.
            For WLoopcnt = 1 To wDepDeviceList_Cnt
                If DepCol_Use(WLoopcnt) = 1 Then
                    Select Case DepCol_Num(WLoopcnt)
                        Case 1
                            DepGridView.Item(DepCol_Pos(WLoopcnt) - 1, i).Value = ""
                        Case 2
                            DepGridView.Item(DepCol_Pos(WLoopcnt) - 1, i).Value = "＜＜　総合計　＞＞"
                        Case 3
                            DepGridView.Item(DepCol_Pos(WLoopcnt) - 1, i).Value = DeviceSuAllTotal("")
                            DepGridView.Item(DepCol_Pos(WLoopcnt), i).Value = DeviceAssetnoSuAllTotal("")
                            DepGridView.Item(DepCol_Pos(WLoopcnt) + 1, i).Value = DeviceStokCheckSuAllTotal("")
                        Case 4
                            iX1 = 0
                            For k As Integer = 0 To wDeviceType_Cnt
                                Dim p As Integer = DepCol_Pos(WLoopcnt) + 2 + k * 4
                                DepGridView.Item(p, i).Value = DeviceSuTotal(k, "")
                                DepGridView.Item(p + 1, i).Value = DeviceAssetnoSuTotal(k, "")
                                DepGridView.Item(p + 2, i).Value = DeviceStokCheckSuTotal(k, "")
                            Next
                    End Select
                End If
            Next
            DepGridView.Rows(i).DefaultCellStyle.BackColor = Color.Cyan
            col_height = col_height + DepGridView.Rows(i).Height
            i = i + 1
        End If

        ' One pixel per row is added on top: a header of 40 and ten rows of 22 give 40 + 220 + 10
        ' = 270.
        col_height = col_height + i
        ' Cuts the preallocated rows down to the ones written.
        DepGridView.RowCount = i
        DepGridView.Height = col_height
        ' Lets the next body-cell paint resize the grid to the form and turn scrollbars on.
        DrawSw = "Off"
        DepGridView.Visible = True
        DepGridView.CurrentCell = Nothing '一旦クリックしたカーソルを消す処理
        wAllLib = Nothing

    End Sub

    '============================
    '部署集計処理
    Private Function DeviceSuTotal(ByVal Idx1 As Integer, ByVal BlockCode As String) As String
        ' Sums DeviceTypeSuu at type index Idx1. A blank or space-only BlockCode takes every
        ' department; otherwise only departments whose code starts with the two-character
        ' BlockCode are taken. Prefix "01" over departments holding 3 and 4 gives "7". Idx1 must
        ' lie within 0 to wDeviceType_Cnt, the bound of each per-type array, and the Integer is
        ' returned in its String form.
        Dim rDevice_Suu As String = ""
        Dim cDevice_Suu As Integer = 0

        If Trim(BlockCode) = "" Then
            For Idx2 = 0 To wDepartDeviceTypeSuu_Cnt
                cDevice_Suu = cDevice_Suu + wDepartDeviceTypeSuu(Idx2).DeviceTypeSuu(Idx1)
            Next
        Else
            For Idx2 = 0 To wDepartDeviceTypeSuu_Cnt
                If BlockCode = wDepartDeviceTypeSuu(Idx2).DepartCode.Substring(0, 2) Then
                    cDevice_Suu = cDevice_Suu + wDepartDeviceTypeSuu(Idx2).DeviceTypeSuu(Idx1)
                End If
            Next
        End If
        rDevice_Suu = cDevice_Suu
        Return rDevice_Suu
    End Function
    ''' <summary>
    ''' Same department selection as DeviceSuTotal, summing DeviceAssetnoSuu at type Idx1.
    ''' </summary>
    Private Function DeviceAssetnoSuTotal(ByVal Idx1 As Integer, ByVal BlockCode As String) As String
        Dim rDevice_Suu As String = ""
        Dim cDevice_Suu As Integer = 0

        If Trim(BlockCode) = "" Then
            For Idx2 = 0 To wDepartDeviceTypeSuu_Cnt
                cDevice_Suu = cDevice_Suu + wDepartDeviceTypeSuu(Idx2).DeviceAssetnoSuu(Idx1)
            Next
        Else
            For Idx2 = 0 To wDepartDeviceTypeSuu_Cnt
                If BlockCode = wDepartDeviceTypeSuu(Idx2).DepartCode.Substring(0, 2) Then
                    cDevice_Suu = cDevice_Suu + wDepartDeviceTypeSuu(Idx2).DeviceAssetnoSuu(Idx1)
                End If
            Next
        End If
        rDevice_Suu = cDevice_Suu
        Return rDevice_Suu
    End Function
    ''' <summary>
    ''' Same department selection as DeviceSuTotal, summing DeviceStokCheckSuu at type Idx1.
    ''' </summary>
    Private Function DeviceStokCheckSuTotal(ByVal Idx1 As Integer, ByVal BlockCode As String) As String
        Dim rDevice_Suu As String = ""
        Dim cDevice_Suu As Integer = 0

        If Trim(BlockCode) = "" Then
            For Idx2 = 0 To wDepartDeviceTypeSuu_Cnt
                cDevice_Suu = cDevice_Suu + wDepartDeviceTypeSuu(Idx2).DeviceStokCheckSuu(Idx1)
            Next
        Else
            For Idx2 = 0 To wDepartDeviceTypeSuu_Cnt
                If BlockCode = wDepartDeviceTypeSuu(Idx2).DepartCode.Substring(0, 2) Then
                    cDevice_Suu = cDevice_Suu + wDepartDeviceTypeSuu(Idx2).DeviceStokCheckSuu(Idx1)
                End If
            Next
        End If
        rDevice_Suu = cDevice_Suu
        Return rDevice_Suu
    End Function
    ''' <summary>
    ''' Sums each selected department's DeviceTypeTotalSuu, its count over all shown types. A blank
    ''' BlockCode selects every department, as in DeviceSuTotal.
    ''' </summary>
    Private Function DeviceSuAllTotal(ByVal BlockCode As String) As String
        Dim rDevice_Suu As String = ""
        Dim cDevice_Suu As Integer = 0

        If Trim(BlockCode) = "" Then
            For Idx2 = 0 To wDepartDeviceTypeSuu_Cnt
                cDevice_Suu = cDevice_Suu + wDepartDeviceTypeSuu(Idx2).DeviceTypeTotalSuu
            Next
        Else
            For Idx2 = 0 To wDepartDeviceTypeSuu_Cnt
                If BlockCode = wDepartDeviceTypeSuu(Idx2).DepartCode.Substring(0, 2) Then
                    cDevice_Suu = cDevice_Suu + wDepartDeviceTypeSuu(Idx2).DeviceTypeTotalSuu
                End If
            Next
        End If

        rDevice_Suu = cDevice_Suu
        Return rDevice_Suu
    End Function
    ''' <summary>
    ''' Same as DeviceSuAllTotal, summed over DeviceAssetnoTotalSuu.
    ''' </summary>
    Private Function DeviceAssetnoSuAllTotal(ByVal BlockCode As String) As String
        Dim rDevice_Suu As String = ""
        Dim cDevice_Suu As Integer = 0

        If Trim(BlockCode) = "" Then
            For Idx2 = 0 To wDepartDeviceTypeSuu_Cnt
                cDevice_Suu = cDevice_Suu + wDepartDeviceTypeSuu(Idx2).DeviceAssetnoTotalSuu
            Next
        Else
            For Idx2 = 0 To wDepartDeviceTypeSuu_Cnt
                If BlockCode = wDepartDeviceTypeSuu(Idx2).DepartCode.Substring(0, 2) Then
                    cDevice_Suu = cDevice_Suu + wDepartDeviceTypeSuu(Idx2).DeviceAssetnoTotalSuu
                End If
            Next
        End If

        rDevice_Suu = cDevice_Suu
        Return rDevice_Suu
    End Function
    ''' <summary>
    ''' Same as DeviceSuAllTotal, summed over DeviceStokCheckTotalSuu.
    ''' </summary>
    Private Function DeviceStokCheckSuAllTotal(ByVal BlockCode As String) As String
        Dim rDevice_Suu As String = ""
        Dim cDevice_Suu As Integer = 0

        If Trim(BlockCode) = "" Then
            For Idx2 = 0 To wDepartDeviceTypeSuu_Cnt
                cDevice_Suu = cDevice_Suu + wDepartDeviceTypeSuu(Idx2).DeviceStokCheckTotalSuu
            Next
        Else
            For Idx2 = 0 To wDepartDeviceTypeSuu_Cnt
                If BlockCode = wDepartDeviceTypeSuu(Idx2).DepartCode.Substring(0, 2) Then
                    cDevice_Suu = cDevice_Suu + wDepartDeviceTypeSuu(Idx2).DeviceStokCheckTotalSuu
                End If
            Next
        End If

        rDevice_Suu = cDevice_Suu
        Return rDevice_Suu
    End Function
    ''' <summary>
    ''' Draws the column headers by hand as two bands split at mid-height. The upper band holds the
    ''' "＜種 類 別 計＞" caption and the type names, and the lower band holds the per-column texts. The
    ''' fixed indices 2, 5, 9 and 10 and the Mod 4 tests follow the column layout that DepGrid_Disp
    ''' builds. Body cells are left to the grid, apart from the one-time resize.
    ''' </summary>
    Private Sub DepGridView_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles DepGridView.CellPainting
        If e.RowIndex = -1 Then

            'ブラシの作成
            Dim backColorBrush As New SolidBrush(DepGridView.ColumnHeadersDefaultCellStyle.BackColor)
            Dim foreColorBrush As New SolidBrush(DepGridView.ColumnHeadersDefaultCellStyle.ForeColor)
            'ペンの作成

            Dim thinLinePen As New Pen(DepGridView.GridColor)

            '背景の描画
            e.Graphics.FillRectangle(backColorBrush, e.CellBounds)

            ' Header cells start at y 0, so half the bottom is the middle: a header 40 high gives
            ' LinePos 19 and Bottom_y 39.
            Dim LinePos As Integer = e.CellBounds.Bottom \ 2 - 1
            Dim Bottom_y As Integer = e.CellBounds.Bottom - 1
            '境界線の描画
            If e.ColumnIndex > 2 Then
                ' Columns after 2 get a line across the middle, splitting the upper and lower
                ' bands.
                e.Graphics.DrawLine(thinLinePen, e.CellBounds.X, LinePos, e.CellBounds.Right, LinePos)
            End If
            Select Case e.ColumnIndex
                Case 2
                    ' The left edge of column 2 is remembered, and a bottom line is drawn from the
                    ' grid's left edge to it. Column 9 uses this X later, so it relies on column 2
                    ' having been painted first, in the same or an earlier pass.
                    wXpos = e.CellBounds.X
                    e.Graphics.DrawLine(thinLinePen, 1, e.CellBounds.Bottom - 1, wXpos, e.CellBounds.Bottom - 1)
                Case 9
                    ' Column 9 draws the middle line from wXpos to its right edge, a bottom line
                    ' from the left edge, and a vertical line at wXpos.
                    e.Graphics.DrawLine(thinLinePen, wXpos, LinePos, e.CellBounds.Right, LinePos)
                    e.Graphics.DrawLine(thinLinePen, 1, e.CellBounds.Bottom - 1, e.CellBounds.Right, e.CellBounds.Bottom - 1)
                    e.Graphics.DrawLine(thinLinePen, wXpos, e.CellBounds.Y - 1, wXpos, e.CellBounds.Bottom - 1)
            End Select
            ' Every header cell gets its own bottom line.
            e.Graphics.DrawLine(thinLinePen, e.CellBounds.X, e.CellBounds.Bottom - 1, e.CellBounds.Right, e.CellBounds.Bottom - 1)

            ' For columns after 2 whose index Mod 4 is 3, 0 or 1, the box starts at the middle
            ' line, leaving the upper band open so a type name can span the block. Columns whose
            ' index Mod 4 is 2 get a full-height box. With the per-type block at 6 to 9, column 6
            ' gets the full box and columns 7, 8 and 9 get the lower one.
            If e.ColumnIndex > 2 And ((e.ColumnIndex + 1) Mod 4 = 0 Or e.ColumnIndex Mod 4 = 0 Or (e.ColumnIndex - 1) Mod 4 = 0) Then
                e.Graphics.DrawRectangle(thinLinePen, e.CellBounds.X - 1, LinePos, e.CellBounds.Right, e.CellBounds.Bottom - 1)
            Else
                Select Case e.ColumnIndex
                    Case -1, 0
                        e.Graphics.DrawRectangle(thinLinePen, e.CellBounds.X, e.CellBounds.Y + 1, e.CellBounds.Right, e.CellBounds.Bottom)
                    Case Else
                        e.Graphics.DrawRectangle(thinLinePen, e.CellBounds.X - 1, e.CellBounds.Y - 1, e.CellBounds.Right, e.CellBounds.Bottom - 1)
                End Select
            End If

            'ＳｔｒｉｎｇＦｏｒｍａｔオブジェクトの作成
            Dim sf As New StringFormat()
            ' Text is centered on one line, with an ellipsis when it does not fit.
            sf.Alignment = StringAlignment.Center
            sf.FormatFlags = StringFormatFlags.NoWrap
            sf.Trimming = StringTrimming.EllipsisCharacter

            ' Type index for the header column. Integer division truncates toward zero, so columns
            ' 6 to 12 give 0, columns 13 to 16 give 1, and column 5 gives -1.
            Dim Wi_rate As Integer = Fix((e.ColumnIndex - 9) \ 4)

            '文字の描画
            If e.ColumnIndex = 5 Then
                ' The caption is drawn 120 pixels left of column 5's left edge in the upper band,
                ' so it overhangs the columns before it.
                e.Graphics.DrawString("＜種 類 別 計＞", DepGridView.ColumnHeadersDefaultCellStyle.Font, foreColorBrush, e.CellBounds.X - 120, e.CellBounds.Y + 1, sf)
            ElseIf e.ColumnIndex >= 6 And (e.ColumnIndex - 5) Mod 4 = 0 Then
                Try
                    e.Graphics.DrawString(rDeviceName(Wi_rate), DepGridView.ColumnHeadersDefaultCellStyle.Font, foreColorBrush, e.CellBounds.X - 120, e.CellBounds.Y + 1, sf)
                Catch ex As Exception

                End Try
            End If
            ' The header text is centered on the cell; texts starting with vbCrLf land in the
            ' lower band.
            If e.Value IsNot Nothing Then
                Try
                    e.Graphics.DrawString(e.Value.ToString(), DepGridView.ColumnHeadersDefaultCellStyle.Font, foreColorBrush, e.CellBounds.X + e.CellBounds.Width \ 2, e.CellBounds.Y + 1, sf)
                Catch ex As Exception

                End Try
            End If
            ' Only columns 10 and up set Handled, so for lower columns the grid still paints its
            ' own header after this handler returns.
            If e.ColumnIndex >= 10 Then
                ' For the last type's columns, the name is drawn again at each of them, and the
                ' header border style is set to None from then on.
                If Wi_rate = wDeviceType_Cnt Then

                    e.Graphics.DrawString(rDeviceName(Wi_rate), DepGridView.ColumnHeadersDefaultCellStyle.Font, foreColorBrush, e.CellBounds.X - 120, e.CellBounds.Y + 1, sf)
                    DepGridView.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
                End If
                e.Handled = True
            End If
            'リソースを解放する
            backColorBrush.Dispose()
            foreColorBrush.Dispose()
            thinLinePen.Dispose()
            sf.Dispose()
        Else
            ' The first body-cell paint stretches the grid to the form and turns scrollbars on,
            ' once per grid build. The margins 45 and 25 match Frm_InitialConfig.
            If DrawSw = "Off" Then
                DepGridView.Height = Me.Height - DepGridView.Top - 45
                DepGridView.Width = Me.Width - 25
                DepGridView.ScrollBars = ScrollBars.Both
                DrawSw = "On"
            End If

        End If


    End Sub
    ''' <summary>
    ''' Saves two values: the current scale, followed by "|" and the form title, and the chosen
    ''' icon-group name followed by "|". These are the shapes Me_Load splits on "|" before reading
    ''' the first field. It then closes the shared cDevStokTotal form and this one.
    ''' </summary>
    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        Dim wAllLib As New DevClassLib.ClassCommon()
        '終了処理
        Dim Wk4 As String = Cmb_DeviceChange.SelectedItem & "|"
        wAllLib.All_UNload(Me, r_scale & "|" & Me.Text, , , , , , , , , Wk4)

        If cDevStokTotal IsNot Nothing Then
            cDevStokTotal.Close()
            cDevStokTotal = Nothing
        End If

        Me.Close()
        cDevStokTotal = Nothing
    End Sub
    ''' <summary>
    ''' Exports the grid as shown, then recounts for the current icon group and rebuilds the grid.
    ''' DataIn is not rerun, so the recount uses the placement rows loaded at startup.
    ''' </summary>
    Private Sub Pf_Cnt_Click(sender As Object, e As EventArgs) Handles Pf_Cnt.Click
        wDataGridView = DepGridView
        Dim wexcel As New DevClassLib.ClassExcel()
        ' The call receives the grid, the font settings, rDeviceName for the type names, and the
        ' configured sleep time and display count.
        wexcel.Excel_Print("StokTotal", "XslPath", DepGrid_FontName, CInt(DepGrid_FontSize), "", "", wDataGridView, 3, 1, , "1", , , , , , "", "", DepSleepTime, DepDspCount, 1, 1, rDeviceName)
        DeviceIconDataIn()
        DepGrid_Disp()
    End Sub

    Private Sub DepGridView_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs) Handles DepGridView.RowPostPaint
    End Sub

    ''' <summary>
    ''' Loads the reference data every count is built from: K05 names for group captions, flagged
    ''' departments, all placement rows, and icon config split into primary and secondary rows. It
    ''' then counts through DeviceIconDataIn and unpacks this screen's config rows into the DepCol_*
    ''' arrays and single settings. Me_Load must have read wDepDeviceList and set the icon-group
    ''' combo before this runs.
    ''' </summary>
    Private Sub DataIn()
        Dim wDevArrangeLib As New DevClassLib.ClassDevArrange
        Dim wDepartLib As New DevClassLib.ClassDepart
        Dim wConfigLib As New DevClassLib.ClassConfig
        Dim nameLib As New DevClassLib.ClassName()

        '種類切替名称
        nameLib.KeyD_Name.M09_namedivision = "K05"
        ' Name rows of division K05 give the group captions, which NameNameIn matches by
        ' department-code prefix.
        If nameLib.NameSelect(12) = "OK" Then
            wName_Cnt = nameLib.GetName_Cnt()
            ReDim wName(wName_Cnt)
            For iX1 As Integer = 0 To wName_Cnt
                wName(iX1) = nameLib.Get_Back_Name(CShort(iX1))
            Next
        End If

        '部門
        Dim WKCnt As Integer = 0
        wDepart_Cnt = -1
        If wDepartLib.DepartSelect(13) = "OK" Then
            wDepart_Cnt = wDepartLib.GetDepart_Cnt()
            ReDim wDepart(wDepart_Cnt)
            For iX1 As Integer = 0 To wDepart_Cnt
                ' Only departments with a non-blank M10_yobi1 are kept, packed from index 0. Five
                ' rows of which three are flagged give wDepart_Cnt 2. Their order becomes the row
                ' order of the detail grid.
                If wDepartLib.Get_Back_Depart(CShort(iX1)).M10_yobi1.Trim <> "" Then
                    wDepart(WKCnt) = wDepartLib.Get_Back_Depart(CShort(iX1))
                    WKCnt = WKCnt + 1
                End If
            Next
            wDepart_Cnt = WKCnt - 1
        End If

        '器材所在
        wDevice_Cnt = -1
        ' An empty department code is passed with mode "1", and every returned row is kept in
        ' wDevArrange for the count functions.
        wDevArrangeLib.KeyD_DevArrange.M01_DepartCode = ""
        If wDevArrangeLib.DeviceGetRows(102, wDevArrangeLib.KeyD_DevArrange, "1") = "OK" Then
            wDevice_Cnt = wDevArrangeLib.GetDevice_Cnt()
            ReDim wDevArrange(wDevice_Cnt)
            For iX1 As Integer = 0 To wDevice_Cnt
                wDevArrange(iX1) = wDevArrangeLib.Get_Back_DevArrange(CShort(iX1))
            Next
        End If

        WKCnt = 0
        Dim sWKCnt As Integer = 0
        Dim wYobi As String
        wDeviceIcon_Cnt = -1
        wDeviceIcon2_Cnt = -1
        wConfigLib.KeyD_Config.M90_configname = "DevIcon"
        ' Both counts start as the full row count, so both arrays have room for every row, and are
        ' then cut to what each array received. Rows with yobi1 "1" or "2" are primary, "3" are
        ' secondary, and any other value is dropped. Yobi1 values "1", "2", "3", "3", "2", "x"
        ' give wDeviceIcon_Cnt 2 and wDeviceIcon2_Cnt 1.
        If wConfigLib.ConfigSelect(16, wConfigLib.KeyD_Config) <> "NG" Then
            wDeviceIcon_Cnt = wConfigLib.GetConfig_Cnt()
            wDeviceIcon2_Cnt = wConfigLib.GetConfig_Cnt()
            ReDim wDeviceIcon(wDeviceIcon_Cnt)
            ReDim wDeviceIcon2(wDeviceIcon2_Cnt)

            For iX1 As Integer = 0 To wDeviceIcon_Cnt
                wYobi = wConfigLib.Get_Back_Config(CShort(iX1)).M90_yobi1
                Select Case wYobi
                    Case "1", "2"
                        wDeviceIcon(WKCnt) = wConfigLib.Get_Back_Config(CShort(iX1))
                        WKCnt = WKCnt + 1
                    Case "3"
                        wDeviceIcon2(sWKCnt) = wConfigLib.Get_Back_Config(CShort(iX1))
                        sWKCnt = sWKCnt + 1
                End Select
            Next
            wDeviceIcon_Cnt = WKCnt - 1
            wDeviceIcon2_Cnt = sWKCnt - 1
        End If
        ' 2022.04 11 追加
        ' データごとに副系の検索は行う
        rDevice_Cnt = 0
        If wDeviceIcon_Cnt >= 0 Then
            ' With twelve secondaries (wDeviceIcon2_Cnt 11), the second bound is Max(9, 12) = 12;
            ' with three it stays at 9.
            ReDim wDeviceIconList(wDeviceIcon_Cnt, Math.Max(9, wDeviceIcon2_Cnt + 1))
            For ix1 As Integer = 0 To wDeviceIcon_Cnt
                ' Column 1 holds the primary icon. For yobi1 "2", column 0 also holds it, and
                ' Get_DeviceIcon2 writes matching secondaries from column 1 on. A first match
                ' therefore replaces column 1; DeviceIconDataIn reads M90_devicechange from wDeviceIcon.
                ' Columns 1 to 9 are always there, and more when there are more secondaries.
                wDeviceIconList(ix1, 1) = wDeviceIcon(ix1)
                ' rDevice_Cnt ends as wDeviceIcon_Cnt + 1, one per primary row.
                rDevice_Cnt += 1
                If wDeviceIcon(ix1).M90_yobi1 = "2" Then
                    wDeviceIconList(ix1, 0) = wDeviceIcon(ix1)
                    Call Get_DeviceIcon2(ix1)
                End If
            Next
        End If

        ' With no primary rows there is no count. wDeviceType_Cnt and wDepartDeviceTypeSuu_Cnt
        ' stay at their starting -1, and the grid gets no body rows.
        If wDeviceIcon_Cnt >= 0 Then
            Call DeviceIconDataIn()
        End If

        ' Unpacks this screen's config rows by label into the per-row DepCol_* arrays; the "入力"
        ' call also takes DepCol_Pos.
        If wDepDeviceList_Cnt >= 0 Then
            wConfigLib.Row_ConfigInt("DevStokTotal", wDepDeviceList_Cnt, wDepDeviceList, "No", DepCol_Num)
            wConfigLib.Row_ConfigInt("DevStokTotal", wDepDeviceList_Cnt, wDepDeviceList, "Col", DepCol_Pos)         '縦位置
            wConfigLib.Row_ConfigInt("DevStokTotal", wDepDeviceList_Cnt, wDepDeviceList, "Wd", DepCol_wid)          '幅
            wConfigLib.Row_ConfigInt("DevStokTotal", wDepDeviceList_Cnt, wDepDeviceList, "使用", DepCol_Use)
            wConfigLib.Row_ConfigStr("DevStokTotal", wDepDeviceList_Cnt, wDepDeviceList, "Ttl", DepCol_Ttl)  '列名
            wConfigLib.Row_ConfigStr("DevStokTotal", wDepDeviceList_Cnt, wDepDeviceList, "値", DepCol_Val)          '値
            wConfigLib.Row_ConfigIntCol("DevStokTotal", wDepDeviceList_Cnt, wDepDeviceList, "入力", DepCol_Pos, DepCol_InputYesNo)  '入力項目
            wConfigLib.Row_ConfigInt("DevStokTotal", wDepDeviceList_Cnt, wDepDeviceList, "配置", DepCol_Arrangement)  '配置

            ' Single settings are read by label into fields. FormHeight and FormWidth feed the
            ' minimum size in Me_ResizeEnd, and SleepTime and DspCount are only passed on to
            ' Excel_Print.
            wConfigLib.ConfigInt("DevStokTotal", wDepDeviceList_Cnt, wDepDeviceList, "明細行数", 25, DepGrid_Items)  '明細行
            wConfigLib.ConfigInt("DevStokTotal", wDepDeviceList_Cnt, wDepDeviceList, "明細行高さ", 21, DepGrid_RowHeight)  '明細行高さ
            wConfigLib.ConfigStr("DevStokTotal", wDepDeviceList_Cnt, wDepDeviceList, "FontName", "MS Gothic", DepGrid_FontName)
            wConfigLib.ConfigDec("DevStokTotal", wDepDeviceList_Cnt, wDepDeviceList, "FontSize", 9.75D, DepGrid_FontSize)
            wConfigLib.ConfigInt("DevStokTotal", wDepDeviceList_Cnt, wDepDeviceList, "FormHeight", 280, Form_Height)
            wConfigLib.ConfigInt("DevStokTotal", wDepDeviceList_Cnt, wDepDeviceList, "FormWidth", 640, Form_Width)
            wConfigLib.ConfigInt("DevStokTotal", wDepDeviceList_Cnt, wDepDeviceList, "SleepTime", 100, DepSleepTime)
            wConfigLib.ConfigInt("DevStokTotal", wDepDeviceList_Cnt, wDepDeviceList, "DspCount", 0, DepDspCount)
            ' DepGrid_Col comes from the use flags and positions, and sets the base of the column
            ' count in DepGrid_Disp.
            DepGrid_Col = wConfigLib.Row_Count(DepCol_Use, DepCol_Pos, wDepDeviceList_Cnt)
        End If


        wDevArrangeLib = Nothing
        wDepartLib = Nothing
        wConfigLib = Nothing

    End Sub
    ''' <summary>
    ''' Copies into row Idx of wDeviceIconList every secondary icon whose M90_value equals the
    ''' primary's M90_yobi3, starting at column 1. At most wDeviceIcon2_Cnt + 1 rows can match, and
    ''' the second bound is at least that, so the writes stay in range.
    ''' </summary>
    Private Sub Get_DeviceIcon2(ByVal Idx As Integer)
        Dim iX2 As Integer = 1
        For iX1 As Integer = 0 To wDeviceIcon2_Cnt
            If wDeviceIcon2(iX1).M90_value = wDeviceIconList(Idx, 0).M90_yobi3 Then
                wDeviceIconList(Idx, iX2) = wDeviceIcon2(iX1)
                iX2 = iX2 + 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Turns the icon-group choice into the list of shown types and recounts every department for
    ''' them. It rebuilds wDeviceType and wDepartDeviceTypeSuu from scratch, and must run before
    ''' DepGrid_Disp whenever the group changes.
    ''' </summary>
    Private Sub DeviceIconDataIn()

        Dim OnOffSw As String
        Dim WDisplaySw As String = "On"
        ' Index 4 ("全アイコン") keeps WDisplaySw "On" for every primary row. Any other index keeps
        ' only rows whose M90_devicechange equals the index plus 1, so "ｱｲｺﾝ切替2" at index 1 shows
        ' rows with 2.
        If Cmb_DeviceChange.SelectedIndex = 4 Then
            OnOffSw = "Off"
        Else
            OnOffSw = "On"
        End If
        wDeviceType_Cnt = 0
        ' Only primary rows are added, so this size leaves spare room.
        ReDim wDeviceType(wDeviceIcon_Cnt + wDeviceIcon2_Cnt + 1)
        For iX1 As Integer = 0 To wDeviceIcon_Cnt
            If OnOffSw = "On" Then
                If wDeviceIcon(iX1).M90_devicechange = Cmb_DeviceChange.SelectedIndex + 1 Then
                    WDisplaySw = "On"
                Else
                    WDisplaySw = "Off"
                End If
            End If

            If WDisplaySw = "On" Then
                wDeviceType(wDeviceType_Cnt).Parent = "1"
                wDeviceType(wDeviceType_Cnt).ChildCnt = 0
                wDeviceType(wDeviceType_Cnt).Devicetype = wDeviceIcon(iX1).M90_yobi3.Trim
                wDeviceType(wDeviceType_Cnt).DeviceSubtype = ""                         ' 2022.02.07
                wDeviceType(wDeviceType_Cnt).DeviceTypeName = wDeviceIcon(iX1).M90_remarks.Trim
                wDeviceType_Cnt = wDeviceType_Cnt + 1
            End If
            ' 種類２件検索は行わない 2022.04.11

        Next
        ' Converts the count back to a last index. With no matching row it becomes -1, the
        ' per-type arrays below are empty, and every total is 0.
        wDeviceType_Cnt = wDeviceType_Cnt - 1
        wDepartDeviceTypeSuu_Cnt = wDepart_Cnt
        ' ReDim without Preserve creates fresh entries, so the += totals below start from 0 on
        ' each recount.
        ReDim wDepartDeviceTypeSuu(wDepart_Cnt)
        For iX1 As Integer = 0 To wDepart_Cnt
            wDepartDeviceTypeSuu(iX1).DepartCode = wDepart(iX1).M10_DepartCode
            ReDim wDepartDeviceTypeSuu(iX1).DeviceTypeSuu(wDeviceType_Cnt)
            ReDim wDepartDeviceTypeSuu(iX1).DeviceAssetnoSuu(wDeviceType_Cnt)
            ReDim wDepartDeviceTypeSuu(iX1).DeviceStokCheckSuu(wDeviceType_Cnt)
            ' Each department and type pair needs three full passes over the placement rows, so a
            ' recount costs departments × types × rows × 3 comparisons.
            For iX2 As Integer = 0 To wDeviceType_Cnt
                wDepartDeviceTypeSuu(iX1).DeviceTypeSuu(iX2) =
                            CType(DeviceSuIn(wDepart(iX1).M10_DepartCode, wDeviceType(iX2).Devicetype, wDeviceType(iX2).DeviceSubtype), Integer)
                wDepartDeviceTypeSuu(iX1).DeviceAssetnoSuu(iX2) =
                            CType(AssetnoSuIn(wDepart(iX1).M10_DepartCode, wDeviceType(iX2).Devicetype, wDeviceType(iX2).DeviceSubtype), Integer)
                wDepartDeviceTypeSuu(iX1).DeviceStokCheckSuu(iX2) =
                            CType(StokCheckSuu(wDepart(iX1).M10_DepartCode, wDeviceType(iX2).Devicetype, wDeviceType(iX2).DeviceSubtype), Integer)
                wDepartDeviceTypeSuu(iX1).DeviceTypeTotalSuu += wDepartDeviceTypeSuu(iX1).DeviceTypeSuu(iX2)
                wDepartDeviceTypeSuu(iX1).DeviceAssetnoTotalSuu += wDepartDeviceTypeSuu(iX1).DeviceAssetnoSuu(iX2)
                wDepartDeviceTypeSuu(iX1).DeviceStokCheckTotalSuu += wDepartDeviceTypeSuu(iX1).DeviceStokCheckSuu(iX2)
            Next

        Next
    End Sub
    ''' <summary>
    ''' Counts placement rows whose department code matches exactly and whose trimmed type equals
    ''' Devicetype, which DeviceIconDataIn has already trimmed. The result is a Decimal, and the
    ''' caller converts it to Integer.
    ''' </summary>
    Private Function DeviceSuIn(ByVal DepartCode As String, ByVal Devicetype As String, ByVal DeviceSubtype As String) As Decimal
        Dim cDevice_Suu As Decimal
        cDevice_Suu = 0
        For Idx2 = 0 To wDevice_Cnt
            If DepartCode = wDevArrange(Idx2).M01_DepartCode Then
                If Devicetype = Trim(wDevArrange(Idx2).M01_DeviceType) Then
                    cDevice_Suu = cDevice_Suu + 1
                End If
            End If
        Next
        DeviceSuIn = cDevice_Suu
    End Function
    Private Function AssetnoSuIn(ByVal DepartCode As String, ByVal Devicetype As String, ByVal DeviceSubtype As String) As Decimal
        Dim cDevice_Suu As Decimal
        cDevice_Suu = 0
        For Idx2 = 0 To wDevice_Cnt
            If DepartCode = wDevArrange(Idx2).M01_DepartCode Then
                If Devicetype = Trim(wDevArrange(Idx2).M01_DeviceType) Then
                    ' Like DeviceSuIn, but only rows with a non-blank M01_Assetno are counted.
                    If Trim(wDevArrange(Idx2).M01_Assetno) <> "" Then
                        cDevice_Suu = cDevice_Suu + 1
                    End If
                End If
            End If
        Next
        AssetnoSuIn = cDevice_Suu
    End Function
    Private Function StokCheckSuu(ByVal DepartCode As String, ByVal Devicetype As String, ByVal DeviceSubtype As String) As Decimal
        Dim cDevice_Suu As Decimal
        cDevice_Suu = 0
        For Idx2 = 0 To wDevice_Cnt
            If DepartCode = wDevArrange(Idx2).M01_DepartCode Then
                If Devicetype = Trim(wDevArrange(Idx2).M01_DeviceType) Then
                    ' Like DeviceSuIn, but only rows with a non-blank M01_yobi(5) are counted.
                    If Trim(wDevArrange(Idx2).M01_yobi(5)) <> "" Then
                        cDevice_Suu = cDevice_Suu + 1
                    End If
                End If
            End If
        Next
        StokCheckSuu = cDevice_Suu
    End Function

    ''' <summary>
    ''' Returns the first K05 name whose code equals NameCode, or "" when there is none.
    ''' DepGrid_Disp treats "" as an unnamed group and hides it.
    ''' </summary>
    Private Function NameNameIn(ByVal NameCode As String) As String
        NameNameIn = ""
        For iX1 As Integer = 0 To wName_Cnt
            If wName(iX1).M09_namecode = NameCode Then
                NameNameIn = wName(iX1).M09_namename
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns the trimmed short name of the first department with exactly this code, or "" when
    ''' none matches. A "" result drops the detail row.
    ''' </summary>
    Private Function DepartNameIn(ByVal DepartCode As String) As String
        DepartNameIn = ""
        For iX1 As Integer = 0 To wDepart_Cnt
            If wDepart(iX1).M10_DepartCode = DepartCode Then
                DepartNameIn = Trim(wDepart(iX1).M10_shortName1)
                Exit For
            End If
        Next

    End Function
    ''' <summary>
    ''' Recounts for the current icon group and rebuilds the grid, the same pair of calls the
    ''' icon-group combo makes.
    ''' </summary>
    Private Sub Check_Sublicon_Click(sender As Object, e As EventArgs)
        Call DeviceIconDataIn()
        Call DepGrid_Disp()
    End Sub

    Private Sub Cmb_DeviceChange_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DeviceChange.SelectedIndexChanged
        ' Ignored during load, where DataIn already does the count. After load, a new group needs
        ' both the recount and the rebuild.
        If FLoad_sw = "Off" Then
            Call DeviceIconDataIn()
            Call DepGrid_Disp()
        End If
    End Sub

    Private Sub Cmb_DispScaling_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DispScaling.SelectedIndexChanged
        If FLoad_sw = "Off" Then
            ' A scale change only rebuilds the grid; counts do not depend on scale, so
            ' DeviceIconDataIn is not called.
            r_scale = Cmb_DispScaling.Text
            Call DepGrid_Disp()
        End If
    End Sub
End Class
