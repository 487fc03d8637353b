' Shows a header-only preview of a configurable detail-list grid. For each configuration entry, a
' column number read from a caller-chosen field places that entry's title and width into a grid
' column, and entries numbered 0 or 999 are left out. The constructor or Proc_ReDisp stores the
' list name, the field names and the configuration array. Me_Load then lays out the form,
' MeisaiGrid_Init builds the column arrays, and MeisaiGrid_Disp turns them into grid columns. The
' zoom combo rescales widths and font through r_scale, and each call to Frm_Resize ends in
' Local_Unload, which hands r_scale to ClassCommon.All_UNload.
Imports DevClassLib

Partial Public Class DetailListPreview
    '****************************************************************************************
    '*　関数名　：　New
    '*　機能　　：　Form構築時処理
    '*　備考　　：　
    '****************************************************************************************
    Private FLoad_sw As String = "On"
    ''' <summary>
    ''' Zoom percentage as text. It starts as "100" but later holds a combo item such as "80%", so
    ''' every use goes through Val, which reads the leading digits and stops at the percent sign.
    ''' </summary>
    Private r_scale As String = "100"
    ''' <summary>
    ''' Working-area size of the primary screen, read once when the form is created;
    ''' Frm_InitialConfig keeps the form no wider than this.
    ''' </summary>
    Private Sagyou_heigth As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Private Sagyou_width As Integer = Screen.PrimaryScreen.WorkingArea.Width
    ''' <summary>
    ''' Minimum height and width that Frm_Resize enforces on the form.
    ''' </summary>
    Private Form_Height As Integer
    Private Form_Width As Integer
    Private Set_ListName As String
    Private Set_DataPos As String
    Private Set_InputYesNo As String
    ''' <summary>
    ''' Highest valid index into wNameConfig, not the entry count: the loops run from 0 to this
    ''' value inclusive.
    ''' </summary>
    Private wNameConfig_Cnt As Int16
    ''' <summary>
    ''' Number of visible grid columns, which is the largest column number MeisaiGrid_Init finds.
    ''' </summary>
    Private MeisaiGrid_Col As Integer
    ''' <summary>
    ''' Per-column title, width and input flag, indexed by column number minus 1 and sized by
    ''' MeisaiGrid_Init.
    ''' </summary>
    Private MeisaiCol_Ttl() As String
    Private MeisaiCol_Wid() As Integer
    Private MeisaiCol_InputYesNo() As Integer

    Public Sub New(ByVal ListName As String,
                   ByVal DataPos As String,
                   ByVal NameConfig As ClassConfig.TYPE_Config(), ByVal NameConfig_Cnt As Integer, Optional ByVal InputYesNo As String = "")

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' Field names are kept as text and resolved per entry by ConfigDataGridSet; a blank
        ' InputYesNo means no input flags and no message label.
        Set_ListName = ListName
        Set_DataPos = DataPos
        Set_InputYesNo = InputYesNo

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        wNameConfig = NameConfig      '停止選択設定value
        wNameConfig_Cnt = NameConfig_Cnt    '停止選択設定 項目数
    End Sub

    '****************************************************************************************
    '*　関数名　：　Form_Load
    '*　機能　　：　Form_Load処理
    '*　備考　　：　
    '****************************************************************************************
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The form stays hidden with the wait cursor shown while layout and grid are built; both
        ' are restored at the end of this method.
        Cursor.Current = Cursors.WaitCursor

        'コントロールの表示を消す
        Me.Visible = False
        Me.ControlBox = False              '右上の「閉じる」「縮小」などのボタン
        Me.MaximizeBox = False             '右上の最大化ボタン

        Dim cCommon As New ClassCommon

        '----------------------------------------
        '初期設定処理
        '----------------------------------------
        cCommon.All_load(Me, TextBox1, "", r_scale, "", "", 0, 0, 0, 0, 0, 0, "")

        ' When both coordinates are -1 after All_load, the form gets a fixed placement: level with
        ' the top of cDetailListInput, near the left edge, 600 by 240.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = cDetailListInput.Top
            Me.Width = 600
            Me.Left = 2
            Me.Height = 240
        End If

        Cmb_DispScaling.Items.Clear()
        Dim i As Integer
        ' Sixteen zoom steps from 50% to 200% in 10% steps; for example, i = 3 gives "80%".
        For i = 0 To 15
            Cmb_DispScaling.Items.Add(Trim(CStr((i * 10) + 50)) + "%")
        Next i
        ' The initial text "100" has no percent sign, unlike the items, but Val reads both the
        ' same way.
        Cmb_DispScaling.Text = r_scale

        ' Layout runs first, then the column arrays, then the grid columns, because
        ' MeisaiGrid_Disp reads the arrays and the count that MeisaiGrid_Init fills.
        Call Frm_InitialConfig()
        Call MeisaiGrid_Init()
        Call MeisaiGrid_Disp()

        ' From here on, zoom combo changes are acted on. Events raised while the combo was filled
        ' and set above are ignored by the "Off" check in Cmb_DispScaling_SelectedIndexChanged.
        FLoad_sw = "Off"

        ''オブジェクトの表示
        Me.Visible = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    '*****************************************************************************
    '*   イベント     :  リサイズ処理
    '*   命名規約     :  元号_OnResize()
    '*   関数名　     :  ー
    '*   機能         :  リサイズ時処理
    '*   備考         :  ー
    '*****************************************************************************
    Private Sub Me_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd

        Cursor.Current = Cursors.WaitCursor

        ' Reapplies the width clamp and the layout after the user finishes dragging the form size.
        Call Frm_InitialConfig()

        Cursor.Current = Cursors.Default

    End Sub
    '*****************************************************************************
    '*   イベント     :  画面初期処理
    '*   命名規約     :  元号_OnResize()
    '*   関数名　     :  ー
    '*   機能         :  画面初期処理
    '*   備考         :  ー
    '*****************************************************************************
    Private Sub Frm_InitialConfig()

        '画面幅
        If Me.Width > Sagyou_width Then
            ' A form wider than the working area is shrunk to 2 pixels less than that width.
            Me.Width = Sagyou_width - 2
        End If

        Call Frm_Resize()

    End Sub
    '*****************************************************************************
    '*   イベント     :  コンポーネントリサイズ処理
    '*   命名規約     :  元号_OnResize()
    '*   関数名　     :  ー
    '*   機能         :  コンポーネントリサイズ処理
    '*   備考         :  ー
    '*****************************************************************************
    Private Sub Frm_Resize()

        ' The grid is hidden while sizes change and shown again after it is positioned.
        MeisaiGridView.Visible = False

        '高さ
        If Me.Height < Form_Height Then
            Me.Height = Form_Height
        End If
        '幅
        If Me.Width < Form_Width Then
            Me.Width = Form_Width
        End If

        Cmb_DispScaling.Top = 8
        Cmb_DispScaling.Left = 5

        ' Frm_ReSet places Lbl_Msg to the right of Cmb_DispScaling, so the combo must already be
        ' positioned.
        Call Frm_ReSet()

        ' The grid sits below the close button and fills the form. For example, a 240-pixel-high
        ' form with a 30-pixel button gives top 35 and height 240 - 35 - 45 = 160.
        MeisaiGridView.Top = Pf_Close.Height + 5
        MeisaiGridView.Height = Me.Height - MeisaiGridView.Top - 45
        MeisaiGridView.Visible = True
        MeisaiGridView.Left = 5
        MeisaiGridView.Width = Me.Width - 25

        Pf_Close.Top = 1
        ' Keeps the close button 20 pixels in from the right edge at any form width.
        Pf_Close.Left = Me.Width - Pf_Close.Width - 20

        MeisaiGridView.Visible = True

        '画面解除
        Call Local_Unload()

    End Sub
    '*****************************************************************************
    '*   イベント     :  再設定処理
    '*   命名規約     :  元号_OnResize()
    '*   関数名　     :  ー
    '*   機能         :
    '*   備考         :  ー
    '*****************************************************************************
    Private Sub Frm_ReSet()

        ' The title is the list name followed by a fixed "(column name) preview" suffix.
        Me.Text = Set_ListName & "（列名称）プレビュー"
        ' The message label appears only when an input-flag field name was passed.
        If Set_InputYesNo.Trim = "" Then
            Lbl_Msg.Visible = False
        Else
            Lbl_Msg.Top = 15
            Lbl_Msg.Left = Cmb_DispScaling.Left + Cmb_DispScaling.Width + 10
            Lbl_Msg.Visible = True
        End If

    End Sub
    '****************************************************************************************
    '*　関数名　：　Private Sub Cmb_DispScaling_SelectedIndexChanged
    '*　機能　　：　Cmb_DispScaling_SelectedIndexChanged処理
    '*　備考　　：　
    '****************************************************************************************
    Private Sub Cmb_DispScaling_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DispScaling.SelectedIndexChanged

        ' Skipped until Me_Load finishes, so filling the combo and setting its text do not trigger
        ' a redraw.
        If FLoad_sw = "Off" Then
            r_scale = Cmb_DispScaling.Text

            '画面更新
            Local_Unload()

            ' Columns are rebuilt from the existing arrays at the new scale. MeisaiGrid_Init is
            ' not rerun because the configuration has not changed.
            Call MeisaiGrid_Disp()

            Call Frm_InitialConfig()

        End If

    End Sub
    '****************************************************************************************
    '*　関数名　：　Pf_Close_Click
    '*　機能　　：　Close
    '*　備考　　：　
    '****************************************************************************************
    Private Sub Pf_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pf_Close.Click

        '画面解除処理
        Local_Unload()

        Me.Close()
        ' Clears the cDetailListPreview reference to this form once it has closed.
        cDetailListPreview = Nothing

    End Sub

    Private Sub Local_Unload()

        Dim cCommon As New ClassCommon
        cCommon.All_UNload(Me, r_scale, "", "", 0, 0, 0, 0, 0, 0, "")

    End Sub
    '****************************************************************************************
    '*　関数名　：　MeisaiGrid_Init
    '*　機能　　：　MeisaiGrid_Init処理
    '*　備考　　：　
    '****************************************************************************************
    Private Sub MeisaiGrid_Init()

        Dim i As Integer
        Dim ColNo As Integer
        ' ReDim takes an upper bound, so each array has wNameConfig_Cnt + 1 slots, one per entry;
        ' a column number above that count would index past the end.
        ReDim MeisaiCol_Ttl(wNameConfig_Cnt)
        ReDim MeisaiCol_InputYesNo(wNameConfig_Cnt)
        ReDim MeisaiCol_Wid(wNameConfig_Cnt)
        MeisaiGrid_Col = 0

        ' Each entry's column-number field must be blank or numeric, because CInt converts it. For
        ' example, entries numbered "3", "1" and "999" fill slots 2 and 0, skip the third entry,
        ' and leave MeisaiGrid_Col at 3, with slot 1 unfilled.
        For i = 0 To wNameConfig_Cnt
            '動的設定項目
            ColNo = If(ConfigDataGridSet(Set_DataPos, i).Trim <> "", CInt(ConfigDataGridSet(Set_DataPos, i)), 0)
            ' A value of 0 (from a blank field) or 999 marks an entry that is not shown in the
            ' grid; any other value is a 1-based column position.
            If Not (ColNo = "999" Or ColNo = "0") Then
                MeisaiCol_Ttl(ColNo - 1) = wNameConfig(i).M90_yobi1.Trim
                ' Width in pixels at 100% zoom; a blank field counts as 0.
                MeisaiCol_Wid(ColNo - 1) = If(wNameConfig(i).M90_yobi2.Trim <> "", CInt(wNameConfig(i).M90_yobi2), 0)
                If Set_InputYesNo.Trim <> "" Then
                    ' Set_InputYesNo names a second field in the same entry. A name
                    ' ConfigDataGridSet does not know gives "", which counts as 0.
                    MeisaiCol_InputYesNo(ColNo - 1) = If(ConfigDataGridSet(Set_InputYesNo, i).Trim <> "", CInt(ConfigDataGridSet(Set_InputYesNo, i).Trim), 0)
                End If
                ' The column count is the highest position used, not the number of entries placed,
                ' so gaps in the numbering still produce columns.
                If ColNo > MeisaiGrid_Col Then
                    MeisaiGrid_Col = ColNo
                End If

            End If
        Next i

    End Sub
    '****************************************************************************************
    '*　関数名　：　MeisaiGrid_Disp
    '*　機能　　：　MeisaiGrid表示
    '*　備考　　：　
    '****************************************************************************************
    Private Sub MeisaiGrid_Disp()
        Dim i As Integer
        ' The grid is cleared and rebuilt on each call, so zoom changes and Proc_ReDisp can call
        ' this repeatedly.
        MeisaiGridView.Visible = False
        MeisaiGridView.AllowUserToDeleteRows = False '行削除可不可
        MeisaiGridView.Columns.Clear()               '列クリア
        MeisaiGridView.Rows.Clear()                  '行クリア
        MeisaiGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter 'コラム見出しの中央寄せ
        MeisaiGridView.RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True '行ヘッダーの自動改行
        MeisaiGridView.RowHeadersVisible = False     '行ヘッダーの非表示

        ' One column more than MeisaiGrid_Col; the extra last column is made hidden and read-only
        ' below.
        MeisaiGridView.ColumnCount = MeisaiGrid_Col + 1               '列数
        MeisaiGridView.EnableHeadersVisualStyles = False 'コラムヘッダースタイルの無効

        For i = 0 To MeisaiGrid_Col - 1                       '列幅 項目名
            ' Width is scaled by zoom: a width of 120 at "80%" gives 120 * 0.8 = 96.
            MeisaiGridView.Columns(i).Width = MeisaiCol_Wid(i) * (Val(r_scale) / 100)
            MeisaiGridView.Columns(i).HeaderText = MeisaiCol_Ttl(i)
            ' Columns whose input flag is 1 get a header coloured like RadioButton5, which sets
            ' them apart from the other columns.
            If MeisaiCol_InputYesNo(i) = "1" Then
                MeisaiGridView.Columns(i).HeaderCell.Style.BackColor = RadioButton5.BackColor
            End If
        Next i
        ' Font size follows zoom too; for example, 9.75 points at "80%" becomes 7.8.
        MeisaiGridView.Font = New Font("Meiryo UI", 9.75 * (Val(r_scale) / 100)) 'Font変更
        MeisaiGridView.AllowUserToDeleteRows = False '行削除可不可
        MeisaiGridView.AllowUserToAddRows = False    '行追加
        MeisaiGridView.AllowUserToResizeRows = False '行サイズ可不可
        MeisaiGridView.MultiSelect = False           '複数選択
        ' The preview has headers only; no data rows are added.
        MeisaiGridView.RowCount = 0                  '行 初期化

        '非表示列
        MeisaiGridView.Columns(MeisaiGrid_Col).Visible = False
        MeisaiGridView.Columns(MeisaiGrid_Col).ReadOnly = True
        MeisaiGridView.Visible = True
        ' No cell is left selected after display.
        MeisaiGridView.CurrentCell = Nothing

    End Sub
    '****************************************************************************************
    '*　関数名　：　Function ConfigDataGridSet
    '*　機能　　：　ConfigDataGridSet処理
    '*　備考　　：　
    '****************************************************************************************
    Private Function ConfigDataGridSet(ByVal DataName As String, ByVal iConfig As Integer) As String
        ' Names not listed below return this empty string, which callers treat as 0.
        ConfigDataGridSet = ""

        ' iConfig must lie within the array. The field is returned as stored.
        With wNameConfig(iConfig)
            Select Case DataName
                Case "Yobi10" : ConfigDataGridSet = .M90_yobi10
                Case "Yobi11" : ConfigDataGridSet = .M90_yobi11
                Case "Yobi12" : ConfigDataGridSet = .M90_yobi12
                Case "Yobi13" : ConfigDataGridSet = .M90_yobi13
                Case "Yobi14" : ConfigDataGridSet = .M90_yobi14
                Case "Yobi15" : ConfigDataGridSet = .M90_yobi15
                Case "Yobi16" : ConfigDataGridSet = .M90_yobi16
                Case "Yobi17" : ConfigDataGridSet = .M90_yobi17
                Case "Yobi18" : ConfigDataGridSet = .M90_yobi18
                Case "Yobi19" : ConfigDataGridSet = .M90_yobi19
                Case "Yobi20" : ConfigDataGridSet = .M90_yobi20
                Case "Yobi21" : ConfigDataGridSet = .M90_yobi21
                Case "Yobi22" : ConfigDataGridSet = .M90_yobi22
                Case "Yobi23" : ConfigDataGridSet = .M90_yobi23
                Case "Yobi24" : ConfigDataGridSet = .M90_yobi24
                Case "Yobi25" : ConfigDataGridSet = .M90_yobi25
                Case "Yobi26" : ConfigDataGridSet = .M90_yobi26
                Case "Yobi27" : ConfigDataGridSet = .M90_yobi27
                Case "Yobi28" : ConfigDataGridSet = .M90_yobi28
                Case "Yobi29" : ConfigDataGridSet = .M90_yobi29
                Case "Yobi33" : ConfigDataGridSet = .M90_yobi33
                Case "Yobi34" : ConfigDataGridSet = .M90_yobi34
                Case "Yobi35" : ConfigDataGridSet = .M90_yobi35
                Case "Yobi45" : ConfigDataGridSet = .M90_yobi45
                Case "Yobi46" : ConfigDataGridSet = .M90_yobi46
            End Select
        End With

    End Function
    '****************************************************************************************
    '*　関数名　：　Public Proc_ReDisp
    '*　機能　　：　ReDisp処理
    '*　備考　　：　
    '****************************************************************************************
    Public Sub Proc_ReDisp(ByVal ListName As String,
                           ByVal DataPos As String,
                           ByVal NameConfig As ClassConfig.TYPE_Config(), ByVal NameConfig_Cnt As Integer, Optional ByVal InputYesNo As String = "")

        Set_ListName = ListName
        Set_DataPos = DataPos
        Set_InputYesNo = InputYesNo

        ' Replaces the configuration of an already-open form; the current zoom and form size are
        ' kept.
        wNameConfig = NameConfig      '停止選択設定value
        wNameConfig_Cnt = NameConfig_Cnt    '停止選択設定 項目数

        '再設定処理
        Frm_ReSet()
        ' Frm_ReSet ran without Frm_Resize, so only the title and label changed before the columns
        ' are rebuilt from the new configuration.
        Call MeisaiGrid_Init()
        Call MeisaiGrid_Disp()

    End Sub

End Class
