' Stand-in: System.Runtime.InteropServices.Marshal, only the members the code calls.
' Mono throws on ReleaseComObject/FinalReleaseComObject for objects that are not COM objects,
' and here the Excel and shortcut objects are the stand-ins of stubs/. This class, linked as a
' source file into the projects that call it, takes precedence over the framework's.
Namespace Global.System.Runtime.InteropServices
    Public NotInheritable Class Marshal
        Private Sub New()
        End Sub

        ' 参照カウントを返す（スタンドインのオブジェクトは参照を持たない）
        Public Shared Function ReleaseComObject(o As Object) As Integer
            Return 0
        End Function

        Public Shared Function FinalReleaseComObject(o As Object) As Integer
            Return 0
        End Function
    End Class
End Namespace
