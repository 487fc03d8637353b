''' <summary>棚卸チェック画面（DevStokFloorPreview）のアイコン絞込。DevArrangeTreeView と同じ働き。</summary>
Public Class DevStokIconTree
    Inherits DevArrangeTreeView

    ''' <summary>
    ''' Passes every argument straight to DevArrangeTreeView's constructor and adds nothing of its
    ''' own.
    ''' </summary>
    Public Sub New(ByVal ParaProc As String, ByVal ParaTop As Integer, ByVal ParaLeft As Integer, ByVal ParaHeight As Integer, ByVal ParaDeviceChange As Integer)
        MyBase.New(ParaProc, ParaTop, ParaLeft, ParaHeight, ParaDeviceChange)
    End Sub

End Class
