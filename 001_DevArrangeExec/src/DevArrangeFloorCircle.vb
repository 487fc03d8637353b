' Declares the state of a designer-generated Windows Forms form: its label, button and picture-box
' controls, an ADO connection with three recordsets, and many parallel arrays for room-division
' squares, device icons and remarks. It also declares late-bound Excel automation objects, an
' image ColorMatrix, and the user32 PrintWindow import for drawing a control into a device
' context. Dispose frees the designer component container and then always runs the base form's
' disposal.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DevArrangeFloorCircle
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets procedures in this class attach with a Handles clause. Assigning a
    ''' new control to one of these fields moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents LblSubModeMsg As System.Windows.Forms.Label
    Friend WithEvents BtnSubModeOk As System.Windows.Forms.Button
    Friend WithEvents LblSubModeMsg2 As System.Windows.Forms.Label
    Friend WithEvents LblTopMsg As System.Windows.Forms.Label
    Friend WithEvents PicCircle As System.Windows.Forms.PictureBox

#Region "定数定義"
    Private HiKg As String
    Private HiKan As String

    'グローバル変数の宣言
    Private cnn As ADODB.Connection         'DB接続用Connection
    ''' <summary>
    ''' Recordsets kept as form fields stay open and positioned between method calls until code
    ''' closes or replaces them.
    ''' </summary>
    Private lobjDevice As ADODB.Recordset
    Private lobjRoom As ADODB.Recordset
    Private lobjConfig As ADODB.Recordset

#End Region
#Region "画面変数"
    Private R_ParaArrangeCode As String  '引数でわたってきたValueを格納する変数
    Private R_ParaDevChange As String   '引数でわたってきたValueを格納する変数
    Private R_DeviceChange As String
    Private R_ParaDiagramName As String '引数でもらった変数
    Private R_RidgeCode As String       '連棟Codeをセットする
    Private R_Proc As String            '処理Codeをセットする
    Private R_ProcSub As String            '処理Subcodeをセットする
    Private R_ParaDispOption As String           '引数でもらった変数
    Private R_TargetDeviceType As String
    Private R_TargetDeviceSubType As String

    Private Flg_StartUpFilter As Boolean
    ''' <summary>
    ''' Unlike Flg_StartUpFilter, this holds a String, so any test on it compares text rather than
    ''' True or False.
    ''' </summary>
    Private Flg_SubTypeFilter As String

    Const R_DepartCount As Integer = 99
    Private Label_Depart() As System.Windows.Forms.Label
    Private Label_Depart_Pos As Integer

    '部屋分割用初期位置配列
    Private PicBox_DepartSquare_Left() As Integer 'Label_Roomのlabel幅位置の保持
    Private PicBox_DepartSquare_Left_Wid() As Integer 'Label_Roomのlabel幅位置の保持
    Private PicBox_DepartSquare_Width() As Integer
    Private PicBox_DepartSquare_Top() As Integer
    Private PicBox_DepartSquare_Top_Hig() As Integer
    Private PicBox_DepartSquare_Height() As Integer

    '分割情報
    Private R_SplitDepart() As String     '部屋コードの保持
    ''' <summary>
    ''' Parallel to R_SplitDepart. R_SplitDepartCnt must not exceed the sizes these arrays are
    ''' given, or indexing runs past their bounds.
    ''' </summary>
    Private R_Splitleft() As Integer     '座標の保持
    Private R_SplitTop() As Integer     '座標の保持
    Private R_SplitDepartCnt As Integer     '分割の数

    ''ﾗﾍﾞﾙサイズ
    Private Label_DepartNewSize As Size

    ''ラベル移動した時の座標保持  
    Private X_PosZen As Integer    '変更前の座標値を保持する
    Private Y_PosZen As Integer    '変更前の座標値を保持する

    Const R_SplitLeft_ScrollBarMoving As Integer = 6

    Private R_SplitWidth As Integer
    Private R_SplitHeight As Integer
    Private R_SplitName As String
    Private R_SplitRatio As Single


    Private PicBox_DepartSquare() As System.Windows.Forms.PictureBox '部屋の分割を四角で描く



    Private Dev_Count As Integer
    Private Icon_Count As Integer
    ''' <summary>
    ''' The picture boxes and the image and path lists are separate arrays. Keeping PicImage_Cnt in
    ''' step with how many entries are filled is up to the code that loads them.
    ''' </summary>
    Private PictureBox_DevArrange() As PictureBox
    Private PicImageList() As Image
    Private PicImagePathList() As String
    Private PicImage_Cnt As Integer

    Private Label_DevCode() As System.Windows.Forms.Label
    Private Dev_Pos As Integer

    Private R_DevArrangeCode() As String

    ''部屋分割アイコン移設用初期位置配列

    Private R_SplitIconleft() As Integer     '座標の保持
    Private R_SplitIconTop() As Integer     '座標の保持
    Private R_SplitIconCnt As Integer     '保持の数

    Private R_M90_yobi33 As Integer
    Private R_M90_yobi42 As Integer

#Region "R_ColorChangeの参照"
    ''' <summary>
    ''' Public fields can be read and changed by any code that holds this form instance, so their
    ''' values may be set from outside this class.
    ''' </summary>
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
    Public R_Icon_Circle As String
    Public R_iconCommenMoji As Integer

#End Region

    Const ArrangePos As Integer = 8


    Private R_cmb_DevCode_SelIdx As Integer

    Public StartSw As String
    Private Icon_config_Cnt As Short
    Private Icon_config_Cnt2 As Short

    ''ラベル用定数           
    Private Lbl_DevNewSize As Size

    Private Lbl_RemarksTop_Reserve As Integer   '左マウスで移動した時の座標保持
    Private Lbl_RemarksLeft_Reserve As Integer  '左マウスで移動した時の座標保持

    '備考保持用の配列
    Private R_RemarksTop() As String   'Label_Roomの座標の保持
    Private R_RemarksLeft() As String    'Label_Roomの座標の保持
    Private R_RemarksName() As String    'Label_Roomの座標の保持
    Private R_RemarksPos As Integer
    Private Lbl_Pos As Integer

    Private RemarksInfo() As RemarksInfoType

    Private FLoad_sw As String
    Private Remarks_Room_Flg As String
    Private lstrSQL As String
    Private IconInfo As String
    Private R_FormWidth As Integer
    Private R_FormHeight As Integer
    Private strRetPath As String

    Private Sagyou_heigth As Integer                '作業領域高さ
    Private Sagyou_width As Integer                 '作業領域幅

    Private MyImage As Bitmap
    Private p_Width As Integer
    Private p_Height As Integer

    '各MATRIX値
    Private R_MATRIX00 As String
    Private R_MATRIX11 As String
    Private R_MATRIX22 As String
    Private R_MATRIX33 As String

    Private R_FloorLeft As Integer
    Private R_FloorTop As Integer

    Private Panel_button_NewSize As Size

    Private DevArrangeTreeViewInstance As DevArrangeTreeView

    Public PlotInfo As PlotInfo_Type

    Private PlotRemarksInfo As PlotInfo_Type

    Private AdjustmentInfo As AdjustmentInfo_Type

    Private DepartMaster() As DepartMaster_Type

    Private RidgeMaster() As RidgeMaster_Type

    Private FloorScrollIni() As FloorScrollIni_Type

    Const LabelCount As Integer = 99
    Const R_RoomCount As Integer = 99                '連棟で使用する部屋の数
    Private Label_Room() As System.Windows.Forms.Label
    Private R_RoomCode() As String

    Private PictureBox_Frame() As System.Windows.Forms.PictureBox
    Private Frame_Pos As Integer
    Private BackFrame_Pos As Integer

    Private R_FrameTop As Integer     '図形の座標の保持
    Private R_FrameHeight As Integer     '図形の座標の保持
    Private R_FrameLeft As Integer
    Private R_FrameWidth As Integer
    Private R_FramePos_Mod As Integer

    '平面図座標の保持

    Private R_RoomTop As Integer    '部屋設定時、センタリング、各部屋の座標をDBに保持するため
    Private R_RoomLeft As Integer

    Private R_X_Left As Integer
    Private R_X_LeftWid As Integer
    Private R_Y_Top As Integer
    Private R_Y_TopHig As Integer

    Private bDrag As Boolean '部屋分割線がドラッグ中かどうか
    ''' <summary>
    ''' Point is a value type, so before any drag begins it holds (0,0) rather than Nothing.
    ''' </summary>
    Private ptDragStart As System.Drawing.Point
    ' カラーマトリックス
    Private cm As System.Drawing.Imaging.ColorMatrix
    Private ia As System.Drawing.Imaging.ImageAttributes

    '部屋分割で使用する 一旦機種転換欄がチェックが外される為、処理の最後に再チェックする
    '点滅している時にチェックを変更させない
    Private Bak_Check_Depart_Checked As Boolean 'Check_Depart.Checked

    'アイコン移動用情報配列
    Private RelocationInfo As RelocationInfo_Type
#End Region
    ''' <summary>
    ''' These are declared As Object, so each member call on them is resolved at run time through
    ''' COM late binding. Visual Basic compiles such calls only with Option Strict Off.
    ''' </summary>
    Private objExcel As Object
    Private objWorkBooks As Object
    Private objWorkBook As Object
    Private objSheet As Object
    Private objShapes As Object
    Private objShape As Object
    Private objRange As Object
    'win api printwindowを使って、コントロールを描画する
    Private Declare Function PrintWindow Lib "User32.dll" (ByVal hwnd As System.IntPtr, ByVal hDC As System.IntPtr, ByVal nFlags As Integer) As Boolean

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False, the call comes from finalization, and managed components
            ' must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placing this in Finally means the base form's cleanup still runs if
            ' components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
