' Stand-in: IWshRuntimeLibrary (Windows Script Host Object Model), a COM library this machine
' lacks. Only the members the installer calls: WshShell.CreateShortcut and IWshShortcut.Save,
' which writes the shortcut's properties to the .lnk path as plain text.
Namespace IWshRuntimeLibrary
    Public Class WshShell
        Public Function CreateShortcut(PathLink As String) As IWshShortcut
            Return New IWshShortcut With {.FullName = PathLink}
        End Function
    End Class

    Public Class IWshShortcut
        Public Property FullName As String
        Public Property TargetPath As String
        Public Property WorkingDirectory As String
        Public Property WindowStyle As Integer
        Public Property Description As String
        Public Property IconLocation As String

        ' ショートカットの内容をテキストで書き出す
        Public Sub Save()
            System.IO.File.WriteAllLines(FullName, {
                "TargetPath=" & TargetPath,
                "WorkingDirectory=" & WorkingDirectory,
                "WindowStyle=" & WindowStyle,
                "Description=" & Description,
                "IconLocation=" & IconLocation})
        End Sub
    End Class
End Namespace
