Imports System.IO
Imports System.IO.Compression
''' <summary>
''' Installer form. The user picks a folder, the form lists and extracts DevArrangeFolder.zip there,
''' then writes a shortcut to the extracted program. Button2 instead points a shortcut at a copy
''' beside this installer.
''' </summary>
Public Class DeviceinstForm
    Dim r_SelectedPath As String
    Dim Screen_heigth As Integer = Screen.PrimaryScreen.Bounds.Height
    'ディスプレイの画面の高さを示す
    Dim Screen_width As Integer = Screen.PrimaryScreen.Bounds.Width
    'ディスプレイの画面の幅を示す
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '===フォーム起動時に表示位置指定===
        Me.Top = Screen_heigth / 2 - Me.Height     '上
        ' The bottom edge sits at mid-screen and the form is centred across. For a 1920x1080
        ' screen and a 400x300 form: Top = 540 - 300 = 240, Left = 960 - 200 = 760.
        Me.Left = Screen_width / 2 - Me.Width / 2  '左
        '===アイコン作成フォルダ初期化===
        'フォルダ名を初期化
        r_SelectedPath = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        LblDir.Text = "アイコン作成フォルダは、以下のフォルダになります。" & vbCrLf & r_SelectedPath
        '===リストボックス===
        ListBox1.Items.Clear()                                   'クリア
        ListBox1.Items.Add("「完璧な'はいち君。」モジュール一覧") 'ヘ'ッダー
        Refresh()
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If Trim(r_SelectedPath) = "" Then
            MsgBox("アイコン作成フォルダを指定して下さい。")
            Exit Sub
        End If
        Dim lnkFileName As String, lnkExecFile As String
        lnkFileName = r_SelectedPath & "\DevArrangeExec.lnk"
        '===ショートカットの作成===
        Dim currentAppDir As String = Application.StartupPath
        'このアプリケーションがある場所のパスを取得する
        Dim AppExecPath As String = ""
        '同じ場所にあるDevArrangeExec.exeへのパスを取得する
        AppExecPath = currentAppDir & "\DevArrangeProgram\DevArrange\bin\Release\DevArrangeExec.exe"

        'An instance of the WshShortcut class, exposes properties and methods needed to modify a shortcut.
        Dim wsh As IWshRuntimeLibrary.WshShell

        'Create an instance of the Windows Script Host Shell object.
        ' COM参照で「Windows Script Host Object Model」を追加する必要がある
        wsh = New IWshRuntimeLibrary.WshShell()
        'Specify the shortcut attributes, working directory, target path,
        'and command line options.
        Dim sc As IWshRuntimeLibrary.IWshShortcut

        'Use the CreateShortcut method to create a shortcut.
        sc = wsh.CreateShortcut(lnkFileName)

        ' The target lies under this installer's own folder (Release build). Only the .lnk file
        ' goes into the selected folder.
        sc.TargetPath = AppExecPath

        sc.WorkingDirectory = currentAppDir & "\DevArrangeProgram\DevArrange\bin\Release"

        ' WSH window style 1 opens a normal window.
        sc.WindowStyle = 1

        sc.Description = "完璧な'はいち君。のアプリケーション"

        '===アイコンファイルの指定===
        sc.IconLocation = currentAppDir & "\DevArrangeProgram\DevArrange\bin\Release\PH.ico,0"

        'Save the shortcut.
        sc.Save()

        'Clean up.
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(sc)
        ' Release the shortcut before the shell object that created it.
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(wsh)

        MsgBox("次のフォルダ：'" & r_SelectedPath & "に" & vbCrLf & "「DevArrangeExec」のショートカットが作られましたので実行して下さい。")
        Me.Close()
    End Sub

    Private Sub BtnDir_Click(sender As Object, e As EventArgs) Handles BtnDir.Click
        'FolderBrowserDialogクラスのインスタンスを作成
        Dim fbd As New FolderBrowserDialog()

        'アイコン作成先フォルダを選択するダイアログ
        fbd.Description = _
            "「完璧な'はいち君。」をダウンロードし、" & vbCrLf & _
            "保存したフォルダーを指定して下さい。"

        'RootFolder プロパティに指定したSpecialFolder のフォルダの子フォルダのみを選択可能となる
        fbd.RootFolder = Environment.SpecialFolder.Desktop

        '最初に選択するフォルダを指定する
        '既存のフォルダーでないものを指定した場合はRootFolder が返される
        fbd.SelectedPath = "C:\"

        '[新しいフォルダーを作成する] ボタンを表示するか
        fbd.ShowNewFolderButton = True

        'ダイアログを表示する
        If fbd.ShowDialog(Me) = DialogResult.OK Then
            '選択されたフォルダを表示する
            r_SelectedPath = fbd.SelectedPath
            LblDir.Text = "アイコン作成フォルダは、以下のフォルダになります。" & vbCrLf & fbd.SelectedPath
            Return
        Else
            ' Cancelling closes the main form, and with AfterMainFormCloses that ends the
            ' application.
            Me.Close()
            Exit Sub
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'ここに目的のファイルがなければエラー
        Try
            ' Any failure to open or read the archive is reported as a missing zip.
            Using archive As ZipArchive = ZipFile.OpenRead(r_SelectedPath & "\DevArrangeFolder.zip")
                Dim i As Integer = 1
                For Each entry As ZipArchiveEntry In archive.Entries
                    ' FullName already ends with Name, so "bin/a.dll" shows as
                    ' "1:bin/a.dll". Directory entries have an empty Name.
                    ListBox1.Items.Add(i & ":" & entry.FullName)
                    ' The loop runs on the UI thread, so every tenth entry pauses, scrolls and
                    ' repaints. Thirty-five entries give three pauses, 1.5 s in all.
                    If i Mod 10 = 0 Then    '10件ごとにウエイト
                        System.Threading.Thread.Sleep(500)  '0.5秒
                        ListBox1.SelectedIndex = ListBox1.Items.Count - 1
                        Me.Refresh()

                    End If
                    i += 1
                Next
            End Using
        Catch ex As Exception
            MsgBox("指定されたフォルダには、’DevArrangeFolder.zip’がありません。")
            Exit Sub
        End Try

        '最後の項目を選択する
        ListBox1.SelectedIndex = ListBox1.Items.Count - 1
        Me.Refresh()

        'Debug目的であらかじめサブ・フォルダを消去しておく。
        Try
            ' ExtractToDirectory throws if a file already exists. An absent folder is ignored;
            ' if the folder remains after an error, the error is shown and nothing is extracted.
            Directory.Delete(r_SelectedPath & "\DevArrangeFolder", True)
        Catch ex As Exception
            If Directory.Exists(r_SelectedPath & "\DevArrangeFolder") Then
                MsgBox(ex.Message)
                Exit Sub
            End If
        End Try

        ZipFile.ExtractToDirectory(r_SelectedPath & "\DevArrangeFolder.zip", r_SelectedPath & "\DevArrangeFolder")

        Dim lnkFileName As String, lnkExecFile As String
        lnkFileName = r_SelectedPath & "\DevArrangeFolder\DevArrangeExec.lnk"
        ' This points at the Debug build inside the extracted tree, not Release.
        lnkExecFile = r_SelectedPath & "\DevArrangeFolder\DevArrangeProgram\DevArrange\bin\Debug\DevArrangeExec.exe"

        '===ショートカットの作成===
        'An instance of the WshShortcut class, exposes properties and methods needed to modify a shortcut.

        Dim wsh As IWshRuntimeLibrary.WshShell
        'Create an instance of the Windows Script Host Shell object.
        ' COM参照で「Windows Script Host Object Model」を追加する必要がある
        wsh = New IWshRuntimeLibrary.WshShell()
        'Specify the shortcut attributes, working directory, target path,
        'and command line options.
        Dim sc As IWshRuntimeLibrary.IWshShortcut

        'Use the CreateShortcut method to create a shortcut.
        sc = wsh.CreateShortcut(lnkFileName)

        sc.TargetPath = lnkExecFile

        sc.WorkingDirectory = r_SelectedPath & "\DevArrangeFolder\DevArrangeProgram\DevArrange\bin\Debug"

        sc.WindowStyle = 1

        sc.Description = "完璧な'はいち君。のアプリケーション"

        '===アイコンファイルの指定===
        sc.IconLocation = Application.ExecutablePath & ",0"

        'Save the shortcut.
        sc.Save()

        'Clean up.
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(sc)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(wsh)

        MsgBox("次のフォルダ：'" & r_SelectedPath & "\DevArrangeFolder'に" & vbCrLf & "「DevArrangeExec」のショートカットが作られましたので実行して下さい。")

        Me.Close()
        Exit Sub
    End Sub
End Class
