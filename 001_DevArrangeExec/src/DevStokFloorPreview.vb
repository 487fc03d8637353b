' Holds the designer-managed half of a Windows Forms window: its controls, the disposal of the
' designer component container, and a large set of private fields. Those fields hold ADODB
' database handles, coordinate arrays, counters and flags for placing pictures, labels and frames
' on the form. The controls are Friend WithEvents fields, so handlers bound with Handles clauses
' follow whichever control instance is assigned. Arrays are declared without bounds and stay
' Nothing until allocated, so each counter paired with an array must stay within that array's
' allocated length. A native PrintWindow import lets the class ask Windows to render a window into
' a device context.
Option Strict Off
Option Explicit On

Imports ADODB
Imports DevClassLib.cDeviceSet
Imports System.Drawing.Imaging
Imports System.Diagnostics


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DevStokFloorPreview
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the component container throws,
        ' so the base form's handle and resources are still released.
        Try
            ' When disposing is False the call comes from finalization and managed components must
            ' not be touched, so only the base cleanup runs; components is also Nothing when the
            ' designer created no non-control components.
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
    ''' Friend WithEvents lets code in the same assembly reach these controls and lets Handles
    ''' clauses bind to them; assigning a new control to a field detaches handlers from the old one
    ''' and attaches them to the new one.
    ''' </summary>
    Friend WithEvents Lbl_ScanCurrent As Windows.Forms.Label
    Friend WithEvents TxtScanInput As Windows.Forms.TextBox
    Friend WithEvents BtnScanClose As Windows.Forms.Button
    Friend WithEvents BtnScanOK As Windows.Forms.Button
    Friend WithEvents GridScan As Windows.Forms.DataGridView
    Friend WithEvents Column1 As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel1 As Windows.Forms.Panel
    Friend WithEvents RadioDeviceCk As Windows.Forms.RadioButton
    Friend WithEvents RadioIconChangeOK As Windows.Forms.RadioButton
    Friend WithEvents Pf_IconPlot As Windows.Forms.Button
    Friend WithEvents Cmb_DeviceChange As Windows.Forms.ComboBox
    Friend WithEvents Pf_Close As Windows.Forms.Button
    Friend WithEvents PF_EditMode As Windows.Forms.Button
    Friend WithEvents Label_GenData As Windows.Forms.Label
    Friend WithEvents TxtIPAddress As Windows.Forms.TextBox
    Friend WithEvents LblScanMsg As Windows.Forms.Label
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents Lbl_IPAddress As Windows.Forms.Label
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents ToolStripMenuItem6 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents TxtDefaultGateway As Windows.Forms.TextBox
    Friend WithEvents Label5 As Windows.Forms.Label
    Friend WithEvents Lbl_DepartCode As Windows.Forms.Label
    Friend WithEvents Panel2 As Windows.Forms.Panel
    Friend WithEvents Pf_Shape As Windows.Forms.Button
    Friend WithEvents ToolStripSeparator1 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem4 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As Windows.Forms.ToolStripSeparator
    Friend WithEvents PictureBox_Remarks As Windows.Forms.PictureBox
    Friend WithEvents Pf_RemarksClose As Windows.Forms.Button
    Friend WithEvents Pf_Remarks3 As Windows.Forms.Button
    Friend WithEvents Pf_Remarks2 As Windows.Forms.Button
    Friend WithEvents Pf_Remarks1 As Windows.Forms.Button

#Region "付加項目"

    ''' <summary>
    ''' Dim at class level declares a Private field, and both strings start as Nothing.
    ''' </summary>
    Dim HiKg As String
    Dim HiKan As String


    ''' <summary>
    ''' ADODB connections and recordsets are COM objects that need an explicit Close; the Dispose
    ''' override above does not close them.
    ''' </summary>
    Private cnn As ADODB.Connection
    Private lobjDevice As ADODB.Recordset
    Private lobjRoom As ADODB.Recordset
    Private lobjConfig As ADODB.Recordset
    Private R_ParaArrangeCode As String
    Private R_ParaDevChange As String
    Private R_DeviceChange As String
    Private R_ParaDiagramName As String    'ダイアグラム名
    Private R_RidgeCode As String               '陵CODE
    Private R_DepartCode As String              '所属CODE
    Private R_Proc As String                 'プロセス内容
    Private R_ProcSub As String            'フロア処理の分岐
    ''' <summary>
    ''' If an array is allocated with ReDim x(R_DepartCount), it gets 100 slots, indices 0 through
    ''' 99, because VB upper bounds are inclusive.
    ''' </summary>
    Private Const R_DepartCount As Integer = 99
    Private R_DepartReadCnt As Integer '全体の所属数
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until allocated, and indexing it before
    ''' that throws NullReferenceException.
    ''' </summary>
    Private Label_Depart As Label()
    Private Label_Depart_Pos As Integer           'Label対象位置
    ''' <summary>
    ''' These six coordinate arrays share positions only if all are allocated to the same upper
    ''' bound; indexing a shorter one with another's position throws IndexOutOfRangeException.
    ''' </summary>
    Private PicBox_DepartSquare_Left() As Integer       '左座標
    Private PicBox_DepartSquare_Left_Wid() As Integer       '左座標(With方向)
    Private PicBox_DepartSquare_Width() As Integer        ' 幅   x No.39
    Private PicBox_DepartSquare_Top() As Integer          ' 上座標
    Private PicBox_DepartSquare_Top_Hig() As Integer        '上座標(Higt)
    Private PicBox_DepartSquare_Height() As Integer       ' 高さ y No.39
    Private R_SplitDepart() As String
    Private R_Splitleft() As Integer
    Private R_SplitTop() As Integer
    Private R_SplitDepartCnt As Integer

    Private Label_DepartNewSize As System.Drawing.Size
    Private X_PosZen As Integer
    Private Y_PosZen As Integer
    Private Const R_SplitLeft_ScrollBarMoving As Integer = 6 ' x No.39 縦のスクロールバー幅分ずれる。(大きい場合はマイナス)
    Private Const R_SplitTop_ScrollBarMoving As Integer = 76 ' y No.39 横のスクロールバーの高さ（タイトル＋フロアCode）分ずれる。

    Private R_SplitWidth As Integer
    Private R_SplitHeight As Integer
    ''' <summary>
    ''' A Single holds about seven significant digits, and with Option Strict Off assigning it to an
    ''' Integer rounds to even at run time, so a scaled value of 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Private R_SplitRatio As Single
    Private R_SplitName As String
    Private PicBox_DepartSquare() As PictureBox

    Private Dev_Count As Integer

    Private Icon_Count As Integer
    Private Icon_Pos As Integer              'PICTUREBOX-LABEL対象位置(端末)
    '' Icon格納PICTUREBOX
    Private PictureBox_DevArrange() As PictureBox       '端末PictureBOX
    ''' <summary>
    ''' Image objects kept here own GDI+ memory that the Dispose override does not release.
    ''' </summary>
    Private PicImageList() As Image
    Private PicImagePathList() As String
    Private PicImage_Cnt As Integer

    Private Label_DevCode() As Label                    '端末CODE
    Private Grab_X_Pos As Integer              '指定オブジェクトのX座標取得
    Private Grab_Y_Pos As Integer              '指定オブジェクトのY座標取得
    Private X_IconPosSt As Integer             'X軸移動開始位置(ICONの中心の座標)
    Private X_IconPosEd As Integer             'X軸移動終了位置
    Private Y_IconPosSt As Integer             'Y軸移動開始位置
    Private Y_IconPosEd As Integer             'Y軸移動終了位置

    Private Pic_端末NewSize As System.Drawing.Size '端末画像    new size

    Private R_DevArrangeCode() As String
    Private R_SplitIconleft() As Integer
    Private R_SplitIconTop() As Integer
    Private R_SplitIconCnt As Integer
    Private R_M90_yobi33 As Integer
    Private R_M90_yobi42 As Integer
    Private R_DeviceType_Old As String
    Private R_DeviceType_New As String

#End Region

#Region "ICON情報変数"
    Public R_DeviceCode() As String
    Public R_ArrangeCode As String
    Public R_DMoji As String
    Public R_DMoji2 As String
    Public R_MojiFont As Integer
    Public R_IconHigth As Integer
    Public R_IconWidth As Integer
    Public R_IconBackColor As String
    Public R_IconForeColor As String
    Public R_DeviceType As String
    Public R_DeviceTypeName As String
    Public R_DeviceSubType As String
    Public R_DeviceSubTypeName As String
    Public R_IconTop As Integer
    Public R_IconLeft As Integer
    Public R_IconStartCode As String
    Public R_IconEndCode As String
    Public R_PictureFlg As String
    Public R_PicturePath As String
    Public R_iconCommenMoji As Integer
#End Region

    Const ArrangePos As Integer = 8     '29.Nov.2010   表示名を追加
    Private R_cmb_DevCode_SelIdx As Integer                                     'R0.04.14 add

    Private R_StokSyori As String
    Private R_BtnScanOkFg As String 'スキャン後のＯＫボタン押下時の処理SW

#Region "帳票任意フォーム終了処理のためTaskPane Del 2011.12.26"
    ''' <summary>
    ''' Public, so the creating code can assign these before the form is shown.
    ''' </summary>
    Public StartSw As String            '終了処理SW
    Public RUserCode As String           'ログインUSER CODE 2011.12.26
    Public RUserName As String           'ログインUSER NAME 2011.12.26
#End Region

    Private Floor_LeftPos As Integer
    Private Floor_TopPos As Integer
    Private Depart_LeftPos As Integer
    Private Depart_TopPos As Integer
    Private Depart_RightPos As Integer
    Private Depart_BottomPos As Integer
    ''' <summary>
    ''' Short caps these counters at 32767; with VB's default overflow checking, incrementing past
    ''' that throws OverflowException instead of wrapping.
    ''' </summary>
    Private Icon_config_Cnt As Short
    Private Icon_config_Cnt2 As Short

#Region "リマークス検索用"
    Private Const SearchRemarksCount As Integer = 99
    Private Label_SearchRemarks As Label()             'Label
    Private Lbl_DevNewSize As System.Drawing.Size                                 'Label    new size
    Private Lbl_RemarksTop_Reserve As Integer                                '選択時ID格納
    Private Lbl_RemarksLeft_Reserve As Integer                                '選択時ID格納

    ''' <summary>
    ''' Coordinates are kept as strings; with Option Strict Off, assigning one to an Integer
    ''' property converts at run time and throws InvalidCastException for non-numeric text.
    ''' </summary>
    Private R_RemarksTop() As String                         ' リマークスアイコン上座標
    Private R_RemarksLeft() As String                                 ' リマークスアイコン左座
    Private R_RemarksName() As String          '          ' リマークスアイコン配置名称
    Private R_RemarksPos As Integer
    Private Lbl_Pos As Integer
#End Region

#Region "任意帳票項目ー＞検索内容情報"
    Private RemarksInfo() As RemarksInfoType                        'タスクＩＣＯＮ情報        退避
#End Region

    Private FLoad_sw As String
    Private Remarks_Room_Flg As String
    Private lstrSQL As String

    Private R_FormWidth As Integer
    Private R_FormHeight As Integer
    Private strRetPath As String
    Private Sagyou_heigth As Integer
    Private Sagyou_width As Integer

    ''' <summary>
    ''' Public Bitmap field; assigning a new bitmap does not free the GDI+ memory of the previous
    ''' one.
    ''' </summary>
    Public MyImage As System.Drawing.Bitmap


    Private p_Width As Integer
    Private p_Height As Integer

    Private R_MATRIX00 As String
    Private R_MATRIX11 As String
    Private R_MATRIX22 As String
    Private R_MATRIX33 As String

    Private R_FloorLeft As Integer
    Private R_FloorTop As Integer
    Private Panel_button_NewSize As System.Drawing.Size                                                '表示ボタン    new size
    Private FLoad_Cmb_MATRIX33 As String        'Cmb_MATRIX33用
#Region "レイアウト調整情報(新規追加)"
    Private AdjustmentInfo As AdjustmentInfo_Type 'レイアウト調整情報
#End Region
#Region "所属マスタ格納"
    Private DepartMaster() As DepartMaster_Type
#End Region
#Region "フロア形状マスタ格納"
    Private FloorScrollIni() As FloorScrollIni_Type
#End Region

#Region "所属部屋修正"

    Private Const LabelCount As Integer = 99
    Private Const R_RoomCount As Integer = 99        '所属数＝部屋の数と同じとする
    Private Label_Room() As Label                         'Label
    Private R_RoomCode() As String                        'カード部屋CODE

#End Region

#Region "所属部屋分割エリア"
    Private Const FrameCount As Integer = 400

    Private PictureBox_Frame() As PictureBox
    Private Frame_Pos As Integer '所属分割のカウント(左側座標用)　</26Oct2010>
    Private BackFrame_Pos As Integer '所属分割のカウント(右側座標用?)　</26Oct2010>

    Private R_FrameTop As Integer                                  'カード部屋分割列基準上座標
    Private R_FrameHeight As Integer                                          'カード部屋分割列高さ y No.39
    Private R_FrameLeft As Integer                                 'カード部屋分割列基準左座標
    Private R_FrameWidth As Integer                                '            列幅   x No.39
    Private R_FramePos_Mod As Integer        ' デバッグ用

    Private R_RoomTop As Integer                                  'カード部屋分割列上座標
    Private R_RoomLeft As Integer                                 'カード部屋分割列左座標
    ''' <summary>
    ''' Integer fields start at 0, so a position used before it has been computed places a control
    ''' at the top-left corner of its container.
    ''' </summary>
    Private R_X_Left As Integer                                   '座標の算出結果格納
    Private R_X_LeftWid As Integer                                '座標の算出結果格納用(With方向)
    Private R_Y_Top As Integer                                    '座標の算出結果格納
    Private R_Y_TopHig As Integer                                 '座標の算出結果格納用(Higt方向)
#End Region

#Region "任意帳票項目ー＞形状"
    Private ShapeArrange() As ShapeArrange_Type                   ' 形状情報格納変数
    Private ShapeArrangeCnt As Integer                            ' 形状管理数
    Private ShapeTargetIndex As Integer
    Private ShapeMinSize As Integer
#End Region

    Private r_scale As String

    ''' <summary>
    ''' Point is a value type, so ptDragStart reads as (0,0) until it is set, and its value is only
    ''' meaningful while bDrag is True.
    ''' </summary>
    Private bDrag As Boolean                       'マウスのドラッグ状態を表す
    Private ptDragStart As Point                   'マウスのドラッグ開始位置

    ''' <summary>
    ''' A ColorMatrix is a 5x5 matrix that, once passed to ImageAttributes.SetColorMatrix,
    ''' transforms each pixel's RGBA values when the image is drawn with Graphics.DrawImage; for
    ''' example, setting Matrix33 to 0.5 halves every pixel's alpha. Both fields are Nothing until
    ''' created, and ImageAttributes is disposable.
    ''' </summary>
    Private cm As ColorMatrix
    Private ia As System.Drawing.Imaging.ImageAttributes
    Private Lbl_GenDataNewSize As System.Drawing.Size '文言    new size

    Private MouseCtrlFlg As String
    Private Bak_Check_Depart_Checked As Boolean

    ''' <summary>
    ''' PrintWindow copies the visual content of the window identified by hwnd into the device
    ''' context hDC, and nFlags selects options such as capturing only the client area. The Boolean
    ''' result is False when the copy fails. A DC taken from Graphics.GetHdc must be returned with
    ''' ReleaseHdc before that Graphics is used again.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("User32.dll", EntryPoint:="PrintWindow")> _
    Private Shared Function PrintWindow(ByVal hwnd As IntPtr, ByVal hDC As IntPtr, ByVal nFlags As Integer) As Boolean
    End Function

End Class
