Imports DevClassLib

''' <summary>
''' 端末一覧（フロア図面：情報設定へのプロット用）。行を押すとその資産番号・機器区分・機器モデルを
''' 情報設定画面（DevArrangeFloorPlot）の Label_GenData に出し、図面のアイコンに置くと更新される。
''' 更新されると MeisaiGridView_Feedback でその行に印を付ける。
''' </summary>
Public Class DevArrangeAllListPlot
    Inherits DevArrangeAllList2

    ''' <summary>
    ''' 0 here and 1 in DevArrangeAllListPlot2. The value is copied into PlotInfo on row clicks and
    ''' used to choose the filter's DispType.
    ''' </summary>
    Protected R_PlotType As Integer = 0             'PlotInfo.AllListPlotType
    Friend WithEvents Pf_Filter As New Button With {.Text = "フィルター", .Width = 80}

    Public Sub New(Optional ByVal ParaRidgeCode As String = "")
        ' An empty ridge code gives proc "", so every department is listed. Otherwise only that
        ' ridge is listed.
        MyBase.New(0, If(ParaRidgeCode = "", "", "Ridge"), ParaRidgeCode)
        Text = "端末一覧（情報設定）"
        Panel_button.Controls.Add(Pf_Filter)
    End Sub

    ''' <summary>
    ''' フィルター条件入力（DevArrangeFilter）を開く。フィルターは cDevArrangeAllList2 の端末から条件の値を作り、
    ''' 結果を DispType 0 なら取込（cDevArrangeAllListPlot2）、ほかは一覧（cDevArrangeAllListPlot）に返す
    ''' </summary>
    Private Sub Pf_Filter_Click(sender As Object, e As EventArgs) Handles Pf_Filter.Click
        ' × は隠すだけ：この一覧のものなら選んだ条件のまま出し直す
        If cDevArrangeFilter Is Nothing OrElse cDevArrangeFilter.IsDisposed OrElse cDevArrangeAllList2 IsNot Me Then
            ' The filter belongs to another list, or has been closed, so it is rebuilt for this
            ' one.
            If cDevArrangeFilter IsNot Nothing AndAlso Not cDevArrangeFilter.IsDisposed Then cDevArrangeFilter.Close()
            ' Set before the filter is built, because the filter reads its terminals from
            ' cDevArrangeAllList2.
            cDevArrangeAllList2 = Me
            ' 1 - R_PlotType gives DispType 1 for this list (type 0) and 0 for the import list
            ' (type 1), so results come back to the list that opened the filter.
            cDevArrangeFilter = New DevArrangeFilter(1 - R_PlotType, "", "", "")
        End If
        cDevArrangeFilter.Show()
    End Sub

    ''' <summary>閉じるとき、この一覧のフィルターも閉じる</summary>
    Private Sub Me_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Only the list that owns the shared filter clears it; another list's filter is left
        ' alone.
        If cDevArrangeAllList2 IsNot Me Then Exit Sub
        cDevArrangeAllList2 = Nothing
        If cDevArrangeFilter IsNot Nothing AndAlso Not cDevArrangeFilter.IsDisposed Then cDevArrangeFilter.Close()
    End Sub

    Private Sub MeisaiGridView_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles MeisaiGridView.CellMouseDown
        ' Ignores header clicks (RowIndex -1) and any button other than the left one.
        If e.Button <> MouseButtons.Left OrElse e.RowIndex < 0 Then Return
        ' Clicks do nothing unless the 情報設定 screen is open.
        If cDevArrangeFloorPlot Is Nothing OrElse cDevArrangeFloorPlot.IsDisposed Then Return
        With wList(CInt(MeisaiGridView.Rows(e.RowIndex).Tag))
            cDevArrangeFloorPlot.PlotInfo.Clear()
            ' Stores the grid row index, not the wList index, because MeisaiGridView_Feedback
            ' colours grid rows.
            cDevArrangeFloorPlot.PlotInfo.SrcRowIndex = e.RowIndex
            cDevArrangeFloorPlot.PlotInfo.AllListPlotType = R_PlotType
            ' For example, asset A1, yobi15 PC and yobi17 M2 show "A1 PC M2" and tag
            ' "assetno|A1|yobi15|PC|yobi17|M2". Trim only strips the outer spaces when a value is
            ' blank.
            cDevArrangeFloorPlot.Label_GenData_Show(Trim(.M01_Assetno & " " & .M01_yobi(15) & " " & .M01_yobi(17)),
                                                     "assetno|" & .M01_Assetno & "|yobi15|" & .M01_yobi(15) & "|yobi17|" & .M01_yobi(17), Cursor.Position.Y)
        End With
    End Sub

    ''' <summary>情報設定画面で更新された行に印を付ける（sendValue は "assetno|番号"）</summary>
    Public Sub MeisaiGridView_Feedback(ByVal senderName As String, ByVal mode As String, ByVal srcRowIndex As Integer,
                                       ByVal labelTag As String, ByVal arrangeCode As String, ByVal sendValue As String)
        ' An index outside the current rows, for instance after the grid was refilled, is ignored.
        If srcRowIndex < 0 OrElse srcRowIndex >= MeisaiGridView.Rows.Count Then Return
        ' Only the background colour is changed; the other arguments are not used here.
        MeisaiGridView.Rows(srcRowIndex).DefaultCellStyle.BackColor = Color.LightGray
    End Sub

End Class
