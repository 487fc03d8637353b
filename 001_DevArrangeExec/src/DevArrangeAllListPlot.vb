Imports DevClassLib

''' <summary>
''' 端末一覧（フロア図面：情報設定へのプロット用）。行を押すとその資産番号・機器区分・機器モデルを
''' 情報設定画面（DevArrangeFloorPlot）の Label_GenData に出し、図面のアイコンに置くと更新される。
''' 更新されると MeisaiGridView_Feedback でその行に印を付ける。
''' </summary>
Public Class DevArrangeAllListPlot
    Inherits DevArrangeAllList2

    Protected R_PlotType As Integer = 0             'PlotInfo.AllListPlotType

    Public Sub New(Optional ByVal ParaRidgeCode As String = "")
        MyBase.New(0, If(ParaRidgeCode = "", "", "Ridge"), ParaRidgeCode)
        Text = "端末一覧（情報設定）"
    End Sub

    Private Sub MeisaiGridView_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles MeisaiGridView.CellMouseDown
        If e.Button <> MouseButtons.Left OrElse e.RowIndex < 0 Then Return
        If cDevArrangeFloorPlot Is Nothing OrElse cDevArrangeFloorPlot.IsDisposed Then Return
        With wList(CInt(MeisaiGridView.Rows(e.RowIndex).Tag))
            cDevArrangeFloorPlot.PlotInfo.Clear()
            cDevArrangeFloorPlot.PlotInfo.SrcRowIndex = e.RowIndex
            cDevArrangeFloorPlot.PlotInfo.AllListPlotType = R_PlotType
            cDevArrangeFloorPlot.Label_GenData_Show(Trim(.M01_Assetno & " " & .M01_yobi(15) & " " & .M01_yobi(17)),
                                                     "assetno|" & .M01_Assetno & "|yobi15|" & .M01_yobi(15) & "|yobi17|" & .M01_yobi(17), Cursor.Position.Y)
        End With
    End Sub

    ''' <summary>情報設定画面で更新された行に印を付ける（sendValue は "assetno|番号"）</summary>
    Public Sub MeisaiGridView_Feedback(ByVal senderName As String, ByVal mode As String, ByVal srcRowIndex As Integer,
                                       ByVal labelTag As String, ByVal arrangeCode As String, ByVal sendValue As String)
        If srcRowIndex < 0 OrElse srcRowIndex >= MeisaiGridView.Rows.Count Then Return
        MeisaiGridView.Rows(srcRowIndex).DefaultCellStyle.BackColor = Color.LightGray
    End Sub

End Class
