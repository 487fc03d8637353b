' Declares the designer-managed part of a Windows Forms window: a Dispose override, two controls
' exposed with WithEvents, and a long list of private form-level fields. The other partial parts
' of the class share these fields as state, including an ADODB connection, SQL text, string
' switches, unsized column-layout arrays for a detail list and a totals list, Short counters,
' DataTables and Office objects held as Object. No field gets an initial value here, so every
' array and string starts as Nothing until other code assigns it.
Imports ADODB
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Web.Script.Serialization
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports System.Threading
Imports System.ComponentModel


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FacilityAssets
    Inherits System.Windows.Forms.Form

    'Form は dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form's cleanup still runs if disposing the container
        ' throws.
        Try
            ' The disposing check skips managed cleanup when the call does not come from an
            ' explicit Dispose, and components stays Nothing when the designer created no
            ' container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base call comes last, so the container's components are released before the base
            ' form's own cleanup.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods elsewhere in the class bind with Handles clauses, and
    ''' assigning a new control to the field moves those handlers to it.
    ''' </summary>
    Friend WithEvents PrintGridView As DataGridView
    Friend WithEvents Cmb_PrintDeviceChange As ComboBox

    Private HiKg As String '秘匿レベル使用器材
    Private HiKan As String '秘匿レベル管理不能器材
    Private cnn As ADODB.Connection
    Private lstrSQL As String
    ''' <summary>
    ''' These switches are Strings, not Booleans, and they hold Nothing until set; in Visual Basic a
    ''' Nothing string compares equal to "" with the = operator.
    ''' </summary>
    Private FLoad_sw As String          'MODEロード完了判別用　追加 2017.05.11
    Private Search_sw As String         '検索実行判別用　追加 2017.05.16
    Private PLoad_sw As String          'タブテーブルロード判別
    Private Print_sw As String

    Private r_scale As String       '画面解像度

    Private Set_DispType As Integer     '画面表示位置
    Private Set_DepartCode As String    '住所コード　直近の利用者　 2017.07.21 

    Private Form_Width2 As Integer      '本来の 明細List表示幅

    Private Sagyou_heigth As Integer    '作業エリア高さ
    Private Sagyou_width As Integer     '作業エリア幅

    ''' <summary>
    ''' This one is a scalar, unlike the unsized arrays that follow.
    ''' </summary>
    Private MeisaiCol_ArrangeCode As Integer    '明細List 配列№Index
    ''' <summary>
    ''' Each of these arrays must be sized with ReDim before it is indexed, or any element access
    ''' throws a NullReferenceException.
    ''' </summary>
    Private MeisaiCol_Num() As Integer          '明細No
    Private TotalCol_Num() As Integer           '集計No

    Private MeisaiCol_Pos() As Integer          '明細位置
    Private MeisaiCol_PosWk() As Integer        '明細位置　退避エリア
    Private MeisaiCol_Pos1() As Integer         '明細位置
    Private TotalCol_Pos() As Integer           '集計位置
    ''' <summary>
    ''' The Excel position array exists in both an Integer form and a String form, and the two are
    ''' declared separately.
    ''' </summary>
    Private MeisaiCol_PosExcel() As Integer     'Excel出力明細位置 V20.0L
    Private MeisaiCol_PosExcel1() As String     '文字 明細位置 Excel V20.0L
    Private MeisaiCol_Use() As Integer          '表示可否
    Private TotalCol_Use() As Integer           '集計表示可否
    Private MeisaiCol_Ttl() As String           '明細 全体
    Private TotalCol_Ttl() As String            '集計 全体
    Private MeisaiCol_Val() As String           '明細項目名称
    Private TotalCol_Val() As String            '集計項目名称
    Private MeisaiCol_wid() As Integer          '明細項目幅
    Private TotalCol_wid() As Integer           '集計項目幅
    Private MeisaiCol_InputYesNo() As Integer   '入力可否
    Private TotalCol_InputYesNo() As Integer    '入力可否
    Private MeisaiCol_ExcelYesNo() As Integer   '出力可否
    Private TotalCol_ExcelYesNo() As Integer    '出力可否
    ''' <summary>
    ''' This is a single count, not an array, so it must be kept in step with the ExcelYesNo flags
    ''' by whatever code fills them.
    ''' </summary>
    Private MeisaiCol_ExcelYesNo_Cnt As Integer  '出力桁数
    Private MeisaiCol_UpdTarget() As Integer          '更新対象
    Private TotalCol_UpdTarget() As Integer           '更新対象

    Private MeisaiGrid_Col As Integer           '明細列数
    Private TotalGrid_Col As Integer            '集計列数
    Private MeisaiGrid_Items As Integer         '明細項目数
    Private TotalGrid_Items As Integer          '集計項目数
    Private MeisaiGrid_RowHeight As Integer     '明細行の高さ
    Private TotalGrid_RowHeight As Integer      '集計行の高さ
    Private TotalGrid_YokoG As Integer          '集計項目が横に並んだ数
    Private TotalGrid_YokoCnt As Integer        '集計項目が横に並んだ数 計算用
    Private MeisaiGrid_FontName As String       'フォント名
    Private TotalGrid_FontName As String        'フォント名
    Private MeisaiGrid_FontSize As Decimal      'フォントサイズ
    Private TotalGrid_FontSize As Decimal       'フォントサイズ
    Private MeisaiCol_Arrangement() As Integer
    Private TotalCol_Arrangement() As Integer
    ''' <summary>
    ''' Until assigned, this holds the enum's zero value, TextFormatFlags.Default.
    ''' </summary>
    Private formatFlgD As TextFormatFlags
    Private Grid_Border As String               '罫線
    Private FrozenCol As Integer

    Private HScrollBarPos As Integer
    Private HScrollChange As Integer
    Private MeisaiGrid_USBnumber As String
    Private SplitNo() As String
    Private Form_Height As Integer          'フォームの高さ(フォームの実寸)
    Private Form_Width As Integer           'フォームの幅(フォームの実寸)
    Private MeiSleepTime As Integer
    Private MeiDspCount As Integer
    Private sw_TabControlTotal As String
    Private TabControlTotal_SelIdx As Integer
    Private Set_Tab() As String             '選択Tab_No
    Private wkTabIndex As Integer
    Private wkDispType As Boolean
    Private Set_TotalCode As String   '迷導番号
    ''' <summary>
    ''' These are fixed column indexes of 9 and 10, independent of the layout arrays above, so
    ''' reordering grid columns needs both constants updated.
    ''' </summary>
    Private Const Col_Assetno As Integer = 9
    Private Const Col_Ip As Integer = 10
    ''' <summary>
    ''' The Short counters top out at 32767; incrementing past that in checked arithmetic raises an
    ''' OverflowException.
    ''' </summary>
    Private wDevice_Cnt As Short
    Private wDeviceIcon_Cnt As Short
    Private wDeviceIcon2_Cnt As Short
    Private wDevArrangeList_Cnt As Short
    Private wDepDeviceList_Cnt As Short
    Private wDevArrangeName_Cnt As Short
    Private wFacilityAssetsTotal_Cnt As Short
    Private wRoom_Cnt As Short
    Private wDepart_Cnt As Short
    Private wDepartCode() As String
    Private wDevicetype() As String
    Private wDevicesubtype() As String
    Private wAssetno As String
    Private wIp As String
    Private wConjunction As Short
    Private wDepartCnt As Short
    Private wDevicetypeCnt As Short
    Private wDevicesubtypeCnt As Short
    Private R_DemoDepart As String
    Private dtFilter As DataTable
    ''' <summary>
    ''' This is the only Public field here, and code outside the form can read or replace it.
    ''' </summary>
    Public dtAssetno As DataTable
    Private TotalType() As TotalType_type
    Private DeviceIcon() As DeviceIcon_type
    Private StartDir As String
    Private ProcName As String
    Private 利用者CD As String

    Private RowIndex As Integer
    Private TargetArrangeCode As String
    Private Devicechange As String
    Private R_Devicechange As String
    Private wkDeviceChangeText As String

    ''' <summary>
    ''' These are fixed indexes 0 and 1 for the first two columns of the grid they are used with.
    ''' </summary>
    Private Const COL_DevIdx As Integer = 0
    Private Const COL_Flg As Integer = 1

    Private wDataGridView As DataGridView

    ''' <summary>
    ''' Because these are typed as Object, every member call on them is late-bound and resolved at
    ''' run time, with no compile-time checking.
    ''' </summary>
    Private objExcel As Object
    Private objWorkBooks As Object
    Private objWorkBook As Object
    Private objSheet As Object
    Private DevArrangeTreeViewInstance As DevArrangeTreeView

    Private sDevicesubtype_Cnt As Integer
    Private Meisai_Kensu() As Integer               'JIGYOSHO_NO,ARRANGECODE,JIGYOUSYO_FLOORCODE,TOTAL_NO毎の合計
    ''' <summary>
    ''' These are two-dimensional arrays that hold totals as text, so numeric work on them requires
    ''' conversion.
    ''' </summary>
    Private Meisai_KingakuKei(,) As String          '明細ごとの金額の合計
    Private Meisai_SuryouKei(,) As String           '明細ごとの数量の合計
    Private mDeviceCodePos As String                '機器区分の位置(明細、集計)

    Private AssetNameMaster() As AssetName_Type
    Private sw_TabControl As String         'MODEのタブ選択保留用
    Private TabControl_SelIdx As Integer    'MODEのタブの選択番号
    Private Set_IconCode As String          '機器配置コード

    Private wProc As String                 '機器一覧呼び出し元
    Private wProcSub As String

    Private R_RidgeCode As String     '尾根コード
    Private wName_Cnt As Short
    Private sDepart_Cnt As Short            '事業所件数
    Private pDepart() As String             '事業所
    Private pDepart_Cnt As Short
    Private wDeviceIconList_Cnt As Short
    ''' <summary>
    ''' These are three independent unsized arrays, and nothing here ties their lengths together.
    ''' </summary>
    Private R_DepartCode() As String
    Private R_DepartName() As String
    Private R_FloorName() As String

End Class
