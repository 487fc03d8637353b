' Partial Windows Forms class that declares the form-wide state for the device-arrangement screen
' and provides its constructor. The state includes ADODB recordsets, large fixed-size arrays of
' PictureBox and Label controls, "On"/"Off" string switches, column-position constants and
' primary-screen dimensions. All of these fields are initialised when an instance is created. The
' constructor then builds the designer controls, takes user code and name from one combined
' argument, and records whether a start process was passed in.
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports DevClassLib

Partial Public Class DevArrange
    Inherits Form

    ''' <summary>
    ''' Each form instance gets its own three recordsets, created empty at construction.
    ''' </summary>
    Private lobjDevice As New ADODB.Recordset
    Private lobjRoom As New ADODB.Recordset
    Private lobjConfig As New ADODB.Recordset

    ''' <summary>
    ''' VB array bounds are inclusive, so (3) gives four slots, (9999) gives ten thousand and (499)
    ''' gives five hundred.
    ''' </summary>
    Dim PicBox_BaseSquare(3) As PictureBox      '手動展開枠の四角（赤）
    Dim PicBox_SplitBaseSquare(3) As PictureBox '手動展開枠内の分割後の四角（青）
    Dim PictureBox_DevArrange(9999) As PictureBox         　　　　　　　　　'16マス内の機器を表示するピクチャーボックス

    ''' <summary>
    ''' Switches here hold the text "On" or "Off" rather than Boolean, so every test must compare
    ''' the exact string, case included.
    ''' </summary>
    Dim First_Flg As String = "Off"
    Dim Label_Small_DevArrange(499) As Label
    Dim Label_Small_DevArrangeBack(499) As Label
    Dim Label_Small_DevArrangeOther(499) As Label
    Dim Label_Small_DevArrangeOtherBack(499) As Label

    Dim Label_DevCode(9999) As Label
    Dim Label_DevCount(199) As Label
    Public R_DeviceCodeAll(99, 99) As String    '手動展開表記数配列

    Dim R_DeviceChange As String = "1"
    Dim R_DeviceChangePos(4) As String
    Dim R_Check_Smallicon1Flg As String = "Off"
    Dim R_Check_Smallicon2Flg As String = "Off"
    Dim Cmb_DevCodeFlg As String = "Off"

    Dim PictureBox_Circle(360) As PictureBox 　　　　　　　　　　　　　'点検時渡り回路ボタン
    Dim Label_Room(99) As Label                   '教室

    Dim PictureBox_Frame(400) As PictureBox 　　　　　　　　　　　　　'選択したい枠で使用中の場合、赤枠で囲む

    Dim sw_Remarks As String = "Off"
    Dim Label_Remarks(9999) As Label
    Dim Label_RemarksBack(9999) As Label
    Dim PictureBox_Tate(9999) As PictureBox
    Dim PictureBox_Yoko(9999) As PictureBox
    Dim PictureBox_TateBack(9999) As PictureBox
    Dim PictureBox_YokoBack(9999) As PictureBox
    Dim Label_SearchRemarks(99) As Label            '検索結果の"★"
    ''' <summary>
    ''' R_RemarksTop, R_RemarksLeft and R_RemarksName each hold four entries (0 to 3) that belong
    ''' together at the same index, and R_RemarksPos starts at the first one.
    ''' </summary>
    Dim R_RemarksTop(3) As String                   '元部分のタグ位置の３点
    Dim R_RemarksLeft(3) As String
    Dim R_RemarksName(3) As String
    Dim R_RemarksPos As Integer = 0

    Dim FLoad_sw As String = "On"
    Dim FLoad_Cmb_MATRIX33 As String = "On"
    Dim Label_DeviceSub(9) As Label
    Dim R_DeviceSubFlg As String = ""

    Dim Label_DepartRemarks(2) As Label
    ''' <summary>
    ''' -1 lies outside Label_DepartRemarks' index range 0 to 2.
    ''' </summary>
    Dim Lbl_DepartRemarks_Pos As Integer = -1 　　　　　　　　　　　　　'20220407

    Dim R_linkdivision1 As Integer = 1                       'DevArrangeFree.INIのDevArrangeFromCnt=value
    Dim R_BuildingSuu As Integer = 1                         'DevArrangeFree.INIのBuildingSuu=value

    ''' <summary>
    ''' These values are fixed positions; 3 is not used by any of them.
    ''' </summary>
    Dim P_DepartLock As Integer = 0                          '部課ロック
    Dim P_DepartCode As Integer = 1                          '部課コード
    Dim P_DepartName As Integer = 2                          '部課名
    Dim P_DiagramAddress As Integer = 4                      '図面名称
    Dim P_Yobi1 As Integer = 5                               '予備1
    Dim P_ReadOnly As Integer = 6                            '参照のみ
    Dim P_OperatingStation As Integer = 7                    '操作場所

    Dim sw_TabControl As String = "Off"
    Dim TabControl_SelIdx As Integer = 0

    Dim R_TweakFlg As String = ""
    Dim DepartLock As String = ""
    Dim DepartExclusive As String = ""
    Dim Departoperation As String = ""              '所属とユーザー権限のDGVをクリックしたときのc_DepartUser = RTrim(.Item(3).Value)
    Dim Updateterminal As String = ""
    Dim Pf_DepSearch_Sw As String = ""
    Dim R_DiagramAddress As String = ""

    'ADD 2022/10/17
    Dim s_DepartTanto As String = "Off"

    Public UserManageDepart(19) As String

    '追加 2022.06.29 エクセル関連
    Dim SelectPath As String = ""
    Dim Back_SelectPath As String = ""
    Dim Output_sw As String = "Off"                 'Cmb_select or Macroの時Macro
    Dim SelectPrinterName As String = ""            '印刷及び所定プリンター名称
    Dim Back_SelectPrinterName As String = ""       '印刷及び所定プリンター名称
    Dim objFile As String = ""
    Dim DspFile As String = ""
    Dim Printer As String = ""
    Dim R_資料先Path As String = ""

    'マルチディスプレイ用（幅、高さ）
    Dim Sagyou_heigth As Integer = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height        '作業領域の高さ（ピクセル単位）
    Dim Sagyou_width As Integer = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width          '作業領域の幅（ピクセル単位）
    Dim Screen_heigth As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height             '全体の高さ
    Dim Screen_width As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width               '全体の幅
    Dim sw_Click As String = ""

    'for Image
    Dim cm As New ColorMatrix
    Dim ia As New ImageAttributes               'ADD 2023/10/30

    Private m_iCommNo As Integer = -1         　 '新規

    '⑯振動及びブザー情報用
    Dim vibrator As Byte = 0                    '振動
    Dim buzzer As Byte = 1                      'ブザー

    Dim R_OutputMode As String = ""             '出力モードMacro or Cmb_Select

    Private cls_名称情報 As New ClassName
    Private cls_共通関数 As New ClassCommon

    '外部から呼ばれる
    Public Sub New(Optional ParaUser As String = "", Optional ParaProcess As String = "")

        ' Runs before InitializeComponent, so Config_Room already has 100 slots (0 to 99) while
        ' the controls are being built.
        ReDim Config_Room(99)

        'MyBase.New に続くすべてのコードは初期化の関数呼び出しに必要です。
        InitializeComponent()
        Dim sUser(1) As String
        ' Split replaces the two-slot array; "U1：Admin" gives "U1" and "Admin", split on the
        ' full-width colon only. Input without that colon yields one element.
        sUser = Split(ParaUser, "：")
        ' With a single element, UserCode gets the whole string and reading sUser(1) throws; the
        ' exception is swallowed, so UserName keeps its previous value.
        Try
            UserCode = sUser(0)
            UserName = sUser(1)
        Catch ex As Exception

        End Try

        StartProcess = ParaProcess

        ' Both branches set StartProcess to "DevArrange", discarding the passed value; only
        ' StartSw records whether ParaProcess was non-blank ("1") or blank or whitespace ("").
        If Trim(StartProcess) = "" Then
            StartSw = ""
            StartProcess = "DevArrange"
        Else
            StartSw = "1"
            StartProcess = "DevArrange"
        End If

    End Sub

End Class
