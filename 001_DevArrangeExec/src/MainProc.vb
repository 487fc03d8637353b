Imports DevClassLib

''' <summary>
''' 起動処理と、各画面が共用する画面インスタンス・配列・関数。
''' 画面は1種類につき1つだけ開き、閉じた画面は自分の c～ を Nothing に戻す。
''' </summary>
Module MainProc

    '--- 画面（1種類につき1つ）
    Public cMenu As Menu
    ''' <summary>
    ''' Pf_Close in Maintenance sets this back to Nothing right after Close, so the next open builds
    ''' a fresh instance. Open_Form, when used for a screen, closes and disposes the old one first.
    ''' </summary>
    Public cMaintenance As Maintenance
    ''' <summary>
    ''' Main creates this and keeps it hidden for the whole run. Maintenance, MeRentReturn and
    ''' others read UserCode and UserName from it, so it must exist before any of those screens
    ''' opens.
    ''' </summary>
    Public cDevArrange As DevArrange
    Public cDevArrangeFloorCircle As DevArrangeFloorCircle
    Public cDevArrangeFloorPlot As DevArrangeFloorPlot
    Public cDevArrangeFloorPreview As DevArrangeFloorPreview
    Public cDevStokFloorPreview As DevStokFloorPreview
    Public cDevStokNameTreeView As DevStokNameTreeView
    Public cDevStokDialogPreview As DevStokDialogPreview
    Public cDiagramDialogPreview As DiagramDialogPreview
    Public cDevStokTotal As DevStokTotal
    Public cDetailListPreview As DetailListPreview
    Public cDetailListInput As DetailListInput
    Public cDevHelp As DevHelp
    Public cRoomDialog As RoomDialog
    Public cColorDialog As ColorDialog
    Public cConfigInput As ConfigInput
    Public cFacilityAsset As FacilityAssets
    Public cFormSize As FormSize
    Public cFrmImgDialog As FrmImgDialog
    Public cDevArrangeFilter As DevArrangeFilter
    Public cMeReplenish As MeReplenish
    Public cDetailInput As DetailInput
    Public cDevStokList As DevStokList
    Public cDevArrangeAllList2 As DevArrangeAllList2
    Public cDevArrangeAllListPlot As DevArrangeAllListPlot
    Public cDevArrangeAllListPlot2 As DevArrangeAllListPlot2
    Public cDevStokIconTree As DevStokIconTree
    Public cDevStokIconPlot As DevStokIconPlot
    Public cMeDevSetting As MeDevSetting
    Public cMeScrap As MeScrap
    Public cShapeSelector As ShapeSelector

    '--- 設定マスタ（M90_Config）
    Public Diagram_config() As ClassConfig.TYPE_Config
    Public DevArrangeFloor_config() As ClassConfig.TYPE_Config
    Public Icon_config() As ClassConfig.TYPE_Config
    Public Icon_config2() As ClassConfig.TYPE_Config
    Public Icon_config_bass() As ClassConfig.TYPE_Config
    Public DepartInfo_config() As ClassConfig.TYPE_Config
    Public RelocationList_config() As ClassConfig.TYPE_Config
    Public MeReplenish_Config() As ClassConfig.TYPE_Config
    Public MeReplenishList_Config() As ClassConfig.TYPE_Config
    Public TargetDevIconConfig As ClassConfig.TYPE_Config
    Public wConfig() As ClassConfig.TYPE_Config
    Public Data_Config As ClassConfig.TYPE_Config
    Public wDetailListInput() As ClassConfig.TYPE_Config
    Public wNameConfig() As ClassConfig.TYPE_Config
    Public wDevArrangeName() As ClassConfig.TYPE_Config
    Public wFilterName() As ClassConfig.TYPE_Config
    Public wDevArrangeList() As ClassConfig.TYPE_Config
    Public wFacilityAssetsTotal() As ClassConfig.TYPE_Config
    Public wDepDeviceList() As ClassConfig.TYPE_Config
    Public wDeviceIcon() As ClassConfig.TYPE_Config
    Public wDeviceIcon2() As ClassConfig.TYPE_Config
    Public wDeviceIconList(,) As ClassConfig.TYPE_Config
    Public wColorDialog() As ClassConfig.TYPE_Config
    Public wMaintenance() As ClassConfig.TYPE_Config

    '--- 端末配置（M01）・ルーム（M02）・名称（M09）・部署（M10）
    Public wDevArrange() As ClassDevArrange.Type_DevArrange
    Public RDevice() As ClassDevArrange.Type_DevArrange
    Public Back_DevArrange() As ClassDevArrange.Type_DevArrange
    Public Data_DevArrange As ClassDevArrange.Type_DevArrange
    Public TargetDeviceInfo As ClassDevArrange.Type_DevArrange
    Public Config_Room() As ClassRoom.TYPE_Room
    Public wRoom() As ClassRoom.TYPE_Room
    Public Data_Room As ClassRoom.TYPE_Room
    Public wName() As ClassName.TYPE_Name
    Public wDepart() As ClassDepart.TYPE_Depart
    Public Data_Depart As ClassDepart.TYPE_Depart

    ''' <summary>起動引数（"Tablet" を含むとタブレット用の画面になる）</summary>
    Public AppExecMode As String = ""

    ''' <summary>ConfigSelect / DepartSelect / All_load に渡す区分</summary>
    Public Enum E_Config_Kbn
        Kbn10 = 10
        Kbn15 = 15
        Kbn17 = 17
        Kbn100 = 100
    End Enum

    ''' <summary>
    ''' 起動：実行しているアカウントを利用者（コード：名前）にして端末配置を読み込み、メニューを開く。
    ''' 日付は日本の書式（yyyy/MM/dd）の文字列として比べ・切り出すので、カルチャは ja-JP にする。
    ''' </summary>
    Public Sub Main()
        ' This is set before any form is built, so later formatting follows ja-JP. For example,
        ' the "ddd" in MeRentReturn's "yy/MM/dd (ddd)" gives a Japanese day name. It changes only
        ' this UI thread's culture.
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.GetCultureInfo("ja-JP")
        ' Visual styles only affect controls created after this call, so it has to come before the
        ' DevArrange and Menu constructors.
        Application.EnableVisualStyles()
        ' Command() returns the whole argument text after the program name as one string (or ""
        ' when there is none), so AppExecMode can hold more than the word Tablet.
        AppExecMode = Command()
        ' The account name is used for both parts, joined by a full-width colon, so the user code
        ' and user name come out the same.
        cDevArrange = New DevArrange(Environment.UserName & "：" & Environment.UserName, "DevArrange")
        ' Maintenance and the Me screens read cMenu.Top and cMenu.Height when they open to place
        ' themselves, so cMenu must be assigned before any of them is created.
        cMenu = New Menu
        ' 端末配置を読み込んで隠す：その Load が試用版の使用期限を調べる（メニューより先）
        cDevArrange.Show()
        cDevArrange.Hide()
        ' Application.Run with a form ends the message loop when that form closes, so closing the
        ' menu ends the program even though cDevArrange still exists hidden.
        Application.Run(cMenu)
    End Sub

    ''' <summary>開いている同じ画面を閉じてから新しく開く</summary>
    Public Sub Open_Form(Of T As Form)(ByRef cForm As T, ByVal wNew As Func(Of T))
        ' In a single-line If, every statement after Then is conditional, so Close and Dispose
        ' both run only when an old instance exists. Because cForm is ByRef, the caller's module
        ' field itself gets replaced.
        If cForm IsNot Nothing Then cForm.Close() : cForm.Dispose()
        ' The factory is called only after the old form is gone, so constructor arguments such as
        ' Cmb_Config.Text are read at this moment. Clicking the same button twice therefore
        ' replaces the first screen with one built from the current values.
        cForm = wNew()
        cForm.Show()
    End Sub

    ''' <summary>DB項目値を文字列に（Null は ""）</summary>
    Public Function Type_Null(ByVal wValue As Object) As String
        ' Nothing and DBNull are treated alike, so callers can pass Fields(...).Value directly
        ' without checking either.
        If wValue Is Nothing OrElse IsDBNull(wValue) Then Return ""
        Return CStr(wValue)
    End Function

    ''' <summary>DB項目値を数値に（Null は 0）</summary>
    Public Function Type_Null_Su(ByVal wValue As Object) As Integer
        ' Val reads only the leading number: "12abc" gives 12, and "" or "abc" give 0. CInt rounds
        ' to even, so 2.5 gives 2 and 3.7 gives 4. It throws OverflowException outside the Integer
        ' range.
        Return CInt(Val(Type_Null(wValue)))
    End Function

End Module
