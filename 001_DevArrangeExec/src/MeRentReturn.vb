' Designer-side part of the MeRentReturn form: it disposes the form's component container and
' declares its controls and private state. The state holds strings, three folder paths, two input
' dates with an integer switch, and two parallel sets of calendar fields (suffix 1 and 2), plus
' unsized arrays for department, room and ridge master records.
Imports DevClassLib.MakeComCtrl
Imports DevClassLib.MakeSysPrc
Imports DevClassLib.MakeDataTable
Imports DevClassLib.modXMLProc
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MeRentReturn
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the component container throws.
        Try
            ' The container is released only on explicit disposal; the null check covers a form
            ' whose designer never created the container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form releases the window handle and its child controls here.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Twenty-five boxes, Pic47 through Pic71, are declared in interleaved order; WithEvents lets
    ''' Handles clauses attach event handlers to them.
    ''' </summary>
    Friend WithEvents Pic71 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic47 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic70 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic48 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic69 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic49 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic68 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic50 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic67 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic51 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic66 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic52 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic65 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic53 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic64 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic54 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic63 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic55 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic62 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic56 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic61 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic57 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic60 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic58 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic59 As System.Windows.Forms.PictureBox
    Friend WithEvents LblMonth1_E As System.Windows.Forms.Label
    Friend WithEvents LblMonth2_E As System.Windows.Forms.Label
    Friend WithEvents LblSaveMode As System.Windows.Forms.Label

    ''' <summary>
    ''' These strings have no initializer, so they are Nothing until assigned; callers comparing
    ''' them must allow for that.
    ''' </summary>
    Private R_ProcName As String
    Private R_OptMode As String
    Private R_OptData As String
    Private DEFAULT_BasePath As String
    Private DEFAULT_DiagramPath As String
    Private DEFAULT_JpegPath As String
    ''' <summary>
    ''' Unassigned Date fields hold Date.MinValue, not an empty value.
    ''' </summary>
    Private InputDate1 As Date
    Private InputDate2 As Date
    Private InputDateSwitch As Integer
    Private CalendarStartDate1 As Date
    Private CalendarStartDate2 As Date
    Private SaveMode As String
    Private ProcMode As String

#Region "Division Define"
    ''' <summary>
    ''' Arrays declared without bounds are Nothing until ReDim or assignment, so indexing them first
    ''' raises an exception.
    ''' </summary>
    Private DepartMaster() As DepartMaster_Type
    Private RoomMaster() As RoomMaster_Type
    Private RidgeMaster() As RidgeMaster_Type
#End Region

#Region "Calendar Define"
    Private CalendarSelectedDate As Date
    Private CalendarYear1 As Integer
    Private CalendarMonth1 As Integer
    Private CalendarFirstWeek1 As Integer
    ''' <summary>
    ''' Typed as Object, so any use is late-bound.
    ''' </summary>
    Private CalendarDayCount1 As Object
    Private CalendarYear2 As Integer
    Private CalendarMonth2 As Integer
    Private CalendarFirstWeek2 As Integer
    Private CalendarDayCount2 As Object
    ''' <summary>
    ''' The Bak fields start at zero and the Boolean at False.
    ''' </summary>
    Private CalendarIsHilight As Boolean
    Private CalendarBakIndex As Integer
    Private CalendarBakDayCount As Integer
    Private CalendarBakFirstWeek As Integer
    ''' <summary>
    ''' A compile-time constant, so it can size arrays or bound loops without changing at runtime.
    ''' </summary>
    Private Const CalendarBoxCount As Integer = 37

    ''' <summary>
    ''' Nothing until filled.
    ''' </summary>
    Private PicCalendar() As PictureBox
#End Region

End Class
