''' <summary>
''' Shows a help window that lists manual entries by category and can open a PDF manual or an Excel
''' help workbook. Each of four buttons picks a category. Set_TabCont then builds one tab per
''' sub-category, read through DevClassLib.ClassName with division K08, and stores the category in
''' R_linkdivision. MeisaiGrid_Disp fills a three-column grid for a code made of the category digit
''' followed by the tab position. Double-clicking a non-blank manual cell passes its text to
''' Help_PDF, which builds a path from two configured folders and starts it as a process. The form's
''' Name is saved at load, cleared in MeisaiGrid_Set and restored in Pf_Close_Click before
''' unloading.
''' </summary>
Public Class DevHelp

    Dim lobjrs As New ADODB.Recordset

    ''' <summary>
    ''' Late-bound Excel COM references are kept at class level so that Help_Excel's Finally block
    ''' can release whichever of them were created before a failure.
    ''' </summary>
    Dim objExcel As Object = Nothing                    'MS Excel
    Dim objWorkBooks As Object = Nothing                'ワークブック
    Dim objWorkBook As Object = Nothing                 'ワークブック
    Dim objIconSheet As Object = Nothing               'ワークシート
    Dim objDrawSheet As Object = Nothing               'ワークシート
    Dim objSheet As Object = Nothing               'ワークシート
    Dim objRange As Object = Nothing               'レンジ
    Dim objShape As Object = Nothing               '図形オートシェイプオブジェクト
    Dim objShapes As Object = Nothing               '図形オートシェイプの集合クラス

    Dim Set_DepartCode As String        '所属
    Dim Set_RoomCode As String        '設置場所
    Dim Set_RoomName As String        '設置場所 Dispname
    Dim Set_Configname As String        'ルーム配置図 Configname

    ''' <summary>
    ''' Holds the form's Name from Load. MeisaiGrid_Set sets Name to Nothing, and Pf_Close_Click
    ''' writes this value back before unloading.
    ''' </summary>
    Dim Me_NameSet As String        'My Name Save

    ''' <summary>
    ''' Category digit ("1" to "4") last passed to Set_TabCont. The tab-change handler puts it in
    ''' front of the tab position to form the detail code.
    ''' </summary>
    Dim R_linkdivision As String
    Dim R_linkdivision2 As String

    Dim Row_Num() As Integer
    Dim Row_Pos() As Integer
    Dim Row_Use() As Integer       '非表示=-1　通常=0　単位表示=3
    Dim Row_Ttl() As String
    Dim Row_Val() As String
    Dim Row_Wid() As Integer
    Dim Row_InputYesNo() As Integer
    Dim Row_inputEnter() As Integer
    Dim Row_inputMode() As Integer

    ''' <summary>
    ''' Column count applied to the grid by MeisaiGrid_Set. The widths, alignments and headers there
    ''' are set by fixed indexes 0 to 2, so changing this value needs those lines changed too.
    ''' </summary>
    Dim Grid_Col As Integer = 3        '最大カラム数
    Dim Grid_Items As Integer
    Dim Grid_RowHeight As Integer
    Dim Grid_FontName As String
    Dim Grid_FontSize As Decimal
    ''' <summary>
    ''' Read once when the form object is constructed, so a later change of screen size is not seen.
    ''' Load and Frm_InitialConfig clamp the window to these bounds.
    ''' </summary>
    Dim Sagyou_heigth As Integer = Screen.PrimaryScreen.WorkingArea.Height()    '作業領域の高さ取得
    Dim Sagyou_width As Integer = Screen.PrimaryScreen.WorkingArea.Width()    '作業領域の幅取得

    Private Sub DevHelp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cCom As New DevClassLib.ClassCommon

        Me.Visible = False

        Me.ControlBox = False
        Me.Text = "HELP"

        '****** 共通 ******
        cCom.All_load(Me, TextBox1, "", "", "", "", 0, 0, 0, 0, 0, 0, "")

        ' Must run before MeisaiGrid_Set clears Me.Name, otherwise Pf_Close_Click would restore
        ' Nothing.
        Me_NameSet = Me.Name        'My Name Save

        ' Top and Left both being -1 is treated as no stored position. The window is then placed
        ' so it overlaps the bottom 40 pixels of cMenu, 2 pixels from the left edge.
        If Me.Top = -1 And Me.Left = -1 Then        '左上座標
            Me.Top = cMenu.Top + cMenu.Height - 40
            Me.Left = 2
        End If

        ' An over-wide window ends up 2 pixels narrower than the working area. An over-tall
        ' window's height is cut to the space below its own Top.
        If Me.Width > Sagyou_width Then Me.Width = Sagyou_width - 2
        If Me.Height > Sagyou_heigth Then Me.Height = Sagyou_heigth - Me.Top

        '****** フォーム初期設定 ******
        Call Frm_InitialConfig()

        '****** データグリッド(明細)項目定義 ******
        Call MeisaiGrid_Set()

        ' Loads the category 1 tabs and shows detail code "11" directly, matching the first tab,
        ' so the grid is filled whether or not a tab-change event has fired.
        Call Set_TabCont("1")                         'チャンクカテゴリー設定
        Call MeisaiGrid_Disp("11")                        '明細データグリッド

    End Sub

    ''' <summary>
    ''' Redoes the layout only when the user finishes resizing, not on every intermediate size.
    ''' </summary>
    Private Sub Me_ResizeEnd(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        Cursor.Current = Cursors.WaitCursor
        Call Frm_InitialConfig()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Enforces a 780 x 600 minimum first and then clamps to the screen, so on a small working area
    ''' the screen limit wins. Example: Top 100, Height 900 and working height 1000 give 100 + 900
    ''' &gt;= 1000, so Height becomes 1000 - 100 - 20 = 880.
    ''' </summary>
    Private Sub Frm_InitialConfig()

        If Me.Height < 600 Then Me.Height = 600
        If Me.Width < 780 Then Me.Width = 780

        If Me.Width > Sagyou_width Then Me.Width = Sagyou_width - 2

        If (Me.Top + Me.Height >= Sagyou_heigth) Then Me.Height = Sagyou_heigth - Me.Top - 20

        ' The grid fills the form with a 30-pixel right margin and a 50-pixel bottom margin, and
        ' the tab strip takes the grid's width. Close is pinned 20 pixels from the right edge.
        DataGridView1.Width = Me.Width - DataGridView1.Left - 30
        DataGridView1.Height = Me.Height - DataGridView1.Top - 50
        TabControl.Width = DataGridView1.Width

        Pf_Close.Top = 5
        Pf_Close.Left = Me.Width - Pf_Close.Width - 20

    End Sub

    ''' <summary>
    ''' All four manual buttons work the same way. Each loads its category's tabs, shows the first
    ''' sub-category (the category digit followed by 1), and marks itself yellow while the others
    ''' take the Close button's color.
    ''' </summary>
    Private Sub Pf_Manual1_Click(sender As Object, e As EventArgs) Handles Pf_Manual1.Click

        Call Set_TabCont("1")                         'チャンクカテゴリー設定
        Call MeisaiGrid_Disp("11")                        '明細データグリッド

        Pf_Manual1.BackColor = Color.Yellow
        Pf_Manual2.BackColor = Pf_Close.BackColor
        Pf_Manual3.BackColor = Pf_Close.BackColor
        Pf_Manual4.BackColor = Pf_Close.BackColor

    End Sub

    Private Sub Pf_Manual2_Click(sender As Object, e As EventArgs) Handles Pf_Manual2.Click

        Call Set_TabCont("2")                         'チャンクカテゴリー設定
        Call MeisaiGrid_Disp("21")                        '明細データグリッド

        Pf_Manual1.BackColor = Pf_Close.BackColor
        Pf_Manual2.BackColor = Color.Yellow
        Pf_Manual3.BackColor = Pf_Close.BackColor
        Pf_Manual4.BackColor = Pf_Close.BackColor

    End Sub

    Private Sub Pf_Manual3_Click(sender As Object, e As EventArgs) Handles Pf_Manual3.Click

        Call Set_TabCont("3")                         'チャンクカテゴリー設定
        Call MeisaiGrid_Disp("31")                        '明細データグリッド

        Pf_Manual1.BackColor = Pf_Close.BackColor
        Pf_Manual2.BackColor = Pf_Close.BackColor
        Pf_Manual3.BackColor = Color.Yellow
        Pf_Manual4.BackColor = Pf_Close.BackColor

    End Sub

    Private Sub Pf_Manual4_Click(sender As Object, e As EventArgs) Handles Pf_Manual4.Click

        Call Set_TabCont("4")                         'チャンクカテゴリー設定
        Call MeisaiGrid_Disp("41")                        '明細データグリッド

        Pf_Manual1.BackColor = Pf_Close.BackColor
        Pf_Manual2.BackColor = Pf_Close.BackColor
        Pf_Manual3.BackColor = Pf_Close.BackColor
        Pf_Manual4.BackColor = Color.Yellow



    End Sub

    '********************************************************************************************************************************
    '
    '
    '       データグリッド(明細) 定義
    '
    '
    '********************************************************************************************************************************
    Private Sub Set_TabCont(ByVal para_linkdivision As String)

        ' Rebuilds the tab strip for one category by querying division K08 with the category as
        ' link key. One tab is added per returned record, labelled with the record name padded by
        ' a space on each side and tagged with its code. GetName_Cnt serves as the last index of
        ' an inclusive loop, and -1 means no records, in which case no tab is selected.
        Dim cDepa As New DevClassLib.ClassDepart
        Dim cName As New DevClassLib.ClassName

        TabControl.TabPages.Clear()         'TabPage 初期化
        TabControl.Padding = New Point(0, 0)

        ' Stored so that the tab-change handler builds detail codes for this category.
        R_linkdivision = para_linkdivision

        '  チャンクカテゴリー設定

        cName.KeyD_Name.M09_namedivision = "K08"

        cName.KeyD_Name.M09_linkdivision1 = Trim(para_linkdivision)

        If cName.NameSelect(14) = "OK" Then
            For ii As Integer = 0 To cName.GetName_Cnt()
                ' The Integer becomes the page's initial text; the next lines replace it with the
                ' record name.
                TabControl.TabPages.Add(ii)
                Dim aaa As String = " " & Trim(cName.Back_Name(ii).M09_namename) & " "
                TabControl.TabPages(ii).Text = aaa
                TabControl.TabPages(ii).Tag = cName.Back_Name(ii).M09_namecode
            Next
        End If
        If cName.GetName_Cnt() <> -1 Then TabControl.SelectedIndex = 0

        cName = Nothing

    End Sub

    Private Sub TabControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl.SelectedIndexChanged

        ' Maps the selected tab to a detail code by position, not by its Tag. For example,
        ' category "2" with the third tab (index 2) gives "2" & "3" = "23". With no selection
        ' (-1), the first tab's code is used.
        Dim inTabPageIndex As Integer = TabControl.SelectedIndex
        If inTabPageIndex = -1 Then inTabPageIndex = 0       '初期設定

        Call MeisaiGrid_Disp(R_linkdivision & Trim((inTabPageIndex + 1)))

    End Sub

    ''' <summary>
    ''' Sets up the grid: three fixed-width, unsortable columns with a green header row, and wrapped
    ''' text in rows that grow to fit their content. White selection colors keep a selected cell
    ''' looking unselected.
    ''' </summary>
    Private Sub MeisaiGrid_Set()

        DataGridView1.Visible = False                       'Gridを非表示状態で初期設定
        DataGridView1.RowHeadersVisible = False             '左側のインジケータ列を非表示
        DataGridView1.EnableHeadersVisualStyles = False     'タイトル行スタイル
        DataGridView1.ColumnHeadersDefaultCellStyle.BackColor = Color.LightGreen    'タイトル行スタイル背景色
        DataGridView1.DefaultCellStyle.SelectionBackColor = Color.White
        DataGridView1.DefaultCellStyle.SelectionForeColor = Color.Black
        DataGridView1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
        DataGridView1.ColumnCount = Grid_Col                '列数を設定

        DataGridView1.ColumnHeadersHeight = 30

        DataGridView1.Columns(0).Width = 150
        DataGridView1.Columns(1).Width = 410
        DataGridView1.Columns(2).Width = 150

        DataGridView1.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridView1.Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

        DataGridView1.Columns(0).HeaderText = "操　作"
        DataGridView1.Columns(1).HeaderText = "内　　容"
        DataGridView1.Columns(2).HeaderText = "マニュアル"

        DataGridView1.Font = New Font("メイリオ", "9.75")

        DataGridView1.AllowUserToDeleteRows = False
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToResizeRows = True      'ユーザーが自由に行の高さの可変を許す

        DataGridView1.DefaultCellStyle.WrapMode = DataGridViewTriState.True     'セル中での折り返し表示
        DataGridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders  'タイトル行以外のセル内容に、その高さを合わせる

        For Each col As DataGridViewColumn In DataGridView1.Columns
            col.SortMode = DataGridViewColumnSortMode.NotSortable       'マウスクリックでソートなし
        Next

        ' Undone in Pf_Close_Click from Me_NameSet.
        Me.Name = Nothing       '識別IDを外す

    End Sub

    Private Sub MeisaiGrid_Disp(ByVal w_Mode As String)

        ' Fills the grid for one detail code with one row per K08 record whose link key equals the
        ' code. Columns 0 to 2 hold the name, the description and the manual name.
        Dim wkcName As New DevClassLib.ClassName

        DataGridView1.Visible = False                       'Gridを非表示状態で初期設定
        ' Rows are filled by index, so a category can show at most 100 entries. The rows of the
        ' category shown before are cleared first.
        DataGridView1.Rows.Clear()
        DataGridView1.RowCount = 100                        '行数をセット
        DataGridView1.ReadOnly = True
        ' Starts at 1, not 0, so when the query returns nothing the grid keeps two blank rows.
        ' Once rows are filled it holds the last filled index, so records 0 to 4 give RowCount 5.
        Dim inCnt As Integer = 1

        wkcName.KeyD_Name.M09_namedivision = "K08"           'ルーム配置図：明細
        ' Val and then CStr reduce the code to its numeric text, so " 11" becomes "11" and text
        ' with no leading digits becomes "0".
        wkcName.KeyD_Name.M09_linkdivision1 = CStr(Val(w_Mode))

        If wkcName.NameSelect(14) = "OK" Then

            For ii As Integer = 0 To wkcName.GetName_Cnt()
                With wkcName.Back_Name(ii)
                    ' Rows past the 100 preset ones are not added, so index ii must stay below
                    ' 100.
                    DataGridView1.Rows(ii).Height = 28
                    DataGridView1(0, ii).Style.BackColor = System.Drawing.Color.LightGray   '項目の背景
                    DataGridView1(0, ii).Value = .M09_namename       '名称
                    DataGridView1(1, ii).Style.BackColor = System.Drawing.Color.White   '値の背景
                    DataGridView1(1, ii).Value = .M09_shortname1       '名称
                    DataGridView1(2, ii).Style.BackColor = System.Drawing.Color.White   '値の背景
                    DataGridView1(2, ii).Value = .M09_shortname2       '名称

                    inCnt = ii

                End With
            Next
        End If

        DataGridView1.RowCount = inCnt + 1
        DataGridView1.Visible = True                        'Gridを表示
        ' Needs at least one row, which the RowCount line above always leaves.
        DataGridView1.CurrentCell = DataGridView1(1, 0)     'カーソルを非表示

        ' Moves focus off the grid so that no cell looks active.
        Pf_Close.Focus()

        wkcName = Nothing

    End Sub

    ''' <summary>
    ''' Shows a hand cursor only over a non-blank cell in the manual column, hinting that it can be
    ''' double-clicked. The header row (index -1) of that column leaves the cursor unchanged.
    ''' </summary>
    Private Sub DataGridView1_CellMouseMove(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseMove

        ' もし、カーソル位置がセルの上なら．．．
        If e.ColumnIndex = 2 Then

            If e.RowIndex >= 0 Then
                If Trim(DataGridView1(2, e.RowIndex).Value) <> "" Then
                    ' マウスカーソルをポインタからハンドに変更する
                    Cursor.Current = Cursors.Hand
                Else
                    ' マウスカーソルをデフォルトに戻す
                    Cursor.Current = Cursors.Default
                End If

            End If
        Else
            ' マウスカーソルをデフォルトに戻す
            Cursor.Current = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Only a double-click on a non-blank manual cell opens a manual. Blank padding rows and other
    ''' columns do nothing, since Trim turns an empty cell's Nothing into "".
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick

        If e.ColumnIndex = 2 AndAlso e.RowIndex >= 0 Then
            Dim ManualName As String = DataGridView1(2, e.RowIndex).Value
            If Trim(ManualName) <> "" Then
                Call Help_PDF(ManualName)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds the path as the configured base folder, then the manual folder, then "\" plus the
    ''' name plus ".PDF", so name "A01" ends in "\A01.PDF". A process is started with that path as
    ''' its file name. Any start failure is shown in a message box and the method returns normally.
    ''' </summary>
    Public Sub Help_PDF(ByVal w_ManualName As String)

        Dim r As New System.Diagnostics.ProcessStartInfo
        Dim proc As New System.Diagnostics.Process
        Dim NewFile As New System.Collections.ArrayList()

        Dim CopyFileName As String = ""

        Dim FileFullName As String = ""
        Dim cCom As New DevClassLib.ClassCommon

        Dim PdfFileName As String = ""
        PdfFileName = "\" & w_ManualName & ".PDF"

        Cursor.Current = Cursors.WaitCursor

        FileFullName = cCom.Get_Default("資料先Path") & cCom.Get_Default("ManualPath") & PdfFileName

        Try
            r.FileName = FileFullName   '開きたいPDFファイルのパス
            r.CreateNoWindow = False
            r.WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal
            proc.StartInfo = r
            proc.Start()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK)
        End Try

        Cursor.Current = Cursors.Default
        cCom = Nothing

    End Sub

    ''' <summary>
    ''' After the user confirms, opens HELP.xlsx from the configured Excel folder in a visible Excel
    ''' with the sheet "ルーム設定" active.
    ''' </summary>
    Public Sub Help_Excel()

        Dim cCom As New DevClassLib.ClassCommon

        Dim sFile As String = ""
        sFile = "HELP.xlsx"

        '処理確認
        If MessageBox.Show("この処理を行うと、" & vbCrLf _
           & "Excelを起動して【" & sFile & "】にデータを出力します。" & vbCrLf _
           & vbCrLf & "" & "", "処理確認", MessageBoxButtons.OKCancel,
            MessageBoxIcon.Warning) <> System.Windows.Forms.DialogResult.OK Then
            cCom = Nothing
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        Dim Message As String = "OK"
        Dim strFile As String
        Dim strPath As String = ""
        Dim wPath As String

        strPath = cCom.Get_Default("資料先Path") & cCom.Get_Default("XslPath")

        Dim sToolTitle As String = ""

        Try
            '################################################################################  
            Dim Fi() As String = IO.Directory.GetFiles(strPath, sFile)

            If Fi.Length = 0 Then
                MsgBox("HELP（Excelファイル）がありません。" & vbCrLf &
                       "処理を中止します。", , "処理結果")
                cCom = Nothing
                Exit Sub     'If ファイル無しの場合:処理を終了する
            End If

            'ファイルが開かれているか確認
            For Each wPath In Fi

                If System.IO.File.Exists(wPath) Then
                    ' Opening with FileShare.None throws if another process has the file open,
                    ' which sends control to the Catch. The stream is closed at once and only used
                    ' to learn the path.
                    Dim fs As New System.IO.FileStream(wPath,
                                                               System.IO.FileMode.Open,
                                                               System.IO.FileAccess.Read,
                                                               System.IO.FileShare.None)

                    ' fs.Name holds the full path of the first match, and Exit For stops the loop,
                    ' so only that one file is opened in Excel.
                    sToolTitle = fs.Name
                    fs.Close()
                    Exit For
                Else
                    MessageBox.Show("このファイルは他のユーザーが使用中です。")
                    cCom = Nothing
                    Exit Sub     'If "他のユーザーが使用中です。"の場合:処理を終了する
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("このファイルは他のユーザーが使用中です。" & ex.ToString)
            cCom = Nothing
            Exit Sub     'If "他のユーザーが使用中です。"の場合:処理を終了する
        End Try

        '################################################################################  
        Try
            ' Excel starts hidden with alerts off, so the workbook is opened and the sheet
            ' activated before the user sees it.
            objExcel = CreateObject("Excel.Application") '　Excel　オブジェクト生成
            strFile = System.IO.Path.GetFullPath(sToolTitle)

            objExcel.Visible = False ' Excel非表示
            objExcel.DisplayAlerts = False 'アラートを非表示

            objWorkBooks = objExcel.Workbooks
            objWorkBook = objWorkBooks.Open(strFile)                          'Excelファイルオープン

            objSheet = objWorkBook.Sheets("ルーム設定")
            objSheet.activate()
            Cursor.Current = Cursors.Default
            objExcel.Visible = True                                            'EXCELシートを開く

        Catch ex As Exception
            MsgBox(ex.Message, , "Excel")
            Message = "ERR"
        Finally

            ' Releasing the workbook, workbooks and sheet references does not close them. On
            ' success Excel stays open for the user and only this program's reference is dropped;
            ' on failure Excel is quit before its reference is released.
            If Not IsNothing(objWorkBook) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objWorkBook)       'EXCELファイルクロース
                objWorkBook = Nothing
            End If

            If Not IsNothing(objWorkBooks) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objWorkBooks)       'EXCELファイルクロース
                objWorkBooks = Nothing
            End If


            If Not IsNothing(objSheet) Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objSheet)      'シートクロース
                objSheet = Nothing
            End If

            If Message = "OK" Then

                If Not IsNothing(objExcel) Then

                    System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)   'EXCELクロース
                    objExcel = Nothing

                End If

            Else
                If Not IsNothing(objExcel) Then
                    objExcel.Quit()                                                     'EXCELクロース
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcel)   'EXCELクロース
                    objExcel = Nothing

                End If
            End If

            ' Forces a collection so the released COM wrappers are cleaned up promptly.
            System.GC.Collect()

        End Try
        Cursor.Current = Cursors.Default
        cCom = Nothing

    End Sub

    Private Sub Pf_Close_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Pf_Close.Click
        Dim cCom As New DevClassLib.ClassCommon

        ' The name cleared by MeisaiGrid_Set is written back before All_UNload receives the form.
        Me.Name = Me_NameSet       'My Name Restore

        '****** 閉じる処理 *****
        Call cCom.All_UNload(Me, "100", "", "", 0, 0, 0, 0, 0, 0, "")

        ' The cDevHelp reference is closed and cleared here, and cleared again after Me.Close.
        If cDevHelp IsNot Nothing Then
            cDevHelp.Close()
            cDevHelp = Nothing
        End If

        Me.Close()

        cDevHelp = Nothing      '削除 ルームキー Close不正対策

    End Sub

End Class
