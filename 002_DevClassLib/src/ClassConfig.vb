Imports System.Reflection
''' <summary>
''' 設定マスタ(M90_Config)の読込・更新。各 *_Cnt は最後の添字(0件は -1)。
''' </summary>
Public Class ClassConfig

    '設定マスタのレコード(列名は項目名から M90_ を除いたもの)
    Public Structure TYPE_Config
        Public M90_configname As String
        Public M90_number As Decimal
        Public M90_value As String
        Public M90_remarks As String
        Public M90_yobi1 As String
        Public M90_yobi2 As String
        Public M90_yobi3 As String
        Public M90_yobi4 As String
        Public M90_yobi5 As String
        Public M90_yobi6 As String
        Public M90_yobi7 As String
        Public M90_yobi8 As String
        Public M90_yobi9 As String
        Public M90_yobi10 As String
        Public M90_yobi11 As String
        Public M90_yobi12 As String
        Public M90_yobi13 As String
        Public M90_yobi14 As String
        Public M90_yobi15 As String
        Public M90_yobi16 As String
        Public M90_yobi17 As String
        Public M90_yobi18 As String
        Public M90_yobi19 As String
        Public M90_yobi20 As String
        Public M90_yobi21 As String
        Public M90_yobi22 As String
        Public M90_yobi23 As String
        Public M90_yobi24 As String
        Public M90_yobi25 As String
        Public M90_yobi26 As String
        Public M90_yobi27 As String
        Public M90_yobi28 As String
        Public M90_yobi29 As String
        Public M90_yobi30 As String
        Public M90_yobi31 As String
        Public M90_yobi32 As String
        Public M90_yobi33 As String
        Public M90_yobi34 As String
        Public M90_yobi35 As String
        Public M90_yobi36 As String
        Public M90_yobi37 As String
        Public M90_yobi38 As String
        Public M90_yobi39 As String
        Public M90_yobi40 As String
        Public M90_yobi41 As String
        Public M90_yobi42 As String
        Public M90_yobi43 As String
        Public M90_yobi44 As String
        Public M90_yobi45 As String
        Public M90_yobi46 As String
        Public M90_yobi47 As String
        Public M90_yobi48 As String
        Public M90_yobi49 As String
        Public M90_yobi50 As String
        Public M90_adddate As String
        Public M90_addid As String
        Public M90_addterminal As String
        Public M90_updatedate As String
        Public M90_updateid As String
        Public M90_updateterminal As String
        Public M90_line As Integer
        Public M90_devicechange As String
    End Structure

    Public KeyD_Config As TYPE_Config
    ''' <summary>
    ''' Back_Config holds the last ConfigSelect result. Config_Cnt is its last index: -1 when
    ''' nothing matched, even though Back_Config then still holds one blank record.
    ''' </summary>
    Public Back_Config() As TYPE_Config
    Private Config_Cnt As Integer = -1

    Private cDB As New ClassDB
    ''' <summary>
    ''' cnn is opened by ConfigUpdate_Open and then used and closed by ConfigUpdate, so the two
    ''' calls share state and must run in that order on the same instance. HiKg and HiKan are only
    ''' passed through to DB_Connect.
    ''' </summary>
    Private cnn As ADODB.Connection
    Private HiKg As String
    Private HiKan As String
    ''' <summary>
    ''' The field list is cached once. GetConfigField_Cnt, Get_ConfigField and ConfigUpdate all use
    ''' this same array, so their column positions agree.
    ''' </summary>
    Private Shared ReadOnly Flds() As FieldInfo = GetType(TYPE_Config).GetFields()

#Region "共通(ClassName からも使う)"
    ''' <summary>String 項目を ""、数値を 0 にしたレコード。</summary>
    Friend Shared Function Rec_Clear(Of T As Structure)() As T
        ' T is boxed into a ValueType so FieldInfo.SetValue changes this one copy. Setting fields
        ' on an unboxed structure would change a temporary copy, and the change would be lost.
        Dim o As ValueType = New T
        For Each f In GetType(T).GetFields()
            ' Only String fields are set; numeric fields keep their default 0 and array fields
            ' stay Nothing.
            If f.FieldType Is GetType(String) Then f.SetValue(o, "")
        Next
        Return DirectCast(o, T)
    End Function

    ''' <summary>? に p を順に結び付けた Command。</summary>
    Friend Shared Function Rec_Cmd(ByVal cnn As ADODB.Connection, ByVal sql As String, ByVal ParamArray p() As Object) As ADODB.Command
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = cnn
        cmd.CommandText = sql
        ' Values bind to the ? markers by position, and all are sent as text. Nothing becomes "",
        ' and the size is kept at 1 or more so an empty string still has a positive length.
        For Each v In p
            Dim s As String = If(v Is Nothing, "", CStr(v))
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, s.Length), s))
        Next
        Return cmd
    End Function

    ''' <summary>sql の全行を T の配列で返す(DB の Null は "" / 0)。</summary>
    Friend Shared Function Rec_Select(Of T As Structure)(ByVal sql As String, ByVal ParamArray p() As Object) As T()
        ' Each call opens its own connection and closes it at the end, independent of any
        ' connection held by the calling instance.
        Dim cDB As New ClassDB, cnn As ADODB.Connection = Nothing, HiKg As String = "", HiKan As String = ""
        Dim rs As New ADODB.Recordset, lst As New List(Of T)
        cDB.DB_Connect(cnn, HiKg, HiKan)
        rs.Open(Rec_Cmd(cnn, sql, p), , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        Do Until rs.EOF
            Dim o As ValueType = Rec_Clear(Of T)()
            For Each f In GetType(T).GetFields()
                ' The column name is the field name minus its 4-character prefix, e.g.
                ' M90_configname reads column configname, so every field of T needs a column of
                ' that name in the result.
                Dim v As Object = rs.Fields(f.Name.Substring(4)).Value
                If Not (v Is Nothing OrElse IsDBNull(v)) Then
                    ' A DB Null leaves the cleared "" or 0. Other non-string values pass through
                    ' Val before conversion to the field's type, so "12abc" becomes 12.
                    f.SetValue(o, If(f.FieldType Is GetType(String), CStr(v), Convert.ChangeType(Val(v), f.FieldType)))
                End If
            Next
            lst.Add(DirectCast(o, T))
            rs.MoveNext()
        Loop
        rs.Close()
        cDB.DB_Disconnect(cnn)
        Return lst.ToArray()
    End Function
#End Region

    ''' <summary>
    ''' 設定マスタの読込。"OK" = 1件以上、"NG" = 0件(GetConfig_Cnt は -1、Get_Back_Config(0) は空レコード)。
    ''' 並びはどのモードも configname, number 順(行0 = number 0 の設定行)。
    ''' </summary>
    Public Function ConfigSelect(ByVal Mode As Integer, ByVal KeyD As TYPE_Config, Optional ByVal DeviceChange As String = "") As String
        ' The configname parameter is always first, so each mode appends its extra ? markers after
        ' it.
        Dim sql As String = "SELECT * FROM M90_Config WHERE configname = ?"
        Dim p As New List(Of Object) From {KeyD.M90_configname}
        Select Case Mode
            Case 16
                ' DevStokTotal, FacilityAssets.5, ClassExcel.3 ("DevIcon") and ConfigInput (other processes):
                ' every name that starts with the key, so "DevIcon" also brings the "DevIcon2" sub-icon rows
                ' (yobi1 "3", value = device type) and ConfigInput can narrow the list by name.
                sql = "SELECT * FROM M90_Config WHERE configname LIKE ?"
                ' Replacing p(0) keeps a single parameter, so this mode adds no filter beyond the
                ' prefix match.
                p(0) = KeyD.M90_configname & "%"
            Case 19
                ' DevArrange.3 ("DevIcon"): the base row of the icons, number 0.
                sql &= " AND number = 0"
            Case 151
                ' MeReplenish.2 ("DevIcon"): the icon row of one device type (yobi3).
                sql &= " AND yobi3 = ?"
                p.Add(KeyD.M90_yobi3)
        End Select
        ' 10, 14, 24 (FacilityAssets.3, ColorDialog, DevArrange.5/.10, DevArrangeFilter, DetailListInput,
        ' DevStokTotal, FormSize, MeReplenish.2, RoomDialog, ClassExcel; ConfigInput "DevIcon") read the rows
        ' of the name alone. 15 and 151 (DevStokTotal, DiagramDialogPreview, DevStokDialogPreview,
        ' MeReplenish.2) keep only the given icon set when one is passed.
        If (Mode = 15 OrElse Mode = 151) AndAlso DeviceChange <> "" Then
            sql &= " AND devicechange = ?"
            p.Add(DeviceChange)
        End If
        ' line is the last sort key, so rows with the same configname and number come out in line
        ' order.
        Back_Config = Rec_Select(Of TYPE_Config)(sql & " ORDER BY configname, number, line", p.ToArray())
        ' On no rows Config_Cnt becomes -1 and a single blank record is stored, keeping index 0
        ' readable.
        Config_Cnt = Back_Config.Length - 1
        If Config_Cnt >= 0 Then Return "OK"
        Back_Config = {Rec_Clear(Of TYPE_Config)()}
        Return "NG"
    End Function

    Public Function GetConfig_Cnt() As Integer
        Return Config_Cnt
    End Function

    Public Function Get_Back_Config(ByVal Index As Integer) As TYPE_Config
        ' There is no range check: Index must lie within 0..GetConfig_Cnt, or be 0 after an NG
        ' select.
        Return Back_Config(Index)
    End Function

    Public Sub ConfigClear(ByRef Data_Config As TYPE_Config)
        Data_Config = Rec_Clear(Of TYPE_Config)()
    End Sub

    ''' <summary>line の行を lobjrs に開く。"OK" なら ConfigUpdate で書き戻す(接続は開いたまま)。</summary>
    Public Function ConfigUpdate_Open(ByVal Line As Integer, ByVal lobjrs As ADODB.Recordset) As String
        ' When a row is found the connection stays open in the field cnn; ConfigUpdate closes it.
        cDB.DB_Connect(cnn, HiKg, HiKan)
        lobjrs.Open(Rec_Cmd(cnn, "SELECT * FROM M90_Config WHERE line = ?", Line), , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        If Not lobjrs.EOF Then Return "OK"
        ' With no matching line, both the recordset and the connection are closed here, so
        ' ConfigUpdate must not follow an NG result.
        lobjrs.Close()
        cDB.DB_Disconnect(cnn)
        Return "NG"
    End Function

    ''' <summary>ConfigUpdate_Open で開いた行へ line 以外の全項目を書き、閉じる。</summary>
    Public Sub ConfigUpdate(ByVal Data_Config As TYPE_Config, ByVal lobjrs As ADODB.Recordset)
        Dim cols = Flds.Where(Function(f) f.Name <> "M90_line").ToArray()
        ' The values follow cols in the same order as the SET list, with M90_line appended last
        ' for the WHERE, so markers and values always pair up: 61 SET columns plus 1 key.
        Dim p = cols.Select(Function(f) f.GetValue(Data_Config)).Concat({CObj(Data_Config.M90_line)}).ToArray()
        ' The recordset from ConfigUpdate_Open only locates the row. It is closed, and the row is
        ' written by a separate UPDATE keyed on line.
        lobjrs.Close()
        Rec_Cmd(cnn, "UPDATE M90_Config SET " & String.Join(", ", cols.Select(Function(f) f.Name.Substring(4) & " = ?")) & " WHERE line = ?", p).Execute()
        cDB.DB_Disconnect(cnn)
    End Sub

    ''' <summary>ConfigInput の列見出し: 項目1..62 = TYPE_Config の項目名(M90_ なし)。</summary>
    Public Function GetConfigField_Cnt() As Integer
        ' Returns the last index, not a count, so 62 fields give 61.
        Return Flds.Length - 1
    End Function

    Public Function Get_ConfigField(ByVal RowCnt As Integer) As String
        ' The index follows the order of Flds, and Substring(4) drops the "M90_" prefix, so
        ' M90_yobi6 becomes "yobi6".
        Return Flds(RowCnt).Name.Substring(4)
    End Function

    ''' <summary>
    ''' 行 0..Cnt を wField の項目(例 "number", "Yobi6")で並べて toConfig へ。入力方式(列 Tag 3)が
    ''' Col/Num/Wid/Length なら数値、他は文字で比べ、同順位は元の順。RadioButton_List は
    ''' DetailListInput が 0 を渡すだけで、並びには使わない。
    ''' </summary>
    Public Sub Data_Sort(ByVal Kind As String, ByVal Order As SortOrder, ByVal RadioButton_List As Integer, ByVal Cnt As Integer,
                         ByVal fromConfig() As TYPE_Config, ByVal wField As String, ByVal toConfig() As TYPE_Config)
        ' M90_ is prefixed and case is ignored, so "Yobi6" finds M90_yobi6. wField must name an
        ' existing field.
        Dim f = GetType(TYPE_Config).GetField("M90_" & wField, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        Dim num As Boolean = {"Col", "Num", "Wid", "Length"}.Contains(Kind)
        ' Numeric kinds compare Val of the text, ordering 2, 9, 10; other kinds compare strings,
        ' giving "10", "2", "9".
        Dim k As Func(Of TYPE_Config, Object) = Function(r) If(num, CObj(Val(CStr(f.GetValue(r)))), CStr(f.GetValue(r)))
        Dim rows = fromConfig.Take(Cnt + 1)
        ' Only rows 0..Cnt are sorted and copied, and Cnt = -1 copies nothing. OrderBy is stable,
        ' so ties keep their original order. toConfig must already have at least Cnt+1 slots, and
        ' later slots are left untouched.
        Array.Copy(If(Order = SortOrder.Descending, rows.OrderByDescending(k), rows.OrderBy(k)).ToArray(), toConfig, Cnt + 1)
    End Sub

#Region "画面レイアウト(ConfigInt/ConfigStr/ConfigDec, Row_Config*)"
    ' 1つの設定値は、その configname の中で value = キー名("明細行数" など)の行の yobi1 に置く。
    ' 無いか空欄なら既定値。7番目の引数は RoomDialog が 0 を渡すだけで、使わない。
    Private Function ConfigFind(ByVal configname As String, ByVal Cnt As Integer, ByVal wConfig() As TYPE_Config, ByVal Key As String, ByVal Def As Object) As Object
        For i = 0 To Cnt
            With wConfig(i)
                ' The first matching row wins. Name and value are compared after trimming, and a
                ' blank yobi1 counts as absent, e.g. a 明細行数 row with yobi1 " 20 " returns "20".
                If Trim(.M90_configname) = configname AndAlso Trim(.M90_value) = Key AndAlso Trim(.M90_yobi1) <> "" Then Return Trim(.M90_yobi1)
            End With
        Next
        ' Def comes back as passed: ConfigStr gets its string default unchanged, while ConfigInt
        ' and ConfigDec run it through Val.
        Return Def
    End Function

    Public Sub ConfigInt(ByVal configname As String, ByVal Cnt As Integer, ByVal wConfig() As TYPE_Config, ByVal Key As String, ByVal Def As Integer, ByRef Value As Integer, Optional ByVal Mode As Integer = 0)
        ' A non-numeric yobi1 becomes 0 through Val instead of falling back to Def.
        Value = Val(ConfigFind(configname, Cnt, wConfig, Key, Def))
    End Sub

    Public Sub ConfigStr(ByVal configname As String, ByVal Cnt As Integer, ByVal wConfig() As TYPE_Config, ByVal Key As String, ByVal Def As String, ByRef Value As String, Optional ByVal Mode As Integer = 0)
        Value = ConfigFind(configname, Cnt, wConfig, Key, Def)
    End Sub

    Public Sub ConfigDec(ByVal configname As String, ByVal Cnt As Integer, ByVal wConfig() As TYPE_Config, ByVal Key As String, ByVal Def As Decimal, ByRef Value As Decimal, Optional ByVal Mode As Integer = 0)
        ' The found text is parsed by Val as a Double first, then converted with CDec.
        Value = CDec(Val(ConfigFind(configname, Cnt, wConfig, Key, Def)))
    End Sub

    ' 行ごとの項目: No = number, 値 = value, Ttl = yobi1, Wd = yobi2, 使用 = yobi3 ("1" で表示),
    ' 入力 = yobi4, Ent = yobi5, Col = yobi6 (1 始まりの位置), 配置 = yobi7, Mode = yobi8
    ' (No/値/Ttl/Wd/Col/配置 は FacilityAssets.3 ConfigInSet が一覧1 を手で読む項目と同じ)。
    ' 別の configname の行は ""。
    Private Function Row_Item(ByVal configname As String, ByVal rec As TYPE_Config, ByVal Key As String) As String
        ' Rows of another configname yield "" instead of being skipped, so the Row_Config* arrays
        ' keep one slot per row of wConfig.
        If Trim(rec.M90_configname) <> configname Then Return ""
        Select Case Key
            ' number is a Decimal and is returned as its text, e.g. 3 becomes "3".
            Case "No" : Return rec.M90_number
            Case "値" : Return rec.M90_value
            Case "Ttl" : Return rec.M90_yobi1
            Case "Wd" : Return rec.M90_yobi2
            Case "使用" : Return rec.M90_yobi3
            Case "入力" : Return rec.M90_yobi4
            Case "Ent" : Return rec.M90_yobi5
            Case "Col" : Return rec.M90_yobi6
            Case "配置" : Return rec.M90_yobi7
            Case "Mode" : Return rec.M90_yobi8
        End Select
        Return ""
    End Function

    ''' <summary>Value(i) = 行 i の項目(添字は設定行)。</summary>
    Public Sub Row_ConfigInt(ByVal configname As String, ByVal Cnt As Integer, ByVal wConfig() As TYPE_Config, ByVal Key As String, ByRef Value() As Integer, Optional ByVal Mode As Integer = 0)
        ' Value is resized to Cnt+1, and rows of another configname give 0 through Val("").
        ReDim Value(Cnt)
        For i = 0 To Cnt
            Value(i) = Val(Row_Item(configname, wConfig(i), Key))
        Next
    End Sub

    Public Sub Row_ConfigStr(ByVal configname As String, ByVal Cnt As Integer, ByVal wConfig() As TYPE_Config, ByVal Key As String, ByRef Value() As String, Optional ByVal Mode As Integer = 0)
        ' Value is resized to Cnt+1, and rows of another configname give "".
        ReDim Value(Cnt)
        For i = 0 To Cnt
            Value(i) = Row_Item(configname, wConfig(i), Key)
        Next
    End Sub

    ''' <summary>Value(Pos(i)) = 行 i の項目(添字は "Col" の位置)。</summary>
    Public Sub Row_ConfigIntCol(ByVal configname As String, ByVal Cnt As Integer, ByVal wConfig() As TYPE_Config, ByVal Key As String, ByVal Pos() As Integer, ByRef Value() As Integer, Optional ByVal Mode As Integer = 0)
        ' The array has to reach the largest position, so it is sized to the larger of Cnt and
        ' Pos.Max(). Pos needs at least Cnt+1 entries.
        ReDim Value(Math.Max(Cnt, Pos.Max()))
        For i = 0 To Cnt
            ' Rows of another configname are skipped, and two rows sharing a position leave the
            ' later one. Example: Col 2 on row 0 and Col 1 on row 1 put row 0 in Value(2) and row
            ' 1 in Value(1).
            If Trim(wConfig(i).M90_configname) = configname Then Value(Pos(i)) = Val(Row_Item(configname, wConfig(i), Key))
        Next
    End Sub

    ''' <summary>表示する列(行)数 = 使用 = 1 の行の位置の最大値(位置は 1 始まり)。</summary>
    Public Function Row_Count(ByVal Use() As Integer, ByVal Pos() As Integer, ByVal Cnt As Integer) As Integer
        Row_Count = 0
        For i = 0 To Cnt
            ' Only rows with Use 1 count. Use {1,0,1} with Pos {3,5,2} gives 3, since position 5
            ' belongs to an unused row; no used row gives 0.
            If Use(i) = 1 AndAlso Pos(i) > Row_Count Then Row_Count = Pos(i)
        Next
    End Function
#End Region

End Class
