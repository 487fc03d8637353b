' Shows a folder's JPEG-style or extension-filtered files as a name grid plus four preview boxes
' and returns the chosen file's full path in RetPath. On load, InitForm binds four
' PictureBox/Label pairs by control name and settles the folder, then LoadPictures fills the grid
' and the first four previews. Clicking a preview or grid row puts a path in LblFilePath. Any
' confirm path goes through PF_OK, which copies that path to RetPath and closes via Pf_Close.
' Closing without confirming leaves RetPath as "".
Imports System.IO
Imports DevClassLib

Public Class FrmImgDialog

    Public RetPath As String
    Private StartDir As String
    Private Extension As String
    ''' <summary>
    ''' Index 0–3 of PicBoxs lines up with the same index of Lbl_図面名, so each preview has one
    ''' caption label.
    ''' </summary>
    Private PicBoxs As New List(Of PictureBox)
    Private Lbl_図面名 As New List(Of Label)
    Private Const MAXIMG As Integer = 4
    Private strRetPath As String
    Private str資料名 As String = ""
    Private 資料Folder As String
    Private proc As New Process()

    '最大化時のタスクバー以外画面
    Dim Sagyou_heigth As Integer = Screen.PrimaryScreen.WorkingArea.Height
    ''' <summary>
    ''' Used to right-align the form against the work area when no saved position was restored.
    ''' </summary>
    Private Sagyou_width As Integer = Screen.PrimaryScreen.WorkingArea.Width

    ''' <summary>
    ''' ファイル選択ダイアログを表示
    ''' </summary>
    ''' <param name="ParaDir">初期表示するフォルダ名</param>
    ''' <param name="ParaExtension">対象とする拡張子</param>
    Public Sub New(Optional ByVal ParaDir As String = "", Optional ByVal ParaExtension As String = "")

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        RetPath = ""
        ' Overrides whatever folder TxtDir holds after InitForm whenever the two differ, so the
        ' caller's folder wins over TxtDir's current text.
        StartDir = ParaDir
        ' When blank, searches use "*.jp*"; otherwise this is passed as the GetFiles search
        ' pattern.
        Extension = ParaExtension

    End Sub

    Private Sub FrmImgDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        InitForm()
        LoadPictures("")

    End Sub

    ''' <summary>
    ''' フォーム初期化
    ''' </summary>
    Private Sub InitForm()

        Dim c As New ClassCommon
        Me.Visible = False '描く途中を見えなくする。
        ControlBox = False

        c.All_load(Me, TxtDir, "", "100", "", "", 0, 0, 0, 0, 0, 0, "")

        ' Top and Left both -1 is treated as "no position set"; the form is then placed under the
        ' main menu window at the right edge.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = MainProc.cMenu.Top + MainProc.cMenu.Height - 40
            Me.Left = Sagyou_width - Me.Width - 2
        End If


        ' An empty folder box falls back to the configured document path joined with the JPEG
        ' subpath, with no separator added between them.
        If TxtDir.Text = "" Then
            StartDir = c.Get_Default("資料先Path") + c.Get_Default("JpegPath")
            TxtDir.Text = StartDir
        Else
            If Not Trim(StartDir) = Trim(TxtDir.Text) Then
                TxtDir.Text = StartDir
            End If
        End If

        Try

            For ix As Long = 1 To 4

                ' Controls are found by name, so PictureBox1..4 must exist directly inside Panel1
                ' or this adds Nothing and later indexing fails.
                Me.PicBoxs.Add(Me.Panel1.Controls("PictureBox" & ix))

            Next ix

            For ix As Long = 0 To 3

                PicBoxs(ix).SizeMode = PictureBoxSizeMode.Zoom

                AddHandler PicBoxs(ix).Click, AddressOf PicBoxs_Click
                AddHandler PicBoxs(ix).DoubleClick, AddressOf PicBoxs_DoubleClick

            Next

            For ix As Long = 3 To 6

                ' Label3..Label6 map to slots 0..3, matching PictureBox1..4.
                Lbl_図面名.Add(Me.Panel1.Controls("Label" & ix))

            Next ix

            For ix As Long = 0 To 3

                Lbl_図面名(ix).Text = ""

            Next

        Catch ex As Exception

            MessageBox.Show("InitForm Error: " & ex.Message.ToString)

        End Try


        Me.Visible = True '画面を見えるようにする。

        c = Nothing

    End Sub

    Private Sub LoadPictures(ByVal w_Name As String)

        Dim PicFilePath As String
        Dim Pic_count As Integer = 0
        Dim flg As String = "off"

        ' "All" also shrinks the grid to one row, so an empty folder leaves an empty grid.
        Call 図面クリア("All")

        Try

            ''★★★検索する用途にあったファイル名の変数をセットする。
            Dim ExistFile() As String
            If Trim(Extension) = "" Then
                ExistFile = System.IO.Directory.GetFiles(TxtDir.Text, "*.jp*")
            Else
                ExistFile = System.IO.Directory.GetFiles(TxtDir.Text, Extension)
            End If

            'もし、検索した指定の拡張子を含むファイルが存在しない時には戻る。
            If ExistFile.Length = 0 Then Exit Sub

            ' One extra row is kept after the file rows; CellClick stops before it and
            ' CellDoubleClick ignores it because its value is empty.
            DataGridView1.RowCount = ExistFile.Length + 1
            DataGridView1.Columns(0).Width = 300

            For Each PicFilePath In ExistFile

                Using fs = New IO.FileStream(PicFilePath, IO.FileMode.Open, IO.FileAccess.Read)
                    ' fs.Name is the full path; the helper returns only the part after the last
                    ' separator.
                    DataGridView1(0, Pic_count).Value = 資料名取得(fs.Name)
                End Using
                Pic_count = Pic_count + 1

            Next


            DataGridView1.RowCount = Pic_count + 1
            Pic_count = 0

            ''★★★検索する用途にあったファイル名の変数をセットする。
            Dim ExistFile2
            If Trim(Extension) = "" Then
                ExistFile2 = My.Computer.FileSystem.GetFiles(TxtDir.Text, FileIO.SearchOption.SearchTopLevelOnly, "*.jp*")
            Else
                ExistFile2 = My.Computer.FileSystem.GetFiles(TxtDir.Text, FileIO.SearchOption.SearchTopLevelOnly, Extension)
            End If

            For Each PicFilePath In ExistFile2

                If Pic_count >= 4 Then
                    Exit For
                End If


                Using fs = New IO.FileStream(PicFilePath, IO.FileMode.Open, IO.FileAccess.Read)
                    str資料名 = 資料名取得(PicFilePath)


                    ' flg stays "on" once set, so with a name given the previews start at that
                    ' file and continue with the following files, up to four.
                    If w_Name = "" Or w_Name = str資料名 Then
                        flg = "on"
                    End If

                    If flg = "on" Then


                        Using img = Image.FromStream(fs)
                            ' Copying into a new Bitmap detaches the image from the stream, so the
                            ' file is released when the Using blocks end.
                            Me.PicBoxs(Pic_count).Image = New Bitmap(img)
                        End Using
                        ' Tag takes fs.Name because the ByRef call above has cut PicFilePath down
                        ' to its folder.
                        Me.PicBoxs(Pic_count).Tag = fs.Name
                        Me.Lbl_図面名(Pic_count).Text = str資料名
                        Pic_count = Pic_count + 1
                    End If
                End Using


            Next


            DataGridView1.CurrentCell = Nothing
            'カレントを１行目にする。
            DataGridView1.Focus()
            ' The sort runs after the previews are filled, so previews follow GetFiles order, not
            ' the sorted grid order.
            DataGridView1.CurrentCell = DataGridView1(0, 0)

            ' 1列目の内容をもとにソートする
            Dim direction As ComponentModel.ListSortDirection = System.ComponentModel.ListSortDirection.Ascending
            ' ソートに使用する列を取得
            Dim col As DataGridViewColumn = DataGridView1.CurrentCell.OwningColumn
            ' DataGridViewのソート
            DataGridView1.Sort(col, direction)

        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show("The process failed: " & ex.ToString())
        End Try

    End Sub

    Private Sub PicBoxs_Click(sender As Object, e As EventArgs)

        Dim w_PicBox As PictureBox
        w_PicBox = sender
        ' Tag holds the full path set when the box was filled, so the label receives an absolute
        ' path.
        LblFilePath.Text = w_PicBox.Tag

    End Sub

    Private Sub PicBoxs_DoubleClick(sender As Object, e As EventArgs)

        Dim w_PicBox As PictureBox
        w_PicBox = sender
        LblFilePath.Text = w_PicBox.Tag

        Call PF_OK()
    End Sub


    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click

        Call PF_OK()

    End Sub

    Private Sub PF_OK()

        ' Nothing chosen yet: warn and keep the dialog open with RetPath unchanged.
        If LblFilePath.Text = "" Then
            MsgBox("画像が選択されていません。", , Me.Name)
            Exit Sub
        End If

        RetPath = LblFilePath.Text

        For ix = 0 To 3
            ' Images are cleared without Dispose here, unlike 図面クリア.
            PicBoxs(ix).Image = Nothing
        Next

        '閉じる
        Call Pf_Close.PerformClick()


    End Sub


    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click

        Dim c As New ClassCommon

        c.All_UNload(Me, "Close", "", TxtDir.Text, 0, 0, 0, 0, 0, 0, "")

        Me.Close()
        ' Clears the shared reference so a new dialog instance is created next time.
        MainProc.cFrmImgDialog = Nothing

    End Sub

    Private Sub BtnDir_Click(sender As Object, e As EventArgs) Handles BtnDir.Click

        'FolderBrowserDialog1の説明文を指定する
        Dim fbd As New FolderBrowserDialog
        fbd.Description = "フォルダを指定してください。"
        'ダイアログに新しいフォルダを作成するボタンを追加する
        fbd.ShowNewFolderButton = True
        '既定のフォルダを指定する
        If TxtDir.Text <> "" Then
            Dim rootDirectory As System.Environment.SpecialFolder
            rootDirectory = System.Environment.SpecialFolder.MyComputer
            fbd.RootFolder = rootDirectory
            fbd.SelectedPath = TxtDir.Text
        Else
            fbd.RootFolder = System.Environment.SpecialFolder.Desktop
            fbd.SelectedPath = StartDir
        End If

        'ダイアログを表示する
        If fbd.ShowDialog(Me) = DialogResult.OK Then
            TxtDir.Text = fbd.SelectedPath
            Call LoadPictures("")

        End If

    End Sub

    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick

        ' Only previews and captions are cleared; the grid rows stay.
        Call 図面クリア("")

        Dim GridRow = DataGridView1.CurrentCellAddress.Y
        Dim GridCol = DataGridView1.CurrentCellAddress.X

        Dim CountTabYouPaper As Integer = 0
        '実際選択した２行目を１行目にするために０代入
        CountTabYouPaper = 0
        '結果、１行目に選択したデータを表示することが可能になった。

        While CountTabYouPaper < 4

            ' Stops at the trailing blank row. Example: 3 files give RowCount 4, so clicking row
            ' index 1 loads rows 1 and 2 into slots 0 and 1, then stops at row 3.
            If GridRow >= DataGridView1.RowCount - 1 Then
                Exit While
            End If

            Dim Fnm As String    '抽出したファイル名を格納

            Fnm = DataGridView1.Rows(GridRow).Cells(GridCol).Value

            ' Rebuilds the path from the folder box, so changing TxtDir by hand without reloading
            ' points to a different folder.
            Dim ファイルPath As String = TxtDir.Text & "\" & Fnm
            Using fs As New System.IO.FileStream(ファイルPath, System.IO.FileMode.Open, System.IO.FileAccess.Read)


                Using img = Image.FromStream(fs)
                    PicBoxs(CountTabYouPaper).Image = New Bitmap(img)
                End Using
                PicBoxs(CountTabYouPaper).Tag = fs.Name
            End Using
            Lbl_図面名(CountTabYouPaper).Text = 資料名取得(ファイルPath)

            CountTabYouPaper = CountTabYouPaper + 1
            GridRow = GridRow + 1

        End While

    End Sub


    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick

        Dim GridRow = DataGridView1.CurrentCellAddress.Y
        Dim GridCol = DataGridView1.CurrentCellAddress.X
        Dim Fnm As String    '抽出したファイル名を格納

        Fnm = DataGridView1.Rows(GridRow).Cells(GridCol).Value
        ' Double-clicking the trailing blank row does nothing.
        If String.IsNullOrEmpty(Fnm) Then Exit Sub
        LblFilePath.Text = TxtDir.Text & "\" & Fnm

        Call PF_OK()


    End Sub

    Private Sub 図面クリア(ByVal Clear_fg As String)

        For CountTabYouPaper = 0 To 3

            ' Disposing releases the bitmap before the reference is dropped.
            If PicBoxs(CountTabYouPaper).Image IsNot Nothing Then PicBoxs(CountTabYouPaper).Image.Dispose()
            PicBoxs(CountTabYouPaper).Image = Nothing
            Lbl_図面名(CountTabYouPaper).Text = ""

        Next CountTabYouPaper

        If Clear_fg = "All" Then
            DataGridView1.RowCount = 1
        End If


    End Sub

    ''' <summary>
    ''' Scans backward for the last "\" or "/" and returns what follows. Being ByRef, it also trims
    ''' the caller's variable to the part before that separator. Example: "C:\img\a.jpg" finds "\"
    ''' at position 7 and returns "a.jpg", while the argument becomes "C:\img".
    ''' </summary>
    Private Function 資料名取得(ByRef strアドレス As String) As String
        Dim 返り値 As String = "NG"
        Const 探し As String = "\"
        Dim Count As Integer
        For Count = Len(strアドレス) To 0 Step -1
            If Mid(strアドレス, Count, 1) = 探し OrElse Mid(strアドレス, Count, 1) = "/" Then
                返り値 = Mid(strアドレス, Count + 1)
                strアドレス = Mid(strアドレス, 1, Count - 1)
                Exit For
            End If
        Next Count

        資料名取得 = 返り値

    End Function

End Class
