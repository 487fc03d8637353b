' Holds the fields, control references and Win32 import for a Windows Forms floor-arrangement
' preview form. The declared state includes an ADODB connection and recordsets, arrays of Label
' and PictureBox controls for departments, rooms, frames, device icons and remarks, and Public
' icon-attribute fields that outside code can read or set. Drag, scaling, shape-selection and
' image-output state also sits here, so any methods of the class can share it. The Dispose
' override frees the designer container before the base form.
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DevArrangeFloorPreview

    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even when disposing the component container throws.
        Try
            ' When disposing is False (the finalizer path), managed components are left alone.
            ' components stays Nothing if the designer never created a container, so the check
            ' prevents a NullReferenceException.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form releases its own window handle and child controls here, after the
            ' container is handled.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers in any part of this partial class bind to these controls through
    ''' Handles clauses. Replacing a control instance rewires those handlers automatically.
    ''' </summary>
    Friend WithEvents ContextMenuStrip5 As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem8 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem11 As ToolStripMenuItem
    Friend WithEvents Cmb_DeviceChange As ComboBox
    Friend WithEvents PF_Filter As Button
    Friend WithEvents Check_Smallicon1 As CheckBox
    Friend WithEvents Pf_RemarksSearch As Button
    Friend WithEvents Cmb_DevCode As ComboBox
    Friend WithEvents Pf_Print As Button
    Friend WithEvents Pf_JpegOutput As Button
    ''' <summary>
    ''' ShapeHandleU/D/L/R, ShapeFrameU/D/L/R and ShapeCenter are plain Labels. Anything
    ''' shape-specific about them comes only from the code that positions and handles them.
    ''' </summary>
    Friend WithEvents ShapeHandleU As Label
    Friend WithEvents ShapeHandleD As Label
    Friend WithEvents ShapeHandleL As Label
    Friend WithEvents ShapeHandleR As Label
    Friend WithEvents ShapeFrameU As Label
    Friend WithEvents ShapeFrameD As Label
    Friend WithEvents ShapeFrameL As Label
    Friend WithEvents ShapeFrameR As Label
    Friend WithEvents ShapeMenu As ContextMenuStrip
    Friend WithEvents Pf_Shape As Button
    Friend WithEvents ShapeCenter As Label
    Friend WithEvents PF_EditMode As Button
    Friend WithEvents Cmb_DispScaling As ComboBox

    'データーベース接続
    Dim HiKg As String
    Dim HiKan As String
    ''' <summary>
    ''' The ADODB Connection and Recordset objects are COM objects. The Dispose override above does
    ''' not touch them, because they are not part of the components container.
    ''' </summary>
    Private cnn As ADODB.Connection
    Private lobjDevice As ADODB.Recordset                'DBアクセス用
    Private lobjRoom As ADODB.Recordset                'DBアクセス用
    Private lobjConfig As ADODB.Recordset                'DBアクセス用

    ''引数
    '装置図面構成クラス
    Private R_ParaArrangeCode As String
    Private R_ParaDevChange As String                                               '追加　20160614
    Private R_DeviceChange As String                                                '追加　20160614
    Private R_ParaDiagramName As String
    Private R_RidgeCode As String
    Private R_Proc As String
    Private R_ProcSub As String

    '各種フォームプロパティーテキスト
    Private Label_Depart() As Label
    Private Const R_DepartCount As Integer = 99
    Private Label_Depart_Pos As Integer

    '　画像番地初期値
    Private PicBox_DepartSquare_Left() As Integer
    Private PicBox_DepartSquare_Left_Wid() As Integer
    Private PicBox_DepartSquare_Width() As Integer
    Private PicBox_DepartSquare_Top() As Integer
    Private PicBox_DepartSquare_Top_Hig() As Integer
    Private PicBox_DepartSquare_Height() As Integer

    ''内部部課クラス
    Private R_SplitDepart() As String
    Private R_Splitleft() As Integer
    Private R_SplitTop() As Integer
    Private R_SplitDepartCnt As Integer
    Private Label_DepartNewSize As Size

    ''移動時の差異
    Private X_PosZen As Integer
    Private Y_PosZen As Integer

    '　横移動アイコン
    Private Const R_SplitLeft_ScrollBarMoving As Integer = 6
    Private Const R_SplitTop_ScrollBarMoving As Integer = 76
    Private R_SplitWidth As Integer
    Private R_SplitHeight As Integer
    Private R_SplitRatio As Single
    Private R_SplitName As String
    '　横移動アイコン
    Private PicBox_DepartSquare() As PictureBox
    Dim Dev_Count As Integer
    Dim Icon_Count As Integer
    Private PictureBox_DevArrange() As PictureBox    '画像
    Private PicImageList() As Image                 'ピクチャーオブジェクト
    Private PicImagePathList() As String
    ''設備ラベル（設備図番用）
    Private PicImage_Cnt As Integer
    Private Label_DevCode() As Label
    Private Dev_Pos As Integer

    'アイコンを小さく（省略表示）
    Private R_Check_Smallicon1Flg As String       'アイコンを省略表示か動作するか判定フラグ(2→小さく 0→元に戻す)
    Private Label_Small_Count As Integer
    Private Label_Small_DevArrange() As Label
    Private Label_Small_DevArrangeBack() As Label
    Private Label_Small_DevArrangeOther() As Label
    Private Label_Small_DevArrangeOtherBack() As Label


    Private R_DevArrangeCode() As String         'アイコンコードを複数もってしまう
    Private R_SplitIconleft() As Integer
    Private R_SplitIconTop() As Integer
    Private R_SplitIconCnt As Integer
    Private R_M90_yobi33 As Integer
    Private R_M90_yobi42 As Integer



    ''設備アイコン表示用
    '戻りアイコン引数
    Public R_DeviceCode() As String
    Public R_ArrangeCode As String
    Public R_DMoji As String               'アイコン単１文字か判別用
    Public R_DMoji2 As String              'アイコン複数文字か判別用
    Public R_MojiFont As Integer           'フォントサイズ
    Public R_IconHigth As Integer          '高さ
    Public R_IconWidth As Integer         '幅
    Public R_IconBackColor As String       '背景色
    Public R_IconForeColor As String       '文字色
    Public R_DeviceType As String          '設備種類コード
    Public R_DeviceTypeName As String       '設備種類名
    Public R_DeviceSubType As String         '設備種類コード
    Public R_DeviceSubTypeName As String      '設備種類名
    Public R_IconTop As Integer          'アイコン配置場所Top
    Public R_IconLeft As Integer         'アイコン配置場所Left
    Public R_IconStartCode As String       '設備コード最小値
    Public R_IconEndCode As String          '設備コード最大値
    Public R_PictureFlg As String           '画像表示フラグ
    Public R_PicturePath As String          '画像パス

    Public R_iconCommenMoji As Integer      'コメント文字数

    ''' <summary>
    ''' ArrangePos is a fixed Integer of 8, used by name wherever the arrangement sequence value is
    ''' needed.
    ''' </summary>
    Private Const ArrangePos As Integer = 8                'DB更新用　装置基本情報配置順序連番

    'DB更新用　装置基本情報配置順序連番
    Private R_cmb_DevCode_SelIdx As Integer
    Private R_StokSyori As String

    Public StartSw As String
    ''' <summary>
    ''' Short holds values only up to 32767, so a counter kept in these two fields overflows above
    ''' that.
    ''' </summary>
    Private Icon_config_Cnt As Short
    Private Icon_config_Cnt2 As Short

    ''コメント用
    Private Const SearchRemarksCount As Integer = 99
    Private Label_SearchRemarks() As Label
    Private Lbl_DevNewSize As Size
    Private Lbl_RemarksTop_Reserve As Integer
    Private Lbl_RemarksLeft_Reserve As Integer
    Private R_RemarksTop() As String
    Private R_RemarksLeft() As String
    Private R_RemarksName() As String
    Private R_RemarksPos As Integer
    Private Lbl_Pos As Integer

    ''' <summary>
    ''' RemarksInfo stores one RemarksInfoType element per remark and, like the other dynamic arrays
    ''' here, needs ReDim before use.
    ''' </summary>
    Private RemarksInfo() As RemarksInfoType         'コメント情報格納用

    '再描画判定用
    Private FLoad_sw As String                        'フォームロード時判定フラグ
    Private Remarks_Room_Flg As String                'コメント時判定フラグ

    '更新対象用SQL
    Private lstrSQL As String

    Dim R_FormWidth As Integer
    Dim R_FormHeight As Integer

    '図面出力画像格納場所（constvbcrlf）
    Dim strRetPath As String
    Private Sagyou_heigth As Integer
    Private Sagyou_width As Integer

    '出力用
    Public MyImage As System.Drawing.Bitmap     '画像保存用

    Dim p_Width As Integer
    Dim p_Height As Integer

    Private R_MATRIX00 As String                             '追加 2016/06/02
    Private R_MATRIX11 As String                             '追加 2016/06/02
    Private R_MATRIX22 As String                             '追加 2016/06/02
    Private R_MATRIX33 As String                             '追加 2016/06/02

    Private R_FloorLeft As Integer                           'icon選択時の前のフロア配置変更位置
    Private R_FloorTop As Integer                            'icon選択時の前のフロア配置変更位置

    Private Panel_button_NewSize As Size                     '初期サイズ位置用(コメント用)

    Private FLoad_Cmb_MATRIX33 As String                     '出力時判定用

    Private DevArrangeTreeViewInstance As DevArrangeTreeView

    '加筆修正情報情報格納用　Private型𠮟構造体
    Private AdjustmentInfo As AdjustmentInfo_Type

    Dim DepartMaster() As DepartMaster_Type              '部課マスタ

    Dim FloorScrollIni() As FloorScrollIni_Type                    '表示方法結果格納用

    'ラベルは最大99まで
    Private Const LabelCount As Integer = 99
    Private Const R_RoomCount As Integer = 99
    Private Label_Room() As Label
    Private R_RoomCode() As String

    '枠は最大400まで
    Private Const FrameCount As Integer = 400
    Private PictureBox_Frame() As PictureBox
    Private Frame_Pos As Integer
    Private BackFrame_Pos As Integer
    Private R_FrameTop As Integer
    Private R_FrameHeight As Integer
    Private R_FrameLeft As Integer
    Private R_FrameWidth As Integer
    Private R_FramePos_Mod As Integer

    Private R_RoomTop As Integer
    Private R_RoomLeft As Integer
    Private R_X_Left As Integer
    Private R_X_LeftWid As Integer
    Private R_Y_Top As Integer
    Private R_Y_TopHig As Integer

    ''追加分
    Private ShapeArrange() As ShapeArrange_Type                                                                  '図形クラス
    Private ShapeArrangeCnt As Integer
    Private ShapeTargetIndex As Integer                                                                          '選択中の図形
    Private ShapeMinSize As Integer

    Private r_scale As String                                                                                    '拡大率(表示用)

    '追加　20161108　チョイ上品な移動
    Private bDrag As Boolean                                                                                     'True の時 Drag中
    Private ptDragStart As Point                                                                                 '移動時の掴んだ位置を保持

    ''' <summary>
    ''' ColorMatrix and ImageAttributes come from System.Drawing.Imaging. ImageAttributes applies a
    ''' ColorMatrix when passed to Graphics.DrawImage and is IDisposable.
    ''' </summary>
    Private cm As ColorMatrix
    Private ia As ImageAttributes

    '条件部課チェックadd start 20171108
    Private Bak_Check_Depart_Checked As Boolean
    '条件部課チェックadd end 20171108

    Private MouseWheelFlg As String


    ''' <summary>
    ''' The empty Shared Function body is never run. DllImport binds the call to PrintWindow in
    ''' User32.dll, which draws the window identified by hwnd into the device context hDC and
    ''' returns False on failure. An nFlags value of 0 captures the whole window.
    ''' </summary>
    <DllImport("User32.dll")>
    Private Shared Function PrintWindow(ByVal hwnd As IntPtr, ByVal hDC As IntPtr, ByVal nFlags As Integer) As Boolean
    End Function

End Class
