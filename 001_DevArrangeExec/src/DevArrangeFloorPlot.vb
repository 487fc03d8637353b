' Holds the disposal logic and the form-level state of the floor plot form. This includes an ADO
' connection and three recordsets, sets of arrays for section labels, section picture boxes and
' device icons, remark positions, drag state and image color helpers. Fields rather than locals
' carry this data, so it lasts across event handlers for as long as the form lives. A Win32
' PrintWindow declaration is included so a window's image can be captured into a device context.
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DevArrangeFloorPlot
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even when disposing the component container throws,
        ' so the base form's cleanup is never skipped.
        Try
            ' The container is released only on an explicit Dispose call (disposing True). On the
            ' finalizer path other managed objects must not be touched. The container can be
            ' Nothing when no container-based components were created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form disposal releases the window handle and the child controls, so it must
            ' run last.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers bind through Handles clauses. Assigning a new control to one of
    ''' these fields moves those handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem8 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem11 As ToolStripMenuItem
    Friend WithEvents Pf_ListPlot As Button
    Friend WithEvents PF_Filter As Button
    Friend WithEvents Pf_JpegOutput As Button
    Friend WithEvents Pf_Print As Button
    Friend WithEvents Cmb_DevCode As ComboBox
    Friend WithEvents ContextMenuStrip6 As ContextMenuStrip
    Friend WithEvents 削除ToolStripMenuItem As ToolStripMenuItem

    Dim HiKg As String
    Dim HiKan As String

    ''' <summary>
    ''' Kept at form level so one connection can serve every handler instead of being reopened in
    ''' each call.
    ''' </summary>
    Dim cnn As ADODB.Connection 'DB接続用

    Dim lobjDevice As ADODB.Recordset
    Dim lobjRoom As ADODB.Recordset
    Dim lobjConfig As ADODB.Recordset

    '親Formから受取り

    Dim R_ParaArrangeCode As String
    Dim R_ParaDevChange As String

    'formから受取り
    Dim R_DeviceChange As String    '機番選択切り替えフラグ

    Dim R_ParaDiagramName As String

    Dim R_RidgeCode As String

    Dim R_Proc As String        'プロシージャ
    Dim R_ProcSub As String     'サブプロシージャ

    '保存用スプリットデータ
    Const R_DepartCount As Integer = 99 'デバイス数

    ''' <summary>
    ''' Arrays declared without bounds stay Nothing until ReDim or assignment. Indexing one earlier
    ''' raises NullReferenceException.
    ''' </summary>
    Dim Label_Depart() As Windows.Forms.Label

    Dim Label_Depart_Pos As Integer

    ''' <summary>
    ''' Each coordinate and size of a section picture box is kept in its own Integer array rather
    ''' than in a single Rectangle.
    ''' </summary>
    Dim PicBox_DepartSquare_Left() As Integer        '座標　左を保存(Left = L)
    Dim PicBox_DepartSquare_Left_Wid() As Integer    'サイズ左幅	Width
    Dim PicBox_DepartSquare_Width() As Integer       'サイズ幅		Width
    Dim PicBox_DepartSquare_Top() As Integer         '座標　上を保存(Top = T)
    Dim PicBox_DepartSquare_Top_Hig() As Integer     'サイズ上幅	Hight
    Dim PicBox_DepartSquare_Height() As Integer      'サイズ高さ	Hight
    Dim R_SplitDepart() As String     '区画をセット
    Dim R_Splitleft() As Integer        '背景座標　左を保存
    Dim R_SplitTop() As Integer         '背景座標　上を保存
    Dim R_SplitDepartCnt As Integer       '区画カウント(進行中）
    ''' <summary>
    ''' Size is a value type, so this field holds its own copy, and later changes to a control's
    ''' Size do not flow into it.
    ''' </summary>
    Dim Label_DepartNewSize As System.Drawing.Size  '新しいサイズを保存
    Dim X_PosZen As Int32
    Dim Y_PosZen As Int32
    Const R_SplitLeft_ScrollBarMoving As Integer = 6      '背景用左スクロールの移動幅
    Dim R_SplitWidth As Integer                           '背景幅
    Dim R_SplitHeight As Integer                          '背景高さ
    Dim R_SplitName As String                           '背景名称
    Dim R_SplitRatio As Single                          '背景比率

    Dim PicBox_DepartSquare() As Windows.Forms.PictureBox

    Dim Dev_Count As Integer  '機器数

    ''' <summary>
    ''' PictureBox controls, their Image objects and their source paths are kept in separate arrays.
    ''' </summary>
    Dim PictureBox_DevArrange() As Windows.Forms.PictureBox 'アイコン画像表示用
    Dim PicImageList() As Image
    Dim PicImagePathList() As String
    Dim PicImage_Cnt As Integer

    Dim Label_DevCode() As Windows.Forms.Label
    Dim Dev_Pos As Integer                    '機器位置数
    Dim R_DevArrangeCode() As String      '機器配置コード
    Dim R_SplitIconleft() As Integer          'アイコンleft
    Dim R_SplitIconTop() As Integer           'アイコンtop
    Dim R_SplitIconCnt As Integer             'カウント(進行中）
    Dim R_M90_yobi33 As Integer
    Dim R_M90_yobi42 As Integer

    '--------------------------------------------------------------------------------------------------------
    Public R_DeviceCode() As String           '機番（デバイスが複数の場合１レコードにカンマ区切り）
    Public R_ArrangeCode As String            '機器配置コード
    Public R_DMoji As String                  '機器見出し
    Public R_DMoji2 As String                  '機器見出し
    Public R_MojiFont As Integer        '機器名文字フォント
    Public R_IconHigth As Integer             'アイコン高さ
    Public R_IconWidth As Integer             'アイコン幅
    Public R_IconBackColor As String          'アイコン背景色
    Public R_IconForeColor As String          'アイコン前景色
    Public R_DeviceType As String             '装置種別
    Public R_DeviceTypeName As String         '装置種別名
    Public R_DeviceSubType As String          '装置種別
    Public R_DeviceSubTypeName As String      '装置種別名
    Public R_IconTop As Integer               'アイコン上座標
    Public R_IconLeft As Integer              'アイコン左座標
    Public R_IconStartCode As String          'スタートコード
    Public R_IconEndCode As String            'エンドコード
    Public R_PictureFlg As String             'ピクチャーフラグ
    Public R_PicturePath As String            'ピクチャーパス
    Public R_Icon_Circle As String            '*丸　アイコン背景表示　1:丸を表示　2:丸を表示しない
    Public R_iconCommenMoji As Integer        '*コメント文字位置

    '--------------------------------------------------------------------------------------------------------
    Const ArrangePos As Integer = 8
    ''' <summary>
    ''' Int32 is the same type as Integer, so it mixes with the Integer fields without conversion.
    ''' </summary>
    Dim R_cmb_DevCode_SelIdx As Int32

    Public StartSw As String

    ''' <summary>
    ''' Int16 tops out at 32767. With VB's default overflow checking, counting past it raises
    ''' OverflowException.
    ''' </summary>
    Dim Icon_config_Cnt As Int16    '機器位置数
    Dim Icon_config_Cnt2 As Int16   '機器カウント

    Dim Lbl_DevNewSize As System.Drawing.Size  '新しいサイズを保存

    Dim Lbl_RemarksTop_Reserve As Int32   'コメント座標上保留
    Dim Lbl_RemarksLeft_Reserve As Int32  'コメント座標左保留

    ''' <summary>
    ''' Remark coordinates are stored as String. They must be converted before use as Top or Left,
    ''' and text that is not numeric fails that conversion.
    ''' </summary>
    Dim R_RemarksTop() As String 'コメント座標上
    Dim R_RemarksLeft() As String 'コメント座標左
    Dim R_RemarksName() As String 'コメント名称
    Dim R_RemarksPos As Int32       'カウント
    Dim Lbl_Pos As Int32            'カウント

    Dim RemarksInfo() As RemarksInfoType

    Dim FLoad_sw As String

    Dim Remarks_Room_Flg As String

    Dim lstrSQL As String '検索SQL

    Dim R_FormWidth As Integer
    Dim R_FormHeight As Integer

    Dim strRetPath As String

    Dim Sagyou_heigth As Integer
    Dim Sagyou_width As Integer

    Dim MyImage As Bitmap

    Dim p_Width As Integer
    Dim p_Height As Integer
    '-----------------------------------

    Dim R_MATRIX00 As String        '上間仕切り
    Dim R_MATRIX11 As String        '下間仕切り
    Dim R_MATRIX22 As String        '左間仕切り
    Dim R_MATRIX33 As String        '右間仕切り

    Dim R_FloorLeft As Int32        '現在の座標（Left）
    Dim R_FloorTop As Int32         '現在の座標（Top）

    Dim Panel_button_NewSize As System.Drawing.Size  '新しいサイズを保存
    Dim FLoad_Cmb_MATRIX33 As String  '新しいサイズを保存

    '---------------------------------------------
    Dim DevArrangeTreeViewInstance As DevArrangeTreeView

    ''' <summary>
    ''' Public, so code outside the form can read or set this plot information.
    ''' </summary>
    Public PlotInfo As PlotInfo_Type

    Dim PlotRemarksInfo As PlotInfo_Type

    Dim AdjustmentInfo As AdjustmentInfo_Type

    Dim DepartMaster() As DepartMaster_Type

    Dim FloorScrollIni() As FloorScrollIni_Type

    ''' <summary>
    ''' A drag spans several mouse events, so its flag and starting point must live in fields rather
    ''' than in locals.
    ''' </summary>
    Dim bDrag As Boolean        ' ドラッグ中ならTrue

    Dim ptDragStart As Point    ' ドラッグ開始位置

    ''' <summary>
    ''' A ColorMatrix takes effect only once it is set on an ImageAttributes and passed to
    ''' Graphics.DrawImage. ImageAttributes is IDisposable.
    ''' </summary>
    Dim cm As Imaging.ColorMatrix
    Dim ia As Imaging.ImageAttributes
    Dim Lbl_GenDataNewSize As System.Drawing.Size '新しいサイズを保存

    ''' <summary>
    ''' Win32 PrintWindow draws the window given by hwnd into the device context hDC, with nFlags
    ''' selecting options. It returns False on failure, so callers should check the result.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("User32.dll")>
    Private Shared Function PrintWindow(ByVal hwnd As IntPtr, ByVal hDC As IntPtr, ByVal nFlags As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Like every Boolean field, this starts as False until assigned.
    ''' </summary>
    Dim Bak_Check_Depart_Checked As Boolean

End Class
