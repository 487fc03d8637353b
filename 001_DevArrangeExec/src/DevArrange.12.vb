Imports System.Net
Imports DevClassLib

' 端末配置：呼ばれているのにどのファイルにも無かった処理（呼び出し元・名前・コメントから）
Partial Public Class DevArrange
    Inherits System.Windows.Forms.Form

    ''' <summary>Excel 出力（一覧表・入力表）の出力先</summary>
    Private Structure ExcelOutputInfo_Type
        Dim OutputPath As String
    End Structure

    ''' <summary>アイコン画像（文字または写真）を使い回す</summary>
    Private Icon_Images As New Dictionary(Of String, Image)

#Region "外部から呼ばれる"
    ''' <summary>部署を選んで図面・ルーム・アイコン・コメントを表示する（図面選択画面から）</summary>
    Public Sub Diagram_Dsp(ByVal w_DepartCode As String, ByVal w_DepartName As String, ByVal w_Mode As String)
        ' While a sub-type choice is pending, nothing changes, not even the department code.
        If DeviceSub_Select() = "NG" Then Exit Sub
        Set_DepartCode = w_DepartCode
        Set_DepartName = w_DepartName
        ' 部署が一覧に無ければ、その部署の階の部署で一覧を作り直す
        If R_DepartCode IsNot Nothing AndAlso Array.IndexOf(R_DepartCode, w_DepartCode) >= 0 Then
            ' The department is already in the list, so only the selection moves.
            Cmb_Dep.SelectedIndex = Array.IndexOf(R_DepartCode, w_DepartCode)
        Else
            ' The department is not in the current list, so the combo and its grid are rebuilt,
            ' which refills R_DepartCode.
            Call (New ClassDepart).Cmb_DepartSet(Cmb_Dep, Dep_GridView, R_DepartCode, w_DepartCode, "")
        End If
        ' The order matters: close the remarks search, reset the icons and count them for the new
        ' department, clear the old small labels, then draw the diagram with rooms and icons, and
        ' last the remarks.
        Call Pf_RemarksSearch_Close()
        Call IconInit("On")
        Call DispNot_DepartSquareSmallLabel()     '前の部署の小ラベルを消す（Disp_DiagramRoomIcon は "Cmb_Dep" では消さない）
        Call Disp_DiagramRoomIcon("On", "Cmb_Dep")
        Call Disp_Remarks_Init("On")
        Me.Activate()
    End Sub
#End Region

#Region "DB（? に値を位置順で入れる）"
    ''' <summary>SQL を実行する。SELECT は lobjDevice に開いたまま返す（呼び出し側で Close と DB_Disconnect）</summary>
    Private Sub Open_Sql(ByVal w_Sql As String, ByVal w_Values() As Object)
        ' Each call connects again with HiKg/HiKan. Every value is sent as 255-long wide text, and
        ' a Nothing value becomes "". Numbers therefore reach the database as text.
        Dim w_Cmd As New ADODB.Command
        Call (New ClassDB).DB_Connect(cnn, HiKg, HiKan)
        w_Cmd.ActiveConnection = cnn
        w_Cmd.CommandText = w_Sql
        For Each wValue As Object In w_Values
            w_Cmd.Parameters.Append(w_Cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, If(wValue, "")))
        Next
        ' Only text beginning with exactly "SELECT" opens a recordset. Anything else, including a
        ' lower-case or space-led select, is executed.
        If w_Sql.StartsWith("SELECT") Then
            ' lobjDevice is a single shared recordset opened forward-only. The caller reads the
            ' rows once in order and must Close it before the next Open_Sql.
            lobjDevice.Open(w_Cmd, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        Else
            w_Cmd.Execute()
        End If
    End Sub

    ''' <summary>SQL を実行する。SELECT なら1行目の項目 v を返す（無ければ ""）</summary>
    Private Function Exec_Sql(ByVal w_Sql As String, ByVal ParamArray w_Values() As Object) As String
        ' Only the column aliased v of the first row is read. Non-SELECT statements and empty
        ' results give "", and the connection is released either way once the call returns.
        Exec_Sql = ""
        Open_Sql(w_Sql, w_Values)
        If w_Sql.StartsWith("SELECT") Then
            If Not lobjDevice.EOF Then Exec_Sql = Type_Null(lobjDevice.Fields("v").Value)
            lobjDevice.Close()
        End If
        Call (New ClassDB).DB_Disconnect(cnn)
    End Function

    ''' <summary>（列, 値）の組のうち値のあるものを AND でつなぎ、値を w_Keys に積む</summary>
    Private Function Sql_Where(ByVal w_Keys As List(Of Object), ByVal ParamArray w_Pairs() As Object) As String
        ' Starting from "1 = 1" lets every condition begin with " AND " and keeps the clause valid
        ' when no value is given. In that case it matches every row.
        Dim w_Where As String = "1 = 1"
        ' Pairs are read two at a time, and a trailing column with no value is skipped. Example:
        ' ("departcode","D1","roomcode","") gives "1 = 1 AND departcode = ?" and adds "D1" to
        ' w_Keys.
        For i As Integer = 0 To w_Pairs.Length - 2 Step 2
            If Trim(w_Pairs(i + 1)) <> "" Then
                w_Where &= " AND " & w_Pairs(i) & " = ?"
                w_Keys.Add(w_Pairs(i + 1))
            End If
        Next
        Return w_Where
    End Function

    ''' <summary>（列, 値）の組（列が "" の組は使わない）と更新日時・更新者・更新端末で表を更新する</summary>
    Private Function Update_Table(ByVal w_Table As String, ByVal w_Where As String, ByVal w_Keys As List(Of Object), ByVal w_Pairs() As Object) As String
        ' Pairs whose column name is blank are dropped. This is how the unused optional slots of
        ' the callers (column "") disappear from the SET list.
        Dim w_Sql As String = "UPDATE " & w_Table & " SET "
        Dim w_Values As New List(Of Object)
        For i As Integer = 0 To w_Pairs.Length - 2 Step 2
            If Trim(w_Pairs(i)) <> "" Then
                w_Sql &= w_Pairs(i) & " = ?, "
                w_Values.Add(w_Pairs(i + 1))
            End If
        Next
        ' Parameter order is the SET values, then time, user and host for the audit columns, then
        ' w_Keys. The ? marks in w_Where must appear in the same order as w_Keys.
        w_Values.AddRange({Format(Now, "yyyy/MM/dd HH:mm:ss"), UserCode, Dns.GetHostName()})
        w_Values.AddRange(w_Keys)
        Try
            ' The statement starts with UPDATE, so Exec_Sql only executes it. Any database
            ' exception becomes a message box and "NG".
            Exec_Sql(w_Sql & "updatedate = ?, updateid = ?, updateterminal = ? WHERE " & w_Where, w_Values.ToArray())
            Return "OK"
        Catch ex As Exception
            MsgBox(w_Table & "の更新ができませんでした。" & vbCrLf & ex.Message)
            Return "NG"
        End Try
    End Function

    ''' <summary>
    ''' Updates up to six (column, value) pairs of one placed device. Optional columns default to ""
    ''' and are dropped by Update_Table. The WHERE uses only the non-blank keys among arrangecode,
    ''' departcode, roomcode and devicechange, with no delflg condition.
    ''' </summary>
    Private Function Update_DevArrange(ByVal w_DepartCode As String, ByVal w_RoomCode As String, ByVal w_ArrangeCode As String,
                                       ByVal w_sql As String, ByVal w_atai As Object,
                                       Optional ByVal w_sql2 As String = "", Optional ByVal w_atai2 As Object = "",
                                       Optional ByVal w_sql3 As String = "", Optional ByVal w_atai3 As Object = "",
                                       Optional ByVal w_sql4 As String = "", Optional ByVal w_atai4 As Object = "",
                                       Optional ByVal w_sql5 As String = "", Optional ByVal w_atai5 As Object = "",
                                       Optional ByVal w_sql6 As String = "", Optional ByVal w_atai6 As Object = "",
                                       Optional ByVal w_DeviceChange As String = "") As String
        ' 配置コードの無い（一覧の）アイコンは更新しない
        If Trim(w_ArrangeCode) = "" Then Return "NG"
        Dim w_Keys As New List(Of Object)
        Dim w_Where As String = Sql_Where(w_Keys, "arrangecode", w_ArrangeCode, "departcode", w_DepartCode, "roomcode", w_RoomCode, "devicechange", w_DeviceChange)
        Return Update_Table("M01_DevArrange", w_Where, w_Keys, {w_sql, w_atai, w_sql2, w_atai2, w_sql3, w_atai3, w_sql4, w_atai4, w_sql5, w_atai5, w_sql6, w_atai6})
    End Function

    ''' <summary>部署のルーム内（w_ArrangeCode があればその端末）の端末を更新する</summary>
    Private Sub Update_DeviceRoom(ByVal w_DepartCode As String,
                                  ByVal w_sql As String, ByVal w_atai As Object, ByVal w_sql2 As String, ByVal w_atai2 As Object,
                                  ByVal w_sql3 As String, ByVal w_atai3 As Object, ByVal w_sql4 As String, ByVal w_atai4 As Object,
                                  ByVal w_sql5 As String, ByVal w_atai5 As Object, ByVal w_sql6 As String, ByVal w_atai6 As Object,
                                  ByVal w_RoomCode As String, ByVal w_ArrangeCode As String)
        Dim w_Keys As New List(Of Object)
        ' "0" is never blank, so delflg = '0' is always part of the WHERE. The other keys narrow
        ' it only when given, and the result of the update is not reported back.
        Dim w_Where As String = Sql_Where(w_Keys, "delflg", "0", "departcode", w_DepartCode, "roomcode", w_RoomCode, "arrangecode", w_ArrangeCode)
        Update_Table("M01_DevArrange", w_Where, w_Keys, {w_sql, w_atai, w_sql2, w_atai2, w_sql3, w_atai3, w_sql4, w_atai4, w_sql5, w_atai5, w_sql6, w_atai6})
    End Sub

    ''' <summary>ルームの枠内にある端末（ルーム無し R99 か、このルーム）をこのルームにする</summary>
    Private Sub Update_DeviceAfterRoom(ByVal w_DepartCode As String, ByVal w_RoomCode As String, ByVal w_Top As Integer, ByVal w_TopHig As Integer,
                                       ByVal w_Left As Integer, ByVal w_LeftWid As Integer)
        ' A device counts as inside the room by its top-left corner only, with the bounds
        ' included. Example: for a top range of 100 to 300, an icon with icontop 300 moves into
        ' the room and one with 301 does not. Devices already in another room stay where they are.
        Exec_Sql("UPDATE M01_DevArrange SET roomcode = ? WHERE delflg = '0' AND departcode = ? AND (roomcode = 'R99' OR roomcode = ?)" &
                 " AND icontop >= ? AND icontop <= ? AND iconleft >= ? AND iconleft <= ?",
                 w_RoomCode, w_DepartCode, w_RoomCode, w_Top, w_TopHig, w_Left, w_LeftWid)
    End Sub

    ''' <summary>置いた端末の機器区分（yobi15）を端末種別にする</summary>
    Private Sub Update_DeviceAssetInfo(ByVal w_ArrangeCode As String, ByVal w_DeviceType As String)
        ' Blank department and room leave arrangecode as the only key.
        Update_DevArrange("", "", w_ArrangeCode, "yobi15", w_DeviceType)
    End Sub

    Private Sub Update_Depart(ByVal w_DepartCode As String, ParamArray w_Pairs() As Object)
        Dim w_Keys As New List(Of Object)
        ' The caller's pairs go straight to Update_Table, keyed by the department among live rows.
        Update_Table("M10_Depart", Sql_Where(w_Keys, "delflg", "0", "departcode", w_DepartCode), w_Keys, w_Pairs)
    End Sub

    ''' <summary>設定マスタの configname・number の行を（項目名, 値）の組で更新する（値の無い最後の項目は ""）</summary>
    Private Sub Update_Config(ByVal w_ConfigName As String, ByVal w_Number As Integer, ParamArray w_Pairs() As Object)
        ' An odd count gets a "" appended, so the last column is set to empty. Example:
        ' ("yobi1","A","yobi2") sets yobi2 = "". The two keys match the ? order of the fixed
        ' WHERE.
        If w_Pairs.Length Mod 2 = 1 Then w_Pairs = w_Pairs.Concat({""}).ToArray()
        Update_Table("M90_Config", "configname = ? AND number = ?", New List(Of Object) From {w_ConfigName, w_Number}, w_Pairs)
    End Sub

    Private Sub Update_Name(ByVal w_NameCode As String, ParamArray w_Pairs() As Object)
        Dim w_Keys As New List(Of Object)
        ' A blank name code adds no key, so the WHERE becomes "1 = 1".
        Update_Table("M09_Name", Sql_Where(w_Keys, "namecode", w_NameCode), w_Keys, w_Pairs)
    End Sub

    Private Sub Update_Remarks(ByVal w_ArrangeCode As String, ParamArray w_Pairs() As Object)
        Dim w_Keys As New List(Of Object)
        Update_Table("M01_DevArrange", Sql_Where(w_Keys, "delflg", "0", "arrangecode", w_ArrangeCode), w_Keys, w_Pairs)
    End Sub

    Private Sub RoomInfoUpdate(ByVal w_DepartCode As String, ByVal w_RoomCode As String, ParamArray w_Pairs() As Object)
        Dim w_Keys As New List(Of Object)
        Update_Table("M02_Room", Sql_Where(w_Keys, "delflg", "0", "departcode", w_DepartCode, "roomcode", w_RoomCode), w_Keys, w_Pairs)
    End Sub

    ''' <summary>置いたアイコンの端末を登録（新しい配置コードなら追加）し、位置・種別・アイコン情報を更新する。位置が -1 ならアイコンの位置</summary>
    Private Sub Update_Device(ByVal w_DepartCode As String, ByVal w_RoomCode As String, ByVal w_DeviceCode As String, ByVal w_DeviceType As String,
                              ByVal w_DeviceTypeName As String, ByVal w_IconInfo As String, ByVal w_DeviceSubType As String, ByVal w_DeviceSubTypeName As String,
                              ByVal w_DeviceChange As String, ByVal w_ScrollLeft As Integer, ByVal w_ScrollTop As Integer, ByVal w_SplitName As String,
                              ByVal w_Left As Integer, ByVal w_Top As Integer, ByVal w_Width As Integer, ByVal w_Height As Integer)
        ' The first 8 characters of the icon info are the arrange code. Icon_BaseTag fills them
        ' with spaces until the icon is placed.
        Dim w_ArrangeCode As String = Mid(w_IconInfo, 1, 8)
        ' The icon control index is the numeric device code, for example "0103" gives 103.
        With PictureBox_DevArrange(CInt(Val(w_DeviceCode)))
            ' Only w_Left is tested. Callers pass -1 for all four values to take the position and
            ' size from the icon itself.
            If w_Left = -1 Then w_Left = .Left : w_Top = .Top : w_Width = .Width : w_Height = .Height
        End With
        ' Right and bottom edges are derived as left+width and top+height. Split positions turn
        ' form coordinates into floor-diagram coordinates. Example: left 250, base left 6, scroll
        ' 40 gives 250-6+40 = 284. The device name is the sub-type name when one is given, else
        ' the type name.
        Dim w_Pairs() As Object = {"departcode", w_DepartCode, "roomcode", w_RoomCode, "devicecode", w_DeviceCode, "devicetype", w_DeviceType,
                                   "devicesubtype", Trim(w_DeviceSubType), "devicename", If(Trim(w_DeviceSubTypeName) <> "", Trim(w_DeviceSubTypeName), w_DeviceTypeName),
                                   "other", w_IconInfo, "devicechange", w_DeviceChange, "icontop", w_Top, "icontophig", w_Top + w_Height,
                                   "iconleft", w_Left, "iconleftwid", w_Left + w_Width, "spliticontop", w_Top - PictureBox_Base.Top + w_ScrollTop,
                                   "spliticonleft", w_Left - PictureBox_Base.Left + w_ScrollLeft, "yobi3", w_SplitName}
        ' The existence check ignores delflg. A new code gets only a minimal live row with
        ' serialno 0, and the UPDATE below fills the rest.
        If Exec_Sql("SELECT arrangecode AS v FROM M01_DevArrange WHERE arrangecode = ?", w_ArrangeCode) = "" Then
            Exec_Sql("INSERT INTO M01_DevArrange (arrangecode, delflg, serialno, adddate, addid, addterminal) VALUES (?, '0', 0, ?, ?, ?)",
                     w_ArrangeCode, Format(Now, "yyyy/MM/dd HH:mm:ss"), UserCode, Dns.GetHostName())
        End If
        Update_Table("M01_DevArrange", "arrangecode = ?", New List(Of Object) From {w_ArrangeCode}, w_Pairs)
    End Sub

    ''' <summary>新しい配置コード（8桁）を採番する</summary>
    Private Function UpdateDevArrangeCode(ByVal w_Count As Integer) As String
        ' Each pass asks ClassDepart for a new code, and only the last one is returned. A count of
        ' 0 returns "".
        Dim w_Code As String = ""
        For i As Integer = 1 To w_Count
            w_Code = (New ClassDepart).GetNewArrangeCode()
        Next
        Return w_Code
    End Function

    ''' <summary>部署の端末を削除する（ルーム・配置コード・配置番号は指定があれば絞る）</summary>
    Private Function uDelete_DepartIcon(ByVal w_DepartCode As String, ByVal w_RoomCode As String, ByVal w_ArrangeCode As String, ByVal w_DeviceChange As String) As String
        Dim w_Keys As New List(Of Object)
        ' Blank arguments add no condition, so all blank values make the DELETE match every row.
        ' Rows are removed outright, whatever their delflg.
        Dim w_Where As String = Sql_Where(w_Keys, "departcode", w_DepartCode, "roomcode", w_RoomCode, "arrangecode", w_ArrangeCode, "devicechange", w_DeviceChange)
        Try
            Exec_Sql("DELETE FROM M01_DevArrange WHERE " & w_Where, w_Keys.ToArray())
            Return "OK"
        Catch ex As Exception
            MsgBox("端末配置マスタの削除ができませんでした。")
            Return "NG"
        End Try
    End Function

    Private Sub uDelete_DepartRoom(ByVal w_DepartCode As String, ByVal w_RoomCode As String)
        If (New ClassRoom).RoomDelete(w_DepartCode, w_RoomCode) = "NG" Then MsgBox("ルームマスタの削除ができませんでした。")
    End Sub

    ''' <summary>配置コードの端末を RDevice(0) に読む</summary>
    Private Function Select_DevArrange(ByVal w_ArrangeCode As String) As String
        Dim cDevArrange As New ClassDevArrange
        cDevArrange.KeyD_DevArrange.M01_ArrangeCode = w_ArrangeCode
        ' The return value is DeviceSelect's status. Only the first returned row is copied, into a
        ' one-element RDevice.
        Select_DevArrange = cDevArrange.DeviceSelect(13, cDevArrange.KeyD_DevArrange, "", 0, 0, 0, 0, "")
        ReDim RDevice(0)
        RDevice(0) = cDevArrange.Get_Back_DevArrange(0)
    End Function

    ''' <summary>端末のコメント情報（yobi0）</summary>
    Private Function Select_DevArrangeRemarks(ByVal w_DepartCode As String, ByVal w_ArrangeCode As String) As String
        ' yobi0 holds the four-slot remarks text that Use_Remarks splits.
        Return Exec_Sql("SELECT yobi0 AS v FROM M01_DevArrange WHERE delflg = '0' AND departcode = ? AND arrangecode = ?", w_DepartCode, w_ArrangeCode)
    End Function

    ''' <summary>登録されている端末の位置 "上|左"（無ければ ""）</summary>
    Private Function Select_DevArrangeTopLeft(ByVal w_DepartCode As String, ByVal w_ArrangeCode As String) As String
        Select_DevArrangeTopLeft = ""
        ' Two columns are needed, so this reads through Open_Sql directly and closes the recordset
        ' and connection itself.
        Open_Sql("SELECT icontop, iconleft FROM M01_DevArrange WHERE delflg = '0' AND departcode = ? AND arrangecode = ?", {w_DepartCode, w_ArrangeCode})
        If Not lobjDevice.EOF Then Select_DevArrangeTopLeft = Type_Null(lobjDevice.Fields("icontop").Value) & "|" & Type_Null(lobjDevice.Fields("iconleft").Value)
        lobjDevice.Close()
        Call (New ClassDB).DB_Disconnect(cnn)
    End Function

    ''' <summary>
    ''' 範囲内の端末を Back_DevArrange(0～R_DevArrange_Cnt) に w_Direction（Left/Top/Left+Top）順で読み、
    ''' 先頭の端末の "左|左+幅|上|上+高さ" を返す（無ければ ""）
    ''' </summary>
    Private Function Select_DevArrangeLineLeftTop(ByVal w_DepartCode As String, ByVal w_DeviceChange As String, ByVal w_Direction As String,
                                                  ByVal w_Left As Integer, ByVal w_LeftWid As Integer, ByVal w_Top As Integer, ByVal w_TopHig As Integer) As String
        ' A count of -1 means no rows, and Back_DevArrange grows by one for each row read. A
        ' device is taken only when its whole icon lies inside the rectangle. "Left" orders by
        ' iconleft, "Top" by icontop, and any other value by top then left.
        Dim w_Ret As String = ""
        R_DevArrange_Cnt = -1
        Open_Sql("SELECT * FROM M01_DevArrange WHERE delflg = '0' AND departcode = ? AND devicechange = ?" &
                 " AND iconleft >= ? AND iconleftwid <= ? AND icontop >= ? AND icontophig <= ? ORDER BY " &
                 If(w_Direction = "Left", "iconleft", If(w_Direction = "Top", "icontop", "icontop, iconleft")),
                 {w_DepartCode, w_DeviceChange, w_Left, w_LeftWid, w_Top, w_TopHig})
        Do Until lobjDevice.EOF
            R_DevArrange_Cnt += 1
            ReDim Preserve Back_DevArrange(R_DevArrange_Cnt)
            With Back_DevArrange(R_DevArrange_Cnt)
                .M01_ArrangeCode = Type_Null(lobjDevice.Fields("arrangecode").Value)
                .M01_IconLeft = Type_Null_Su(lobjDevice.Fields("iconleft").Value)
                .M01_IconLeftWid = Type_Null_Su(lobjDevice.Fields("iconleftwid").Value)
                .M01_IconTop = Type_Null_Su(lobjDevice.Fields("icontop").Value)
                .M01_IconTopHig = Type_Null_Su(lobjDevice.Fields("icontophig").Value)
                .M01_SplitIconLeft = Type_Null_Su(lobjDevice.Fields("spliticonleft").Value)
                .M01_SplitIconTop = Type_Null_Su(lobjDevice.Fields("spliticontop").Value)
                ' Only the first row in that order sets the return value.
                If w_Ret = "" Then w_Ret = .M01_IconLeft & "|" & .M01_IconLeftWid & "|" & .M01_IconTop & "|" & .M01_IconTopHig
            End With
            lobjDevice.MoveNext()
        Loop
        lobjDevice.Close()
        Call (New ClassDB).DB_Disconnect(cnn)
        Return w_Ret
    End Function

    Private Function Get_ArrangeCode(ByVal w_DepartCode As String, ByVal w_DeviceCode As String) As String
        ' The current R_DeviceChange is part of the key. The first matching row's code is
        ' returned, or "" when there is none.
        Return Exec_Sql("SELECT arrangecode AS v FROM M01_DevArrange WHERE delflg = '0' AND departcode = ? AND devicecode = ? AND devicechange = ?",
                        w_DepartCode, w_DeviceCode, R_DeviceChange)
    End Function

    Private Function Get_SerialNo_Max(ByVal w_DepartCode As String) As Integer
        ' Val("") is 0, so a department with no rows gives 0.
        Return Val(Exec_Sql("SELECT MAX(serialno) AS v FROM M01_DevArrange WHERE delflg = '0' AND departcode = ? AND devicechange = ?", w_DepartCode, R_DeviceChange))
    End Function

    ''' <summary>部署で空いている端末コード：元のコード、無ければ同じ種類（百の位）の空き。空きが無ければ ""</summary>
    Private Function Get_DeviceCode(ByVal w_DepartCode As String, ByVal w_DeviceCode As String) As String
        ' The block start is the hundreds part of the code. Example: "0215" tries 215 first, then
        ' 200 to 299 in turn (215 is asked again). The first free code comes back as four digits.
        ' Each candidate costs one query, up to 101 in all.
        Dim w_Start As Integer = (CInt(Val(w_DeviceCode)) \ 100) * 100
        For Each w_Code As Integer In {CInt(Val(w_DeviceCode))}.Concat(Enumerable.Range(w_Start, 100))
            If Exec_Sql("SELECT devicecode AS v FROM M01_DevArrange WHERE delflg = '0' AND departcode = ? AND devicechange = ? AND devicecode = ?",
                        w_DepartCode, R_DeviceChange, Format(w_Code, "0000")) = "" Then Return Format(w_Code, "0000")
        Next
        Return ""
    End Function

    ''' <summary>設定マスタ（Diagram / DepartInfo）を読む。無ければ空の1行</summary>
    Private Sub Select_Config(ByVal w_ConfigName As String, ByVal w_DeviceChange As String)
        Dim cConfig As New ClassConfig
        cConfig.KeyD_Config.M90_configname = w_ConfigName
        cConfig.ConfigSelect(14, cConfig.KeyD_Config, w_DeviceChange)
        ' The upper bound is at least 0, so with no rows (count -1) the array still has one
        ' element and index 0 can be read. Names other than the two below are read but not stored.
        Dim w_Config(Math.Max(0, cConfig.GetConfig_Cnt())) As ClassConfig.TYPE_Config
        For i As Integer = 0 To w_Config.Length - 1
            w_Config(i) = cConfig.Get_Back_Config(i)
        Next
        Select Case w_ConfigName
            Case "Diagram" : Diagram_config = w_Config
            Case "DepartInfo" : DepartInfo_config = w_Config
        End Select
    End Sub
#End Region

#Region "アイコン"
    ''' <summary>
    ''' 設定マスタ DevIcon（number 1～）の端末種類ごとに、端末コード 種類×100～+99 のアイコンと付属部品を作る。
    ''' アイコンの Tag（アイコン情報、M01 other）は "|" 区切り19項目：0 配置コード 1 背景色 2 文字色 4 サブタイプ
    ''' 5 サブタイプ名 6 文字1 7 文字2 8 文字サイズ 9 高さ 10 幅 11 種別 12 種別名 17 写真 18 写真パス（フロア図面の画面と同じ並び）
    ''' </summary>
    Private Sub iconControls_Set()
        Dim cConfig As New ClassConfig
        ' Runs first because the sizes come from Diagram_config and set Panel_Count's position.
        ' The count labels below are placed relative to Panel_Count.
        Call Frm_initialConfig("Off", "Off", 1)
        cConfig.KeyD_Config.M90_configname = "DevIcon"
        Icon_config_Cnt = -1
        cConfig.ConfigSelect(14, cConfig.KeyD_Config, "")
        For i As Integer = 0 To cConfig.GetConfig_Cnt()
            ' Only DevIcon rows numbered 1 or more become icon types, kept in the order returned.
            If cConfig.Get_Back_Config(i).M90_number >= 1 Then
                Icon_config_Cnt += 1
                ReDim Preserve Icon_config(Icon_config_Cnt)
                Icon_config(Icon_config_Cnt) = cConfig.Get_Back_Config(i)
            End If
        Next
        For t As Integer = 0 To Icon_config_Cnt
            ' Type t owns icon indexes t*100 to t*100+99, all sharing the same mouse handlers.
            ' Only the icon and the code label join Controls here. The remarks label and line
            ' boxes are added on first use in Disp_Label_RemarksSetMain.
            For k As Integer = t * 100 To t * 100 + 99
                PictureBox_DevArrange(k) = New PictureBox With {.Name = "PictureBox" & k, .SizeMode = PictureBoxSizeMode.StretchImage}
                AddHandler PictureBox_DevArrange(k).MouseDown, AddressOf PictureBox_DevArrange_MouseDown
                AddHandler PictureBox_DevArrange(k).MouseMove, AddressOf PictureBox_DevArrange_MouseMove
                AddHandler PictureBox_DevArrange(k).MouseUp, AddressOf PictureBox_DevArrange_MouseUp
                Label_DevCode(k) = New Label With {.AutoSize = True, .Visible = False}
                Label_Remarks(k) = New Label With {.Name = "Label_Remarks" & k, .AutoSize = True}
                Label_RemarksBack(k) = New Label
                PictureBox_Tate(k) = New PictureBox With {.BackColor = Color.Blue}
                PictureBox_Yoko(k) = New PictureBox With {.BackColor = Color.Blue}
                PictureBox_TateBack(k) = New PictureBox With {.BackColor = Color.White}
                PictureBox_YokoBack(k) = New PictureBox With {.BackColor = Color.White}
                Me.Controls.AddRange({PictureBox_DevArrange(k), Label_DevCode(k)})
            Next
            ' Count labels are indexed by the DevIcon number minus 1, not by t.
            Dim w_Pos As Integer = Math.Max(0, CInt(Icon_config(t).M90_number) - 1)
            Label_DevCount(w_Pos) = New Label With {.AutoSize = True, .BackColor = Color.White}
            ' Three per row, 88 px apart, in rows 70 px apart. Each is shifted right by the icon
            ' width (yobi8), at least 32. Example: t=4 sits in column 1 and row 1.
            Label_DevCount(w_Pos).Location = New Point(Panel_Count.Left + 6 + (t Mod 3) * 88 + Math.Max(32, Val(Icon_config(t).M90_yobi8)), Panel_Count.Top + 4 + (t \ 3) * 70)
            Me.Controls.Add(Label_DevCount(w_Pos))
            Label_DevCount(w_Pos).BringToFront()
        Next
    End Sub

    ''' <summary>端末種類 t の置く前のアイコン情報（一覧での位置）</summary>
    Private Function Icon_BaseTag(ByVal t As Integer) As String
        With Icon_config(t)
            ' Field 0 is 8 spaces, so an icon with this tag has no arrange code and the update
            ' paths skip it. The trailing "|" makes 20 split parts, with indexes matching
            ' Use_IconInfo.
            Dim w_Tag() As String = {Space(8), .M90_yobi12, .M90_yobi13, "", "", "", .M90_yobi4, .M90_yobi5, .M90_yobi6, .M90_yobi7, .M90_yobi8,
                                     .M90_yobi3, .M90_remarks, "", "", "", "", .M90_yobi19, .M90_yobi20}
            Return String.Join("|", w_Tag) & "|"
        End With
    End Function

    ''' <summary>アイコン情報を R_～ に分ける</summary>
    Private Sub Use_IconInfo(ByVal w_IconInfo As String)
        ' Nothing becomes "". The array is resized to upper bound Split_Su, so missing trailing
        ' fields read as Nothing instead of throwing.
        Dim w() As String = (w_IconInfo & "").Split("|"c)
        ReDim Preserve w(Split_Su)
        R_ArrangeCode = Trim(w(0)) : R_IconBackColor = w(1) : R_IconForeColor = w(2) : R_MojiFont = Val(w(8))
        R_DeviceSubType = w(4) : R_DeviceSubTypeName = w(5) : R_DMoji = w(6) : R_DMoji2 = w(7)
        R_IconHigth = Val(w(9)) : R_IconWidth = Val(w(10)) : R_DeviceType = w(11) : R_DeviceTypeName = w(12) : R_PictureFlg = w(17) : R_PicturePath = w(18)
        ' 一覧での位置と端末コードの範囲は、種別（11）の DevIcon での並び t から（iconControls_Set と同じ）
        Dim t As Integer = Math.Max(0, Array.FindIndex(If(Icon_config, {}), Function(c) Trim(c.M90_yobi3) = Trim(w(11))))
        ' An unknown type, or no Icon_config at all, gives t = 0, so the icon falls back to the
        ' first slot. The list position uses the same grid as the count labels but with a 4 px
        ' offset.
        R_IconTop = Panel_Count.Top + 4 + (t \ 3) * 70 : R_IconLeft = Panel_Count.Left + 4 + (t Mod 3) * 88
        R_IconStartCode = Format(t * 100, "0000") : R_IconEndCode = Format(t * 100 + 99, "0000")
    End Sub

    ''' <summary>配置番号を表示し、アイコンを一覧に戻す（数は数えない）</summary>
    Private Sub iconControls_Change(ByVal w_DeviceChange As String)
        Pf_DeviceChange.Text = "配置" & w_DeviceChange
        Call IconInit("Off")
    End Sub

    ''' <summary>全アイコンを一覧の位置に戻し、コメントを消す。"On" なら部署の配置数も数える</summary>
    Private Sub IconInit(ByVal w_Sw As String)
        ' Layout is suspended while 100 icons per type are moved. Every icon gets its type's base
        ' tag, which clears any arrange code it had.
        Me.SuspendLayout()
        For t As Integer = 0 To Icon_config_Cnt
            Use_IconInfo(Icon_BaseTag(t))
            For k As Integer = t * 100 To t * 100 + 99
                Icon_Remarks_False("Remarks", k)
                Icon_Disp("1", k, R_DMoji, R_DMoji2, R_IconBackColor, R_IconForeColor, R_IconTop, R_IconLeft, R_IconHigth, R_IconWidth,
                          R_MojiFont, Icon_BaseTag(t), R_DeviceType, R_DeviceTypeName, "", "", "", If(R_PictureFlg = "1" Or R_PictureFlg = "3", "1", ""),
                          R_PicturePath, "", "", 0, "SelectOff")
            Next
            ' Counting happens only when asked, once per type, after all its icons are reset.
            If w_Sw = "On" Then Icon_Count(Set_DepartCode, Icon_config(t).M90_yobi3)
        Next
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' アイコンを表示する。"1" 一覧に戻す（端末コード非表示）、"2" 置く、"3" 元の位置に戻す。
    ''' w_PictureFlg が "1" で写真があれば写真、無ければ文字1・文字2 を描く。
    ''' </summary>
    Private Sub Icon_Disp(ByVal w_Mode As String, ByVal w_Pos As Integer, ByVal w_Moji1 As String, ByVal w_Moji2 As String,
                          ByVal w_BackColor As String, ByVal w_ForeColor As String, ByVal w_Top As Integer, ByVal w_Left As Integer,
                          ByVal w_Higth As Integer, ByVal w_Width As Integer, ByVal w_MojiFont As Integer, ByVal w_IconInfo As String,
                          ByVal w_DeviceType As String, ByVal w_DeviceTypeName As String, ByVal w_SubType As String, ByVal w_SubTypeName As String,
                          ByVal w_LabelText As String, ByVal w_PictureFlg As String, ByVal w_PicturePath As String, ByVal w_RoomCode As String,
                          ByVal w_Assetno As String, ByVal w_Serialno As Long, ByVal w_Select As String)
        ' Indexes beyond the configured types have no control and are skipped. A width or height
        ' of 0 or less becomes 32.
        If PictureBox_DevArrange(w_Pos) Is Nothing Then Exit Sub
        If w_Width <= 0 Then w_Width = 32
        If w_Higth <= 0 Then w_Higth = 32
        ' The key holds every input that changes the pixels, so icons that look the same share one
        ' Image. That Image must not be disposed or drawn on for a single icon. Cached entries are
        ' never removed.
        Dim w_Key As String = String.Join("|", w_PictureFlg, w_PicturePath, w_Moji1, w_Moji2, w_BackColor, w_ForeColor, w_MojiFont, w_Width, w_Higth)
        If Not Icon_Images.ContainsKey(w_Key) Then
            ' A picture is used only when the flag is "1" and the file exists. Otherwise the text
            ' bitmap is drawn.
            If w_PictureFlg = "1" AndAlso System.IO.File.Exists(w_PicturePath) Then
                Icon_Images(w_Key) = CreateImage(w_PicturePath)
            Else
                Dim w_Bmp As New Bitmap(w_Width, w_Higth)
                ' The font size is in pixels, 9 when none is set. The two text lines are centred
                ' in the icon.
                Using g As Graphics = Graphics.FromImage(w_Bmp), w_Font As New Font("Meiryo UI", If(w_MojiFont > 0, w_MojiFont, 9), GraphicsUnit.Pixel)
                    g.Clear(Color.FromName(w_BackColor))
                    g.DrawString(Trim(w_Moji1) & vbCrLf & Trim(w_Moji2), w_Font, New SolidBrush(Color.FromName(w_ForeColor)), New RectangleF(0, 0, w_Width, w_Higth),
                                 New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
                End Using
                Icon_Images(w_Key) = w_Bmp
            End If
        End If
        With PictureBox_DevArrange(w_Pos)
            .SetBounds(w_Left, w_Top, w_Width, w_Higth)
            .BackColor = Color.FromName(w_BackColor)
            .BorderStyle = BorderStyle.None
            .Image = Icon_Images(w_Key)
            .Tag = w_IconInfo
            .Visible = True
            .BringToFront()
        End With
        ' Mode "1" puts the icon back in the list with its code label hidden. Other modes show the
        ' label.
        If w_Mode = "1" Then
            Label_DevCode(w_Pos).Visible = False
        Else
            Disp_Label_DevCode(w_Pos, w_Top, w_Left, w_LabelText, w_Assetno, w_Serialno, w_Select)
        End If
    End Sub

    ''' <summary>アイコンの上に Cmb_DevCode の選択（端末CD/資産番号/連続番号/空白）を表示する</summary>
    Private Sub Disp_Label_DevCode(ByVal w_Pos As Integer, ByVal w_Top As Integer, ByVal w_Left As Integer, ByVal w_DeviceCode As String,
                                   ByVal w_Assetno As String, ByVal w_Serialno As Long, ByVal w_Select As String)
        If Label_DevCode(w_Pos) Is Nothing Then Exit Sub
        Dim w_Text As String = ""
        ' Example for "端末CD": a blank code at index 103 shows "0103". A serial is shown only when
        ' it is above 0. Any other choice leaves the text "", which hides the label.
        Select Case Cmb_DevCode.Text
            Case "端末CD" : w_Text = If(Trim(w_DeviceCode) <> "", Trim(w_DeviceCode), Format(w_Pos, "0000"))
            Case "資産番号" : w_Text = GetAssetNoDispText(Trim(w_Assetno))
            Case "連続番号" : If w_Serialno > 0 Then w_Text = CStr(w_Serialno)
        End Select
        With Label_DevCode(w_Pos)
            .Text = w_Text
            .BackColor = PictureBox_DevArrange(w_Pos).BackColor
            ' The label sits directly above the icon, using the label's own height.
            .Location = New Point(w_Left, w_Top - .Height)
            .Visible = w_Text <> ""
            .BringToFront()
        End With
    End Sub

    Private Sub DevToolTip(ByVal w_Pos As Integer, ByVal w_Moji1 As String, ByVal w_Moji2 As String, ByVal w_BackColor As String, ByVal w_ForeColor As String,
                           ByVal w_Top As Integer, ByVal w_Left As Integer, ByVal w_Higth As Integer, ByVal w_Width As Integer, ByVal w_MojiFont As Integer,
                           ByVal w_IconInfo As String, ByVal w_DeviceType As String, ByVal w_DeviceTypeName As String,
                           ByVal w_SubType As String, ByVal w_SubTypeName As String)
        ' Only the arrange code (field 0 of the icon info) and the index are passed on to the
        ' tooltip update.
        Icon_ToolTipUpdate("F5", w_Pos, GetTargetSplitData(0, w_IconInfo, "|"))
    End Sub

    ''' <summary>アイコンを同じ種類の空いている端末コードで複写し、少しずらして置く</summary>
    Private Sub Icon_Copy(ByVal w_Pos As Integer, ByVal w_Y As Integer, ByVal w_X As Integer)
        ' Loads the source icon's fields into the R_ values, which the drawing below reuses.
        Use_IconInfo(PictureBox_DevArrange(w_Pos).Tag)
        ' A source with no stored room gives "", and the copy is then filed under R99.
        Dim w_RoomCode As String = Exec_Sql("SELECT roomcode AS v FROM M01_DevArrange WHERE arrangecode = ?", R_ArrangeCode)
        Dim w_Code As String = Get_DeviceCode(Set_DepartCode, Format(w_Pos, "0000"))
        If w_Code = "" OrElse PictureBox_DevArrange(CInt(w_Code)) Is Nothing Then
            MsgBox("端末コードに空きがないため複写できません。")
            Exit Sub
        End If
        Dim w_New As Integer = CInt(w_Code)
        ' A new 8-character code replaces field 0, and characters from 9 on copy every other field
        ' of the source.
        Dim w_IconInfo As String = UpdateDevArrangeCode(1) & Mid(PictureBox_DevArrange(w_Pos).Tag, 9)
        With PictureBox_DevArrange(w_Pos)
            ' The copy goes at least 8 px right and down of the source, or further when the drop
            ' point is further.
            Icon_Disp("2", w_New, R_DMoji, R_DMoji2, R_IconBackColor, R_IconForeColor, Math.Max(w_Y, .Top + 8), Math.Max(w_X, .Left + 8), .Height, .Width, R_MojiFont,
                      w_IconInfo, R_DeviceType, R_DeviceTypeName, R_DeviceSubType, R_DeviceSubTypeName, "", If(R_PictureFlg = "1" Or R_PictureFlg = "3", "1", ""), R_PicturePath, "", "", 0, "SelectOn")
        End With
        ' Passing -1 takes the position from the new icon drawn above, so Icon_Disp must run
        ' before this call.
        Update_Device(Set_DepartCode, If(w_RoomCode = "", "R99", w_RoomCode), w_Code, R_DeviceType, R_DeviceTypeName, w_IconInfo, R_DeviceSubType, R_DeviceSubTypeName,
                      R_DeviceChange, R_SplitLeft_ScrollBarMoving, R_SplitTop_ScrollBarMoving, R_SplitName, -1, -1, -1, -1)
        DevToolTip(w_New, "", "", "", "", 0, 0, 0, 0, 0, w_IconInfo, "", "", "", "")
    End Sub

    ''' <summary>矢印キーの微調整を終える：アイコンの位置を保存して表示を戻す</summary>
    Private Sub Icon_Tweak_Result()
        ' Only a placed icon (non-blank arrange code) is saved, with the same split formula as
        ' Update_Device. The flag reset and the combo re-enable always happen.
        If Dev_Pos >= 0 AndAlso PictureBox_DevArrange(Dev_Pos) IsNot Nothing Then
            With PictureBox_DevArrange(Dev_Pos)
                Use_IconInfo(.Tag)
                If R_ArrangeCode <> "" Then
                    Update_DevArrange(Set_DepartCode, "", R_ArrangeCode, "icontop", .Top, "icontophig", .Top + .Height, "iconleft", .Left,
                                      "iconleftwid", .Left + .Width, "spliticontop", .Top - PictureBox_Base.Top + R_SplitTop_ScrollBarMoving,
                                      "spliticonleft", .Left - PictureBox_Base.Left + R_SplitLeft_ScrollBarMoving)
                End If
                .BackColor = Color.FromName(R_IconBackColor)
                .BorderStyle = BorderStyle.None
            End With
        End If
        R_TweakFlg = ""
        Cmb_Dep.Enabled = True
    End Sub

    ''' <summary>端末サブタイプの一覧を出して選択待ちの間は、ほかの操作をさせない</summary>
    Private Function DeviceSub_Select() As String
        ' Returns "NG" only while the sub-type list is visible, and callers stop on "NG".
        If R_DeviceSubFlg = "DeviceSub" AndAlso Label_DeviceSub(0) IsNot Nothing AndAlso Label_DeviceSub(0).Visible Then
            MsgBox("端末の種類を選択して下さい。")
            Return "NG"
        End If
        Return "OK"
    End Function

    ''' <summary>部署がロック中、または他の端末で ReadOnly のとき True</summary>
    Private Function Is_Lock(ByVal w_Lock As String, ByVal w_Exclusive As String, ByVal w_Terminal As String) As Boolean
        ' "Lock" always locks. "ReadOnly" locks only when set from another host. Example: ReadOnly
        ' set by this PC leaves it editable.
        Return Trim(w_Lock) = "Lock" OrElse (Trim(w_Exclusive) = "ReadOnly" AndAlso Trim(w_Terminal) <> Dns.GetHostName())
    End Function

    Private Sub Lock_IconLock(ByVal w_Pos As Integer, ByVal w_Lock As String, ByVal w_Exclusive As String, ByVal w_Terminal As String)
        PictureBox_DevArrange(w_Pos).Enabled = Not Is_Lock(w_Lock, w_Exclusive, w_Terminal)
    End Sub

    Private Sub Lock_RoomLock(ByVal w_Pos As Integer, ByVal w_Lock As String, ByVal w_Exclusive As String, ByVal w_Terminal As String)
        ' The room label and its four frame edges (w_Pos*4 to w_Pos*4+3) share one enabled state.
        Label_Room(w_Pos).Enabled = Not Is_Lock(w_Lock, w_Exclusive, w_Terminal)
        For i As Integer = w_Pos * 4 To w_Pos * 4 + 3
            PictureBox_Frame(i).Enabled = Label_Room(w_Pos).Enabled
        Next
    End Sub
#End Region

#Region "コメント（付箋）"
    ''' <summary>付箋データ "上|左|名前|" ×4 を R_Remarks～ に展開する</summary>
    Private Sub Use_Remarks(ByVal w_RemarksInfo As String)
        Dim w() As String = (w_RemarksInfo & "").Split("|"c)
        ' Slot i uses fields i*3 to i*3+2, and missing fields become "". Example:
        ' "10|20|A|30|40|B|" gives slot 0 = 10, 20, A and slot 1 = 30, 40, B, with slots 2 and 3
        ' empty.
        For i As Integer = 0 To 3
            R_RemarksTop(i) = If(i * 3 < w.Length, w(i * 3), "")
            R_RemarksLeft(i) = If(i * 3 + 1 < w.Length, w(i * 3 + 1), "")
            R_RemarksName(i) = If(i * 3 + 2 < w.Length, w(i * 3 + 2), "")
        Next
    End Sub

    ''' <summary>選択中のコメント番号の付箋を置き換え、4つ分の "上|左|名前|" を返す</summary>
    Private Function Set_Remarks(ByVal w_Top As String, ByVal w_Left As String, ByVal w_Name As String, Optional ByVal w_Mode As String = "") As String
        ' R_RemarksPos is 1-based, and below 1 the caller gets "". "Upd" keeps the position and
        ' changes only the name.
        If R_RemarksPos < 1 Then Return ""
        If w_Mode <> "Upd" Then
            R_RemarksTop(R_RemarksPos - 1) = w_Top
            R_RemarksLeft(R_RemarksPos - 1) = w_Left
        End If
        R_RemarksName(R_RemarksPos - 1) = w_Name
        Dim w_Remarks As String = ""
        ' Always writes all four slots, each ending in "|", in the layout Use_RemarksName reads
        ' back.
        For i As Integer = 0 To 3
            w_Remarks &= R_RemarksTop(i) & "|" & R_RemarksLeft(i) & "|" & R_RemarksName(i) & "|"
        Next
        Return w_Remarks
    End Function

    ''' <summary>部署の端末のコメント（Cmb_RemarksDisp で選んだ番号）を付箋で表示する</summary>
    Private Sub Disp_Remarks_Init(Optional ByVal w_Dispsw As String = "Off")
        Dim cDevArrange As New ClassDevArrange
        Me.SuspendLayout()
        ' The selected index doubles as the 1-based slot, and 0 shows no remarks.
        R_RemarksPos = Cmb_RemarksDisp.SelectedIndex
        For k As Integer = 0 To Label_Remarks.Length - 1
            If Label_Remarks(k) IsNot Nothing Then Icon_Remarks_False("Remarks", k)
        Next
        cDevArrange.KeyD_DevArrange.M01_DepartCode = Set_DepartCode
        ' Every label was cleared above. New ones are drawn only when the caller passes "On" and a
        ' slot is selected.
        If w_Dispsw = "On" AndAlso R_RemarksPos >= 1 AndAlso cDevArrange.DeviceSelect(14, cDevArrange.KeyD_DevArrange, R_DeviceChange, 0, 0, 0, 0, "") = "OK" Then
            For i As Integer = 0 To cDevArrange.Device_Cnt
                With cDevArrange.Back_DevArrange(i)
                    Use_Remarks(.M01_yobi(0))
                    ' The device code number selects the label index, and devices without a label
                    ' control are skipped.
                    If Trim(R_RemarksName(R_RemarksPos - 1)) <> "" AndAlso Label_Remarks(CInt(Val(.M01_DeviceCode))) IsNot Nothing Then
                        Disp_Label_RemarksSetMain("Label", CInt(Val(.M01_DeviceCode)), .M01_other, R_RemarksName(R_RemarksPos - 1),
                                                  Val(R_RemarksTop(R_RemarksPos - 1)), Val(R_RemarksLeft(R_RemarksPos - 1)))
                    End If
                End With
            Next
        End If
        Lbl_RemarksTop_Reserve = -9999
        Me.ResumeLayout()
    End Sub

    ''' <summary>アイコンのコメントを付箋（枠つきラベル）で表示し、アイコンと縦・横の線でつなぐ</summary>
    Private Sub Disp_Label_RemarksSetMain(ByVal w_Syori As String, ByVal w_Pos As Integer, ByVal w_IconInfo As String, ByVal w_Remarks As String,
                                          Optional ByVal w_Top As Integer = 0, Optional ByVal w_Left As Integer = 0)
        ' Blank text hides this icon's remarks and stops.
        If Trim(w_Remarks) = "" Then Icon_Remarks_False("Remarks", w_Pos) : Exit Sub
        Use_IconInfo(w_IconInfo)
        Dim w_Lbl As Label = Label_Remarks(w_Pos)
        ' Having no parent means first use. Handlers and controls are then added once, and later
        ' calls reuse them.
        If w_Lbl.Parent Is Nothing Then
            AddHandler w_Lbl.MouseDown, AddressOf Label_Remarks_MouseDown
            AddHandler w_Lbl.MouseMove, AddressOf Label_Remarks_MouseMove
            AddHandler w_Lbl.MouseUp, AddressOf Label_Remarks_MouseUp
            Me.Controls.AddRange({w_Lbl, Label_RemarksBack(w_Pos), PictureBox_Tate(w_Pos), PictureBox_Yoko(w_Pos), PictureBox_TateBack(w_Pos), PictureBox_YokoBack(w_Pos)})
        End If
        With Diagram_config(0)
            ' yobi45 of 0 means MS Gothic at 9; otherwise yobi44 at that size. When yobi17 is
            ' "YES", the colors come from the icon; otherwise yobi17 is the back color and yobi18
            ' the text color.
            w_Lbl.Font = New Font(If(Val(.M90_yobi45) = 0, "ＭＳ ゴシック", Trim(.M90_yobi44)), If(Val(.M90_yobi45) = 0, 9, Val(.M90_yobi45)))
            w_Lbl.BackColor = Color.FromName(If(Trim(.M90_yobi17) = "YES", R_IconBackColor, Trim(.M90_yobi17)))
            w_Lbl.ForeColor = Color.FromName(If(Trim(.M90_yobi17) = "YES", R_IconForeColor, Trim(.M90_yobi18)))
            w_Lbl.Text = Remarks_CrLfAdd(w_Remarks, If(Val(.M90_yobi11) > 0, Val(.M90_yobi11), 25), If(Val(.M90_yobi12) > 0, Val(.M90_yobi12), 10))
            w_Lbl.Location = New Point(w_Left, w_Top)
            ' The back label is inflated by yobi20\2 on each side to form a border. Example:
            ' yobi20 = 4 gives 2 px.
            Label_RemarksBack(w_Pos).Bounds = Rectangle.Inflate(w_Lbl.Bounds, Val(.M90_yobi20) \ 2, Val(.M90_yobi20) \ 2)
            Label_RemarksBack(w_Pos).BackColor = w_Lbl.BackColor
        End With
        ' 縦線はアイコンの中心からコメントの高さの中ほどまで、横線はそこからコメントの近い辺まで
        Dim w_Icon As PictureBox = PictureBox_DevArrange(w_Pos)
        ' Example: a 32 px icon at (100,100) has its centre at (116,116). For a label at left 200,
        ' top 50, height 20, LY = 60 and LX = 200. The vertical box is at x 116 from y 60, height
        ' 58, and the horizontal box runs from x 116 at y 60, width 86.
        Dim w_X As Integer = w_Icon.Left + w_Icon.Width \ 2, w_Y As Integer = w_Icon.Top + w_Icon.Height \ 2
        Dim w_LY As Integer = w_Lbl.Top + w_Lbl.Height \ 2
        Dim w_LX As Integer = If(w_Lbl.Left > w_X, w_Lbl.Left, w_Lbl.Right)
        PictureBox_Tate(w_Pos).SetBounds(w_X, Math.Min(w_Y, w_LY), 2, Math.Abs(w_LY - w_Y) + 2)
        PictureBox_Yoko(w_Pos).SetBounds(Math.Min(w_X, w_LX), w_LY, Math.Abs(w_LX - w_X) + 2, 2)
        ' The white backs are 1 px wider on each side than the blue lines.
        PictureBox_TateBack(w_Pos).Bounds = Rectangle.Inflate(PictureBox_Tate(w_Pos).Bounds, 1, 0)
        PictureBox_YokoBack(w_Pos).Bounds = Rectangle.Inflate(PictureBox_Yoko(w_Pos).Bounds, 0, 1)
        ' Each BringToFront puts the control on top, so the icon ends above the label, which ends
        ' above its back and then the lines.
        For Each w_Ctrl As Control In {PictureBox_TateBack(w_Pos), PictureBox_YokoBack(w_Pos), PictureBox_Tate(w_Pos), PictureBox_Yoko(w_Pos),
                                        Label_RemarksBack(w_Pos), w_Lbl, w_Icon}
            w_Ctrl.Visible = True
            w_Ctrl.BringToFront()
        Next
    End Sub

    ''' <summary>コメント検索を閉じる。開いていたら "YES"</summary>
    Private Function Pf_RemarksSearch_Close() As String
        ' Nothing changes when the search is not open.
        If Not PictureBox_Remarks.Visible Then Return "NO"
        For i As Integer = 0 To 99
            If Label_SearchRemarks(i) IsNot Nothing Then Label_SearchRemarks(i).Visible = False
        Next
        PictureBox_Remarks.Visible = False
        Pf_Remarks1.Visible = False : Pf_Remarks2.Visible = False : Pf_Remarks3.Visible = False
        Pf_Close.Text = "×"
        ' The form width goes back only when one was saved.
        If set_RemarksSearchMewidth > 0 Then Me.Width = set_RemarksSearchMewidth
        Call Frm_Btnconfig("Pf_RemarksSearch_Close", "")
        Return "YES"
    End Function
#End Region

#Region "ルーム・部署枠・図面"
    ''' <summary>ルームの枠（0上 1下 2左 3右）とルーム名を表示する</summary>
    Private Sub Base_RoomSquare(ByVal w_Pos As Integer, ByVal w_Left As Integer, ByVal w_Top As Integer, ByVal w_Width As Integer, ByVal w_Height As Integer,
                                ByVal w_RoomCode As String)
        ' Edges are 2 px thick. The right edge is 2 px taller so the bottom-right corner closes.
        PictureBox_Frame(w_Pos * 4).SetBounds(w_Left, w_Top, w_Width, 2)
        PictureBox_Frame(w_Pos * 4 + 1).SetBounds(w_Left, w_Top + w_Height, w_Width, 2)
        PictureBox_Frame(w_Pos * 4 + 2).SetBounds(w_Left, w_Top, 2, w_Height)
        PictureBox_Frame(w_Pos * 4 + 3).SetBounds(w_Left + w_Width, w_Top, 2, w_Height + 2)
        For i As Integer = w_Pos * 4 To w_Pos * 4 + 3
            PictureBox_Frame(i).Visible = True
            PictureBox_Frame(i).BringToFront()
        Next
        With Label_Room(w_Pos)
            ' The name is appended only when Config_Room at this slot holds the same code.
            .Text = Trim(w_RoomCode) & If(Config_Room(w_Pos).M02_RoomCode = w_RoomCode, Config_Room(w_Pos).M02_RoomName, "")
            .AutoSize = True
            .Location = New Point(w_Left, w_Top)
            .Visible = True
            .BringToFront()
        End With
    End Sub

    Private Sub Base_RoomHide()
        For i As Integer = 0 To 99
            Label_Room(i).Visible = False
        Next
        For i As Integer = 0 To FrameCount
            PictureBox_Frame(i).Visible = False
        Next
        ' Resets to 100 empty entries, so stale names no longer match.
        ReDim Config_Room(99)
    End Sub

    ''' <summary>部署枠（赤：0上 1下 2左 3右）を図面上に表示する</summary>
    Private Sub Base_DepertSquare()
        ' The stored offsets are relative to PictureBox_Base, and nothing is drawn until a size
        ' exists.
        If R_BaseSquareWidth <= 0 OrElse R_BaseSquareHeight <= 0 Then Exit Sub
        Dim L As Integer = PictureBox_Base.Left + R_BaseSquareLeft, T As Integer = PictureBox_Base.Top + R_BaseSquareTop
        PicBox_BaseSquare(0).SetBounds(L, T, R_BaseSquareWidth, 2)
        PicBox_BaseSquare(1).SetBounds(L, T + R_BaseSquareHeight, R_BaseSquareWidth + 2, 2)
        PicBox_BaseSquare(2).SetBounds(L, T, 2, R_BaseSquareHeight)
        PicBox_BaseSquare(3).SetBounds(L + R_BaseSquareWidth, T, 2, R_BaseSquareHeight)
        For i As Integer = 0 To 3
            PicBox_BaseSquare(i).Visible = True
            PicBox_BaseSquare(i).BringToFront()
        Next
    End Sub

    Private Sub PicBox_BaseSquare_MouseDown(sender As Object, e As MouseEventArgs)
        ' The edge number comes from the name suffix, for example "PicBox_BaseSquare2" gives 2,
        ' the left edge. The grab offset keeps the edge from jumping to the cursor.
        R_BaseSquarePos = CInt(CType(sender, Control).Name.Replace("PicBox_BaseSquare", ""))
        PicBox_BaseSquareNewSize = New Size(e.X, e.Y)
    End Sub

    ''' <summary>部署枠の辺をドラッグ：上下の辺は縦だけ、左右の辺は横だけ動く</summary>
    Private Sub PicBox_BaseSquare_MouseMove(sender As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Exit Sub
        Dim w_Pt As Point = Me.PointToClient(Cursor.Position) - PicBox_BaseSquareNewSize
        ' Edges 0 and 1 move only vertically, edges 2 and 3 only horizontally. The other edges
        ' stay put until mouse-up rebuilds the rectangle.
        If R_BaseSquarePos <= 1 Then PicBox_BaseSquare(R_BaseSquarePos).Top = w_Pt.Y Else PicBox_BaseSquare(R_BaseSquarePos).Left = w_Pt.X
    End Sub

    ''' <summary>部署枠を確定して部署マスタ（yobi4 "左|上|幅|高さ"）に保存する</summary>
    Private Sub PicBox_BaseSquare_MouseUp(sender As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Exit Sub
        ' Example: left edge at 50 and right at 450 give W 400. A zero or negative size is not
        ' saved, and the redraw below snaps the edges back to the last stored rectangle.
        Dim W As Integer = PicBox_BaseSquare(3).Left - PicBox_BaseSquare(2).Left, H As Integer = PicBox_BaseSquare(1).Top - PicBox_BaseSquare(0).Top
        If W > 0 AndAlso H > 0 Then
            R_BaseSquareLeft = PicBox_BaseSquare(2).Left - PictureBox_Base.Left : R_BaseSquareTop = PicBox_BaseSquare(0).Top - PictureBox_Base.Top
            R_BaseSquareWidth = W : R_BaseSquareHeight = H
            Update_Depart(Set_DepartCode, "yobi4", R_BaseSquareLeft & "|" & R_BaseSquareTop & "|" & W & "|" & H)
        End If
        Call Base_DepertSquare()
    End Sub

    ''' <summary>切り出し用の青枠を分割画面（フロア図面）の上に出す</summary>
    Private Sub Split_BaseSquare()
        ' The frame is placed in Panel_Base2 coordinates.
        Panel_Base2.Controls.AddRange(PicBox_SplitBaseSquare)
        Split_SquareMove(R_SplitBaseSquareLeft, R_SplitBaseSquareTop)
    End Sub

    Private Sub Split_SquareMove(ByVal L As Integer, ByVal T As Integer)
        PicBox_SplitBaseSquare(0).SetBounds(L, T, R_SplitBaseSquareWidth, 2)
        PicBox_SplitBaseSquare(1).SetBounds(L, T + R_SplitBaseSquareHeight, R_SplitBaseSquareWidth + 2, 2)
        PicBox_SplitBaseSquare(2).SetBounds(L, T, 2, R_SplitBaseSquareHeight)
        PicBox_SplitBaseSquare(3).SetBounds(L + R_SplitBaseSquareWidth, T, 2, R_SplitBaseSquareHeight)
        For i As Integer = 0 To 3
            PicBox_SplitBaseSquare(i).Visible = True
            PicBox_SplitBaseSquare(i).BringToFront()
        Next
    End Sub

    Private Sub PicBox_SplitBaseSquare_MouseDown(sender As Object, e As MouseEventArgs)
        R_SplitBaseSquarePos = CInt(CType(sender, Control).Name.Replace("PicBox_SplitBaseSquare", ""))
        PictureBox_SplitNewSize = New Size(e.X, e.Y)
    End Sub

    ''' <summary>青枠の辺をつかんで枠ごと動かす</summary>
    Private Sub PicBox_SplitBaseSquare_MouseMove(sender As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Exit Sub
        ' The whole frame follows the cursor. When the right edge (3) or bottom edge (1) is held,
        ' width or height is subtracted so that edge stays under the cursor. Example: width 300 on
        ' edge 3 at x 500 puts the left at 200.
        Dim w_Pt As Point = Panel_Base2.PointToClient(Cursor.Position) - PictureBox_SplitNewSize
        Split_SquareMove(w_Pt.X - If(R_SplitBaseSquarePos = 3, R_SplitBaseSquareWidth, 0), w_Pt.Y - If(R_SplitBaseSquarePos = 1, R_SplitBaseSquareHeight, 0))
    End Sub

    Private Sub PicBox_SplitBaseSquare_MouseUp(sender As Object, e As MouseEventArgs)
        ' Only the left and top edges are read. The size is fixed while the frame is dragged.
        R_SplitBaseSquareLeft = PicBox_SplitBaseSquare(2).Left
        R_SplitBaseSquareTop = PicBox_SplitBaseSquare(0).Top
    End Sub

    ''' <summary>
    ''' 青枠の範囲をフロア図面から切り出して部署の図面にする（登録は[図面登録]）。
    ''' 切出し位置・大きさはフロア図面上の座標で R_Split～ に残る。
    ''' </summary>
    Private Sub PicBox_SplitBaseSquare_MouseDoubleClick(sender As Object, e As MouseEventArgs)
        ' Panel coordinates become image pixels by subtracting PictureBox_Split's position, which
        ' assumes the image is shown at 1:1.
        Dim w_Rect As New Rectangle(PicBox_SplitBaseSquare(2).Left - PictureBox_Split.Left, PicBox_SplitBaseSquare(0).Top - PictureBox_Split.Top,
                                    R_SplitBaseSquareWidth, R_SplitBaseSquareHeight)
        ' Clipped to the image, and nothing happens when no overlap remains.
        w_Rect.Intersect(New Rectangle(Point.Empty, PictureBox_Split.Image.Size))
        If w_Rect.Width <= 0 OrElse w_Rect.Height <= 0 Then Exit Sub
        Dim w_Cut As Bitmap = CType(PictureBox_Split.Image, Bitmap).Clone(w_Rect, PictureBox_Split.Image.PixelFormat)
        ' The clipped rectangle is kept in floor-diagram coordinates for Update_Diagram.
        R_SplitLeft_ScrollBarMoving = w_Rect.Left : R_SplitTop_ScrollBarMoving = w_Rect.Top
        R_SplitWidth = w_Rect.Width : R_SplitHeight = w_Rect.Height
        ' Raises the close button's click before the base picture is replaced.
        Pf_Close.PerformClick()
        PictureBox_Base.Image = New Bitmap(w_Cut, PictureBox_Base.Size)
        ' The department frame is reset to the whole picture, 2 px inside.
        R_BaseSquareLeft = 0 : R_BaseSquareTop = 0 : R_BaseSquareWidth = PictureBox_Base.Width - 2 : R_BaseSquareHeight = PictureBox_Base.Height - 2
        Call Base_DepertSquare()
    End Sub

    ''' <summary>
    ''' 表示中の図面を図面フォルダに「部署コード.jpg」で保存し、部署マスタに図面（DiagramAddress）・部署枠（yobi4）・
    ''' フロア図面上の切出し位置（yobi5 "左|上|幅|高さ|フロア図面名"）を登録する。w_Path は "設定のフォルダ|そのフルパス"
    ''' </summary>
    Private Sub Update_Diagram(ByVal w_Path As String)
        Dim w_File As String = Trim(Set_DepartCode) & ".jpg"
        ' Field 1 is the folder, created when missing. Field 0 plus the file name is the address
        ' stored in the master.
        System.IO.Directory.CreateDirectory(GetTargetSplitData(1, w_Path, "|"))
        PictureBox_Base.Image.Save(System.IO.Path.Combine(GetTargetSplitData(1, w_Path, "|"), w_File), System.Drawing.Imaging.ImageFormat.Jpeg)
        ' With no frame yet, the whole picture is registered as the frame.
        If R_BaseSquareWidth <= 0 Then R_BaseSquareWidth = PictureBox_Base.Width - 2 : R_BaseSquareHeight = PictureBox_Base.Height - 2
        Update_Depart(Set_DepartCode, "DiagramAddress", GetTargetSplitData(0, w_Path, "|") & w_File,
                      "yobi4", R_BaseSquareLeft & "|" & R_BaseSquareTop & "|" & R_BaseSquareWidth & "|" & R_BaseSquareHeight,
                      "yobi5", R_SplitLeft_ScrollBarMoving & "|" & R_SplitTop_ScrollBarMoving & "|" & R_SplitWidth & "|" & R_SplitHeight & "|" & R_SplitName)
        MsgBox("部署コード「" & Set_DepartCode & "」の図面を登録しました。")
    End Sub

    ''' <summary>図面ファイル（"パス|IP" のパス）を図面枠の大きさで、透過率 R_MATRIX00～33 をかけて表示する</summary>
    Private Sub Disp_Diagram(ByVal w_DiagramAddress As String, ByVal w_Split As String, ByVal w_Mode As String)
        ' Field 0 of the address is the file path.
        Dim w_File As String = GetTargetSplitData(0, w_DiagramAddress, "|")
        If Not System.IO.File.Exists(w_File) Then
            MsgBox("図面「" & w_File & "」がありません。")
            Exit Sub
        End If
        Dim w_Img As Image = CreateImage(w_File)
        Dim w_Bmp As New Bitmap(PictureBox_Base.Width, PictureBox_Base.Height)
        ' The diagonal of the color matrix scales red, green, blue and alpha. Val("") is 0, so an
        ' empty Matrix33 makes the picture fully transparent.
        cm.Matrix00 = Val(R_MATRIX00) : cm.Matrix11 = Val(R_MATRIX11) : cm.Matrix22 = Val(R_MATRIX22) : cm.Matrix33 = Val(R_MATRIX33)
        ia.SetColorMatrix(cm)
        Using g As Graphics = Graphics.FromImage(w_Bmp)
            g.DrawImage(w_Img, New Rectangle(0, 0, w_Bmp.Width, w_Bmp.Height), 0, 0, w_Img.Width, w_Img.Height, GraphicsUnit.Pixel, ia)
        End Using
        ' Only the copy drawn into w_Bmp is kept, and CreateImage keeps the file itself unlocked.
        w_Img.Dispose()
        PictureBox_Base.Image = w_Bmp
    End Sub

    ''' <summary>ルームに落とした資料を図面フォルダに写し、そのパスを返す</summary>
    Private Function documentIn(ByVal w_File As String) As String
        Dim cCommon As New ClassCommon
        ' The folder is the two default settings joined, plus "\" and the file name. An existing
        ' file of that name is overwritten.
        Dim w_Path As String = cCommon.Get_Default("資料先Path") & cCommon.Get_Default("DiagramPath") & "\" & System.IO.Path.GetFileName(w_File)
        System.IO.File.Copy(w_File, w_Path, True)
        Return w_Path
    End Function

    Private Function GetTargetSplitData(ByVal targetIndex As Integer, ByVal srcString As String, Optional ByVal delimiter As String = "|") As String
        Dim w() As String = (srcString & "").Split(delimiter)
        ' An index past the last field gives "". A Nothing source counts as "".
        Return If(targetIndex < w.Length, w(targetIndex), "")
    End Function

    Public Shared Function CreateImage(ByVal filename As String) As Image
        ' Reading the bytes first leaves the file unlocked, so it can be replaced while shown. The
        ' stream stays open because Image.FromStream needs it for the image's life.
        Return Image.FromStream(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(filename)))
    End Function

    ''' <summary>部署の木（フロアごとに "部署コード 部署名"）を作る</summary>
    Private Sub DepartTree_Disp()
        ' Rows with a blank floor (yobi1) are skipped. A floor node is keyed by the floor value
        ' and shows the text of the tab whose Tag matches, else the floor value itself.
        Dim cDepart As New ClassDepart
        DepartTreeView.Nodes.Clear()
        If cDepart.DepartSelect(10) <> "OK" Then Exit Sub
        For i As Integer = 0 To cDepart.GetDepart_Cnt()
            With cDepart.Get_Back_Depart(i)
                Dim w_Floor As String = Trim(.M10_yobi1)
                If w_Floor = "" Then Continue For
                If Not DepartTreeView.Nodes.ContainsKey(w_Floor) Then
                    Dim w_Name As String = w_Floor
                    For Each w_Page As TabPage In TabControl.TabPages
                        If Trim(w_Page.Tag) = w_Floor Then w_Name = Trim(w_Page.Text)
                    Next
                    DepartTreeView.Nodes.Add(w_Floor, w_Name)
                End If
                DepartTreeView.Nodes(w_Floor).Nodes.Add(.M10_DepartCode & " " & .M10_DepartName)
            End With
        Next
    End Sub

    ''' <summary>フロア図面上の端末を小さいラベル（自部署／他部署）で表示する。Tag は配置コード</summary>
    Private Sub Disp_SmallLabel(ByVal w_Idx As Integer, ByVal w_Other As String, ByVal w_SplitLeft As Integer, ByVal w_SplitTop As Integer,
                                ByVal w_ScrollLeft As Integer, ByVal w_ScrollTop As Integer, ByVal w_DeviceCode As String,
                                ByVal w_Para1 As String, ByVal w_Para2 As String, ByVal w_DepartCode As String, ByVal w_ArrangeCode As String, ByVal w_Kind As String)
        ' Indexes beyond the label count are ignored. "自部署" uses the own-department labels with a
        ' blue border; anything else uses the other-department set with gray.
        If w_Idx > Label_Small_Count Then Exit Sub
        Dim w_Lbl As Label = If(w_Kind = "自部署", Label_Small_DevArrange(w_Idx), Label_Small_DevArrangeOther(w_Idx))
        Dim w_Back As Label = If(w_Kind = "自部署", Label_Small_DevArrangeBack(w_Idx), Label_Small_DevArrangeOtherBack(w_Idx))
        If w_Lbl.Parent Is Nothing Then Me.Controls.AddRange({w_Lbl, w_Back})
        ' Shows the icon's first text (field 6 of other), or the device code when that is blank.
        w_Lbl.Text = If(Trim(GetTargetSplitData(6, w_Other, "|")) <> "", Trim(GetTargetSplitData(6, w_Other, "|")), Trim(w_DeviceCode))
        w_Lbl.BackColor = Color.FromName(GetTargetSplitData(1, w_Other, "|"))
        w_Lbl.ForeColor = Color.FromName(GetTargetSplitData(2, w_Other, "|"))
        w_Lbl.Tag = w_ArrangeCode
        ' This reverses the split formula of Update_Device. Example: split left 284, scroll 40,
        ' base left 6 gives x 250.
        w_Lbl.Location = New Point(PictureBox_Base.Left + w_SplitLeft - w_ScrollLeft, PictureBox_Base.Top + w_SplitTop - w_ScrollTop)
        w_Back.Bounds = Rectangle.Inflate(w_Lbl.Bounds, 1, 1)
        w_Back.BackColor = If(w_Kind = "自部署", Color.Blue, Color.Gray)
        For Each w_Ctrl As Label In {w_Back, w_Lbl}
            w_Ctrl.Visible = True
            w_Ctrl.BringToFront()
        Next
    End Sub
#End Region

#Region "画面・ボタン"
    ''' <summary>保存されていたボタン類の状態（小アイコン・透過率・倍率）を戻す</summary>
    Private Sub Button_Load()
        ' Compared with "True", the text Local_Unload writes for a checked box. Display scaling
        ' always starts at 100%.
        Check_Smallicon1.Checked = (R_Check_Smallicon1 = "True")
        Check_Smallicon2.Checked = (R_Check_Smallicon2 = "True")
        Cmb_MATRIX00.Text = R_MATRIX00 : Cmb_MATRIX11.Text = R_MATRIX11 : Cmb_MATRIX22.Text = R_MATRIX22 : Cmb_MATRIX33.Text = R_MATRIX33
        Cmb_DispScaling.Text = "100%"
    End Sub

    ''' <summary>
    ''' 図面枠・コメント欄・アイコン一覧の大きさと位置。保存値（All_load）が無ければ設定マスタ Diagram（yobi3/4 図面、yobi5/6 コメント欄、幅は設計の幅以上）。
    ''' w_Load "On" はフォームの大きさも合わせる、w_Undo "On" は分割表示から戻ったとき
    ''' </summary>
    Private Sub Frm_initialConfig(ByVal w_Load As String, ByVal w_Undo As String, ByVal w_Scale As Decimal)
        ' Size order is the saved values, then Diagram yobi3 (height) and yobi4 (width), then 600
        ' by 800. The panel is 6 px taller and 2 px wider than the picture.
        If R_BaseHeight <= 0 OrElse R_BaseWidth <= 0 Then
            R_BaseHeight = Val(Diagram_config(0).M90_yobi3) : R_BaseWidth = Val(Diagram_config(0).M90_yobi4)
            If R_BaseHeight <= 0 OrElse R_BaseWidth <= 0 Then R_BaseHeight = 600 : R_BaseWidth = 800
            R_PanelHeight = R_BaseHeight + 6 : R_PanelWidth = R_BaseWidth + 2
        End If
        If R_RemarksHeight <= 0 Then R_RemarksHeight = Math.Max(100, Val(Diagram_config(0).M90_yobi5))
        If R_RemarksWidth <= 0 Then R_RemarksWidth = Math.Max(PictureBox_Remarks.Width, Val(Diagram_config(0).M90_yobi6))
        ' Only panel and picture are scaled. Example: 800 by 600 at 1.5 gives a 1200 by 900
        ' picture.
        Panel_Base.SetBounds(5, 73, R_PanelWidth * w_Scale, R_PanelHeight * w_Scale)
        PictureBox_Base.SetBounds(6, 76, R_BaseWidth * w_Scale, R_BaseHeight * w_Scale)
        PictureBox_Remarks.Size = New Size(R_RemarksWidth, R_RemarksHeight)
        Panel_Count.Left = Panel_Base.Right + 4
        Panel_process.Left = Panel_Count.Left : Panel_process2.Left = Panel_Count.Left
        If w_Load = "On" Then Me.ClientSize = New Size(Math.Max(Panel_Count.Right, Label1.Right) + 10, Math.Max(Panel_Base.Bottom, Panel_process2.Bottom) + 10)
        If w_Load = "On" OrElse w_Undo = "On" Then
            Pf_Close.Top = 50
            Pf_Close.Left = Me.ClientSize.Width - Pf_Close.Width - 10
        End If
    End Sub

    ''' <summary>ボタン類の状態：Lock（参照モード、w_Msg を表示）/UnLock/コメント検索の開閉。どの処理でも入力欄は閉じる</summary>
    Private Sub Frm_Btnconfig(ByVal w_Process As String, Optional ByVal w_Msg As String = "")
        ' Every call hides TextBox1 and parks TextBox5 above the form.
        TextBox1.Visible = False
        TextBox5.Top = -100
        Select Case w_Process
            Case "Lock", "UnLock"
                ' These controls are enabled only for "UnLock". Both cases show w_Msg in red.
                For Each w_Btn As Control In {Pf_Undo, Pf_DiagramSel, Pf_DiagramDel, Pf_DiagramSplit, Pf_DiagramAdd, Pf_IconDel, Pf_roomDel, Pf_IconLock, TextBox2}
                    w_Btn.Enabled = (w_Process = "UnLock")
                Next
                Label1.Text = w_Msg
                Label1.ForeColor = Color.Red
            Case "Pf_RemarksSearch"
                Cmb_RemarksDisp.Visible = False
            Case "Pf_RemarksSearch_Close", "Close"
                Cmb_RemarksDisp.Visible = True
                Pf_Close.Top = 50
                Pf_Close.Left = Me.ClientSize.Width - Pf_Close.Width - 10
        End Select
    End Sub

    ''' <summary>
    ''' 画面の状態を保存する（All_UNload）。保存文字列は "名前|値|…" で、値は 1,3…15 に
    ''' 配置番号・棟・タブ・Panel_button 左/上・Cmb_DevCode・小アイコン2つ、17～20 に透過率（Me_Load が読む）
    ''' </summary>
    Private Sub Local_Unload()
        ' Names sit at even positions and values at odd ones, then "MATRIX" at 16 and its four
        ' values at 17 to 20. Booleans are written as "True" or "False".
        Dim w_Settings As String = String.Join("|", "DeviceChange", R_DeviceChange, "linkdivision1", R_linkdivision1, "TabControl", TabControl.SelectedIndex,
                                               "Panel_buttonLeft", Panel_button.Left, "Panel_buttonTop", Panel_button.Top, "Cmb_DevCode", Cmb_DevCode.SelectedIndex,
                                               "Check_Smallicon1", Check_Smallicon1.Checked, "Check_Smallicon2", Check_Smallicon2.Checked,
                                               "MATRIX", R_MATRIX00, R_MATRIX11, R_MATRIX22, R_MATRIX33)
        ' Subtracting 6 and 2 stores the picture size that Frm_initialConfig derives the panel
        ' from.
        Call (New ClassCommon).All_UNload(Me, "Close", "", "", Panel_Base.Height, Panel_Base.Width, Panel_Base.Height - 6, Panel_Base.Width - 2,
                                          PictureBox_Remarks.Height, PictureBox_Remarks.Width, w_Settings)
    End Sub

    ''' <summary>部署を探す：フロア図面(Preview)選択を開く（部署を選ぶと Diagram_Dsp で戻る）</summary>
    Private Sub DepSearch()
        ' An existing preview window is reused unless disposed, and it opens non-modally.
        If cDiagramDialogPreview Is Nothing OrElse cDiagramDialogPreview.IsDisposed Then cDiagramDialogPreview = New DiagramDialogPreview("")
        cDiagramDialogPreview.Show()
        cDiagramDialogPreview.Activate()
    End Sub

    ''' <summary>RFID リーダーにつなぐ（ConnectForm）。つながった通信番号を m_iCommNo に残す</summary>
    Private Sub Pf_RFIDConnect_Click(sender As Object, e As EventArgs) Handles Pf_RFIDConnect.Click
        Using w_Form As New ConnectForm
            w_Form.ShowDialog()
            ' Read after the dialog closes, whatever the dialog left in it.
            m_iCommNo = w_Form.iCommNo
        End Using
    End Sub

    ''' <summary>確認メッセージを w_Left, w_Top に出す（"OkOnly" は OK のみ、"OkCancel" は OK とキャンセル）</summary>
    Private Sub SetMsgBox(ByVal w_Left As Integer, ByVal w_Top As Integer, ByVal w_Msg As String, ByVal w_Mode As String)
        Label6.Text = w_Msg
        Label6.Location = New Point(w_Left, w_Top)
        Label6.BringToFront()
        Pf_Ok.Location = New Point(w_Left, Label6.Bottom + 2)
        Pf_Ok.BringToFront()
        ' For "OkOnly" the cancel button is moved off-screen.
        Pf_Cancel.Location = If(w_Mode = "OkCancel", New Point(Pf_Ok.Right + 2, Pf_Ok.Top), New Point(0, -500))
        Pf_Cancel.BringToFront()
    End Sub

    ''' <summary>取り込んだ画面（MyImage）を用紙（横）の印字範囲に収まる大きさにする。"" なら印刷プレビューを出す</summary>
    Private Sub Image_PrintSize(ByVal w_Mode As String)
        Dim w_Rate As Double = 1
        Try
            PrintDocument1.DefaultPageSettings.Landscape = True
            With PrintDocument1.DefaultPageSettings
                ' The rate is the smaller of the width and height fits, capped at 1, so the image
                ' never grows. Example: a printable width of 1000 for a 2000 px image gives 0.5.
                ' Any exception while reading the settings leaves the rate at 1.
                w_Rate = Math.Min(1, Math.Min((.Bounds.Width - .Margins.Left - .Margins.Right) / MyImage.Width, (.Bounds.Height - .Margins.Top - .Margins.Bottom) / MyImage.Height))
            End With
        Catch ex As Exception
        End Try
        p_Width = CInt(MyImage.Width * w_Rate)
        p_Height = CInt(MyImage.Height * w_Rate)
        If w_Mode = "" Then PrintPreviewDialog1.ShowDialog()
    End Sub

    Private Sub PrintDocument1_PrintPage(sender As Object, e As Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Drawn at a fixed 60, 40 offset with the size fitted above.
        e.Graphics.DrawImage(MyImage, New Rectangle(60, 40, p_Width, p_Height))
    End Sub
#End Region

End Class
