Imports DevArrangeExec

''' <summary>受け入れで見つけて直した不具合</summary>
Public Class AcceptDevArrangeTests

    ' メニューの「終了」はタスクトレイのアイコンを消してから終わる（出したままだと Mono ではトレイのある画面で
    ' 終了時にアイコンの後始末が例外になる）
    <Fact>
    Public Sub MenuEnd_HidesTheTrayIcon()
        ' Starts from a fresh database so the main form opens with its tray icon visible; clicking
        ' the menu's end item must leave that icon hidden.
        DataAccessTests.FreshDb()
        StartTests.RunMain(Sub()
                               Assert.True(cDevArrange.NotifyIcon1.Visible)
                               cMenu.Pf_End.PerformClick()
                               Assert.False(cDevArrange.NotifyIcon1.Visible)
                           End Sub)
    End Sub
End Class
