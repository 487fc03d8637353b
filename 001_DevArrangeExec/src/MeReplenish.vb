' Partial half of a Windows Forms class that holds its designer-declared controls and its
' form-level state, and releases its component container when disposed. The remaining fields are
' plain form-level variables: a database connection and SQL text, date inputs, the grid rows with
' a saved copy beside them, asset lists, and calendar bookkeeping.
Imports System.Data.SqlClient
Imports SystemAdmin
Imports DevDefine.ProcDB
Imports DevDefine.ESSystem

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MeReplenish
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Form is disposed even if releasing the component
        ' container throws.
        Try
            ' When disposing is False, the call comes from finalization, so the managed components
            ' are left alone and only the base cleanup runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Pic16 As PictureBox
    Friend WithEvents Pic27 As PictureBox
    Friend WithEvents Pic17 As PictureBox
    Friend WithEvents Pic26 As PictureBox
    Friend WithEvents Pic18 As PictureBox
    Friend WithEvents Pic25 As PictureBox
    Friend WithEvents Pic19 As PictureBox
    Friend WithEvents Pic24 As PictureBox
    Friend WithEvents Pic20 As PictureBox
    Friend WithEvents Pic23 As PictureBox
    Friend WithEvents Pic21 As PictureBox
    Friend WithEvents Pic22 As PictureBox
    Friend WithEvents LblMonth1_E As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents GridMain As DataGridView
    Friend WithEvents PnlGridFooter As Panel
    Friend WithEvents TxtComment As TextBox
    Friend WithEvents LblGridFooter As Label
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents GridMenu As ContextMenuStrip
    Friend WithEvents LblTotalPrice As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents ContextTimeMenu As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem4 As ToolStripMenuItem
    Friend WithEvents TxtTime1 As TextBox
    Friend WithEvents TxtTime2 As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents BtnTime1 As Button
    Friend WithEvents BtnTime2 As Button

    Dim HiKg As String
    Dim HiKan As String

    ''' <summary>
    ''' The connection and SQL text are declared without New, so they stay Nothing until something
    ''' assigns them.
    ''' </summary>
    Dim cnn As ADODB.Connection
    Dim lstrSQL As String

    Dim InputDate1 As DateTime
    Dim InputDate2 As DateTime
    Dim InputDateSwitch As Integer

    Dim CalendarStartDate1 As DateTime
    Dim CalendarStartDate2 As DateTime

    ''' <summary>
    ''' The array starts as Nothing, and its used length is kept separately in MeGridData_Cnt, which
    ''' starts at 0.
    ''' </summary>
    Private MeGridData() As MeGridData_Type
    Private MeGridData_Cnt As Integer

    ''' <summary>
    ''' These Bak_ fields keep a second set of the user, device, date, time, grid-row and comment
    ''' values alongside the live ones.
    ''' </summary>
    Private Bak_UserCode As String
    Private Bak_DeviceCode As String
    Private Bak_Date As String
    Private Bak_Time1 As String
    Private Bak_Time2 As String
    Private Bak_MeGridData() As MeGridData_Type
    Private Bak_Comment As String

    Dim AssetItemCode() As String ' 資産区分ラベル -1
    Dim AssetItemName() As String ' 資産区分ラベル -1


    '-----------------------------------------------------------------------------
    'カレンダーコントロール定義
    '-----------------------------------------------------------------------------
    Dim CalendarSelectedDate As DateTime
    Dim CalendarYear1 As Integer
    Dim CalendarMonth1 As Integer
    Dim CalendarFirstWeek1 As Integer
    ''' <summary>
    ''' The day counts are typed Object, so any use of them is late-bound.
    ''' </summary>
    Dim CalendarDayCount1 As Object
    Dim CalendarYear2 As Integer
    Dim CalendarMonth2 As Integer
    Dim CalendarFirstWeek2 As Integer
    Dim CalendarDayCount2 As Object
    Dim CalendarIsHilight As Boolean
    Dim CalendarBakIndex As Integer
    Dim CalendarBakDayCount As Integer
    Dim CalendarBakFirstWeek As Integer
    ''' <summary>
    ''' Being a Const, this box count is fixed when the code is compiled and cannot be changed while
    ''' the program runs.
    ''' </summary>
    Const CalendarBoxCount As Integer = 37
End Class
