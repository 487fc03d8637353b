Imports System.ComponentModel
Imports System.Reflection

''' <summary>
''' Mono 6.8 の DataGridView は、セルを編集しても行を変更済み（IsCurrentCellDirty / IsCurrentRowDirty）にせず、
''' 行を離れても、グリッドからフォーカスが離れても RowValidating を起こさない。
''' .NET と同じく、入力で変更済みの印を付け、その行を離れた時に RowValidating を起こす
''' （Cancel なら元の行へ戻す）。また Mono は行の InheritedRowStyle にグリッドのフォントと文字色を継がず、
''' 行番号を描く RowPostPaint が Nothing のフォントで例外になりプログラムが終わるので、行を描く間だけ補う。
''' セルの文字は、行の高さが日本語の行送りに足りなくても描く。
''' .NET ではグリッド自身がするので何もしない。
''' </summary>
Friend Class MonoGrid

    ''' <summary>
    ''' If Mono's DataGridView lacks this private field, Join attaches nothing.
    ''' </summary>
    Private Shared ReadOnly DirtyField As FieldInfo = GetType(DataGridView).GetField("isCurrentCellDirty", BindingFlags.NonPublic Or BindingFlags.Instance)
    Private Shared ReadOnly RowValidatingMethod As MethodInfo = GetType(DataGridView).GetMethod("OnRowValidating", BindingFlags.NonPublic Or BindingFlags.Instance)

    Private WithEvents Grid As DataGridView
    ''' <summary>
    ''' RowEnter compares against this cell to tell a real row change from re-entering the same row.
    ''' </summary>
    Private LeftCell As Point                   '最後に離れたセル（列, 行）
    Private FilledStyle As DataGridViewCellStyle '描く間だけフォントと文字色を補った行のスタイル
    Private FilledFont As Font                  '補う前のフォントと文字色（行にフォントだけ指定があれば文字色だけ補う）
    Private FilledColor As Color

    ''' <summary>Mono で動いている時だけ、グリッドに行の検証をつなぐ</summary>
    Friend Shared Sub Join(ByVal dgv As DataGridView)
        ' The new instance stays alive through the grid's event handlers, which hold references to
        ' it.
        If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso DirtyField IsNot Nothing Then
            Dim wJoin As New MonoGrid
            wJoin.Grid = dgv
        End If
    End Sub

    Private Sub Grid_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles Grid.EditingControlShowing
        ' The editing control is reused, so the handler is removed before it is added to keep it
        ' from stacking.
        RemoveHandler e.Control.TextChanged, AddressOf Edit_TextChanged
        AddHandler e.Control.TextChanged, AddressOf Edit_TextChanged
    End Sub

    '入力された時に変更済みにする
    Private Sub Edit_TextChanged(sender As Object, e As EventArgs)
        ' Only text changes from the grid's current editor mark the cell dirty.
        If Grid.EditingControl Is sender Then DirtyField.SetValue(Grid, True)
    End Sub

    Private Sub Grid_RowLeave(sender As Object, e As DataGridViewCellEventArgs) Handles Grid.RowLeave
        LeftCell = New Point(e.ColumnIndex, e.RowIndex)
    End Sub

    '変更済みの行から別の行へ移った時、移り終えてから離れた行を検証する
    Private Sub Grid_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles Grid.RowEnter
        ' Validation runs only when the row really changes and the row left is dirty. BeginInvoke
        ' defers it until the move finishes, and the copy in wLeft keeps a later RowLeave from
        ' changing which row is checked.
        If e.RowIndex <> LeftCell.Y AndAlso Grid.IsCurrentRowDirty Then
            Dim wLeft As Point = LeftCell
            Grid.BeginInvoke(New Action(Sub() RowValidate(wLeft, True)))
        End If
    End Sub

    'フォーカスがグリッドから離れる時は、今の行を検証する
    Private Sub Grid_Validating(sender As Object, e As CancelEventArgs) Handles Grid.Validating
        ' The edit is committed first so that the cell holds the value being validated.
        If Grid.IsCurrentCellInEditMode Then Grid.EndEdit()
        If Grid.IsCurrentRowDirty AndAlso Grid.CurrentCell IsNot Nothing Then
            ' Cancelling here keeps focus in the grid; the current row is not moved, since focus
            ' is leaving rather than the row.
            e.Cancel = Not RowValidate(New Point(Grid.CurrentCell.ColumnIndex, Grid.CurrentCell.RowIndex), False)
        End If
    End Sub

    Private Sub Grid_RowPrePaint(sender As Object, e As DataGridViewRowPrePaintEventArgs) Handles Grid.RowPrePaint
        ' Only the missing parts are filled, and the originals are kept for Grid_RowPostPaint to
        ' restore.
        If e.InheritedRowStyle.Font Is Nothing OrElse e.InheritedRowStyle.ForeColor.IsEmpty Then
            FilledStyle = e.InheritedRowStyle
            FilledFont = FilledStyle.Font
            FilledColor = FilledStyle.ForeColor
            If FilledFont Is Nothing Then FilledStyle.Font = Grid.Font
            If FilledColor.IsEmpty Then FilledStyle.ForeColor = Grid.DefaultCellStyle.ForeColor
        End If
    End Sub

    'Mono はセルの文字を TextBoxControl（LineLimit）で描き、行の高さが日本語の行送りに足りないと何も描かない。
    '文字だけはその指定を外して描く（.NET と同じく、揃えはセルの継いだスタイルに従う）
    Private Sub Grid_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles Grid.CellPainting
        ' Cells already handled, header cells, and cells with no value are left to the grid.
        If e.Handled OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse e.FormattedValue Is Nothing Then Return
        ' Only text box cells that are not being edited are drawn here.
        If Not TypeOf Grid(e.ColumnIndex, e.RowIndex) Is DataGridViewTextBoxCell OrElse Grid(e.ColumnIndex, e.RowIndex).IsInEditMode Then Return
        ' Everything except the text is painted the normal way.
        e.Paint(e.ClipBounds, e.PaintParts And Not DataGridViewPaintParts.ContentForeground)
        Dim wFlags As TextFormatFlags = TextFormatFlags.EndEllipsis Or TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPrefix
        ' The vertical position is always centred. Any Center alignment adds HorizontalCenter, any
        ' Right alignment adds Right, and anything else stays left; for example, MiddleRight gives
        ' VerticalCenter or Right.
        If (e.CellStyle.Alignment And (DataGridViewContentAlignment.TopCenter Or DataGridViewContentAlignment.MiddleCenter Or DataGridViewContentAlignment.BottomCenter)) <> 0 Then wFlags = wFlags Or TextFormatFlags.HorizontalCenter
        If (e.CellStyle.Alignment And (DataGridViewContentAlignment.TopRight Or DataGridViewContentAlignment.MiddleRight Or DataGridViewContentAlignment.BottomRight)) <> 0 Then wFlags = wFlags Or TextFormatFlags.Right
        ' The text box is 2 pixels smaller in width and height than the cell. Selected cells use
        ' SelectionForeColor.
        TextRenderer.DrawText(e.Graphics, e.FormattedValue.ToString, e.CellStyle.Font, New Rectangle(e.CellBounds.X, e.CellBounds.Y, e.CellBounds.Width - 2, e.CellBounds.Height - 2),
                              If((e.State And DataGridViewElementStates.Selected) <> 0, e.CellStyle.SelectionForeColor, e.CellStyle.ForeColor), wFlags)
        e.Handled = True
    End Sub

    '画面の RowPostPaint の後で、補ったフォントと文字色を元に戻す
    Private Sub Grid_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs) Handles Grid.RowPostPaint
        ' The style is restored only when it is the same object that was filled for this row.
        If e.InheritedRowStyle Is FilledStyle Then
            FilledStyle.Font = FilledFont
            FilledStyle.ForeColor = FilledColor
            FilledStyle = Nothing
        End If
    End Sub

    Private Function RowValidate(ByVal wCell As Point, ByVal wMoveBack As Boolean) As Boolean
        ' A row index outside the grid counts as valid.
        If wCell.Y < 0 OrElse wCell.Y >= Grid.RowCount Then Return True
        Dim e As New DataGridViewCellCancelEventArgs(wCell.X, wCell.Y)
        RowValidatingMethod.Invoke(Grid, New Object() {e})
        ' For example, when validation is cancelled, the flag is cleared, CurrentCell moves back,
        ' the RowEnter this causes sees a clean row, and the flag is then set again.
        DirtyField.SetValue(Grid, False)                'いったん外す（元の行へ戻る時の RowEnter で検証し直さない）
        If e.Cancel AndAlso wMoveBack Then Grid.CurrentCell = Grid(wCell.X, wCell.Y)
        DirtyField.SetValue(Grid, e.Cancel)             '取り消された行は変更済みのまま
        Return Not e.Cancel
    End Function

End Class
