Imports DevArrangeExec
Imports Timer = System.Windows.Forms.Timer

''' <summary>The start: MainProc.Main opens the menu, and the menu's buttons open their screens.</summary>
Public Class StartTests

    ' Main を走らせ、メニューが開いたら wCheck を行ってメニューを閉じる（Main はそこで戻る）。
    ' 画面の処理で起きた例外（Application.ThreadException）も失敗にする
    Private Sub RunMain(wCheck As Action)
        Dim wTimer As New Timer With {.Interval = 100}
        Dim wErrors As New List(Of String)
        Dim wOnError As Threading.ThreadExceptionEventHandler = Sub(o, e) wErrors.Add(e.Exception.ToString())
        AddHandler wTimer.Tick, Sub()
                                    wTimer.Stop()
                                    Try
                                        wCheck()
                                    Catch ex As Exception
                                        wErrors.Add(ex.ToString())
                                    End Try
                                    cMenu.Close()
                                End Sub
        AddHandler Application.ThreadException, wOnError
        wTimer.Start()
        Try
            MainProc.Main()
        Finally
            RemoveHandler Application.ThreadException, wOnError
        End Try
        Assert.Empty(wErrors)
    End Sub

    ' ボタンを押し（開いたメッセージは閉じる）、画面が開いたかを返す
    Private Function Opens(wButton As Button, wForm As Func(Of Form)) As Boolean
        Using closer As New DialogCloser(DialogResult.OK)
            wButton.PerformClick()
        End Using
        Return wForm() IsNot Nothing AndAlso wForm().Visible
    End Function

    <Fact>
    Public Sub Main_OpensTheMenu_WhoseButtonsOpenTheirScreens()
        DataAccessTests.FreshDb()
        RunMain(Sub()
                    Assert.True(cMenu.Visible)
                    ' 試用版の初回起動：使用期限を決めたメッセージのあと端末配置が開く
                    Assert.True(Opens(cMenu.Pf_DevArrange, Function() cDevArrange))
                    Assert.Equal("端末配置（架空の施設）", cDevArrange.Text)
                    Assert.True(Opens(cMenu.Pf_DiagramDialogPreview, Function() cDiagramDialogPreview))
                    Assert.True(Opens(cMenu.Pf_DevStokDialogPreview, Function() cDevStokDialogPreview))
                    Assert.True(Opens(cMenu.Pf_DevStokTotal, Function() cDevStokTotal))
                    Assert.True(Opens(cMenu.Pf_DevHelp, Function() cDevHelp))
                    Assert.True(Opens(cMenu.Pf_Maintenance, Function() cMaintenance))
                    Assert.True(Opens(cMaintenance.Pf_ConfigInput, Function() cConfigInput))
                    Assert.True(Opens(cMaintenance.Pf_FormSize, Function() cFormSize))
                    Assert.True(Opens(cMaintenance.Pf_DetailListInput, Function() cDetailListInput))
                    Assert.True(Opens(cMaintenance.Pf_ColorDialog, Function() cColorDialog))
                End Sub)
    End Sub
End Class
