' Holds the state of a Windows Forms window; the shown code declares fields and one native
' function, with no logic of its own. The fields cover a database connection, fixed capacity
' constants, saved sizes and positions for the form and its panels, properties of the current
' icon, string arrays of per-entry settings, mouse drag coordinates, and late-bound Excel objects.
' A Win32 call renders a window into a device context. Numeric fields start at zero, string and
' array fields start as Nothing, and nothing in the shown code sets them or defines an order of
' use.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class DevArrange
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Private HiKg As String
    Private HiKan As String
    ''' <summary>
    ''' The connection is an ADO COM object; its fields and methods go through COM interop rather
    ''' than a .NET data provider.
    ''' </summary>
    Private cnn As ADODB.Connection
    ''' <summary>
    ''' These constants are fixed at compile time, so changing one changes every place that uses it.
    ''' </summary>
    Private Const HeadCount As Integer = 9999
    Private Const HeadCount2 As Integer = 29
    Private Const LabelCount As Integer = 99
    ''' <summary>
    ''' These Integer fields start at 0, so code that reads them before they are set sees a zero
    ''' size or position.
    ''' </summary>
    Private R_MeHeight As Integer
    Private R_MeWidth As Integer
    Private R_PanelHeight As Integer
    Private R_PanelWidth As Integer
    Private R_BaseHeight As Integer
    Private R_BaseWidth As Integer
    Private R_RemarksHeight As Integer
    Private R_RemarksWidth As Integer
    Private R_SplitLeft_ScrollBarMoving As Integer
    Private R_SplitTop_ScrollBarMoving As Integer
    Private R_SplitWidth As Integer
    Private R_SplitHeight As Integer
    Private R_SplitName As String
    Private R_BaseSquarePos As Integer
    Private R_BaseSquareLeft As Integer
    Private R_BaseSquareLeft_Last As Integer
    Private R_BaseSquareTop As Integer
    Private R_BaseSquareTop_Last As Integer
    Private R_BaseSquareWidth As Integer
    Private R_BaseSquareHeight As Integer
    ''' <summary>
    ''' Size is a structure, so this field keeps its own copy; changing its Width does not resize
    ''' any control it was copied from.
    ''' </summary>
    Private PicBox_BaseSquareNewSize As System.Drawing.Size
    Private R_SplitBaseSquarePos As Integer
    Private R_SplitBaseSquareLeft As Integer
    Private R_SplitBaseSquareTop As Integer
    Private R_SplitBaseSquareWidth As Integer
    Private R_SplitBaseSquareHeight As Integer
    Private Dev_Pos As Integer
    Private DevCopy_Pos As Integer
    Private Const Label_Small_Count As Integer = 499
    ''' <summary>
    ''' An array field declared with () and no bound is Nothing until ReDim gives it storage;
    ''' indexing it earlier throws NullReferenceException.
    ''' </summary>
    Public R_DeviceCode() As String
    ''' <summary>
    ''' The Public fields from here down can be read and set from outside the class as well as
    ''' inside.
    ''' </summary>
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
    Private Const ArrangePos As Integer = 8
    Private Const DeviceSu As Integer = 99
    Private Const Split_Su As Integer = 18
    Private R_ArrangeSquareLeft As Integer
    Private R_ArrangeSquareLeftWid As Integer
    Private R_ArrangeSquareTop As Integer
    Private R_ArrangeSquareTopHig As Integer
    Private R_DevArrange_Cnt As Integer
    Private r_ShiftMouseUp As String
    ''' <summary>
    ''' Short is 16 bits, and Visual Basic checks integer overflow by default, so adding 1 to 32767
    ''' throws OverflowException instead of wrapping.
    ''' </summary>
    Private Icon_config_Cnt As Short
    Private Icon_config_Cnt2 As Short
    Private Icon_config_Cnt3 As Short
    Private DevArrangeImport_Cnt As Short
    Private R_cmb_DevCode_SelIdx As Integer
    Private R_Check_Smallicon1 As String
    Private R_Check_Smallicon2 As String
    Private R_MATRIX00 As String
    Private R_MATRIX11 As String
    Private R_MATRIX22 As String
    Private R_MATRIX33 As String
    Private Panel_button_NewSize As System.Drawing.Size
    Private Sam_Pos As Integer
    Private Const R_RoomCount As Integer = 99
    Private R_RoomCode() As String
    Private Const FrameCount As Integer = 400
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
    Private Lbl_Pos As Integer
    Private Const SearchRemarksCount As Integer = 99
    Private Lbl_SearchPos As Integer
    Private Remarks_Room_Flg As String
    Private Const DevSub_Cnt As Integer = 9
    Private Const Label_DepartRemarks_Cnt As Integer = 2
    Private Set_FloorName As String
    Private R_DepartCode() As String
    Private Set_DepartCode As String
    Private Set_DepartName As String
    Private Set_NameCode As String
    Private Set_NameName As String
    Private Set_RoomCode As String
    Private set_RemarksSearchMewidth As Integer
    Private Set_DepartCodeCopy As String
    Private Set_RoomCodeCopy As String
    Private R_Row As Integer
    Private R_RowCnt As Integer
    ''' <summary>
    ''' These arrays have no bounds yet, so each needs a ReDim before use.
    ''' </summary>
    Private Row_Num() As Integer
    Private Col_Pos() As Integer
    Private Row_Pos() As Integer
    Private Row_Use() As Integer
    Private Row_Val() As String
    Private Lbl_RemarksTop_Reserve As Integer
    Private Lbl_RemarksLeft_Reserve As Integer
    Private Lbl_DevNewSize As System.Drawing.Size
    Private lstrSQL As String
    Private IconInfo As String
    Public UserCode As String
    Public UserName As String
    Public UserAuthority As String
    Public StartProcess As String
    Public StartSw As String
    Private strRetPath As String
    Private Me_TopSave As Integer
    Private Me_LeftSave As Integer
    Private Me_HeightSave As Integer
    Private Me_WidthSave As Integer
    Private SetMsgBoxReturn As String
    ''' <summary>
    ''' Long in Visual Basic is 64 bits, unlike the Integer width fields above.
    ''' </summary>
    Private SetDepartTreeViewMewidth As Long
    Private wdoc As System.Drawing.Printing.PrintDocument
    Private RDevice_Cnt As Short
    ''' <summary>
    ''' These fields are typed Object, so calls through them are late-bound and resolved at run
    ''' time, which needs Option Strict Off wherever their members are called.
    ''' </summary>
    Private objExcel As Object
    Private objWorkBooks As Object
    Private objWorkBook As Object
    Private objSheet As Object
    Private objRange As Object
    Private objShape As Object
    Private objShapes As Object
    Private MyImage As System.Drawing.Image
    Private p_Width As Integer
    Private p_Height As Integer
    Private R_DepRowIndex As Integer
    Private R_LeftTop As String
    Private RContextMenuStrip6_Text As String
    Private Grab_X_Pos As Integer
    Private Grab_Y_Pos As Integer
    Private X_IconPos As Integer
    Private Y_IconPos As Integer
    Private Pic_端末NewSize As System.Drawing.Size
    Private Config_DeviceName() As String
    Private Config_DeviceSubType() As String
    Private Config_Moji1() As String
    Private Config_Moji2() As String
    Private Config_PictureFlg() As String
    Private Config_PicturePath() As String
    Private Config_BackColor As String
    Private Config_ForeColor As String
    ''' <summary>
    ''' MouseEventArgs is a class, so both fields are Nothing until assigned, and reading X or Y
    ''' before then throws NullReferenceException.
    ''' </summary>
    Private sPos As System.Windows.Forms.MouseEventArgs
    Private ePos As System.Windows.Forms.MouseEventArgs
    Private bDrag As Boolean
    ''' <summary>
    ''' Point is a structure, so before any assignment this field is the point (0, 0), not Nothing.
    ''' </summary>
    Private ptDrag As System.Drawing.Point
    Private RoomOverlap As Decimal
    Private x_sPosSa As Integer
    Private y_sPosSa As Integer
    Private x_sPos As Integer
    Private x_ePos As Integer
    Private y_sPos As Integer
    Private y_ePos As Integer
    Private PictureBox_SplitNewSize As System.Drawing.Size
    Private Panel_DispScalingNewSize As System.Drawing.Size
    Private Const MAX_yobisuu As Integer = 99
    Private Lbl_Top As Integer
    Private Lbl_Left As Integer
    Private Lbl_Width As Integer
    Private ExcelOutputInfo As DevArrange.ExcelOutputInfo_Type

    ''' <summary>
    ''' The empty body is never run: the DllImport attribute binds the call to the PrintWindow
    ''' export of User32.dll, which copies the window named by hwnd into the device context hDC and
    ''' returns False on failure.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("User32.dll", EntryPoint:="PrintWindow")>
    Private Shared Function PrintWindow(ByVal hwnd As IntPtr, ByVal hDC As IntPtr, ByVal nFlags As Integer) As Boolean
    End Function
End Class
