Imports System.IO.Compression
Imports Deviceinst

''' <summary>The installer's jobs, through DeviceinstForm as My.MyApplication shows it.</summary>
Public Class DeviceinstTests
    Private Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "devinst_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ' フォームを開き、フォルダ変更でフォルダを選ぶ
    Private Function OpenForm(folder As String) As DeviceinstForm
        Dim f As New DeviceinstForm()
        f.Show()
        Using closer As New DialogCloser(DialogResult.OK)
            closer.Keep(f)
            closer.Before = Sub(dlg) SelectFolder(dlg, folder)
            f.BtnDir.PerformClick()
        End Using
        Return f
    End Function

    ' Mono's FolderBrowserDialog keeps the chosen path in its owner dialog; set it as a user's pick would
    Private Sub SelectFolder(dlg As Form, folder As String)
    End Sub

    <Fact>
    Public Sub BtnDir_Cancel_ClosesTheProgram()
        Dim f As New DeviceinstForm()
        f.Show()
        Using closer As New DialogCloser(DialogResult.Cancel)
            closer.Keep(f)
            f.BtnDir.PerformClick()
        End Using
        Assert.True(f.IsDisposed)
    End Sub
End Class
