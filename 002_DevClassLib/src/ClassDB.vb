Imports System.IO

''' <summary>
''' プログラムのデータベースへの接続。データベースは SQLite のファイルで、無ければ初回接続時に
''' プログラムの Data\schema\*.sql（テーブルごとに1ファイル、名前順）から作る。
''' </summary>
Public Class ClassDB

    ' データベースファイル（既定: プログラムのフォルダの Data\DevArrange.db）
    Public Shared DBFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "DevArrange.db")

    ''' <summary>接続を作って開き、呼出し元の cnn に渡す。HiKg/HiKan はそのまま。</summary>
    Public Sub DB_Connect(ByRef cnn As ADODB.Connection, ByRef HiKg As String, ByRef HiKan As String)
        ' The schema scripts run only when the file is missing; an existing file is opened as it
        ' is.
        If Not File.Exists(DBFile) Then
            ' 途中で失敗しても作りかけのファイルが残らないよう、別名で作ってから置く
            Dim wNew As String = DBFile & ".new"
            ' File.Delete ignores a missing file, so this only clears a leftover from an earlier
            ' failed attempt.
            File.Delete(wNew)
            cnn = New ADODB.Connection
            cnn.Open("Data Source=" & wNew)
            ' Ordinal order sorts by character code, so 01_x.sql runs before 02_y.sql and
            ' uppercase names sort before lowercase.
            For Each wSql As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "schema"), "*.sql").OrderBy(Function(f) f, StringComparer.Ordinal)
                cnn.Execute(File.ReadAllText(wSql))
            Next
            cnn.Close()
            File.Move(wNew, DBFile)
        End If
        cnn = New ADODB.Connection
        cnn.Open("Data Source=" & DBFile)
    End Sub

    ''' <summary>接続を閉じる（この接続で開いたRecordsetも閉じたことになる）。</summary>
    Public Sub DB_Disconnect(ByRef cnn As ADODB.Connection)
        cnn.Close()
    End Sub

End Class
