Imports DevClassLib

''' <summary>
''' 端末一覧。ParaProc "Stok" は全フロアの棚卸詳細表、"Ridge" は連棟 ParaKey の部署の端末。
''' 列は設定マスタ DevArrangeName（値＝項目名、yobi1＝見出し、yobi2＝幅）。棚卸の一覧（"Stok"、DevStokList）は
''' 棚卸の印（yobi5）の列も持ち、Excel出力で棚卸詳細表を書く。
''' GetDevArrange_Cnt / Get_DevArrange でフィルター画面に一覧の端末を渡し、Set_DevArrange で絞った結果を表示する。
''' </summary>
Public Class DevArrangeAllList2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Kept from the constructor argument; no other shown code reads it.
    ''' </summary>
    Protected R_DispType As Integer
    ''' <summary>
    ''' Chooses how the list behaves: "Ridge" and "Block" narrow the departments in DevArrangeIn;
    ''' "Stok" and "Block" show the Excel button and the yobi5 column; "Ridge" adds the 移設図面 button;
    ''' any other value lists every department.
    ''' </summary>
    Protected R_Proc As String
    ''' <summary>
    ''' Holds the ridge code for "Ridge" and the floor image name for "Block", and is passed to
    ''' Excel_Print.
    ''' </summary>
    Protected R_Key As String
    ''' <summary>
    ''' Rows loaded by DevArrangeIn. Each grid row's Tag is an index into this array, so
    ''' Set_DevArrange must run again whenever DevArrangeIn replaces it.
    ''' </summary>
    Protected wList() As ClassDevArrange.Type_DevArrange = {}
    ''' <summary>
    ''' Column definitions in display order: value is the item name, yobi1 the header and yobi2 the
    ''' width. Set_DevArrange builds each row's cells in this same order.
    ''' </summary>
    Protected wListCols() As ClassConfig.TYPE_Config = {}
    Friend WithEvents MeisaiGridView As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
        .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
    Friend WithEvents Pf_Close As New Button With {.Text = "×", .Width = 40}
    Friend WithEvents Pf_Excel As New Button With {.Text = "Excel出力", .Width = 80}
    Friend WithEvents Pf_Relocation As New Button With {.Text = "移設図面", .Width = 80}
    Friend LblCount As New Label With {.AutoSize = True, .Padding = New Padding(0, 8, 0, 0)}
    Protected Panel_button As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 34}

    Public Sub New(ByVal ParaDispType As Integer, ByVal ParaProc As String, ByVal ParaKey As String)
        R_DispType = ParaDispType
        R_Proc = ParaProc
        R_Key = ParaKey
        Panel_button.Controls.AddRange({Pf_Close, Pf_Excel, LblCount})
        ' "Block" is only ever passed in from outside; this class does not set it.
        Pf_Excel.Visible = (R_Proc = "Stok" OrElse R_Proc = "Block")   '棚卸の一覧（全フロア・棚卸表）だけ
        If R_Proc = "Ridge" Then Panel_button.Controls.Add(Pf_Relocation)
        ' The grid is added before the top-docked panel. WinForms docks the panel first, so the
        ' Fill grid takes the space below it rather than sliding under it.
        Controls.AddRange({MeisaiGridView, Panel_button})
        Text = If(R_Proc = "Stok", "棚卸詳細表（全フロア）", "端末一覧")
        Size = New Size(900, 600)
    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim cConf As New ClassConfig
        cConf.KeyD_Config.M90_configname = "DevArrangeName"
        If cConf.ConfigSelect(14, cConf.KeyD_Config) = "OK" Then
            ' GetConfig_Cnt is the last index, so Range(0, Cnt + 1) reads indices 0 to Cnt.
            ' Entries numbered 0 or below, and entries with a blank value, are dropped.
            wListCols = Enumerable.Range(0, cConf.GetConfig_Cnt + 1).Select(Function(i) cConf.Get_Back_Config(i)).Where(Function(c) c.M90_number > 0 AndAlso Trim(c.M90_value) <> "").ToArray
        End If
        ' These defaults are used whenever the config read fails or leaves nothing. They already
        ' include yobi5, so the ElseIf below only touches configured column sets.
        If wListCols.Length = 0 Then
            ' 設定が無いときの列：部署・端末CD・端末名称・資産番号・棚卸
            wListCols = {"DepartCode|部署", "DeviceCode|端末CD", "DeviceName|端末名称", "Assetno|資産番号", "yobi5|棚卸"}.Select(
                Function(s) New ClassConfig.TYPE_Config With {.M90_value = Split(s, "|")(0), .M90_yobi1 = Split(s, "|")(1), .M90_yobi2 = "120"}).ToArray
        ElseIf (R_Proc = "Stok" OrElse R_Proc = "Block") AndAlso Not wListCols.Any(Function(c) Trim(c.M90_value).ToLower = "yobi5") Then
            ' 棚卸の一覧には設定の列に棚卸の印（yobi5）を加える
            wListCols = wListCols.Concat({New ClassConfig.TYPE_Config With {.M90_value = "yobi5", .M90_yobi1 = "棚卸", .M90_yobi2 = "60"}}).ToArray
        End If
        For Each wCol In wListCols
            ' Columns.Add returns the new index, and that index is used to set the width. Val
            ' reads the leading number: "80" or "80px" gives 80, while "" or "abc" gives 0, which
            ' falls back to 100.
            MeisaiGridView.Columns(MeisaiGridView.Columns.Add(wCol.M90_value, wCol.M90_yobi1)).Width = If(Val(wCol.M90_yobi2) > 0, CInt(Val(wCol.M90_yobi2)), 100)
        Next
        DevArrangeIn()
        ' Passing Nothing shows every loaded row.
        Set_DevArrange(Nothing)
    End Sub

    ''' <summary>一覧の端末を読み込む（"Ridge" は連棟、"Block" は図面の部署、ほかは全部署）</summary>
    Public Overridable Sub DevArrangeIn(Optional ByVal mode As String = "")
        Dim cDev As New ClassDevArrange
        ' Stays Nothing for any proc other than "Ridge" or "Block", which means no department
        ' filter is applied below.
        Dim wDeparts As List(Of String) = Nothing
        If R_Proc = "Ridge" OrElse R_Proc = "Block" Then
            Dim cDep As New ClassDepart
            wDeparts = New List(Of String)
            cDep.DepartSelect(10)
            ' Depart_Cnt is the last index, so the loop includes it.
            For i As Integer = 0 To cDep.Depart_Cnt
                With cDep.Back_Depart(i)
                    ' For "Block", the floor name is the last "|" part of yobi5, cut at the first
                    ' ".". For example, "A|3F.jpg" gives "3F", which must equal R_Key.
                    ' Block_Depart can narrow this further.
                    If (R_Proc = "Ridge" AndAlso Trim(.M10_yobi1) = Trim(R_Key)) OrElse
                       (R_Proc = "Block" AndAlso Split(Split(.M10_yobi5, "|").Last, ".")(0).Trim = Trim(R_Key) AndAlso Block_Depart(.M10_DepartCode)) Then wDeparts.Add(.M10_DepartCode)
                End With
            Next
        End If
        Dim wRows As New List(Of ClassDevArrange.Type_DevArrange)
        ' The third argument comes from Block_DeviceChange, which is "" here. If the read does not
        ' return "OK", wList ends up empty.
        If cDev.DeviceGetRows(102, cDev.KeyD_DevArrange, Block_DeviceChange()) = "OK" Then
            For i As Integer = 0 To cDev.Device_Cnt
                If wDeparts Is Nothing OrElse wDeparts.Contains(cDev.Back_DevArrange(i).M01_DepartCode) Then wRows.Add(cDev.Back_DevArrange(i))
            Next
        End If
        wList = wRows.ToArray
    End Sub

    ''' <summary>"Block" で一覧に入れる部署（DevStokList で絞る）</summary>
    Protected Overridable Function Block_Depart(ByVal departCode As String) As Boolean
        ' The base class accepts every matching department; a subclass can override this to narrow
        ' the list.
        Return True
    End Function

    Protected Overridable Function Block_DeviceChange() As String
        ' Passed as the third argument of DeviceGetRows; the base class passes "".
        Return ""
    End Function

    ''' <summary>一覧の端末の最後の番号（無ければ -1）</summary>
    Public Function GetDevArrange_Cnt() As Short
        ' Returns the last index, so an empty list gives -1. CShort throws OverflowException once
        ' there are more than 32768 rows.
        Return CShort(wList.Length - 1)
    End Function

    Public Function Get_DevArrange(ByVal index As Integer) As ClassDevArrange.Type_DevArrange
        ' Valid indexes run from 0 to GetDevArrange_Cnt. Anything outside that throws
        ' IndexOutOfRangeException.
        Return wList(index)
    End Function

    ''' <summary>表示する行を、絞込結果（ArrangeCode 列を持つ表）の端末だけにする。Nothing は全件</summary>
    Public Sub Set_DevArrange(ByVal dtView As DataTable)
        Dim cDev As New ClassDevArrange
        Dim wCodes As HashSet(Of String) = Nothing
        If dtView IsNot Nothing Then
            wCodes = New HashSet(Of String)
            ' A table without an ArrangeCode column leaves the set empty, so no rows are shown,
            ' not all of them.
            If dtView.Columns.Contains("ArrangeCode") Then
                For Each wRow As DataRow In dtView.Rows
                    wCodes.Add(wRow("ArrangeCode").ToString)
                Next
            End If
        End If
        MeisaiGridView.Rows.Clear()
        For i As Integer = 0 To wList.Length - 1
            If wCodes IsNot Nothing AndAlso Not wCodes.Contains(wList(i).M01_ArrangeCode) Then Continue For
            Dim wRec As ClassDevArrange.Type_DevArrange = wList(i)
            ' Each cell is fetched by the column's item name through DataGridView_DataGet, in the
            ' same order as the columns.
            Dim r As Integer = MeisaiGridView.Rows.Add(wListCols.Select(Function(c) CObj(cDev.DataGridView_DataGet(c.M90_value, wRec))).ToArray)
            ' Filtering makes grid positions differ from wList positions. The Tag keeps the wList
            ' index, which the relocation button and the plot list use.
            MeisaiGridView.Rows(r).Tag = i
        Next
        LblCount.Text = MeisaiGridView.Rows.Count & " 件"
    End Sub

    ''' <summary>棚卸の一覧を Excel に出す：全フロアは棚卸詳細表（全フロア）、棚卸表はそのフロアの棚卸詳細表</summary>
    Private Sub Pf_Excel_Click(sender As Object, e As EventArgs) Handles Pf_Excel.Click
        ' "Stok" prints the all-floor sheet; the other case ("Block") prints the per-floor sheet.
        ' R_Key is passed for both key arguments.
        Call (New ClassExcel).Excel_Print(If(R_Proc = "Stok", "StokAllMeisai", "StokMeisai"), "XslPath", MeisaiGridView.Font.Name, CInt(MeisaiGridView.Font.Size),
                                          R_Key, R_Key, MeisaiGridView, 2)
    End Sub

    ''' <summary>
    ''' 移設図面：選んだ行の端末（最初の行の部署のもの）を出力対象一覧（XslOut\移設\Relocation_Tmp\Target部署.Txt、
    ''' 見出し "#|FileHeader|FloorImage|図面"）に書き、その図面を移設図面の処理（DevArrangeFloorCircle "RelocationList"）で開く
    ''' </summary>
    Private Sub Pf_Relocation_Click(sender As Object, e As EventArgs) Handles Pf_Relocation.Click
        ' SelectedRows is not kept in display order. Sorting by Index writes the codes in the
        ' order the grid shows them.
        Dim wRows As List(Of ClassDevArrange.Type_DevArrange) = MeisaiGridView.SelectedRows.Cast(Of DataGridViewRow).OrderBy(Function(r) r.Index).Select(Function(r) wList(CInt(r.Tag))).ToList
        ' With nothing selected, no file is written and no drawing opens.
        If wRows.Count = 0 Then Return
        Dim wDepart As String = wRows(0).M01_DepartCode.Trim
        Dim cCom As New ClassCommon
        Dim wDir As String = IO.Path.Combine(cCom.Get_Default("資料先Path") & cCom.Get_Default("XslOutPath"), "移設", "Relocation_Tmp")
        ' Does nothing if the folder already exists.
        IO.Directory.CreateDirectory(wDir)
        ' The file is overwritten each time. The header carries the first row's drawing (yobi 3),
        ' and only rows of the first row's department follow. For example, selected departments
        ' D1, D1, D2 produce TargetD1.Txt with the header and two codes.
        IO.File.WriteAllLines(IO.Path.Combine(wDir, "Target" & wDepart & ".Txt"), {"#|FileHeader|FloorImage|" & wRows(0).M01_yobi(3).Trim}.Concat(
                              wRows.Where(Function(r) r.M01_DepartCode.Trim = wDepart).Select(Function(r) r.M01_ArrangeCode.Trim)))
        ' Closes any open circle view so that cDevArrangeFloorCircle refers to one window only.
        If cDevArrangeFloorCircle IsNot Nothing AndAlso Not cDevArrangeFloorCircle.IsDisposed Then cDevArrangeFloorCircle.Close()
        ' An empty diagram name makes the viewer find the floor from the arrange code. The
        ' department becomes its ParaDispOption, which names the Target file above.
        cDevArrangeFloorCircle = New DevArrangeFloorCircle(wRows(0).M01_ArrangeCode, wRows(0).M01_DeviceChange, "", "RelocationList", wDepart)
        cDevArrangeFloorCircle.Show()
    End Sub

    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        Close()
    End Sub

End Class
