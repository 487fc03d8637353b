Imports System.IO.Compression
Imports Deviceinst

''' <summary>The installer's jobs, through DeviceinstForm as My.MyApplication shows it.</summary>
Public Class DeviceinstTests
    ' デスクトップ（フォームの既定のフォルダ）を新しい一時フォルダにして、フォームを開く
    Private Function OpenForm(ByRef folder As String) As DeviceinstForm
        ' Each call makes its own folder under the temp path with a GUID name, so no two tests
        ' share zips or shortcuts. ByRef hands the folder back to the test.
        folder = Path.Combine(Path.GetTempPath(), "devinst_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        ' The variable is set before the form is created and shown, so the desktop that the form
        ' uses as its default folder is this empty temp folder.
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", folder)
        Dim f As New DeviceinstForm()
        ' Show, not ShowDialog, returns at once, so the test keeps control and can click the
        ' form's buttons itself.
        f.Show()
        Return f
    End Function

    <Fact>
    Public Sub BtnDir_ChosenFolderBecomesTheShortcutFolder()
        Dim folder As String = Nothing
        Dim f = OpenForm(folder)
        Directory.CreateDirectory(Path.Combine(folder, "sub1"))
        ' DialogResult.None leaves the answer to the Before action, which selects the node and
        ' presses OK itself.
        Using closer As New DialogCloser(DialogResult.None)
            ' Keep adds the installer form to the closer's known forms, so its ticks close only
            ' the dialogs the job opens.
            closer.Keep(f)
            ' the user clicks the folder in the tree, then OK
            closer.Before = Sub(dlg)
                                Dim tree = dlg.Controls.OfType(Of TreeView)().First()
                                ' Nodes(0) is the tree's first root node, which holds the temp
                                ' folder. Its child "sub1", created above, is the one selected.
                                tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "sub1")
                                dlg.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                            End Sub
            f.BtnDir.PerformClick()
        End Using
        ' The label may hold more than the path, so only its ending is compared.
        Assert.EndsWith(Path.Combine(folder, "sub1"), f.LblDir.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub BtnDir_Cancel_ClosesTheProgram()
        Dim folder As String = Nothing
        Dim f = OpenForm(folder)
        ' Cancel answers the folder dialog as cancelled. The form then closes, which disposes it.
        Using closer As New DialogCloser(DialogResult.Cancel)
            closer.Keep(f)
            f.BtnDir.PerformClick()
        End Using
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub Button1_ListsAndExtractsTheZipAndWritesTheShortcut()
        Dim folder As String = Nothing
        Dim f = OpenForm(folder)
        Dim src = Path.Combine(folder, "src")
        Directory.CreateDirectory(Path.Combine(src, "DevArrangeProgram"))
        File.WriteAllText(Path.Combine(src, "DevArrangeProgram", "a.txt"), "a")
        ' CreateFromDirectory leaves out the base folder, so every zip entry starts with
        ' "DevArrangeProgram/".
        ZipFile.CreateFromDirectory(src, Path.Combine(folder, "DevArrangeFolder.zip"))
        ' an earlier extraction is removed first
        Directory.CreateDirectory(Path.Combine(folder, "DevArrangeFolder"))
        File.WriteAllText(Path.Combine(folder, "DevArrangeFolder", "old.txt"), "old")
        Using closer As New DialogCloser(DialogResult.OK)
            closer.Keep(f)
            f.Button1.PerformClick()
            ' Single also checks that the job showed exactly one message box.
            Assert.Contains("DevArrangeFolder", closer.Texts.Single())
        End Using
        ' Each list line starts with a running number and a colon, then the entry name: here "1:"
        ' and the only entry.
        Assert.Contains(f.ListBox1.Items.Cast(Of Object)(), Function(i) i.ToString().StartsWith("1:DevArrangeProgram/a.txt"))
        Assert.Equal("a", File.ReadAllText(Path.Combine(folder, "DevArrangeFolder", "DevArrangeProgram", "a.txt")))
        Assert.False(File.Exists(Path.Combine(folder, "DevArrangeFolder", "old.txt")))
        Dim lnk = File.ReadAllText(Path.Combine(folder, "DevArrangeFolder", "DevArrangeExec.lnk"))
        ' The shortcut is read as text, so its TargetPath line can be matched. The target joins
        ' the desktop folder, the extracted folder and the bin\Debug exe path with backslashes.
        Assert.Contains("TargetPath=" & folder & "\DevArrangeFolder\DevArrangeProgram\DevArrange\bin\Debug\DevArrangeExec.exe", lnk)
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub Button1_WithoutZip_ShowsTheMessageAndStops()
        Dim folder As String = Nothing
        Dim f = OpenForm(folder)
        Using closer As New DialogCloser(DialogResult.OK)
            closer.Keep(f)
            f.Button1.PerformClick()
            ' Without the zip, the one message names it. Nothing is extracted and the form stays
            ' open, so the test closes it.
            Assert.Contains("DevArrangeFolder.zip", closer.Texts.Single())
        End Using
        Assert.False(Directory.Exists(Path.Combine(folder, "DevArrangeFolder")))
        Assert.False(f.IsDisposed)
        f.Close()
    End Sub

    <Fact>
    Public Sub Button2_WritesTheShortcutToTheProgramBesideTheInstaller()
        Dim folder As String = Nothing
        Dim f = OpenForm(folder)
        Using closer As New DialogCloser(DialogResult.OK)
            closer.Keep(f)
            f.Button2.PerformClick()
        End Using
        ' Button2 writes the shortcut straight into the desktop folder, not into an extraction
        ' folder.
        Dim lnk = File.ReadAllText(Path.Combine(folder, "DevArrangeExec.lnk"))
        ' Here the target is rooted at Application.StartupPath and uses bin\Release, unlike
        ' Button1's path under the extracted folder.
        Assert.Contains("TargetPath=" & Application.StartupPath & "\DevArrangeProgram\DevArrange\bin\Release\DevArrangeExec.exe", lnk)
        Assert.True(f.IsDisposed)
    End Sub
End Class
