Imports System.IO

''' <summary>
''' 共通処理: 既定値（Data\Default.ini）と鍵（Data\Key.ini、出荷時は無し）の読込み、
''' COBOL の編集（9, Z, カンマ）、フォームの位置・大きさ等の保存と復元。
''' </summary>
Public Class ClassCommon

    ' プログラムのデータフォルダ（exe のフォルダの Data）
    Private ReadOnly DataDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data")

    ' "キー=値" の行から値を取る。ファイルもキーも無ければ ""
    Private Function Ini_Read(ByVal wFile As String, ByVal wKey As String) As String
        ' A missing file gives "" just as a missing key does, so a caller cannot tell the two
        ' cases apart.
        If Not File.Exists(wFile) Then Return ""
        For Each wLine As String In File.ReadAllLines(wFile)
            Dim i As Integer = wLine.IndexOf("="c)
            ' Only lines with at least one character before "=" count. The key is trimmed and
            ' compared case-sensitively, and the first matching line wins, e.g. " XslPath = xsl "
            ' yields "xsl".
            If i > 0 AndAlso wLine.Substring(0, i).Trim = wKey Then Return wLine.Substring(i + 1).Trim
        Next
        Return ""
    End Function

    ''' <summary>
    ''' デフォルトIniファイルの値。資料先Path は exe のフォルダからの位置を絶対パスにし、最後に区切りを付けて返す。
    ''' ほかのキー（XslPath など）は 資料先Path の下のフォルダ名をそのまま返す。
    ''' </summary>
    Public Function Get_Default(ByVal wKey As String) As String
        Dim wValue As String = Ini_Read(Path.Combine(DataDir, "Default.ini"), wKey)
        ' Every key other than 資料先Path comes back exactly as Ini_Read returns it, with no path
        ' handling.
        If wKey <> "資料先Path" Then Return wValue
        ' Backslashes become the platform separator before combining. A relative value such as
        ' "..\Docs" with the exe in C:\App\ resolves to C:\Docs, an absolute value replaces the
        ' base folder, and an empty value yields the exe folder itself.
        wValue = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, wValue.Replace("\"c, Path.DirectorySeparatorChar)))
        ' Trimming and then appending leaves exactly one trailing separator, so a subfolder name
        ' can be concatenated directly, as Form_File does.
        Return wValue.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
    End Function

    ''' <summary>購入した「鍵」の値（Data\Key.ini）。鍵が無ければ ""。</summary>
    Public Function Get_Key(ByVal wKey As String) As String
        Return Ini_Read(Path.Combine(DataDir, "Key.ini"), wKey)
    End Function

    ''' <summary>
    ''' COBOL の PICTURE 編集。9 は0も数字で、Z は先頭の0を空白にする。カンマは、その前の桁が
    ''' すべて空白のときは空白になる。例: (12,"9999")="0012", (0,"ZZZ,ZZ9")="      0", (1234,"ZZZ,ZZZ")="  1,234"
    ''' </summary>
    Public Function Cobol_Format(ByVal wValue As Object, ByVal wPicture As String) As String
        ' The digit count comes only from 9 and Z; commas and other characters are copied, not
        ' counted.
        Dim wDigits As Integer = wPicture.Count(Function(c) c = "9"c OrElse c = "Z"c)
        ' The absolute integer part is left-padded with zeros and cut to the rightmost wDigits
        ' digits. The sign and fraction are dropped and a longer value keeps its low digits, e.g.
        ' (-12.7,"999") gives "012" and (12345,"999") gives "345".
        Dim wNum As String = Right(New String("0"c, wDigits) & Format(Fix(Math.Abs(Val(wValue))), "0"), wDigits)
        Dim wOut As String = ""
        ' Suppression starts on. Once a nonzero digit or any 9 switches it off, it stays off for
        ' the rest of the picture.
        Dim wSuppress As Boolean = True
        Dim d As Integer = 0
        For Each c As Char In wPicture
            If c = "9"c OrElse c = "Z"c Then
                ' Trace of (1234,"ZZZ,ZZZ"): wNum is "001234". The first two Z meet zeros and give
                ' spaces, the third meets 1 and ends suppression, so the comma prints: "  1,234".
                If wNum(d) <> "0"c OrElse c = "9"c Then wSuppress = False
                wOut &= If(wSuppress, " ", wNum(d))
                d += 1
            Else
                ' A non-digit character is blanked while suppression is on, so every picture
                ' character yields exactly one output character and the result has the picture's
                ' length.
                wOut &= If(wSuppress, " ", c)
            End If
        Next
        Return wOut
    End Function

    ' フォームごとの保存ファイル: 資料先Path & ConfigPath の "<ホスト名>-<フォーム名>.INI"
    Private Function Form_File(ByVal wForm As Form) As String
        ' 資料先Path already ends in a separator, so ConfigPath is appended as a plain folder name.
        ' The folder is created on every call, which does nothing if it already exists.
        Dim wDir As String = Get_Default("資料先Path") & Get_Default("ConfigPath")
        Directory.CreateDirectory(wDir)
        ' The host-name prefix gives each machine its own file per form, so machines sharing the
        ' folder keep separate positions.
        Return Path.Combine(wDir, System.Net.Dns.GetHostName & "-" & wForm.Name & ".INI")
    End Function

    ''' <summary>
    ''' All_UNload で保存したフォームの状態を戻す（旧 Me_Load の代用）。位置と大きさはフォームへ、
    ''' wText にはフォルダ(All_UNload の第4引数)、wScale に第2引数、wText2 に第3引数、6つの数値と
    ''' wRemarks（名前|値|…）はそれぞれの引数へ戻す。保存が無いときは Top/Left を -1 にして、ほかは変えない。
    ''' </summary>
    Public Sub All_load(ByVal wForm As Form, ByVal wText As TextBox, Optional ByRef wText2 As String = "",
                        Optional ByRef wScale As String = "", Optional ByVal wDummy1 As String = "", Optional ByVal wDummy2 As String = "",
                        Optional ByRef wInt1 As Integer = 0, Optional ByRef wInt2 As Integer = 0, Optional ByRef wInt3 As Integer = 0,
                        Optional ByRef wInt4 As Integer = 0, Optional ByRef wInt5 As Integer = 0, Optional ByRef wInt6 As Integer = 0,
                        Optional ByRef wRemarks As String = "")
        Dim wFile As String = Form_File(wForm)
        ' With no saved file only Top and Left change, to -1. Size, the text box and all ByRef
        ' values keep what the caller passed.
        If Not File.Exists(wFile) Then
            wForm.Top = -1
            wForm.Left = -1
            Exit Sub
        End If
        Dim w() As String = File.ReadAllLines(wFile)
        ' Val parses each line as a number, so a blank line gives 0.
        wForm.Top = Val(w(0)) : wForm.Left = Val(w(1)) : wForm.Width = Val(w(2)) : wForm.Height = Val(w(3))
        wScale = w(4) : wText2 = w(5) : wText.Text = w(6)
        wInt1 = Val(w(7)) : wInt2 = Val(w(8)) : wInt3 = Val(w(9)) : wInt4 = Val(w(10)) : wInt5 = Val(w(11)) : wInt6 = Val(w(12))
        wRemarks = w(13)
    End Sub

    ''' <summary>フォームを閉じる前に、位置・大きさと渡された値を保存する（旧 Local_Unload の代用）。</summary>
    Public Sub All_UNload(ByVal wForm As Form, Optional ByVal wScale As String = "", Optional ByVal wText2 As String = "",
                          Optional ByVal wDir As String = "",
                          Optional ByVal wInt1 As Integer = 0, Optional ByVal wInt2 As Integer = 0, Optional ByVal wInt3 As Integer = 0,
                          Optional ByVal wInt4 As Integer = 0, Optional ByVal wInt5 As Integer = 0, Optional ByVal wInt6 As Integer = 0,
                          Optional ByVal wRemarks As String = "")
        ' This order is the contract with All_load: position, size, scale, text2, folder, the six
        ' integers, then remarks, each on its own line. The integers become text through implicit
        ' conversion.
        Dim w() As String = {wForm.Top, wForm.Left, wForm.Width, wForm.Height, wScale, wText2, wDir,
                             wInt1, wInt2, wInt3, wInt4, wInt5, wInt6, wRemarks}
        File.WriteAllLines(Form_File(wForm), w)
    End Sub

End Class
