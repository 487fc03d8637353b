''' <summary>
''' アイコン設定：端末種別の一覧から1つ選ぶと、棚卸チェック画面の Label_GenData に「種別|名称」を出す
''' （その画面で図面の上に置くと新しい端末になる）。
''' </summary>
Public Class DevStokIconPlot
    Inherits DevArrangeTreeView

    ''' <summary>
    ''' Turns off the tree's checkboxes and hides the search and cancel buttons. Clicking a node is
    ''' then the only action left in this window.
    ''' </summary>
    Public Sub New(ByVal ParaProc As String, ByVal ParaTop As Integer, ByVal ParaLeft As Integer, ByVal ParaHeight As Integer, ByVal ParaDeviceChange As Integer)
        MyBase.New(ParaProc, ParaTop, ParaLeft, ParaHeight, ParaDeviceChange)
        Text = "アイコン設定"
        DevTreeView.CheckBoxes = False
        Pf_Search.Hide()
        Pf_Cancel.Hide()
    End Sub

    ''' <summary>
    ''' Does nothing while the stock-check floor preview is missing or disposed. Each node's Tag
    ''' must be set, or ToString throws. The label goes 5 pixels inside Panel_Base2's top-left
    ''' corner and is brought to the front so it sits above the drawing.
    ''' </summary>
    Private Sub DevTreeView_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles DevTreeView.NodeMouseClick
        If cDevStokFloorPreview Is Nothing OrElse cDevStokFloorPreview.IsDisposed Then Return
        With cDevStokFloorPreview.Label_GenData
            .Text = e.Node.Tag.ToString & "|" & e.Node.Text
            .Location = New Point(cDevStokFloorPreview.Panel_Base2.Left + 5, cDevStokFloorPreview.Panel_Base2.Top + 5)
            .Show()
            .BringToFront()
        End With
    End Sub

End Class
