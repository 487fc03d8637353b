' Shows location names from the M09_Name table as a tree and lets the user add, rename or delete
' names from a right-click menu. The top nodes come from the K05 name rows. In R mode each top
' node is a floor, and its children are the rows whose namedivision is "R" plus that floor's code.
' In S mode a single top node named R_NodeName holds every row returned for R_NameKbn. A right
' click saves the clicked node in the menu tag and works out R_Node2Pos and R_Node2Pos2, which the
' menu handler and the TextBox1 Enter handler use to pick the code in R_NameCode and the division
' in R_FloorDivision. After each change SelectionTree_Init rebuilds the tree and those arrays from
' the database, and a left click on a child passes its name to cDevStokFloorPreview.
Imports DevClassLib

Public Class DevStokNameTreeView

#Region "定数定義"
#End Region

#Region "環境設定"
    ''' <summary>
    ''' Holds one trimmed department row from ClassDepart. RidgeCode is copied from M10_yobi1, and
    ''' BaseImageFile is the fifth "|"-separated field of Yobi5.
    ''' </summary>
    Private Structure DepartMaster_Type
        Public DepartCode As String
        Public DepartName As String
        Public ShortName1 As String
        Public RidgeCode As String
        Public Yobi4 As String
        Public Yobi5 As String
        Public BaseImageFile As String
    End Structure

#End Region

#Region "メンバー変数宣言"
    ''' <summary>
    ''' GetDepartMaster fills this at the same index as the source row, so rows with a blank yobi1
    ''' leave default entries in between. It is reset to one empty entry when the read fails.
    ''' </summary>
    Dim DepartMaster(0) As DepartMaster_Type
    Private HiKg As String
    Private HiKan As String
    ''' <summary>
    ''' LocationNameList_Add, Update_Name and LocationNameList_Remove share this connection. Each
    ''' one connects through ClassDB with HiKg and HiKan and disconnects when its own statement
    ''' ends.
    ''' </summary>
    Private cnn As ADODB.Connection
    Private lobjDevice As New ADODB.Recordset '詳細
    ''' <summary>
    ''' Each method that runs SQL rebuilds this from scratch, so it only ever holds the last
    ''' statement built.
    ''' </summary>
    Private lstrSQL As String

    ''' <summary>
    ''' Name of the calling form, taken from the constructor. A left click on a child only forwards
    ''' the name when this equals "DevStokFloorPreview".
    ''' </summary>
    Private R_Process As String
    ''' <summary>
    ''' Top node tag that the "upd" mode of SelectionTree_Init expands after each rebuild in R mode.
    ''' </summary>
    Private R_RidgeCode As String
    Private R_DepartCode As String
    ''' <summary>
    ''' In S mode this is both the text and the tag of the single top node, and the tag expanded
    ''' after a rebuild.
    ''' </summary>
    Private R_NodeName As String
    ''' <summary>
    ''' Index into R_NameCode of the right-clicked child. It is the child's own index, plus in R
    ''' mode the child counts of every floor listed before its own in R_FloorDivision.
    ''' </summary>
    Private R_Node2Pos As Integer
    ''' <summary>
    ''' Index of the right-clicked child's top node, used to pick its entry in R_FloorDivision.
    ''' </summary>
    Private R_Node2Pos2 As Integer
    ''' <summary>
    ''' namecode of each row from the last DeviceLocation query, kept in query row order rather than
    ''' tree order.
    ''' </summary>
    Private R_NameCode() As String
    ''' <summary>
    ''' In R mode, the child count of each top node, stored as text and added as a number in the
    ''' right-click handler.
    ''' </summary>
    Private R_FloorNameSuu() As String
    ''' <summary>
    ''' In R mode, "R" plus the K05 code of each top node. In S mode, the namedivision of each child
    ''' row.
    ''' </summary>
    Private R_FloorDivision() As String
    ''' <summary>
    ''' The first character selects the mode. "R" builds one top node per K05 row, "S" builds one
    ''' top node for R_NameKbn itself, and any other first character leaves the location tree
    ''' without nodes.
    ''' </summary>
    Private R_NameKbn As String
    Private R_DeviceChange As String
    Private R_DeviceType As String
    Private R_DeviceSubType As String
    ''' <summary>
    ''' Written as updateid by Update_Name and as addid by Insert_Name.
    ''' </summary>
    Private RUserCode As String

    ''' <summary>
    ''' Switched to "Off" once Me_Load has finished.
    ''' </summary>
    Private FLoad_sw As String = "On"
    ''' <summary>
    ''' Scale value passed to the ClassCommon load and unload routines.
    ''' </summary>
    Private r_scale As String = "100"
    ''' <summary>
    ''' Text of the last menu item picked. TextBox1_KeyDown uses it to decide whether Enter inserts
    ''' or renames.
    ''' </summary>
    Private s_mode As String = ""
    ''' <summary>
    ''' Primary screen working area, read when the form object is created. Frm_InitialConfig caps
    ''' the width with it, and Me_Load uses it to place the form at the right edge.
    ''' </summary>
    Private Sagyou_heigth As Integer = Screen.PrimaryScreen.WorkingArea.Height '仮
    Private Sagyou_width As Integer = Screen.PrimaryScreen.WorkingArea.Width '仮
    ''' <summary>
    ''' Minimum height and width kept by Frm_Resize. Form_Width is also the width applied when
    ''' Me_Load places the form itself.
    ''' </summary>
    Private Form_Height As Integer = 500
    Private Form_Width As Integer = 250
    Private StartDir As String
    Private ProcName As String
    Private 利用者CD As String

    ' コピー時に設定する変数
    Private RowIndex As Integer
    Private ColIndex As Integer
    Private copyRowIndex As Integer
    Private copyColIndex As Integer
    Private pasteText As String
    Private TargetRows() As Integer
    Private startRowIndex As Integer
    Private startColIndex As Integer
    Private insertRowIndex As Integer
    Private insertColIndex As Integer
    Public RadioButton_List As Integer = 0
    Public RadioButton_input As Boolean = False
    Public PreviewForm_Height As Integer
    Public PreviewForm_Width As Integer
#End Region

    ''' <summary>
    ''' Only stores the arguments before InitializeComponent runs. Nothing reads them until Me_Load
    ''' builds the tree, so R_NameKbn, R_RidgeCode and R_NodeName must be given here for the tree to
    ''' show anything.
    ''' </summary>
    Public Sub New(
        Optional ByVal ParaProcess As String = "",
        Optional ByVal ParaRidgeCode As String = "",
        Optional ByVal ParaNodeName As String = "",
        Optional ByVal ParaNameKbn As String = "",
        Optional ByVal paraUsercode As String = "")

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        R_Process = ParaProcess
        R_RidgeCode = ParaRidgeCode
        R_NodeName = ParaNodeName
        R_NameKbn = ParaNameKbn
        RUserCode = paraUsercode
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim i As Integer

        Cursor.Current = Cursors.WaitCursor

        ' The form stays hidden while the tree and layout are built, and is shown again at the end
        ' of this method.
        Me.Visible = False

        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.Text = "設置場所、メーカ名など検索"

        'Depart情報を取得
        Call GetDepartMaster()

        ' Builds the location tree and expands the top node whose tag equals R_RidgeCode, or
        ' R_NodeName in S mode.
        Call SelectionTree_Init("DeviceLocation", "upd", R_RidgeCode)

        r_scale = "100"

        Dim WinFrm As New ClassCommon           '20200215 全てのフォーム共通処理
        WinFrm.All_load(Me, TextBox1, "", r_scale, "", "", 0, 0, 0, 0, 0, 0, "")

        ' When the position is still -1,-1 after All_load, the form takes the top and height of
        ' cDevStokFloorPreview. It is then pushed to the right edge of the working area, using the
        ' width of MainProc.cDevStokNameTreeView.
        If Me.Top = -1 And Me.Left = -1 Then
            Me.Top = MainProc.cDevStokFloorPreview.Top
            Me.Width = Form_Width
            Me.Left = Sagyou_width - MainProc.cDevStokNameTreeView.Width
            Me.Height = MainProc.cDevStokFloorPreview.Height
        End If

        Cmb_DispScaling.Items.Clear()
        ' Sixteen entries from 50% to 200% in steps of 10: i = 0 gives "50%" and i = 15 gives
        ' "200%".
        For i = 0 To 15
            Cmb_DispScaling.Items.Add(Trim(i * 10 + 50) + "%")
        Next
        Cmb_DispScaling.Text = r_scale

        Call Frm_InitialConfig()

        FLoad_sw = "Off"
        Me.Visible = True
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Frm_InitialConfig()
        ' Caps the width two pixels below the working-area width before the minimum size and
        ' layout are applied.
        If Me.Width > Sagyou_width Then Me.Width = Sagyou_width - 2

        Call Frm_Resize()
    End Sub

    Private Sub Frm_Resize()
        ' The minimum size is enforced first, so the control sizes below are always worked out
        ' from at least 500 by 250.
        If Me.Height < Form_Height Then Me.Height = Form_Height
        If Me.Width < Form_Width Then Me.Width = Form_Width

        Cmb_DispScaling.Top = 8
        Cmb_DispScaling.Left = 5

        ' The tree starts five pixels below the close button's height and fills the rest minus
        ' fixed margins. For example, a 500-pixel form with a 25-pixel button gives a tree 500 -
        ' 30 - 45 = 425 pixels high.
        SelectionTreeView.Top = Pf_Close.Height + 5

        SelectionTreeView.Height = Me.Height - SelectionTreeView.Top - 45
        SelectionTreeView.Visible = True
        SelectionTreeView.Left = 5
        SelectionTreeView.Width = Me.Width - 25

        Pf_Close.Top = 1
        ' Keeps the close button 20 pixels in from the right edge, so it follows the width set
        ' above.
        Pf_Close.Left = Me.Width - Pf_Close.Width - 20
    End Sub

    Private Sub Me_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        Cursor.Current = Cursors.WaitCursor

        Call Frm_InitialConfig()

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click

        Dim WinFrm As New ClassCommon           '20200215 全てのフォーム共通処理
        ' The shared unload routine runs before the form closes, while the form and r_scale are
        ' still available.
        WinFrm.All_UNload(Me, r_scale, "", "", 0, 0, 0, 0, 0, 0, "")

        Me.Close()
        ' Clears the cDevStokNameTreeView reference once this form has closed.
        cDevStokNameTreeView = Nothing

    End Sub

    ''' <summary>
    ''' Reads the departments through DepartSelect(10) and keeps only those with a nonblank yobi1,
    ''' which is stored as the ridge code. It is called on load and again after each add or rename.
    ''' </summary>
    Private Sub GetDepartMaster()
        Try
            Dim ObjDepart As New ClassDepart()
            Dim retDepart As String = ObjDepart.DepartSelect(10, "", "", "")


            Dim iDepartCnt As Integer = ObjDepart.GetDepart_Cnt()
            ' The loop runs up to and including the value of GetDepart_Cnt.
            For li_cnt = 0 To iDepartCnt
                Dim departData As ClassDepart.TYPE_Depart = ObjDepart.Get_Back_Depart(li_cnt)

                If departData.M10_yobi1.Trim <> "" Then

                    ' Growing the array to li_cnt keeps each entry at its source index. For
                    ' example, keeping rows 0 and 2 gives three entries, with entry 1 left empty.
                    ReDim Preserve DepartMaster(li_cnt)
                    DepartMaster(li_cnt).DepartCode = departData.M10_DepartCode.Trim
                    DepartMaster(li_cnt).DepartName = departData.M10_DepartName.Trim
                    DepartMaster(li_cnt).ShortName1 = departData.M10_shortName1.Trim
                    DepartMaster(li_cnt).RidgeCode = departData.M10_yobi1.Trim
                    DepartMaster(li_cnt).Yobi4 = departData.M10_yobi4.Trim
                    DepartMaster(li_cnt).Yobi5 = departData.M10_yobi5.Trim

                    ' Takes the fifth field: "a|b|c|d|map.png" gives "map.png", and a value with
                    ' fewer than five fields gives "".
                    DepartMaster(li_cnt).BaseImageFile = GetTargetSplitData(4, DepartMaster(li_cnt).Yobi5).Trim

                End If
                departData = Nothing
            Next
        Catch ex As Exception
            ' Any failure, such as Trim on a Nothing field, leaves one empty entry rather than a
            ' partly filled list.
            ReDim DepartMaster(0)
        End Try

    End Sub

    ''' <summary>
    ''' Looks up a location name in division "R" plus ridgeCode. If the row exists and the first
    ''' config's M90_yobi5 is "1", its yobi1 counter is raised by one. If there is no row, a new one
    ''' is inserted. Returns False when anything throws.
    ''' </summary>
    Private Function LocationNameList_Add(ByVal ridgeCode As String, ByVal locationName As String) As Boolean

        Dim ret As Boolean = True

        Try
            Dim ObjName As New ClassName
            Dim objNameType As New ClassName.TYPE_Name


            objNameType = New ClassName.TYPE_Name
            ' A floor's rows use division "R" plus the ridge code; for example, "01" becomes
            ' "R01".
            Dim namedivision As String = "R" & ridgeCode
            ObjName.KeyD_Name.M09_namecode = locationName
            ObjName.KeyD_Name.M09_namedivision = namedivision

            ' The namecode and namedivision keys set above go to NameSelect(13). Any result other
            ' than "OK" is handled as no existing row.
            Dim ret_Name As String = ObjName.NameSelect(13)
            If ret_Name = "OK" Then
                '20220209 追
                If DevArrangeFloor_config(0).M90_yobi5 = "1" Then
                    objNameType = ObjName.Get_Back_Name(0)
                    ' yobi1 holds a count as text. "4" is written back as 5, and a blank value
                    ' gives Val 0, so it is written as 1.
                    Dim retCount As Integer = CInt(Val(objNameType.M09_yobi1) + 1)

                    Dim cc As New ClassDB
                    cc.DB_Connect(cnn, HiKg, HiKan)

                    lstrSQL = "UPDATE M09_Name SET "

                    lstrSQL = lstrSQL + "yobi1 = '" + retCount.ToString() + "'"

                    lstrSQL = lstrSQL + ",updatedate     = '" + Format(Now, "yyyy/MM/dd HH:mm:ss") + "'"
                    lstrSQL = lstrSQL + ",updateid       = 'MANAGER'"
                    lstrSQL = lstrSQL + ",updateterminal = '" + System.Net.Dns.GetHostName() + "'"

                    lstrSQL = lstrSQL + " Where namedivision = '" + Replace(namedivision, "'", "''") + "'"
                    lstrSQL = lstrSQL + " And namecode = '" + Replace(locationName, "'", "''") + "'"

                    ' The Finally closes the connection even when Execute throws. The exception
                    ' then reaches the outer Catch, which returns False.
                    Try
                        cnn.Execute(lstrSQL)
                    Finally
                        cc.DB_Disconnect(cnn)
                    End Try
                End If

                ''レコードなしの場合
            Else


                ' The new row uses the location name as both code and display name, takes its line
                ' from M90_yobi4, and starts its counter yobi1 at "1".
                ObjName.NameClear(objNameType)  '.TYPE_M_Name 初期化

                objNameType.M09_namecode = locationName
                objNameType.M09_namename = objNameType.M09_namecode
                objNameType.M09_namedivision = namedivision
                objNameType.M09_line = DevArrangeFloor_config(0).M90_yobi4  '20220131　追
                objNameType.M09_yobi1 = "1"  '20220209
                ObjName.NameInsert(objNameType)

            End If
            ObjName = Nothing

        Catch ex As Exception
            ' An exception from the lookup, the update or the insert gives False. Every other path
            ' returns True.
            ret = False
        End Try

        Return ret
    End Function

    '
    ' SelectionTreeView TreeView 生成/初期化呼び出し処理
    '
    ' targetList  : [Depart] 部署一覧 / [DeviceLocation] 設置場所
    ' displayMode : [upd] の場合、ツリーの該当箇所の Expand する
    '
    Private Sub SelectionTree_Init(ByVal targetList As String, Optional ByVal displayMode As String = "", Optional ByVal targetRidgeCode As String = "")

        Dim ObjName As New ClassName
        Dim objNameType(0) As ClassName.TYPE_Name
        Dim objNameCount As Integer = 0


        Me.SuspendLayout()

        ' Clears the tree and R_NameCode so no code from the previous build is left.
        ' R_FloorDivision and R_FloorNameSuu are only replaced in R or S mode.
        SelectionTreeView.Nodes.Clear()


        Dim topNode As TreeNode


        R_NameCode = Nothing

        Select Case targetList
            Case "DeviceLocation", "Depart"

                ' Both list modes start from the K05 rows, which become the top nodes in the same
                ' order.
                ObjName.KeyD_Name.M09_namedivision = "K05"

                Dim retName As String = ObjName.NameSelect(12)
                Dim i As Integer
                Dim statusMax As Integer = ObjName.GetName_Cnt()
                i = 0
                ' Runs up to and including GetName_Cnt.
                While i <= statusMax
                    ' The K05 row with code "00" is skipped. The other rows are packed into
                    ' objNameType in their original order.
                    If Trim(ObjName.Get_Back_Name(i).M09_namecode) <> "00" Then
                        ReDim Preserve objNameType(objNameCount)
                        objNameType(objNameCount) = ObjName.Get_Back_Name(i)
                        objNameCount = objNameCount + 1
                    End If
                    i = i + 1

                End While

        End Select

        Select Case targetList
            Case "DeviceLocation"

                ' A. "R01","S"　の場合
                '　　"R01"　の時:where に　M09_namedivision='R01'　と条件を付ける
                '　　"S"　の時:where に　M09_namedivision='S' と条件を付ける
                ' B. "Sxxx"の場合、NODE は1個のみ、M09_namecode=Sxxx のレコードをAdd　する

                Dim ridgeCodeList As String = ""

                ' Builds the division filter. R mode gives the quoted list of "R" plus each K05
                ' code, so codes 01 and 02 give 'R01','R02'. S mode gives R_NameKbn alone in
                ' quotes, and any other mode gives an empty string.
                Select Case Mid$(R_NameKbn, 1, 1)
                    Case "R"
                        For i = 0 To objNameCount - 1
                            If i > 0 Then
                                ridgeCodeList = ridgeCodeList + ","
                            End If
                            ridgeCodeList = ridgeCodeList + "'R" + objNameType(i).M09_namecode.Trim() + "'"
                        Next
                    Case "S"
                        ridgeCodeList = "'" + R_NameKbn + "'"
                    Case Else
                End Select

                Dim objNameType2(0) As ClassName.TYPE_Name
                Dim objNameCount2 As Integer = 0

                ' The quoted list goes into the namedivision key exactly as built for
                ' NameSelect(17).
                ObjName.KeyD_Name.M09_namedivision = ridgeCodeList
                Dim retName As String = ObjName.NameSelect(17)

                If retName = "OK" Then
                    Dim i As Integer
                    Dim statusMax As Integer = ObjName.GetName_Cnt()
                    i = 0
                    ' Every returned row is copied without filtering. The copy only happens when
                    ' the select returned "OK".
                    While i <= statusMax
                        ReDim Preserve objNameType2(objNameCount2)
                        objNameType2(objNameCount2) = ObjName.Get_Back_Name(i)
                        objNameCount2 = objNameCount2 + 1
                        i = i + 1

                    End While
                End If

                Select Case Mid$(R_NameKbn, 1, 1)

                    Case "R"
                        '対象レコードが　"Rxxx"　である時

                        ReDim R_NameCode(objNameCount2 - 1)
                        ' R_NameCode is sized by the number of query rows, and the two floor
                        ' arrays by the number of top nodes.
                        ReDim R_FloorNameSuu(objNameCount - 1)
                        ReDim R_FloorDivision(objNameCount - 1)
                        For i = 0 To objNameCount - 1

                            topNode = SelectionTreeView.Nodes.Add(objNameType(i).M09_namename.Trim)
                            ' The K05 code in Tag is what the right-click handler and the "upd"
                            ' expand compare against.
                            topNode.Tag = objNameType(i).M09_namecode.Trim

                            R_FloorDivision(i) = "R" & objNameType(i).M09_namecode.Trim

                            Dim iFloorSuu As Integer = 0
                            ' Each floor scans all rows and takes those whose division is "R" plus
                            ' its code. R_NameCode(j) keeps the query index j, which the
                            ' right-click handler reaches by adding the child counts of earlier
                            ' floors.
                            For j = 0 To objNameCount2 - 1

                                If objNameType2(j).M09_namedivision.Trim = R_FloorDivision(i) Then
                                    topNode.Nodes.Add(objNameType2(j).M09_namename)
                                    R_NameCode(j) = objNameType2(j).M09_namecode
                                    iFloorSuu = iFloorSuu + 1
                                End If
                            Next
                            ' Stored as text; for example, floor 01 with three children gives "3".
                            R_FloorNameSuu(i) = CStr(iFloorSuu)
                        Next
                    Case "S"
                        '対象レコードが　"Sxxx"　である時

                        ReDim R_NameCode(objNameCount2 - 1)
                        ReDim R_FloorDivision(objNameCount2 - 1)

                        ' With a single top node, the right-click handler sets R_Node2Pos2 to 0
                        ' and R_Node2Pos to the child's own index.
                        topNode = SelectionTreeView.Nodes.Add(R_NodeName)
                        topNode.Tag = R_NodeName

                        For j = 0 To objNameCount2 - 1

                            topNode.Nodes.Add(objNameType2(j).M09_namename)
                            R_NameCode(j) = objNameType2(j).M09_namecode
                            R_FloorDivision(j) = objNameType2(j).M09_namedivision.Trim

                        Next

                    Case Else

                End Select


            Case "Depart"
                ' 1.	部署マスタから、"Rxxx"　の場所の部署リストを取りだす。
                '　　　部署マスタから、"Rxxx"　の場所で使われている部署リストを取得する。
                Dim objDepart As New ClassDepart()
                Dim objDepartCount As Integer = 0
                Dim objDepartType(0) As ClassDepart.TYPE_Depart


                Dim retDepart As String = objDepart.DepartSelect(10, "", "", "")
                Dim iDepartCnt As Integer = objDepart.GetDepart_Cnt()
                For li_cnt = 0 To iDepartCnt
                    Dim obj_Depart As ClassDepart.TYPE_Depart = objDepart.Get_Back_Depart(li_cnt)

                    If obj_Depart.M10_yobi1.Trim <> "" Then
                        ReDim Preserve objDepartType(objDepartCount)
                        objDepartType(objDepartCount) = obj_Depart
                        objDepartCount = objDepartCount + 1
                    End If
                Next
                ' Department mode fixes the tree width at 202 pixels.
                SelectionTreeView.Width = 202

                For i = 0 To objNameCount - 1
                    ' Department top nodes get no Tag. Their children are "code name" for each
                    ' department whose yobi1 equals the K05 code.
                    topNode = SelectionTreeView.Nodes.Add(objNameType(i).M09_namename.Trim)
                    For j = 0 To objDepartCount - 1
                        If objNameType(i).M09_namecode.Trim = objDepartType(j).M10_yobi1.Trim Then
                            topNode.Nodes.Add(objDepartType(j).M10_DepartCode & " " & objDepartType(j).M10_DepartName)
                        End If
                    Next
                Next
                objDepart = Nothing

            Case Else
                ' Any other list name gives a single placeholder node showing that name in
                ' brackets.
                Dim treeNode2 As TreeNode = SelectionTreeView.Nodes.Add("[" + targetList + "]")
        End Select

        Me.ResumeLayout()

        ' チェックボックスを非表示に 
        SelectionTreeView.CheckBoxes = False
        ObjName = Nothing

        ' Only the first top node whose tag matches is expanded, and then the method returns. If
        ' nothing matches, every node stays collapsed.
        If displayMode.ToLower = "upd" Then
            Dim namekbn_prefix As String = Mid$(R_NameKbn, 1, 1)
            Select Case namekbn_prefix
                Case "R"
                    For Each node As TreeNode In SelectionTreeView.Nodes
                        ' R mode compares against the ridge code passed in, and S mode against
                        ' R_NodeName.
                        If node.Tag.ToString = targetRidgeCode Then
                            node.Expand()
                            Exit Sub
                        End If
                    Next
                Case "S"
                    For Each node As TreeNode In SelectionTreeView.Nodes
                        If node.Tag.ToString = R_NodeName Then
                            node.Expand()
                            Exit Sub
                        End If
                    Next
                Case Else
            End Select
        End If
    End Sub

    ''' <summary>
    ''' A left click on a child passes its text to cDevStokFloorPreview.NameTreeView_Set when this
    ''' form was opened for that process. A right click on a child opens the edit menu and finds the
    ''' child's position in R_NameCode. Clicks on top nodes do nothing.
    ''' </summary>
    Private Sub SelectionTreeView_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles SelectionTreeView.NodeMouseClick
        ' Any error in this handler is swallowed, so R_Node2Pos and R_Node2Pos2 keep the values
        ' from the previous right click.
        Try
            Dim cPrefix As String = ""
            Dim cName As String = ""

            Select Case e.Button

                Case MouseButtons.Left


                    ' Level 0 is a floor or the S node; level 1 is a location name.
                    Select Case e.Node.Level
                        Case 0
                        Case 1
                            cPrefix = e.Node.Parent.Tag.ToString
                            cName = e.Node.Text

                            Select Case R_Process
                                Case "DevStokFloorPreview"
                                    cDevStokFloorPreview.NameTreeView_Set("", R_NameKbn, cName)

                                Case Else

                            End Select
                    End Select
                Case MouseButtons.Right
                    Dim screenPos As Point = Cursor.Position

                    Select Case e.Node.Level
                        Case 0
                        Case 1
                            ' The menu tag holds the top node tag, the top node text and the child
                            ' text as a string array, and both ItemClicked and TextBox1_KeyDown read
                            ' the parts back by position.
                            ContextMenuStrip1.Tag = New String() {e.Node.Parent.Tag.ToString, e.Node.Parent.Text, e.Node.Text}
                            ' Show returns while the menu is still open, so the positions below
                            ' are set before any menu item handler runs.
                            ContextMenuStrip1.Show(screenPos)

                            cPrefix = e.Node.Parent.Tag.ToString
                            cName = e.Node.Text

                            ' The first top node with a matching tag wins, and then the first
                            ' child with the same text, so a duplicated name under one floor
                            ' resolves to its first copy.
                            For Each gNode As TreeNode In SelectionTreeView.Nodes
                                If gNode.Tag.ToString = cPrefix Then
                                    R_Node2Pos2 = gNode.Index
                                    For Each cNode As TreeNode In gNode.Nodes
                                        If cNode.Text = cName Then
                                            R_Node2Pos = cNode.Index
                                            SelectionTreeView.SelectedNode = cNode
                                            If Mid$(R_NameKbn, 1, 1) = "R" Then
                                                ' Walks the floors in build order, adding each
                                                ' earlier floor's child count until the two
                                                ' characters after "R" match the clicked floor. For
                                                ' example, with floor 01 holding "3" and floor 02
                                                ' holding "2", the second child of 02 gives 1 + 3 =
                                                ' 4.
                                                For i = 0 To UBound(R_FloorDivision)
                                                    If Mid$(R_FloorDivision(i), 2, 2) = cPrefix Then
                                                        Exit For
                                                    Else
                                                        ' R_FloorNameSuu holds text, which is added as a
                                                        ' number here.
                                                        R_Node2Pos = R_Node2Pos + R_FloorNameSuu(i)
                                                    End If
                                                Next
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    Exit For
                                End If
                            Next
                        Case Else
                    End Select
                Case Else
            End Select

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Handles the item picked from the menu, for the child saved in the menu tag by the last right
    ''' click.
    ''' </summary>
    Private Sub ContextMenuStrip_ItemClicked(sender As System.Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked

        ' 元々の状態にする
        ContextMenuStrip1.Hide()

        '
        ' ContextMenuStrip にセットしたタグ情報を取り出す
        '   タグ情報のフォーマット {<targetFloor>, <targetFloorName>, <selectedName>} の配列
        '
        Dim tagPara As String() = DirectCast(ContextMenuStrip1.Tag, String())

        ' 選択された場所の <targetFloor>、<selectedName>
        Dim targetFloor As String = tagPara(0)
        Dim targetFloorName As String = tagPara(1)
        Dim selectedName As String = tagPara(2)

        ' 選択された [メニュー] のタイトル
        s_mode = e.ClickedItem.Text

        ' Add and rename only open TextBox1 with the current name. The database change waits for
        ' Enter in TextBox1_KeyDown.
        Select Case e.ClickedItem.Text
            Case "参照追加", "修正"

                Label1.Visible = True
                ' Splits the item text into two lines of two characters each. A two-character text
                ' leaves the second line empty.
                Label1.Text = Mid$(e.ClickedItem.Text, 1, 2) + vbNewLine + Mid$(e.ClickedItem.Text, 3, 2)
                If e.ClickedItem.Text = "参照追加" Then
                    Label1.Top = TextBox1.Top - 5
                Else
                    Label1.Top = TextBox1.Top + 2
                End If

                TextBox1.Visible = True
                TextBox1.Text = selectedName
                ' The edit box stretches from its left edge to five pixels before the close
                ' button.
                TextBox1.Width = Pf_Close.Left - TextBox1.Left - 5
                TextBox1.Focus()

            Case "削除"
                ' The delete needs all three parts of the tag.
                If tagPara.Length >= 3 Then
                    ' vbCancel has the same value as DialogResult.Cancel, so only Cancel stops the
                    ' delete.
                    If MessageBox.Show(targetFloorName + "の「" + selectedName + "」を一覧から削除します。", "削除確認",
                            MessageBoxButtons.OKCancel) <> vbCancel Then


                        '対象のノードを探す。
                        For Each gNode As TreeNode In SelectionTreeView.Nodes
                            If gNode.Tag.ToString = targetFloor Then
                                For Each cNode As TreeNode In gNode.Nodes
                                    If cNode.Text = selectedName Then
                                        ' The node leaves the tree before the database row is
                                        ' deleted. The tree is rebuilt from the database after
                                        ' the delete.
                                        cNode.Remove()
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                        Next

                        ' ClassName 設置場所管理マスタから対象レコード削除
                        Dim removed As Boolean
                        ' The row is found through R_NameCode(R_Node2Pos) from the last right
                        ' click. In S mode the division comes from R_NameKbn. Otherwise
                        ' targetFloor, the K05 code, gets "R" put in front inside
                        ' LocationNameList_Remove.
                        Select Case Mid$(R_NameKbn, 1, 1)
                            Case "S"
                                Dim locationName As String = R_NameCode(R_Node2Pos)
                                removed = LocationNameList_Remove(R_NameKbn, locationName)
                            Case Else
                                Dim namecode As String = R_NameCode(R_Node2Pos)
                                removed = LocationNameList_Remove(targetFloor, namecode)
                        End Select
                        If Not removed Then
                            MessageBox.Show(targetFloorName + "の「" + selectedName + "」を削除できませんでした。", "削除確認",
                                MessageBoxButtons.OK)
                        End If
                        ' Rebuilds the tree so R_NameCode and the positions match the table again,
                        ' whether or not the delete succeeded.
                        Call SelectionTree_Init("DeviceLocation", "upd", R_RidgeCode)

                    End If
                End If

            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Enter carries out the add or rename chosen in the menu. Escape asks before dropping the
    ''' edit.
    ''' </summary>
    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown

        '
        ' ContextMenuStrip にセットしたタグ情報を取り出す
        '   タグ情報のフォーマット {<targetFloor>, <targetFloorName>, <selectedName>} の配列
        '
        Dim tagPara As String() = DirectCast(ContextMenuStrip1.Tag, String())

        ' 選択された場所の <targetFloor>、<selectedName>
        Dim targetFloor As String = tagPara(0)
        Dim targetFloorName As String = tagPara(1)
        Dim selectedName As String = tagPara(2)

        ' Read on every key press, from the last right-clicked child.
        Dim LocationName As String = R_NameCode(R_Node2Pos)

        Select Case e.KeyCode
            Case Keys.Enter
                ' Removes trailing line breaks, so "Room A" followed by CR LF becomes "Room A".
                TextBox1.Text = System.Text.RegularExpressions.Regex.Replace(TextBox1.Text, "[\r\n]+$", "")

                Select Case s_mode
                    Case "参照追加"
                        If MessageBox.Show(targetFloorName + "に「" + TextBox1.Text + "」を追加します。", "追加確認",
                                MessageBoxButtons.OKCancel) = vbOK Then

                            '---------------------------------------------------------------------------------
                            ' ClassName 設置場所管理マスタへの挿入処理
                            '---------------------------------------------------------------------------------
                            Dim floorDivision As String = R_FloorDivision(R_Node2Pos2)
                            ' Insert_Name takes the new code from a lookup on the clicked name's
                            ' code and puts the row into the clicked floor's division.
                            Call Insert_Name(LocationName, TextBox1.Text, floorDivision)

                            Label1.Visible = False
                            TextBox1.Text = ""
                            TextBox1.Visible = False
                        Else
                            TextBox1.Focus()
                            TextBox1.SelectAll()
                        End If

                    Case "修正"
                        If MessageBox.Show(targetFloorName + "「" + TextBox1.Text + "」に修正します。", "修正確認",
                                MessageBoxButtons.OKCancel) = vbOK Then

                            '---------------------------------------------------------------------------------
                            ' ClassName 設置場所管理マスタ更新処理  短縮カナを読む名前にする （20211104）
                            '---------------------------------------------------------------------------------
                            Dim shortName1 As String = StrConv(TextBox1.Text, VbStrConv.Narrow)
                            Call Update_Name(LocationName, "namename", TextBox1.Text,
                                      "shortname1", shortName1)

                            Label1.Visible = False
                            TextBox1.Text = ""
                            TextBox1.Visible = False
                        Else
                            TextBox1.Focus()
                            TextBox1.SelectAll()
                        End If

                    Case Else
                End Select

                ' Runs after either answer to the confirmation, reloading the departments and
                ' rebuilding the tree.
                Select Case s_mode
                    Case "参照追加", "修正"

                        Call GetDepartMaster()
                        Call SelectionTree_Init("DeviceLocation", "upd", R_RidgeCode)

                    Case Else
                End Select

            Case Keys.Escape

                ' OK hides the editor without any change. Cancel returns focus to the box with its
                ' text selected.
                If MessageBox.Show("処理しないで終了します。", "確認",
                        MessageBoxButtons.OKCancel) = vbOK Then

                    Label1.Visible = False
                    TextBox1.Text = ""
                    TextBox1.Visible = False
                Else
                    TextBox1.Focus()
                    TextBox1.SelectAll()
                End If
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Builds one UPDATE on M09_Name from pairs of column and value. The first pair is always used,
    ''' and each later pair only when its column name is not empty. Values are quoted with single
    ''' quotes doubled, while column names go in as given. For example, ("120", "namename", "A",
    ''' "shortname1", "A") sets both columns plus the update date, user and terminal.
    ''' </summary>
    Private Sub Update_Name(
                ByVal para_NameCode As String, ByVal para_sql As String, ByVal para_Data As String,
                Optional ByVal para_sql2 As String = "", Optional ByVal para_Data2 As String = "",
                Optional ByVal para_sql3 As String = "", Optional ByVal para_Data3 As String = "",
                Optional ByVal para_sql4 As String = "", Optional ByVal para_Data4 As String = "",
                Optional ByVal para_sql5 As String = "", Optional ByVal para_Data5 As String = "",
                Optional ByVal para_sql6 As String = "", Optional ByVal para_Data6 As String = "",
                Optional ByVal para_sqlYobi2 As String = "", Optional ByVal para_DataYobi2 As String = "",
                Optional ByVal para_sqlYobi3 As String = "", Optional ByVal para_DataYobi3 As String = "",
                Optional ByVal para_sqlYobi4 As String = "", Optional ByVal para_DataYobi4 As String = "",
        Optional ByVal para_sqlYobi5 As String = "", Optional ByVal para_DataYobi5 As String = "",
        Optional ByVal para_sqlYobi6 As String = "", Optional ByVal para_DataYobi6 As String = "",
        Optional ByVal para_sqlYobi7 As String = "", Optional ByVal para_DataYobi7 As String = "",
        Optional ByVal para_sqlYobi8 As String = "", Optional ByVal para_DataYobi8 As String = "")

        Dim DB As New ClassDB
        DB.DB_Connect(cnn, HiKg, HiKan)

        lstrSQL = "UPDATE M09_Name SET "

        lstrSQL = lstrSQL + para_sql + "  = '" + Replace(para_Data, "'", "''") + "'"
        If para_sql2 <> "" Then lstrSQL = lstrSQL + "," + para_sql2 + "  = '" + Replace(para_Data2, "'", "''") + "'"
        If para_sql3 <> "" Then lstrSQL = lstrSQL + "," + para_sql3 + "  = '" + Replace(para_Data3, "'", "''") + "'"
        If para_sql4 <> "" Then lstrSQL = lstrSQL + "," + para_sql4 + "  = '" + Replace(para_Data4, "'", "''") + "'"
        If para_sql5 <> "" Then lstrSQL = lstrSQL + "," + para_sql5 + "  = '" + Replace(para_Data5, "'", "''") + "'"
        If para_sql6 <> "" Then lstrSQL = lstrSQL + "," + para_sql6 + "  = '" + Replace(para_Data6, "'", "''") + "'"
        If para_sqlYobi2 <> "" Then lstrSQL = lstrSQL + "," + para_sqlYobi2 + "  = '" + Replace(para_DataYobi2, "'", "''") + "'"
        If para_sqlYobi3 <> "" Then lstrSQL = lstrSQL + "," + para_sqlYobi3 + "  = '" + Replace(para_DataYobi3, "'", "''") + "'"
        If para_sqlYobi4 <> "" Then lstrSQL = lstrSQL + "," + para_sqlYobi4 + "  = '" + Replace(para_DataYobi4, "'", "''") + "'"
        If para_sqlYobi5 <> "" Then lstrSQL = lstrSQL + "," + para_sqlYobi5 + "  = '" + Replace(para_DataYobi5, "'", "''") + "'"
        If para_sqlYobi6 <> "" Then lstrSQL = lstrSQL + "," + para_sqlYobi6 + "  = '" + Replace(para_DataYobi6, "'", "''") + "'"
        If para_sqlYobi7 <> "" Then lstrSQL = lstrSQL + "," + para_sqlYobi7 + "  = '" + Replace(para_DataYobi7, "'", "''") + "'"
        If para_sqlYobi8 <> "" Then lstrSQL = lstrSQL + "," + para_sqlYobi8 + "  = '" + Replace(para_DataYobi8, "'", "''") + "'"

        ' Every update also stamps the time, RUserCode and this machine's host name.
        lstrSQL = lstrSQL + ",updatedate     = '" + Format(Now, "yyyy/MM/dd HH:mm:ss") + "'"
        lstrSQL = lstrSQL + ",updateid       = '" + Replace(RUserCode, "'", "''") + "'"
        lstrSQL = lstrSQL + ",updateterminal = '" + System.Net.Dns.GetHostName() + "'"

        lstrSQL = lstrSQL + " Where "

        ' namecode and the clicked name's namedivision limit the update.
        lstrSQL = lstrSQL + "        namecode = '" + Replace(para_NameCode, "'", "''") + "'"
        ' The division comes from R_NameKbn, or in R mode from the clicked floor's entry in
        ' R_FloorDivision. It is passed as an ADODB parameter, not as a literal.
        Dim floorDivision As String = R_NameKbn
        If Mid$(R_NameKbn, 1, 1) = "R" Then floorDivision = R_FloorDivision(R_Node2Pos2)
        lstrSQL = lstrSQL + " And namedivision = ?"
        ' A failed update is shown to the user, and the connection is still closed below.
        Try
            Dim w_Cmd As New ADODB.Command
            w_Cmd.ActiveConnection = cnn
            w_Cmd.CommandText = lstrSQL
            w_Cmd.Parameters.Append(w_Cmd.CreateParameter("namedivision", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, floorDivision))
            w_Cmd.Execute()
        Catch ex As Exception
            MsgBox("M09_Nameの更新ができませんでした。" & vbCrLf & ex.Message)
        End Try
        ' Runs after a success or a shown error. An exception from DB_Connect would leave before
        ' this line.
        DB.DB_Disconnect(cnn)
        DB = Nothing
    End Sub


    ''' <summary>
    ''' Adds a name row to para_FloorDivision. Its code is ten above the code that NameSelect(18)
    ''' returns for the clicked code, so "120" gives "130", and its line is Val("120") + 1 = 121.
    ''' </summary>
    Private Sub Insert_Name(
        ByVal para_NameCode As String, ByVal para_NameName As String, ByVal para_FloorDivision As String)

        Dim ObjName As New ClassName
        Dim objNameType As New ClassName.TYPE_Name
        Dim namecode As String = ""

        objNameType = New ClassName.TYPE_Name

        ObjName.KeyD_Name.M09_namecode = para_NameCode
        Dim ret_Name = ObjName.NameSelect(18)
        ' Any result other than "OK" shows the no-free-code message and leaves without inserting.
        If ret_Name = "OK" Then
            namecode = Trim(Val(ObjName.Back_Name(0).M09_namecode) + 10)
        Else
            'レコードなしの場合

            If MessageBox.Show("NameCodeの空きがありませんので追加できません。", "追加確認",
                            MessageBoxButtons.OK) = vbOK Then

                ObjName = Nothing
                objNameType = Nothing

                Exit Sub
            End If
        End If
        ObjName.NameClear(objNameType)  '.TYPE_M_Name 初期化

        objNameType.M09_namecode = namecode
        objNameType.M09_namename = para_NameName
        ' shortname1 is the half-width form of the name, the same as a rename writes.
        objNameType.M09_shortname1 = StrConv(para_NameName, VbStrConv.Narrow)
        objNameType.M09_namedivision = para_FloorDivision
        objNameType.M09_line = Val(para_NameCode) + 1
        ' The counter yobi1 starts at "1", as LocationNameList_Add does for new rows.
        objNameType.M09_yobi1 = "1"

        objNameType.M09_adddate = Format(Now, "yyyy/MM/dd HH:mm:ss")
        objNameType.M09_addid = RUserCode
        objNameType.M09_addterminal = System.Net.Dns.GetHostName()

        ObjName.NameInsert(objNameType)

        ObjName = Nothing
        objNameType = Nothing

    End Sub

    ''' <summary>
    ''' Deletes the M09_Name row with paraNameCode in division "R" plus ridgeCode, or in R_NameKbn
    ''' itself in S mode. Returns False on any exception, including a failed connect. The inner
    ''' Finally still disconnects after a failed Execute.
    ''' </summary>
    Private Function LocationNameList_Remove(ByVal ridgeCode As String, ByVal paraNameCode As String) As Boolean

        Dim ret As Boolean = True

        Try
            ' ClassName 設置場所管理マスタからのレコード削除
            ' - 処理対象の設置場所に属するレコードを削除する
            Dim namedivision As String = "R" & ridgeCode
            Select Case Mid$(R_NameKbn, 1, 1)
                Case "S"
                    namedivision = R_NameKbn
                Case Else
            End Select

            Dim DB As New ClassDB
            DB.DB_Connect(cnn, HiKg, HiKan)
            lstrSQL = "DELETE FROM M09_Name "
            lstrSQL = lstrSQL + " WHERE namedivision = '" + Replace(namedivision, "'", "''") + "'"
            lstrSQL = lstrSQL + " AND namecode = '" + Replace(paraNameCode, "'", "''") + "'"
            Try
                cnn.Execute(lstrSQL)
            Finally
                DB.DB_Disconnect(cnn)
            End Try

        Catch ex As Exception
            ret = False
        End Try

        Return ret
    End Function

#Region "区切りデータ"

    ''' <summary>
    ''' Returns the zero-based field targetIndex of srcString. It gives "" when the index is past
    ''' the last field, or when the split or the lookup throws, as with a Nothing source or a
    ''' negative index.
    ''' </summary>
    Private Function GetTargetSplitData(ByVal targetIndex As Integer, ByVal srcString As String, Optional ByVal delimiter As String = "|") As String

        Dim ret As String = ""

        Try
            ' Splits on the delimiter, so "a|b" gives two fields, and an index of 4 then falls
            ' through to "".
            Dim dataList As String() = srcString.Split(delimiter)
            Dim dataCount As Integer = dataList.Length
            If targetIndex < dataCount Then
                ret = dataList(targetIndex)
            End If
        Catch ex As Exception
        End Try

        Return ret
    End Function

#End Region


End Class
