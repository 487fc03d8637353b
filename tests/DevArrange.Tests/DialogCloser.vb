Imports Timer = System.Windows.Forms.Timer

''' <summary>
''' Closes the modal message boxes and dialogs that a job opens, so that a test does not block.
''' A WinForms timer runs on the test's UI thread inside the modal loop; each tick closes the
''' newest open form that is not one of the forms open when the closer was made, answering with
''' the given result (None: the Before action answers it), and keeps the text of each message box
''' (the caption of any other dialog) that it closed.
''' </summary>
Public Class DialogCloser
    Implements IDisposable

    Private ReadOnly _timer As New Timer With {.Interval = 200}
    Private ReadOnly _known As New HashSet(Of Form)
    Public ReadOnly Texts As New List(Of String)
    Public Result As DialogResult = DialogResult.Cancel
    ' 閉じる前にダイアログを操作する処理（任意）
    Public Before As Action(Of Form)

    Public Sub New(Optional result As DialogResult = DialogResult.Cancel)
        Me.Result = result
        For Each f As Form In Application.OpenForms
            _known.Add(f)
        Next
        AddHandler _timer.Tick, AddressOf Tick
        _timer.Start()
    End Sub

    ' 既知のフォームを加える（テストが開いた画面は閉じない）
    Public Sub Keep(f As Form)
        _known.Add(f)
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs)
        For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            Dim f As Form = Application.OpenForms(i)
            If _known.Contains(f) OrElse Not f.Modal Then Continue For
            ' Mono のファイルダイアログは縮小画像を作るスレッドが錠を持ったまま画面を待つので、その間に
            ' 「Save」を押すと止まる。錠が取れた時だけ操作する（取れない時は次の tick で）
            Dim wLock As Object = ThumbnailLock(f)
            If wLock IsNot Nothing AndAlso Not Threading.Monitor.TryEnter(wLock) Then Exit For
            Try
                ' Mono's message box draws its text itself and keeps it in a private field
                Dim msg = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Texts.Add(If(msg IsNot Nothing, CStr(msg.GetValue(f)), f.Text))
                If Before IsNot Nothing Then Before(f)
                If Result <> DialogResult.None Then f.DialogResult = Result
            Finally
                If wLock IsNot Nothing Then Threading.Monitor.Exit(wLock)
            End Try
            Exit For
        Next
    End Sub

    ' Mono の MWFFileView が縮小画像を作っている時、その作成器の錠
    Private Shared Function ThumbnailLock(c As Control) As Object
        For Each child As Control In c.Controls
            If child.GetType().Name = "MWFFileView" Then
                Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                Dim creator As Object = child.GetType().GetField("thumbCreator", flags).GetValue(child)
                Return creator?.GetType().GetField("lockobject", flags).GetValue(creator)
            End If
            Dim found As Object = ThumbnailLock(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Stop()
        _timer.Dispose()
    End Sub
End Class
