' Builds and fills the totals grid, drives the right-click menu on the detail grid, keeps an
' in-memory asset name master, and handles the form's close, export, print and refresh buttons.
' TotalGridView_Disp with "On" lays out columns from the form-level TotalCol_* arrays, then fills
' one row per total record by calling TotalGridView_Meisai. Other calls skip the layout and refill
' only. Choosing a menu item stores TargetArrangeCode and RowIndex in form fields, and the detail
' input form's close handler reads them back to redisplay that row. A refresh reloads data in this
' order: DevArrangeIn, MeisaiGrid_Disp, DataIn_Total, TotalGridView_Disp.
Imports DevClassLib


Partial Public Class FacilityAssets
    Inherits System.Windows.Forms.Form

    ''' <summary>
    '''   合計グリッド表示
    ''' </summary>
    ''' <param name="w_syori"></param>
    Private Sub TotalGridView_Disp(ByVal w_syori As String)

        ''初期設定
        If w_syori = "On" Then

            ''グリッド属性設定
            TotalGridView.Visible = False ''表示OFF
            ' Everything from here to the end of the If is layout work. It runs only when w_syori
            ' is "On". Any other value keeps the existing columns and only reloads the rows
            ' further down.
            TotalGridView.AllowUserToDeleteRows = False ''削除不可
            ' Columns are cleared before ColumnCount is set below, so the counts and indexes
            ' worked out from the TotalCol_* arrays start from an empty grid.
            TotalGridView.Columns.Clear() '列クリア
            TotalGridView.Rows.Clear() '行クリア
            TotalGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter ''見出し中央配置
            TotalGridView.RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True ''折り返し  
            TotalGridView.EnableHeadersVisualStyles = False ''見出し背景色使用
            ''  見出しに背景色を設定
            TotalGridView.ColumnHeadersDefaultCellStyle.BackColor = Color.FromName(wFacilityAssetsTotal(0).M90_yobi15)
            ''  通常行に背景色を設定
            TotalGridView.RowsDefaultCellStyle.BackColor = Color.FromName(wFacilityAssetsTotal(0).M90_yobi16)
            ''  交互の行に背景色を設定
            TotalGridView.AlternatingRowsDefaultCellStyle.BackColor = Color.FromName(wFacilityAssetsTotal(0).M90_yobi17)

            ''ヘッダー設定
            TotalGridView.ColumnCount = TotalGrid_Col + (TotalGrid_YokoCnt * TotalGrid_YokoG) ''列項目数

            ' Every header cell below is addressed as TotalCol_Pos minus 1, because the stored
            ' positions are 1-based and grid columns are 0-based.
            Dim j2 As Integer ''見出し生成用
            Dim w_Yoko As Integer ''横ずらし用
            Dim ColHead As String ''見出し名

            j2 = 1

            w_Yoko = 0
            '詰込 2010/11/25
            ColHead = ""
            Dim iLoopCnt As Integer
            ' The loop runs up to and including wFacilityAssetsTotal_Cnt, so that count is the
            ' last index of the TotalCol_* arrays, not their length. Columns whose use flag is not
            ' 1 are skipped and keep their default header and width.
            For iLoopCnt = 0 To wFacilityAssetsTotal_Cnt
                If TotalCol_Use(iLoopCnt) = 1 Then
                    ' Columns after FrozenCol + 1 form a repeated horizontal group. Each one is
                    ' written 9 times, moving right by TotalGrid_YokoG each time. For example,
                    ' with position 6 and a step of 2, the columns are 5, 7, 9 and so on up to 21.
                    If iLoopCnt > FrozenCol + 1 Then
                        w_Yoko = 0
                        ' A title of "*" means the header is built, not taken from the title. On
                        ' the first tab the prefix is "種別SUB"; on other tabs it is the caption of
                        ' the selected total tab. The prefix gets a full-width copy of the counter
                        ' 1 to 9, as in "種別SUB１".
                        If TotalCol_Ttl(iLoopCnt) = "*" Then
                            For j2 = 1 To 9

                                If TabControlTotal_SelIdx = 0 Then
                                    ColHead = "種別SUB"
                                Else
                                    ColHead = TabControl_T.TabPages.Item(TabControlTotal_SelIdx).Text
                                End If

                                TotalGridView.Columns(TotalCol_Pos(iLoopCnt) + w_Yoko - 1).HeaderText = ColHead & StrConv((j2), vbWide)

                                ' Width is the configured width scaled by the form's percentage.
                                ' For example, a width of 80 with r_scale "125" gives CInt(80 *
                                ' 1.25) = 100 pixels.
                                TotalGridView.Columns(TotalCol_Pos(iLoopCnt) + w_Yoko - 1).Width = CInt(TotalCol_wid(iLoopCnt) * (Val(r_scale) / 100)) ''列幅
                                '見出し位置
                                '左
                                ' 21/01/02 1:左 2:中央 16:左 32:中央 64:右 128:上 256:下 512:上 1024:下
                                '右
                                ' 21/01/02 1:左 4:右 8:中央 16:左 32:中央 64:右
                                '上下
                                ' 21/01/02 128:上 256:下 512:上 1024:下 2048:上下   

                                '21/01/02
                                Select Case TotalCol_Arrangement(iLoopCnt)
                                    ' Alignment codes: 16 is left, 32 is center and 64 is right.
                                    ' Any other value, including the 1, 2, 4 and 8 listed in the
                                    ' notes above, falls to Case Else and is centered.
                                    Case 16 '左詰め
                                        TotalGridView.Columns(TotalCol_Pos(iLoopCnt) + w_Yoko - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    Case 32 '中央
                                        TotalGridView.Columns(TotalCol_Pos(iLoopCnt) + w_Yoko - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    Case 64 '右詰
                                        TotalGridView.Columns(TotalCol_Pos(iLoopCnt) + w_Yoko - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                    Case Else
                                        TotalGridView.Columns(TotalCol_Pos(iLoopCnt) + w_Yoko - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                        '0,1など不正
                                End Select

                                ' The step moves the write position to the next copy of this group
                                ' column. Because the offset is reset to 0 for each source column,
                                ' every group column starts from its own stored position.
                                w_Yoko = w_Yoko + TotalGrid_YokoG
                            Next
                        Else
                            ' Same 9-step layout as above, except every copy keeps the configured
                            ' title unchanged.
                            For j2 = 1 To 9
                                TotalGridView.Columns(TotalCol_Pos(iLoopCnt) + w_Yoko - 1).Width = CInt(TotalCol_wid(iLoopCnt) * (Val(r_scale) / 100)) ''列幅
                                TotalGridView.Columns(TotalCol_Pos(iLoopCnt) + w_Yoko - 1).HeaderText = TotalCol_Ttl(iLoopCnt)
                                '見出し位置
                                '左
                                ' 21/01/02 1:左 2:中央 16:左 32:中央 64:右 128:上 256:下 512:上 1024:下
                                '右
                                ' 21/01/02 1:左 4:右 8:中央 16:左 32:中央 64:右
                                '上下
                                ' 21/01/02 128:上 256:下 512:上 1024:下 2048:上下
                                '21/01/02
                                Select Case TotalCol_Arrangement(iLoopCnt)
                                    Case 16 '左詰め
                                        TotalGridView.Columns(TotalCol_Pos(iLoopCnt) + w_Yoko - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    Case 32 '中央
                                        TotalGridView.Columns(TotalCol_Pos(iLoopCnt) + w_Yoko - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    Case 64 '右詰
                                        TotalGridView.Columns(TotalCol_Pos(iLoopCnt) + w_Yoko - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                    Case Else
                                        TotalGridView.Columns(TotalCol_Pos(iLoopCnt) + w_Yoko - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                        '0,1など不正
                                End Select

                                w_Yoko = w_Yoko + TotalGrid_YokoG
                            Next
                        End If
                    Else
                        ' Columns up to FrozenCol + 1 appear once, at their stored position. They
                        ' are laid out with the same width scaling and alignment codes.
                        TotalGridView.Columns(TotalCol_Pos(iLoopCnt) - 1).Width = CInt(TotalCol_wid(iLoopCnt) * (Val(r_scale) / 100)) ''列幅
                        TotalGridView.Columns(TotalCol_Pos(iLoopCnt) - 1).HeaderText = TotalCol_Ttl(iLoopCnt)
                        '見出し位置
                        '左
                        ' 21/01/02 1:左 2:中央 16:左 32:中央 64:右 128:上 256:下 512:上 1024:下
                        '右
                        ' 21/01/02 1:左 4:右 8:中央 16:左 32:中央 64:右
                        '上下
                        ' 21/01/02 128:上 256:下 512:上 1024:下 2048:上下
                        Select Case TotalCol_Arrangement(iLoopCnt)
                            Case 16 '左詰め
                                TotalGridView.Columns(TotalCol_Pos(iLoopCnt) - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            Case 32 '中央
                                TotalGridView.Columns(TotalCol_Pos(iLoopCnt) - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                            Case 64 '右詰
                                TotalGridView.Columns(TotalCol_Pos(iLoopCnt) - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                            Case Else
                                TotalGridView.Columns(TotalCol_Pos(iLoopCnt) - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                '0,1など不正
                        End Select
                    End If
                End If
            Next

            ''フォント設定
            TotalGridView.Font = New System.Drawing.Font(MeisaiGrid_FontName, CSng(System.Convert.ToDouble(MeisaiGrid_FontSize) * (Val(r_scale) / 100)))

            ' Row editing is locked after the columns exist. Users can resize rows and select
            ' several of them, but cannot add or delete rows.
            TotalGridView.AllowUserToDeleteRows = False ''削除不可
            TotalGridView.AllowUserToAddRows = False '' 編集可能時True(false=行追加不可)
            TotalGridView.AllowUserToResizeRows = True ''大きさ可変
            TotalGridView.MultiSelect = True

            ''固定列設定
            TotalGridView.Columns(FrozenCol).Frozen = True ''列固定

            ''横スクロールバー設定
            HScrollBar1.Maximum = TotalGridView.ColumnCount - 1

            ''列幅初期値設定
            TotalGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect ''行全体を選択

        End If

        ' A large temporary row count ensures Rows(iRow) exists while filling. The real count is
        ' set once filling is done.
        TotalGridView.RowCount = 9999 ''仮行数
        Dim iRow As Integer
        Dim i As Integer

        iRow = 0

        ' With no configured columns, no data rows are written and the grid ends up with zero
        ' rows.
        If TotalGrid_Col > 0 Then ''項目設定がある場合

            ''データを読み込んでセットする

            For i = 0 To TotalType(TabControlTotal_SelIdx).TotalDataCnt
                ' Row height is scaled by the same r_scale percentage as widths and font. For
                ' example, a height of 20 at "150" gives 30.
                TotalGridView.Rows(iRow).Height = CInt(TotalGrid_RowHeight * (Val(r_scale) / 100))
                ' Grid row iRow is filled from total record i of the currently selected total tab.
                ' The two indexes stay equal because each step advances both.
                Call TotalGridView_Meisai(iRow, i)
                iRow = iRow + 1
            Next

        End If

        ' This cuts the grid back to exactly the rows that were filled. For example, TotalDataCnt
        ' 4 (indexes 0 to 4) leaves 5 rows.
        TotalGridView.RowCount = iRow '県まで行数

        ''ﾃﾞ-ﾀをセットしたら先頭行にスクロール
        ''から行の場合は処理しない 2013/04/17
        If TotalGridView.RowCount > 0 Then
            ' Guarded by the row count because row index 0 does not exist in an empty grid.
            TotalGridView.FirstDisplayedScrollingRowIndex = 0
        End If

        If w_syori = "On" Then
            TotalGridView.Visible = True ''表示ON

            ' The row header is hidden based on the detail grid's column setting (MeisaiGrid_Col),
            ' not the totals grid's.
            If MeisaiGrid_Col = 0 Then
                ''レイアウト情報がない場合行ヘッダーは消す
                TotalGridView.RowHeadersVisible = False ''ヘッターを非表示
            End If
        End If

        TotalGridView.DefaultCellStyle.WrapMode = DataGridViewTriState.True ''折り返し設定
        ' Clearing the current cell leaves no row highlighted after a refill.
        TotalGridView.CurrentCell = Nothing

        '2015/06/05 データ無しでメッセージ表示を追加
        If TotalGridView.RowCount = 0 Then
            ' The empty-data message appears on every call that ends with zero rows, whether or
            ' not the layout was rebuilt.
            MsgBox("表示データがありません。", MsgBoxStyle.OkOnly, "データ")
        End If

    End Sub

    ''' <summary>
    ''' 合計グリッドの明細を出力する
    ''' </summary>
    ''' <param name="iRow">出力する行</param>
    ''' <param name="iPos">設定する位置</param>
    ''' <remarks></remarks>
    Private Sub TotalGridView_Meisai(ByVal iRow As Integer, ByVal iPos As Integer)

        Dim i As Integer

        ' The early return covers grid rows beyond the first dimension of the per-row total
        ' arrays. Without it, the Meisai_SuryouKei and Meisai_KingakuKei lookups below would go
        ' out of range.
        If iRow >= Meisai_SuryouKei.GetLength(0) Then Exit Sub

        Dim cCom As New ClassCommon
        Dim cAnalysis As New ClassDevArrange

        ' Col_Pos comes from TotalCol_Pos and is 1-based, so every cell write subtracts 1.
        Dim Col_Pos As Integer ''位置
        Dim Col_Val As String ''項目名
        Dim iMeisaiCol As Integer '' 詳細データの列
        Dim i_Yoko As Integer '横ｶｳﾝﾄ用
        Dim Dev_Suryou() As Decimal

        i_Yoko = 0

        Dev_Suryou = Nothing
        ' Dev_Suryou is only allocated here and never assigned.
        ReDim Dev_Suryou(10)

        ' Each used column is filled according to its value key (TotalCol_Val), not its header
        ' title. Keys that match none of the cases leave the cell empty.
        For i = 0 To wFacilityAssetsTotal_Cnt ''列数分

            If TotalCol_Use(i) = 1 Then

                Col_Pos = TotalCol_Pos(i)
                Col_Val = TotalCol_Val(i)

                ' The record is taken from the tab index held in TabControlTotal_SelIdx, which is
                ' the same index TotalGridView_Disp used to size the loop.
                With TotalType(TabControlTotal_SelIdx).TotalData(iPos)
                    Select Case Col_Val

                        Case "種別"
                            TotalGridView.Item(Col_Pos - 1, iRow).Value = .DeviceType

                        Case "種別SUB"
                            TotalGridView.Item(Col_Pos - 1, iRow).Value = .DeviceSubtype

                        Case "端末種別名"
                            TotalGridView.Item(Col_Pos - 1, iRow).Value = .DeviceName
                        Case "台数"
                            ' The arrangement code doubles as a number-format selector. 88 and 99
                            ' pick COBOL-style picture strings that differ only in their last
                            ' character. Any other code writes the raw Decimal.
                            Select Case TotalCol_Arrangement(i)
                                Case 88 'ZZZ,ZZZ
                                    ' The quantity and amount totals for a single column are read
                                    ' at a fixed second index, Col_Ip, not at a group offset.
                                    TotalGridView.Item(Col_Pos - 1, iRow).Value = cCom.Cobol_Format(Meisai_SuryouKei(iRow, Col_Ip), "ZZZ,ZZZ")
                                Case 99 'ZZZ,ZZ9
                                    TotalGridView.Item(Col_Pos - 1, iRow).Value = cCom.Cobol_Format(Meisai_SuryouKei(iRow, Col_Ip), "ZZZ,ZZ9")
                                Case Else
                                    TotalGridView.Item(Col_Pos - 1, iRow).Value = Meisai_SuryouKei(iRow, Col_Ip)
                            End Select

                        Case "金額"
                            '21/01/21
                            Select Case TotalCol_Arrangement(i)
                                Case 88 'ZZ,ZZZ,ZZZ
                                    TotalGridView.Item(Col_Pos - 1, iRow).Value = cCom.Cobol_Format(Meisai_KingakuKei(iRow, Col_Ip), "ZZ,ZZZ,ZZZ")
                                Case 99
                                    TotalGridView.Item(Col_Pos - 1, iRow).Value = cCom.Cobol_Format(Meisai_KingakuKei(iRow, Col_Ip), "ZZ,ZZZ,ZZ9")
                                Case Else
                                    TotalGridView.Item(Col_Pos - 1, iRow).Value = Meisai_KingakuKei(iRow, Col_Ip)
                            End Select


                        Case "明細名称"

                            i_Yoko = 0

                            'ENG-1904 ADD 2018.04.4
                            For iMeisaiCol = 0 To TotalGrid_YokoCnt
                                Try
                                    ' The exception handler swallows any error, such as a
                                    ' DetailName array shorter than the group count. The cell is
                                    ' then left unset and the loop goes on.
                                    TotalGridView.Item(Col_Pos + i_Yoko - 1, iRow).Value = Trim(.DetailName(iMeisaiCol))
                                Catch ex As Exception
                                End Try
                                ' The offset advances outside the Try, so each slot keeps its own
                                ' column even when a write fails.
                                i_Yoko = i_Yoko + TotalGrid_YokoG
                            Next

                        Case "明細台数"
                            i_Yoko = 0
                            ' Group quantities are indexed by slot number in the second dimension
                            ' of Meisai_SuryouKei, while cells are placed at Col_Pos plus the slot
                            ' times the step.
                            For iMeisaiCol = 0 To TotalGrid_YokoCnt
                                Try
                                    Select Case TotalCol_Arrangement(i)
                                        Case 88 'ZZZ,ZZZ
                                            TotalGridView.Item(Col_Pos + i_Yoko - 1, iRow).Value = cCom.Cobol_Format(Meisai_SuryouKei(iRow, iMeisaiCol), "ZZZ,ZZZ")
                                        Case 99 'ZZZ,ZZ9
                                            TotalGridView.Item(Col_Pos + i_Yoko - 1, iRow).Value = cCom.Cobol_Format(Meisai_SuryouKei(iRow, iMeisaiCol), "ZZZ,ZZ9")
                                        Case Else
                                            TotalGridView.Item(Col_Pos + i_Yoko - 1, iRow).Value = Meisai_SuryouKei(iRow, iMeisaiCol)
                                    End Select
                                    ' Here the offset advance sits inside the Try. A write that
                                    ' throws leaves i_Yoko unchanged, so the next slot is written
                                    ' to the same column.
                                    i_Yoko = i_Yoko + TotalGrid_YokoG
                                Catch ex As Exception
                                End Try
                            Next

                        Case "明細金額"
                            i_Yoko = 0
                            ' Same layout as the group quantities, using amount pictures with one
                            ' more digit group.
                            For iMeisaiCol = 0 To TotalGrid_YokoCnt
                                Try
                                    '21/01/20
                                    Select Case TotalCol_Arrangement(i)
                                        Case 88 'ZZZ,ZZZ
                                            TotalGridView.Item(Col_Pos + i_Yoko - 1, iRow).Value = cCom.Cobol_Format(Meisai_KingakuKei(iRow, iMeisaiCol), "ZZ,ZZZ,ZZZ")
                                        Case 99 'ZZZ,ZZ9
                                            TotalGridView.Item(Col_Pos + i_Yoko - 1, iRow).Value = cCom.Cobol_Format(Meisai_KingakuKei(iRow, iMeisaiCol), "ZZ,ZZZ,ZZ9")
                                        Case Else
                                            TotalGridView.Item(Col_Pos + i_Yoko - 1, iRow).Value = Meisai_KingakuKei(iRow, iMeisaiCol)
                                    End Select

                                    i_Yoko = i_Yoko + TotalGrid_YokoG
                                Catch ex As Exception
                                End Try
                            Next
                    End Select
                End With

            End If
        Next

        ' Only cCom is released here. cAnalysis is created above but not used in this method.
        cCom = Nothing
    End Sub

    ''' <summary>
    '''   詳細入力処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MeisaiGridView_CellMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles MeisaiGridView.CellMouseClick
        ' The menu opens only for a right-click on a real cell, where both indexes are 0 or more,
        ' and only while the print grid is hidden. Header clicks and clicks during print preview
        ' are ignored.
        If e.Button = System.Windows.Forms.MouseButtons.Right AndAlso PrintGridView.Visible = False AndAlso (e.RowIndex >= 0 And e.ColumnIndex >= 0) Then
            ' With MultiSelect, this adds the clicked row to any existing selection, so a
            ' right-click can leave several rows selected.
            MeisaiGridView.Rows.Item(e.RowIndex).Selected = True

            ' The cursor position is read at click time so the menu appears where the user
            ' clicked.
            Dim pos As Point = Cursor.Position
            Dim checkedCnt As Integer = 0
            Dim checkedRow As DataGridViewRow

            ' The loop only counts the selected rows. Any count above 1 disables the five
            ' single-row actions.
            For Each checkedRow In MeisaiGridView.SelectedRows
                checkedCnt = checkedCnt + 1
            Next

            If checkedCnt > 1 Then
                詳細入力ToolStripMenuItem.Enabled = False
                フロア図面ToolStripMenuItem.Enabled = False
                接続機器ToolStripMenuItem.Enabled = False  '2014/07/03
                補充処理ToolStripMenuItem.Enabled = False  '2014/07/03
                廃棄処理ToolStripMenuItem.Enabled = False  '2014/07/03
            Else
                詳細入力ToolStripMenuItem.Enabled = True
                フロア図面ToolStripMenuItem.Enabled = True
                接続機器ToolStripMenuItem.Enabled = True  '2014/07/03
                補充処理ToolStripMenuItem.Enabled = True  '2014/07/03
                廃棄処理ToolStripMenuItem.Enabled = True  '2014/07/03
            End If

            'ContextMenuStrip1の表示
            ContextMenuStrip1.Show(pos)
        End If

    End Sub

    ''' <summary>
    '''   明細タイトル行クリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MeisaiGridView_ColumnHeaderCellChanged(sender As Object, e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles MeisaiGridView.ColumnHeaderCellChanged

    End Sub

    Private Sub MeisaiGridView_ColumnHeaderMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs)

        Me.MeisaiGridView.CurrentCell = Nothing

    End Sub

    ''' <summary>
    '''   行編集（行番号追加）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MeisaiGridView_RowPostPaint1(sender As Object, e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles MeisaiGridView.RowPostPaint

        ' Right-aligned text, vertically centered, inside a rectangle 4 pixels narrower than the
        ' row header, so the number sits just inside the header's right edge.
        Dim formatFlags As TextFormatFlags = TextFormatFlags.Right Or TextFormatFlags.VerticalCenter
        Dim drawR As New Rectangle(e.RowBounds.Location.X, _
                        e.RowBounds.Location.Y, _
                        MeisaiGridView.RowHeadersWidth - 4, _
                        e.RowBounds.Height)

        ' Rows are numbered from 1, so grid index 0 is drawn as "1". The row's own inherited font
        ' and color are used.
        TextRenderer.DrawText(e.Graphics, _
                       (e.RowIndex + 1).ToString(), _
                       e.InheritedRowStyle.Font, _
                       drawR, _
                       e.InheritedRowStyle.ForeColor, _
                       formatFlags)

    End Sub

    ''' <summary>
    '''   右クリック一覧時作動処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ContextMenuStrip1_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        ' The menu is hidden before any child form opens, so it does not stay on screen above the
        ' new window.
        ContextMenuStrip1.Visible = False

        Dim CExcel As New ClassExcel

        'チェックボックスがオンになっている行に処理を行う
        RowIndex = -1
        TargetArrangeCode = ""
        Devicechange = ""

        ' Runs once for each selected row. Because multi-row selection disables the single-row
        ' items, these branches normally run for one row.
        For Each row As DataGridViewRow In MeisaiGridView.SelectedRows
            '処理の内容
            RowIndex = row.Index
            ' Column MeisaiGrid_Col of the detail grid holds an index into wDevArrange. That index
            ' gives the arrangement code and the device code passed to the child forms.
            TargetArrangeCode = wDevArrange(CInt(MeisaiGridView.Item(MeisaiGrid_Col, RowIndex).Value)).M01_ArrangeCode
            Devicechange = Get_Devicechange(wDevArrange(CInt(MeisaiGridView.Item(MeisaiGrid_Col, RowIndex).Value)).M01_DeviceCode)
            Select Case e.ClickedItem.Text
                Case "詳細入力"


                    ' Any existing detail input form is closed and disposed first, so only one
                    ' instance is open at a time.
                    If cDetailInput IsNot Nothing Then
                        cDetailInput.Close()
                        cDetailInput.Dispose()

                    End If

                    cDetailInput = New DetailInput
                    cDetailInput.TargetDevice = TargetArrangeCode
                    cDetailInput.Show()
                    ' The handler is attached after Show. On close it redisplays the row saved in
                    ' TargetArrangeCode and RowIndex, so those fields must not change while the
                    ' form is open.
                    AddHandler cDetailInput.FormClosed, AddressOf DetailInput_Pf_Close_Click

                Case "フロア図面"
                    ''2010.03.29 フロア図メニューを閉じる
                    If cDevArrangeFloorCircle IsNot Nothing Then
                        ' The floor form's own close button is clicked first. The reference is
                        ' checked again before Close and Dispose.
                        cDevArrangeFloorCircle.Pf_Close.PerformClick()
                        If cDevArrangeFloorCircle IsNot Nothing Then
                            cDevArrangeFloorCircle.Close()
                            cDevArrangeFloorCircle.Dispose()
                        End If
                    End If
                    ' 新規作成時
                    cDevArrangeFloorCircle = New DevArrangeFloorCircle(TargetArrangeCode, Devicechange, "", "", "")
                    AddHandler cDevArrangeFloorCircle.FormClosed, AddressOf DevArrangeFloor_Pf_Close_Click
                    Try
                        'リリース前に表示されない不具合対応　ADD START 2019.08.02
                        cDevArrangeFloorCircle.TopMost = True
                        cDevArrangeFloorCircle.Show()
                        cDevArrangeFloorCircle.TopMost = False
                        'リリース前に表示されない不具合対応　ADD END   2019.08.02
                    Catch ex As Exception

                    End Try

                    ''2014/07/03 接続機器 start>>
                Case "接続機器"
                    ' Connected device, replenish and scrap each keep a single instance. Each is
                    ' opened with the caller name "FacilityAssets" and the selected arrangement
                    ' code.
                    If cMeDevSetting IsNot Nothing Then
                        cMeDevSetting.Close()
                        cMeDevSetting.Dispose()
                    End If
                    cMeDevSetting = New MeDevSetting("FacilityAssets", TargetArrangeCode, "", "")
                    cMeDevSetting.Show()
                    ''2014/07/03 <<end 接続機器

                    ''2014/07/03 補充処理 start>>
                Case "補充処理"
                    If cMeReplenish IsNot Nothing Then
                        cMeReplenish.Close()
                        cMeReplenish.Dispose()
                    End If
                    cMeReplenish = New MeReplenish("FacilityAssets", TargetArrangeCode, "", "")
                    cMeReplenish.Show()
                    ''2014/07/03 <<end 補充処理

                    ''2014/07/03 廃棄処理 start>>
                Case "廃棄処理"
                    If cMeScrap IsNot Nothing Then
                        cMeScrap.Close()
                        cMeScrap.Dispose()
                    End If
                    cMeScrap = New MeScrap("FacilityAssets", TargetArrangeCode, "", "")
                    cMeScrap.Show()
                    ''2014/07/03 廃棄処理 end<<

            End Select
        Next

    End Sub

    ''' <summary>
    '''   資産名称マスタ取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetAssetNameMaster()

        ' Loads name division "S01" into AssetNameMaster and rebuilds the array one entry at a
        ' time.
        Dim cName As New ClassName

        Try
            cName.KeyD_Name.M09_namedivision = "S01"
            cName.NameSelect(12)

            Dim iCnt As Integer
            ' The loop runs through GetName_Cnt inclusive, so that value is treated as the last
            ' index. ReDim Preserve grows the array by one slot on each pass.
            For iCnt = 0 To cName.GetName_Cnt()
                Dim wName As ClassName.TYPE_Name = cName.Get_Back_Name(CShort(iCnt))

                ReDim Preserve AssetNameMaster(iCnt)
                AssetNameMaster(iCnt).AssetNameCode = wName.M09_namecode.Trim()
                AssetNameMaster(iCnt).AssetName = wName.M09_namename.Trim()
                ' Val turns a non-numeric short name into 0 and CInt rounds any fraction, so a
                ' blank price field becomes a unit price of 0.
                AssetNameMaster(iCnt).UnitPrice = CInt(Val(wName.M09_shortname2))
                AssetNameMaster(iCnt).CategoryName = wName.M09_linkdivision1.Trim()

                wName = Nothing
            Next
        Catch ex As Exception
            ''マスタが取得できない場合
            ReDim AssetNameMaster(0)
            ' On any failure, the master becomes a single placeholder with an empty code.
            ' GetAssetName returns "" for a blank code before searching, so this placeholder can
            ' never be matched.
            AssetNameMaster(0).AssetNameCode = ""
            AssetNameMaster(0).AssetName = "(マスタ無し)"
        End Try

    End Sub

    ''' <summary>
    '''   資産名称取得
    ''' </summary>
    ''' <param name="code">資産名称コード</param>
    ''' <param name="mode">取得項目</param>
    ''' <param name="UnitPrice">単価</param>
    ''' <param name="CategoryName">分類名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetAssetName(ByVal code As String, Optional ByVal mode As String = "AssetName", Optional ByRef UnitPrice As String = "", Optional ByRef CategoryName As String = "") As String

        ' The input is trimmed, and the stored codes were trimmed at load time, so padding on
        ' either side does not prevent a match.
        Dim wCode As String = code.Trim()

        If wCode = "" Then
            Return ""
        Else
            Dim wResult As String = ""
            Dim iCnt As Integer

            ' The scan checks every entry and does not stop at the first match. With duplicate
            ' codes, the last matching entry supplies the result.
            For iCnt = 0 To AssetNameMaster.Length - 1
                If wCode = AssetNameMaster(iCnt).AssetNameCode Then
                    Select Case mode
                        Case "AssetName"
                            wResult = AssetNameMaster(iCnt).AssetName
                        Case "UnitPrice"
                            wResult = CStr(AssetNameMaster(iCnt).UnitPrice)
                        Case "CategoryName"
                            wResult = AssetNameMaster(iCnt).CategoryName
                        ' Any other mode returns the name and also fills both ByRef outputs. When
                        ' there is no match, the result is "" and both outputs keep the values the
                        ' caller passed in.
                        Case Else
                            wResult = AssetNameMaster(iCnt).AssetName
                            UnitPrice = CStr(AssetNameMaster(iCnt).UnitPrice)
                            CategoryName = AssetNameMaster(iCnt).CategoryName
                    End Select
                End If
            Next

            Return wResult
        End If

    End Function

    ''' <summary>
    ''' Runs when the detail input form opened from the context menu closes.
    ''' </summary>
    Private Sub DetailInput_Pf_Close_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)

        Dim DetailInput As DetailInput

        DetailInput = CType(sender, DetailInput)

        ' The main form is re-enabled here, which lets the caller disable it while the child form
        ' is open.
        Me.Enabled = True

        DetailInput.Dispose()

        ' The row is redisplayed with the arrangement code and grid row saved when the menu item
        ' was chosen.
        DevArrangeReDisp(TargetArrangeCode, RowIndex)

    End Sub

    Private Sub DevArrangeFloor_Pf_Close_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)

        Me.Enabled = True

    End Sub

    Private Sub Pf_Close_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pf_Close.Click

        ' Clearing Owner first lets this form close on its own, independent of its owner.
        Me.Owner = Nothing
        If DevArrangeTreeViewInstance IsNot Nothing Then

            DevArrangeTreeViewInstance.Local_Unload()

        End If

        '配置区分一覧の保存
        Dim Targetfile As String

        ' The saved display-type setting is written as the value followed by "|", and the scale
        ' and window title are joined the same way. All_UNload persists these before the form
        ' closes.
        Targetfile = CStr(Set_DispType) & "|"

        '2016/2/17 保存の仕方 メニューごとに変更
        Dim cDevClassLib As New ClassCommon
        cDevClassLib.All_UNload(Me, r_scale & "|" & Me.Text, "", "", 0, 0, 0, 0, 0, 0, Targetfile)

        Me.Close()

        ' The shared instance reference is cleared after Close, so the next open creates a new
        ' form. The filter form is then unloaded and released as well.
        cFacilityAsset = Nothing

        If cDevArrangeFilter IsNot Nothing Then
            cDevArrangeFilter.Local_Unload()
            cDevArrangeFilter.Close()
            cDevArrangeFilter = Nothing
        End If


    End Sub

    Private Sub Pf_Cnt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pf_Cnt.Click

        ' xls情報(フォントサイズ変更で再出力の為)
        wDataGridView = Me.TotalGridView
        Dim CExcel As New ClassExcel
        ''2014/07/18 ヘッダーの変更 start>>
        Dim HeaderString As String
        ' The export header is the selected tab's caption in full-width angle brackets. It is read
        ' from TabControl_T.SelectedIndex, not from TabControlTotal_SelIdx.
        HeaderString = "＜" & TabControl_T.TabPages.Item(TabControl_T.SelectedIndex).Text & "＞"
        CExcel.Excel_Print("FacilityAssetsCnt", "XslPath", TotalGrid_FontName, TotalGrid_FontSize, "", "", wDataGridView, 2, 1, "", "1", 0, 0, 0, Nothing, 0, "", HeaderString, MeiSleepTime, MeiDspCount, 1, 1, Nothing)
        ''2014/07/18 ヘッダーの変更 <<end

    End Sub

    Private Sub Pf_Meisai_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pf_Meisai.Click

        ' The device filter text and tab index are saved before the print preview overwrites the
        ' screen state.
        wkDeviceChangeText = Cmb_DeviceChange.Text  ''入力した項目を一旦待避
        wkTabIndex = TabControl.SelectedIndex

        ''''印刷処理
        wkDispType = Check_Syousai.Checked
        ' The original state of the detail checkbox is kept in wkDispType before the checkbox is
        ' forced on for printing.
        If wkDispType = False Then
            Check_Syousai.Checked = True  ''第２図を表示
        End If

        Call Control_Enable(False) ''メニュー選択禁止
        ' The print filter combo is disabled while its text is copied from the main filter, then
        ' enabled again.
        Cmb_PrintDeviceChange.Enabled = False
        Cmb_PrintDeviceChange.Text = Cmb_DeviceChange.Text
        Cmb_PrintDeviceChange.Enabled = True

        ' The print grid layout is built only on the first preview. PLoad_sw then becomes "On",
        ' and later previews only refill rows.
        If PLoad_sw = "Off" Then
            Call PrintGrid_Disp("On")
            PLoad_sw = "On"
        Else
            Call PrintGrid_Disp("")
        End If

        Panel_Print.Visible = True

        Pf_Print.Focus()

    End Sub

    Private Sub Pf_ReDisp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pf_ReDisp.Click

        Cursor.Current = Cursors.WaitCursor

        ' Order matters: data is reloaded first, then the detail grid is rebuilt, totals are
        ' recomputed, and finally the totals grid layout is rebuilt from those totals.
        Call DevArrangeIn()     ''データを再取得
        Call MeisaiGrid_Disp("On")
        Call DataIn_Total()
        Call TotalGridView_Disp("On")

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub MeisaiGridView_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
    End Sub


End Class
