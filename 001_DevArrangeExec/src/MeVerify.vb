' Declares the designer half of a Windows Forms window: its child controls and the private state
' the form's logic works with. The controls include picture boxes, a six-column grid, a combo box,
' text boxes, labels, header and footer panels, and a context menu. The state includes paired date
' and calendar fields suffixed 1 and 2, grid column indexes, master-data arrays and drag flags.
' Dispose frees the designer component container before the base form disposes itself.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Windows.Forms.VisualStyles
Imports System.Diagnostics.Eventing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MeVerify
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even if disposing the component container
        ' throws.
        Try
            ' The container is only disposed on an explicit Dispose call, when disposing is True;
            ' on the finalizer path it is left alone. The Nothing check covers a form whose
            ' container was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Eighteen picture boxes, Pic13 through Pic30, are declared in interleaved order. WithEvents
    ''' lets Handles clauses in the form's code bind to their events.
    ''' </summary>
    Friend WithEvents Pic13 As PictureBox
    Friend WithEvents Pic30 As PictureBox
    Friend WithEvents Pic14 As PictureBox
    Friend WithEvents Pic29 As PictureBox
    Friend WithEvents Pic15 As PictureBox
    Friend WithEvents Pic28 As PictureBox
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
    Friend WithEvents BtnImage As Button
    Friend WithEvents Label7 As Label
    Friend WithEvents CmbVerifyDiv As ComboBox
    Friend WithEvents TxtTime As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TxtNextDate As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents GridMain As DataGridView
    Friend WithEvents PnlGridFooter As Panel
    Friend WithEvents TxtComment As TextBox
    Friend WithEvents LblGridFooter As Label
    Friend WithEvents PnlGridHeader As Panel
    Friend WithEvents LblGridHeader2 As Label
    Friend WithEvents LblGridHeader1 As Label
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewCheckBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewCheckBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents PicArrow As PictureBox
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem3 As ToolStripMenuItem

    Private R_ProcName As String
    Private R_OptMode As String
    Private R_OptData As String
    Private R_ArrangeCode As String

    Private Me_Loaded As Boolean
    Dim DEFAULT_BasePath As String
    Dim DEFAULT_DiagramPath As String
    Dim DEFAULT_JpegPath As String

    Private Col_Number As Integer
    Private Col_Check As Integer
    Private Col_Name As Integer
    Private Col_Value As Integer
    Private Col_Check2 As Integer
    Private Col_Value2 As Integer

    Private InputDate1 As Date
    Private InputDate2 As Date
    Private InputDateSwitch As Integer

    Private CalendarStartDate1 As Date
    Private CalendarStartDate2 As Date

    Private SaveMode As String
    Private ProcMode As String
    '構造体定義
    Private DepartMaster() As DepartMaster_Type
    Private RoomMaster() As RoomMaster_Type
    Private RidgeMaster() As RidgeMaster_Type

    '選択日付
    Private CalendarSelectedDate As Date

    Private CalendarYear1 As Integer
    Private CalendarMonth1 As Integer
    Private CalendarFirstWeek1 As Integer
    ''' <summary>
    ''' This field has no As clause, so under Visual Basic rules it is typed Object rather than
    ''' Integer like its neighbours; CalendarDayCount2 is the same.
    ''' </summary>
    Private CalendarDayCount1
    Private CalendarYear2 As Integer
    Private CalendarMonth2 As Integer
    Private CalendarFirstWeek2 As Integer
    Private CalendarDayCount2

    Private CalendarIsHilight As Boolean
    Private CalendarBakIndex As Integer
    Private CalendarBakDayCount As Integer
    Private CalendarBakFirstWeek As Integer

    ''' <summary>
    ''' A Const without an As clause takes the type of its literal, Integer here.
    ''' </summary>
    Private Const CalendarBoxCount = 37
    ''' <summary>
    ''' The array is declared without a size and must be allocated before any element is read or
    ''' assigned.
    ''' </summary>
    Private PicCalendar() As PictureBox

    'ドラッグ設定
    Private bDrag As Boolean
    ''' <summary>
    ''' Point is a value type, so this holds (0,0) until the drag code assigns it.
    ''' </summary>
    Private ptDragStart As Point
End Class
