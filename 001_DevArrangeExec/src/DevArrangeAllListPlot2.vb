''' <summary>端末一覧（取込）：全部署の端末を情報設定画面へプロットする（AllListPlotType 1）。</summary>
Public Class DevArrangeAllListPlot2
    Inherits DevArrangeAllListPlot

    Public Sub New()
        MyBase.New("")
        ' Set after the base constructor, before the filter or plot clicks read it.
        R_PlotType = 1
        Text = "端末一覧（取込）"
    End Sub

End Class
