''' <summary>
''' The form shows one column per configured filter field: a panel with a caption label, select-all
''' and clear-all buttons, and a checkbox TreeView listing the distinct values that field takes
''' across the loaded device arrangement records. On load, DataIn reads the config rows and records
''' and builds a sorted distinct-value table per column, Floor_Disp creates the controls from those
''' tables, and TreeView_Check ticks every node. The run button calls Back_Filter to save the
''' checked texts, reloads the records when ReLoad_sw is "On", builds a RowFilter that ORs the
''' values within a column and ANDs the columns, and hands the filtered table to
''' cDevArrangeAllListPlot or cDevArrangeAllListPlot2. wFilterName, dtFilter, the control arrays and
''' wFilterValue are all indexed by the same column number, so index i means the same field in each.
''' Closing only hides the form, so TreeView_ReCheck can later restore checks from the values saved
''' by the last run.
''' </summary>
Public Class DevArrangeFilter

    ''' <summary>
    ''' Working area of the primary screen, read when the form is constructed; Me_Load uses it to
    ''' dock the form in the bottom-right corner when no position has been set.
    ''' </summary>
    Dim Sagyou_heigth As Integer = Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
    Dim Sagyou_width As Integer = Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width

    ''' <summary>
    ''' Height applied on first load, only when no position was set beforehand.
    ''' </summary>
    Dim Form_Height As Integer = 550

    'パラメータ変数の宣言
    Dim Set_DispType As Integer         'フォーム起動時の画面表示状態

    ''' <summary>
    ''' Stays empty unless DispType is non-zero, for example DispType 3 gives "3"; whether it is
    ''' empty decides which list object the run button reloads from and sends the filtered table to.
    ''' </summary>
    Dim Set_DepartCode As String         '呼び元キー情報

    ''' <summary>
    ''' Width of each filter column's panel; the constructor falls back to 180 when the argument is
    ''' not numeric.
    ''' </summary>
    Dim Set_configYobi21 As Integer     '横幅
    Dim Set_configYobi22 As Color       '配色
    ''' <summary>
    ''' Width of the label and TreeView inside each column; it also sets the form width on first
    ''' load, for example 170 gives 170 * 4 + 60 = 740 pixels.
    ''' </summary>
    Dim Set_configYobi23 As Integer     'LABEL横幅

    Dim Set_CaptureIndex As Integer

    'システムフック用ローカル変数
    Dim Panel() As Panel
    ''' <summary>
    ''' The control arrays are indexed by filter column; a slot stays Nothing for any column that
    ''' Floor_Disp skips.
    ''' </summary>
    Dim TView() As TreeView
    Dim Lbl() As Label
    Dim BtnL() As Button
    Dim BtnR() As Button

    'データ設定用ローカル変数
    Dim wDevArrangeName_Cnt As Short    '担当者名称情報有件数
    ''' <summary>
    ''' Number of filter columns, raised in DataIn to the highest display position found, so that
    ''' column i matches position i + 1.
    ''' </summary>
    Dim wFilter_Cnt As Short            '動的画面構成件数
    ''' <summary>
    ''' Used as an upper index: the record loops run 0 To wDevice_Cnt inclusive.
    ''' </summary>
    Dim wDevice_Cnt As Short            '担当者情報有件数

    ''' <summary>
    ''' When "On", the run button reloads records before filtering, and TreeView_ReCheck restores
    ''' the saved checks instead of ticking everything.
    ''' </summary>
    Public ReLoad_sw As String = "Off"  '再ロード用フラグ

    ''' <summary>
    ''' dt(i) holds one row per record for column i, duplicates included; dtFilter(i) holds its
    ''' sorted distinct values, and row j of dtFilter(i) is node j of TView(i).
    ''' </summary>
    Dim dt() As DataTable                   '担当者別データテーブル
    Dim dtFilter() As DataTable             '担当者別フィルター条件データテーブル

    Dim dtDevArrange As New DataTable

    'フィルター保管域
    Dim wFilterValue(,) As String
    ''' <summary>
    ''' wFilterValue(i, k) holds the k-th checked text of column i, packed from k = 0, and
    ''' wFilterValueCnt(i) says how many slots are filled.
    ''' </summary>
    Dim wFilterValueCnt() As Integer

    ''' <summary>
    ''' Converts the string arguments once: the two widths fall back to fixed defaults when they are
    ''' not numeric, and configYobi22 is read as a colour name for the column labels.
    ''' </summary>
    Public Sub New(ByVal DispType As Integer, _
                  ByVal configYobi21 As String, _
                  ByVal configYobi22 As String, _
                  ByVal configYobi23 As String, _
          Optional CaptureIndex As Integer = 0)
        Call InitializeComponent()

        Set_DepartCode = ""

        'パラメータの設定
        If Trim(DispType) <> 0 Then
            Set_DepartCode = CStr(DispType)
        End If
        If IsNumeric(configYobi21) Then
            Set_configYobi21 = CInt(configYobi21)
        Else
            Set_configYobi21 = 180
        End If
        Set_configYobi22 = Color.FromName(configYobi22)
        If IsNumeric(configYobi23) Then
            Set_configYobi23 = CInt(configYobi23)
        Else
            Set_configYobi23 = 170
        End If
        Set_CaptureIndex = CaptureIndex
    End Sub
    ''' <summary>
    ''' The order of steps matters: Frm_InitialConfig sizes flpTreeView first because panel heights
    ''' are derived from its height, DataIn must set wFilter_Cnt and dtFilter before Floor_Disp
    ''' reads them, and nodes can only be ticked once Floor_Disp has created them.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'フォームロード時の処理
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.Visible = False
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.Text = "フィルター条件入力"


        'ローカル変数宣言

        Dim wCtl As New TextBox   'Windowsメッセージ風
        Dim Wk_Msg As String = "" '返却用ステータス

        '初期処理
        Dim Cls_ClassCommon As New DevClassLib.ClassCommon
        Call Cls_ClassCommon.All_load(Me, wCtl, "", CStr(100), "", "", 0, 0, 0, 0, 0, 0, Wk_Msg)


        ' Top and Left both -1 is taken to mean no position has been set yet; for example, with a
        ' working area 1040 high the form gets Top = 1040 - 550 = 490, and Left is chosen so the
        ' form sits 2 pixels in from the right edge.
        If Top = -1 And Left = -1 Then

            Height = Form_Height
            Width = Set_configYobi23 * 4 + 60

            Top = Sagyou_heigth - Height
            Left = Sagyou_width - Width - 2

        End If

        Call Frm_InitialConfig()

        'データ設定
        Call DataIn()


        Call Floor_Disp()

        Call TreeView_Check(True)

        Me.Visible = True

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Re-lays out the existing controls for the new size instead of rebuilding them, so nodes,
    ''' check states and event handlers are kept.
    ''' </summary>
    Private Sub Me_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        'ResizeEndイベント
        'ユーザーがサイズ変更を完了したときに発生する (System.Windows.Forms.Form.ResizeEnd)
        'フォーム上にはコントロールが作成されてないので、再表示
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor


        'コントロールのサイズ・位置を変更
        Call Frm_InitialConfig()

        '作成されてたらコントロールを削除
        If flpTreeView.Controls.Find("Panel", True).Length > 0 Then
            ' Every panel is created with the name "Panel", so the search tells whether Floor_Disp
            ' has already run; removing all panels lets them be re-added below in column order.
            For i As Integer = 0 To wFilter_Cnt - 1
                flpTreeView.Controls.Remove(Panel(i))
            Next
        End If

        flpTreeView.SuspendLayout()

        For i As Integer = 0 To wFilter_Cnt - 1
            ' Uses the same skip test as Floor_Disp, so only columns that actually have controls
            ' are resized and re-added.
            If Trim(wFilterName(i).M90_value) = "" OrElse _
               dtFilter(i).Rows.Count <= 0 Then
            Else
                'パネル コントロールのサイズ・位置を変更
                Panel(i).Size = New System.Drawing.Size(Set_configYobi21, flpTreeView.Height - 30)

                'ＬＡＢＥＬコントロールの位置を変更
                Lbl(i).Top = Panel(i).Top + Panel(i).BorderStyle + 2
                Lbl(i).Left = Panel(i).Left + Panel(i).BorderStyle + 2

                'パネルにコントロールを追加
                Panel(i).Controls.Add(Lbl(i))

                'ボタンコントロール（無し）の位置を変更
                BtnL(i).Top = Lbl(i).Top + Lbl(i).Height + 5
                BtnL(i).Left = Lbl(i).Left

                'パネルにコントロールを追加
                Panel(i).Controls.Add(BtnL(i))


                'ボタンコントロール（無し）の位置を変更
                BtnR(i).Top = Lbl(i).Top + Lbl(i).Height + 5
                BtnR(i).Left = BtnL(i).Left + BtnL(i).Width + 5

                'パネルにコントロールを追加
                Panel(i).Controls.Add(BtnR(i))

                'ツリービューコントロールの位置を変更
                TView(i).Top = BtnL(i).Top + BtnL(i).Height + 5
                TView(i).Left = Lbl(i).Left
                ' The TreeView fills the rest of the panel less 10 pixels; for example, with a
                ' 400-high panel the label is at 3 and the buttons at 28, so the tree starts at 63
                ' and gets 400 - 63 - 10 = 327.
                TView(i).Height = Panel(i).Height - TView(i).Top - 10

                'パネルにコントロールを追加
                Panel(i).Controls.Add(TView(i))

                'FlowLayoutPanel コントロールにコントロールを追加
                flpTreeView.Controls.Add(Panel(i))
            End If
        Next


        flpTreeView.ResumeLayout()

        'システムフック要素設定処理終了
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Places the top-row buttons, with the two select-all and clear-all buttons on the left and
    ''' the close button at the right edge, then fits flpTreeView into the space below them; both
    ''' Me_Load and ResizeEnd call it before laying out the columns.
    ''' </summary>
    Private Sub Frm_InitialConfig()
        '注文件数ボタン
        Pf_ChoiceA.Top = 1
        Pf_ChoiceA.Left = 5

        Pf_ReleaseA.Top = 1
        Pf_ReleaseA.Left = Pf_ChoiceA.Left + Pf_ChoiceA.Width + 5

        Pf_Close.Top = 1
        Pf_Close.Left = Width - Pf_Close.Width - 20


        Pf_ProcStart.Top = 1
        ' The run button's offset is one close-button width plus 10 to the left of the close
        ' button.
        Pf_ProcStart.Left = Pf_Close.Left - Pf_Close.Width - 10

        'フローレイアウトパネル
        flpTreeView.Top = Pf_Close.Top + Pf_Close.Height + 10
        flpTreeView.Left = 5
        ' The flow panel's height follows the form height, and every column panel is then made 30
        ' pixels shorter than it.
        flpTreeView.Height = (Height - flpTreeView.Top) - 45
        flpTreeView.Width = Width - flpTreeView.Left - 23

    End Sub

    ''' <summary>
    ''' A left-to-right flow with wrapping off and auto-scroll on keeps all columns in a single row
    ''' that scrolls sideways; hiding the flow panel and suspending its layout stops it redrawing
    ''' while controls are added.
    ''' </summary>
    Private Sub Floor_Disp()
        ''TreeView生成

        'スクロールは横に
        flpTreeView.Visible = False

        flpTreeView.FlowDirection = FlowDirection.LeftToRight

        'スクロールを自動にする
        flpTreeView.AutoScroll = True
        '折り返し
        flpTreeView.WrapContents = False

        'システムフック要素設定
        '一時レイアウト処理をロックし、コントロールをロードする間の描画を抑制する

        flpTreeView.SuspendLayout()


        ' ReDim to wFilter_Cnt gives upper bound wFilter_Cnt, one slot more than the loop uses, so
        ' index i lines up with wFilterName and dtFilter.
        ReDim Panel(wFilter_Cnt)
        ReDim Lbl(wFilter_Cnt)
        ReDim BtnL(wFilter_Cnt)
        ReDim BtnR(wFilter_Cnt)
        ReDim TView(wFilter_Cnt)


        'システムフック要素設定
        For i As Integer = 0 To wFilter_Cnt - 1

            ' A column whose field name is blank, or which has no distinct values, gets no
            ' controls, and its array slots stay Nothing.
            If Trim(wFilterName(i).M90_value) = "" OrElse _
               dtFilter(i).Rows.Count <= 0 Then
            Else

                'パネル コントロールを作成
                Panel(i) = New Panel
                Panel(i).Name = "Panel"
                Panel(i).BorderStyle = BorderStyle.FixedSingle

                'パネル コントロールのサイズ・位置を設定
                Panel(i).Size = New System.Drawing.Size(Set_configYobi21, flpTreeView.Height - 30)
                Panel(i).Margin = New Padding(1, 1, 1, 1)
                ' Each control's TabIndex is its column index; the button click handlers read it
                ' back to find their column.
                Panel(i).TabIndex = i

                'ＬＡＢＥＬコントロールを作成
                Lbl(i) = New Label

                'ＬＡＢＥＬコントロールの位置を設定
                Lbl(i).Top = Panel(i).Top + Panel(i).BorderStyle + 2
                ' Panel.Top is 0 here because the panel is not yet in the flow panel, and
                ' BorderStyle.FixedSingle converts to 1, so the label sits at 3, 3.
                Lbl(i).Left = Panel(i).Left + Panel(i).BorderStyle + 2
                Lbl(i).Width = Set_configYobi23
                Lbl(i).Height = 20
                Lbl(i).BorderStyle = BorderStyle.None
                Lbl(i).BackColor = Set_configYobi22
                Lbl(i).Text = wFilterName(i).M90_yobi1
                Lbl(i).TextAlign = ContentAlignment.MiddleCenter
                Lbl(i).TabIndex = i

                'パネルにコントロールを追加
                Panel(i).Controls.Add(Lbl(i))

                'ボタンコントロール（無し）を作成
                BtnL(i) = New Button

                'ボタンコントロール（無し）の位置を設定
                BtnL(i).Top = Lbl(i).Top + Lbl(i).Height + 5
                BtnL(i).Left = Lbl(i).Left
                BtnL(i).Size = New System.Drawing.Size(62, 30)
                BtnL(i).Text = "全選択"
                BtnL(i).TabIndex = i

                'パネルにコントロールを追加
                Panel(i).Controls.Add(BtnL(i))

                'ボタンコントロール（無し）を作成
                BtnR(i) = New Button

                'ボタンコントロール（無し）の位置を設定
                BtnR(i).Top = Lbl(i).Top + Lbl(i).Height + 5
                BtnR(i).Left = BtnL(i).Left + BtnL(i).Width + 5
                BtnR(i).Size = New System.Drawing.Size(62, 30)
                BtnR(i).Text = "全解除"
                BtnR(i).TabIndex = i

                'パネルにコントロールを追加
                Panel(i).Controls.Add(BtnR(i))

                'ツリービューコントロールを作成
                TView(i) = New TreeView
                'ツリービューコントロールの位置を設定
                TView(i).Top = BtnL(i).Top + BtnL(i).Height + 5
                TView(i).Left = Lbl(i).Left
                TView(i).Height = Panel(i).Height - TView(i).Top - 10
                TView(i).Width = Set_configYobi23
                TView(i).Font = New System.Drawing.Font("Meiryo UI", (9), FontStyle.Regular)
                TView(i).TabIndex = i

                'パネルにコントロールを追加
                Panel(i).Controls.Add(TView(i))

                TView(i).CheckBoxes = True

                ' Adds one root node per distinct value in sorted order, so node index j always
                ' equals dtFilter row j; TreeView_Check, Back_Filter and both button handlers rely
                ' on this.
                For Each Row As DataRow In dtFilter(i).Rows
                    TView(i).Nodes.Add(Row(wFilterName(i).M90_value).ToString)
                Next
                TView(i).ExpandAll()

                ' All columns share the same handlers, which find their column through sender.
                AddHandler BtnL(i).Click, AddressOf Pf_Choice_Click
                AddHandler BtnR(i).Click, AddressOf Pf_Release_Click
                AddHandler TView(i).AfterCheck, AddressOf TreeView_AfterCheck
                AddHandler TView(i).MouseDown, AddressOf TreeView_MouseDown

                'FlowLayoutPanel コントロールにコントロールを追加
                flpTreeView.Controls.Add(Panel(i))
            End If
        Next
        flpTreeView.ResumeLayout()

        'システムフック要素設定処理終了

        flpTreeView.Visible = True

    End Sub


    ''' <summary>
    ''' Walks the nodes by dtFilter row count; a column that has a field name but no values runs the
    ''' inner loop zero times, so its missing TreeView is never touched.
    ''' </summary>
    Private Sub TreeView_Check(ByVal SetStatus As Boolean)
        For i As Integer = 0 To wFilter_Cnt - 1
            If Trim(wFilterName(i).M90_value) = "" Then
            Else
                For j As Integer = 0 To dtFilter(i).Rows.Count - 1
                    TView(i).Nodes(j).Checked = SetStatus
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Setting a child's Checked raises AfterCheck for that child too, so the new state spreads to
    ''' every descendant, not only direct children.
    ''' </summary>
    Private Sub TreeView_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)

        'ツリービュー上でチェックしたらそれに連動して親、子ノードのチェックが外れない?
        '再帰処理を行えば実現可能
        '子供もチェックするようにします
        Dim newCheckedState As Boolean = e.Node.Checked
        For Each childNode As TreeNode In e.Node.Nodes
            childNode.Checked = newCheckedState
        Next

    End Sub

    ''' <summary>
    ''' sender is late-bound to the TreeView that raised the event; a click on a node's text toggles
    ''' its checkbox, and a click on the checkbox itself is left to the TreeView.
    ''' </summary>
    Private Sub TreeView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        '　ラベルをクリックしてもノードを選択できるようにする
        Dim info As Windows.Forms.TreeViewHitTestInfo = sender.HitTest(e.Location)
        If info.Location = Windows.Forms.TreeViewHitTestLocations.Label Then info.Node.Checked = Not info.Node.Checked
    End Sub


    Private Sub Pf_Choice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The button's TabIndex is the column index set in Floor_Disp.
        Dim Btn As Button = sender

        For j As Integer = 0 To dtFilter(Btn.TabIndex).Rows.Count - 1
            TView(Btn.TabIndex).Nodes(j).Checked = True
        Next

    End Sub
    Private Sub Pf_Release_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Btn As Button = sender

        For j As Integer = 0 To dtFilter(Btn.TabIndex).Rows.Count - 1
            TView(Btn.TabIndex).Nodes(j).Checked = False
        Next

    End Sub

    ''' <summary>
    ''' Follows an index path down the tree: for example, path (2, 0) gives the first child of the
    ''' third root node; an empty path throws IndexOutOfRangeException at Indexes(0).
    ''' </summary>
    Private Function GetNodeFromPosition(ByVal Nodes As TreeNodeCollection, ByVal ParamArray Indexes As Integer()) As TreeNode
        ' このメソッドは渡されたインデックス パスに基づいて TreeNode を返します。
        Dim Result As TreeNode = Nodes(Indexes(0))
        For i As Integer = 1 To Indexes.Length - 1
            Result = Result.Nodes(Indexes(i))
        Next
        Return Result
    End Function

    Private Sub Pf_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pf_Close.Click

        ' Hides instead of closing, so the controls and check states are still there the next time
        ' the form is shown.
        Me.Hide()
    End Sub

    Sub Local_Unload()
        'Unloadイベント
        '終了処理
        Dim Wk_Msg As String = "" '返却用ステータス

        Dim Cls_ClassCommon As New DevClassLib.ClassCommon
        Call Cls_ClassCommon.All_UNload(Me, "Close", "", "", 0, 0, 0, 0, 0, 0, Wk_Msg)


    End Sub

    Private Sub Pf_ChoiceA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pf_ChoiceA.Click
        Call TreeView_Check(True)
    End Sub
    Private Sub Pf_ReleaseA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pf_ReleaseA.Click
        Call TreeView_Check(False)
    End Sub

    Private Sub Pf_ProcStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pf_ProcStart.Click
        '表示実行ボタン処理

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Saves the checked texts first, because the reload below can replace wDevice_Cnt and the
        ' record table.
        Call Back_Filter()

        Dim wView As DataView

        Dim wDisp_str As String
        Dim wWork_select As String
        Dim wWork_select_str As String

        'ClassDevArrangeから画面テーブルにコピー
        If ReLoad_sw = "On" Then
            If Trim(Set_DepartCode) = "" Then
                cDevArrangeAllListPlot2.DevArrangeIn("")
                wDevice_Cnt = cDevArrangeAllListPlot2.GetDevArrange_Cnt

                ReDim wDevArrange(wDevice_Cnt)
                ' The loop includes wDevice_Cnt, the same inclusive range DataIn uses.
                For i As Integer = 0 To wDevice_Cnt
                    wDevArrange(i) = cDevArrangeAllListPlot2.Get_DevArrange(i)
                Next

                Dim Cls_ClassDevArrange As New DevClassLib.ClassDevArrange
                dtDevArrange = Cls_ClassDevArrange.DataTable_Create(wDevArrange, wDevice_Cnt)
                Cls_ClassDevArrange = Nothing

            Else
                cDevArrangeAllListPlot.DevArrangeIn()
                wDevice_Cnt = cDevArrangeAllListPlot.GetDevArrange_Cnt

                ReDim wDevArrange(wDevice_Cnt)
                For i As Integer = 0 To wDevice_Cnt
                    wDevArrange(i) = cDevArrangeAllListPlot.Get_DevArrange(i)
                Next

                Dim Cls_ClassDevArrange As New DevClassLib.ClassDevArrange
                dtDevArrange = Cls_ClassDevArrange.DataTable_Create(wDevArrange, wDevice_Cnt)
                Cls_ClassDevArrange = Nothing
            End If

        End If

        wView = Nothing

        wView = New DataView(dtDevArrange)

        wDisp_str = ""
        wWork_select = ""
        wWork_select_str = ""

        For i As Integer = 0 To wFilter_Cnt - 1
            If Trim(wFilterName(i).M90_value) = "" Then
            Else

                ' Example: Maker with "A" and "B's" checked and Type with "X" checked gives
                ' "(Maker = 'A' or Maker = 'B''s') AND (Type = 'X')"; single quotes are doubled
                ' for the DataView expression syntax.
                wDisp_str = wFilterName(i).M90_value + " = "

                ' A column with nothing checked adds no condition, so it does not restrict the
                ' rows at all.
                If wFilterValueCnt(i) > 0 Then
                    For j As Integer = 0 To dtFilter(i).Rows.Count - 1
                        If j = 0 Then
                            wWork_select = wDisp_str + "'" + Replace(wFilterValue(i, j), "'", "''") + "'"
                        Else
                            ' Slots past the last checked value are Nothing after the ReDim, and
                            ' Trim(Nothing) returns "", so the loop stops at the end of the saved
                            ' values.
                            If Trim(wFilterValue(i, j)) = "" Then
                                Exit For
                            Else
                                wWork_select = wWork_select + " or " + wDisp_str + "'" + Replace(wFilterValue(i, j), "'", "''") + "'"
                            End If
                        End If
                    Next

                    If Trim(wWork_select_str) = "" Then
                        wWork_select_str = "(" + wWork_select + ")"
                    Else
                        wWork_select_str = wWork_select_str + " AND " + "(" + wWork_select + ")"
                    End If
                End If
            End If
        Next

        Dim wDtView As New DataTable

        ' When no column adds a condition, the new DataTable created above is passed on as it is,
        ' not the full record table.
        If Not Trim(wWork_select_str) = "" Then
            wView.RowFilter = wWork_select_str

            '新規テーブルに移し変え
            wDtView = wView.ToTable

        End If

        ' Uses the same test on Set_DepartCode as the reload branch, so data is reloaded from and
        ' sent to the same list object.
        If Trim(Set_DepartCode) = "" Then
            cDevArrangeAllListPlot2.Set_DevArrange(wDtView)
        Else
            cDevArrangeAllListPlot.Set_DevArrange(wDtView)
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Must run after Floor_Disp, since it reads check states straight from the TreeViews; the
    ''' texts are stored in node order.
    ''' </summary>
    Private Sub Back_Filter()
        Erase wFilterValue
        ' The second dimension covers wDevice_Cnt and the largest node count of any column, so
        ' every checked node has a slot even after a reload returns fewer rows.
        Dim wMax As Integer = wDevice_Cnt
        For i As Integer = 0 To wFilter_Cnt - 1
            If dtFilter(i) IsNot Nothing AndAlso dtFilter(i).Rows.Count > wMax Then wMax = dtFilter(i).Rows.Count
        Next
        ReDim wFilterValue(wFilter_Cnt, wMax)
        ReDim wFilterValueCnt(wFilter_Cnt)

        Dim v_cnt As Integer

        For i As Integer = 0 To wFilter_Cnt - 1
            If Trim(wFilterName(i).M90_value) = "" Then
            Else
                v_cnt = 0
                For j As Integer = 0 To dtFilter(i).Rows.Count - 1
                    If TView(i).Nodes(j).Checked = True Then
                        wFilterValue(i, v_cnt) = TView(i).Nodes(j).Text
                        v_cnt += 1
                    End If
                Next
                wFilterValueCnt(i) = v_cnt
            End If
        Next
    End Sub

    Private Sub DataIn()

        Dim Cls_ClassConfig As New DevClassLib.ClassConfig
        Dim ControlDisp_Row As Integer
        Dim ControlDisp_Col As Integer


        'コンフィグテーブル読込
        '選択受注条件コンフィグ読込
        wDevArrangeName_Cnt = -1
        Cls_ClassConfig.KeyD_Config.M90_configname = "DevArrangeName"
        ' On "NG" the count stays -1 and nothing else below is loaded, so wFilter_Cnt stays 0 and
        ' Floor_Disp builds no columns.
        If Cls_ClassConfig.ConfigSelect(14, Cls_ClassConfig.KeyD_Config, "") = "NG" Then
        Else
            ' GetConfig_Cnt is used as an upper index, since the copy loop includes it.
            wDevArrangeName_Cnt = Cls_ClassConfig.GetConfig_Cnt

            ReDim wDevArrangeName(wDevArrangeName_Cnt)
            For i As Integer = 0 To wDevArrangeName_Cnt
                wDevArrangeName(i) = Cls_ClassConfig.Get_Back_Config(i)
            Next
        End If
        Cls_ClassConfig = Nothing

        'データロード
        If wDevArrangeName_Cnt = -1 Then
        Else


            Select Case Set_DepartCode
                Case "DevArrangeAllList2"

                Case "DevArrangeAllListPlot2"

            End Select

            wDevice_Cnt = cDevArrangeAllList2.GetDevArrange_Cnt

            ReDim wDevArrange(wDevice_Cnt)
            For i As Integer = 0 To wDevice_Cnt
                wDevArrange(i) = cDevArrangeAllList2.Get_DevArrange(i)
            Next

            Dim Cls_ClassDevArrange As New DevClassLib.ClassDevArrange
            dtDevArrange = Cls_ClassDevArrange.DataTable_Create(wDevArrange, wDevice_Cnt)

            ControlDisp_Row = 0
            ControlDisp_Col = 0


            ReDim wFilterName(wDevArrangeName_Cnt)
            wFilter_Cnt = 0

            For ii As Integer = 0 To wDevArrangeName_Cnt
                ' M90_yobi6 is a 1-based display position, and Val of non-numeric text gives 0, so
                ' such rows are left out; for example, positions 1 and 3 fill slots 0 and 2, and
                ' wFilter_Cnt goes from 2 up to 3 at the check below, while two rows with the same
                ' position share one slot and the later one is kept.
                If Val(wDevArrangeName(ii).M90_yobi6) >= 1 Then
                    ControlDisp_Row = Val(wDevArrangeName(ii).M90_yobi6) - 1
                    If ControlDisp_Col < ControlDisp_Row + 1 Then ControlDisp_Col = ControlDisp_Row + 1

                    wFilterName(ControlDisp_Row) = wDevArrangeName(ii)

                    wFilter_Cnt += 1
                End If
            Next ii

            If wFilter_Cnt = 0 Then

            Else

                If wFilter_Cnt < ControlDisp_Col Then
                    wFilter_Cnt = ControlDisp_Col
                End If

                dt = Nothing
                dtFilter = Nothing

                ReDim dt(wFilter_Cnt)
                ReDim dtFilter(wFilter_Cnt)

                For i As Integer = 0 To wFilter_Cnt - 1
                    If Trim(wFilterName(i).M90_value) = "" Then
                    Else
                        dt(i) = New DataTable
                        dt(i).Columns.Add(wFilterName(i).M90_value)
                    End If
                Next

                Dim newRow As DataRow = Nothing


                ' Adds one row per record to every active column, using the value that
                ' DataGridView_DataGet returns for that column's field name.
                For ii As Integer = 0 To wDevice_Cnt
                    For i As Integer = 0 To wFilter_Cnt - 1
                        'DataGridView 名称表示使用？

                        If Trim(wFilterName(i).M90_value) = "" Then
                        Else
                            newRow = dt(i).NewRow
                            newRow(wFilterName(i).M90_value) = Cls_ClassDevArrange.DataGridView_DataGet(wFilterName(i).M90_value, wDevArrange(ii))
                            dt(i).Rows.Add(newRow)
                        End If
                    Next i
                Next ii
                Cls_ClassDevArrange = Nothing
                '重複なしのDataTableを作る
                For i As Integer = 0 To wFilter_Cnt - 1
                    If Trim(wFilterName(i).M90_value) = "" Then
                    Else

                        Dim dv As New DataView(dt(i))
                        dtFilter(i) = New DataTable
                        ' Sorting before ToTable(True, column) gives distinct values in ascending
                        ' order, and that order becomes the node order of the column's TreeView.
                        dv.Sort = wFilterName(i).M90_value + " " + "ASC"
                        dtFilter(i) = dv.ToTable(True, wFilterName(i).M90_value)  '重複をのぞく
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Relies on wFilterValue and wFilterValueCnt having been filled by an earlier run-button press
    ''' whenever ReLoad_sw is "On".
    ''' </summary>
    Sub TreeView_ReCheck()

        'ReLoad_sw ="On"の時、実行
        If ReLoad_sw = "On" Then
        Else
            Call TreeView_Check(True)
            Exit Sub
        End If

        Call TreeView_Check(False)

        For i As Integer = 0 To wFilter_Cnt - 1
            If Trim(wFilterName(i).M90_value) = "" Then
            Else
                For pntM As Integer = 0 To wFilterValueCnt(i) - 1
                    For pntL As Integer = 0 To dtFilter(i).Rows.Count - 1
                        ' Values are matched by trimmed text rather than by position, so saved
                        ' checks still land on the right nodes when a reload changes the node
                        ' list.
                        If Trim(wFilterValue(i, pntM)) = Trim(TView(i).Nodes(pntL).Text) Then
                            TView(i).Nodes(pntL).Checked = True
                            Exit For
                        End If
                    Next
                Next
            End If
        Next


    End Sub

End Class
