Imports System.Reflection

''' <summary>
''' 部署・ルーム・端末配置マスタ共通のDB処理。
''' レコードStructureの項目 Mxx_Name は列 Name、文字配列 Mxx_yobi(i) は列 yobi&amp;i に対応する。
''' </summary>
Friend Module MasterDB

    ' 空レコード: 文字項目は ""、yobi配列は size+1 個の "" で確保する
    Friend Function NewRec(Of T As Structure)(yobiSize As Integer) As T
        Dim rec As ValueType = New T    ' Object だと VB が引数渡しで値をコピーする
        For Each f As FieldInfo In GetType(T).GetFields()
            If f.FieldType Is GetType(String) Then
                f.SetValue(rec, "")
            ElseIf f.FieldType Is GetType(String()) Then
                ' yobiSize + 1 elements make indexes 0..yobiSize valid; a size of 20 gives 21
                ' strings. Integer fields keep their default 0.
                f.SetValue(rec, Enumerable.Repeat("", yobiSize + 1).ToArray())
            End If
        Next
        Return DirectCast(rec, T)
    End Function

    ' 列名と値の一覧（yobi配列は yobiFrom 以降）
    Friend Function Columns(Of T)(rec As T, yobiFrom As Integer) As List(Of KeyValuePair(Of String, Object))
        Dim list As New List(Of KeyValuePair(Of String, Object))
        For Each f As FieldInfo In GetType(T).GetFields()
            ' The first four characters are dropped as the prefix, so "M02_RoomCode" becomes
            ' column "RoomCode". A field name shorter than four characters would throw.
            Dim col As String = f.Name.Substring(4)
            Dim v As Object = f.GetValue(rec)
            If f.FieldType Is GetType(String()) Then
                ' A string-array field expands to one column per index from yobiFrom up. M02_yobi
                ' with yobiFrom 1 gives yobi1..yobi20. A Nothing array adds no columns.
                For i = yobiFrom To If(v Is Nothing, -1, UBound(v))
                    list.Add(New KeyValuePair(Of String, Object)(col & i, v(i)))
                Next
            Else
                list.Add(New KeyValuePair(Of String, Object)(col, v))
            End If
        Next
        Return list
    End Function

    ' 現在行をレコードに読込む（DBNull は "" / 0）
    Friend Function ReadRec(Of T As Structure)(rs As ADODB.Recordset, yobiSize As Integer, yobiFrom As Integer) As T
        Dim rec As ValueType = NewRec(Of T)(yobiSize)
        For Each f As FieldInfo In GetType(T).GetFields()
            Dim col As String = f.Name.Substring(4)
            If f.FieldType Is GetType(String()) Then
                Dim a As String() = f.GetValue(rec)
                ' The loop runs to yobiSize, not to the array length, so columns
                ' yobi{yobiFrom}..yobi{yobiSize} must exist in the result set or Fields throws.
                For i = yobiFrom To yobiSize
                    a(i) = FieldText(rs.Fields(col & i).Value)
                Next
            ElseIf f.FieldType Is GetType(String) Then
                f.SetValue(rec, FieldText(rs.Fields(col).Value))
            Else
                ' Non-string fields are parsed with Val, so DBNull or "" gives 0 and "12abc" gives
                ' 12. The result is then converted to the field's type, such as Integer.
                f.SetValue(rec, Convert.ChangeType(Val(FieldText(rs.Fields(col).Value)), f.FieldType))
            End If
        Next
        Return DirectCast(rec, T)
    End Function

    Friend Function FieldText(v As Object) As String
        If v Is Nothing OrElse IsDBNull(v) Then Return ""
        Return CStr(v)
    End Function

    Private Function NewCommand(cnn As ADODB.Connection, sql As String, prm As IEnumerable(Of Object)) As ADODB.Command
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = cnn
        cmd.CommandText = sql
        For Each p As Object In prm
            Dim s As String = FieldText(p)
            ' Every value, numbers included, is sent as wide text via FieldText, with Nothing and
            ' DBNull becoming "". The size is at least 1, so an empty string still gets a valid
            ' parameter length.
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, s.Length), s))
        Next
        Return cmd
    End Function

    ' Recordset を開く（接続は呼出し側で閉じる）
    Friend Sub OpenRs(cnn As ADODB.Connection, rs As ADODB.Recordset, sql As String, prm As IEnumerable(Of Object))
        rs.Open(NewCommand(cnn, sql, prm), , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
    End Sub

    ' SELECT の全行をレコード配列で返す
    Friend Function Query(Of T As Structure)(sql As String, prm As IEnumerable(Of Object), yobiSize As Integer, yobiFrom As Integer) As T()
        Dim db As New ClassDB
        Dim cnn As ADODB.Connection = Nothing
        Dim rows As New List(Of T)
        ' Each call opens its own connection. Finally closes it even if opening or reading the
        ' recordset throws.
        db.DB_Connect(cnn, "", "")
        Try
            Dim rs As New ADODB.Recordset
            OpenRs(cnn, rs, sql, prm)
            Do Until rs.EOF
                rows.Add(ReadRec(Of T)(rs, yobiSize, yobiFrom))
                rs.MoveNext()
            Loop
            rs.Close()
        Finally
            db.DB_Disconnect(cnn)
        End Try
        Return rows.ToArray()
    End Function

    ' 更新系SQLを実行する。例外時は "NG"
    Friend Function Exec(sql As String, prm As IEnumerable(Of Object), Optional cnn As ADODB.Connection = Nothing) As String
        Dim db As New ClassDB
        ' A connection is opened and closed here only when the caller passed none. A caller's
        ' connection is left open for the caller, as UpdateOpened relies on.
        Dim own As Boolean = cnn Is Nothing
        Try
            If own Then db.DB_Connect(cnn, "", "")
            NewCommand(cnn, sql, prm).Execute()
            Return "OK"
        Catch ex As Exception
            Return "NG"
        Finally
            If own AndAlso cnn IsNot Nothing Then db.DB_Disconnect(cnn)
        End Try
    End Function

    ' 全項目の INSERT
    Friend Sub Insert(Of T)(table As String, rec As T, yobiFrom As Integer)
        Dim cols = Columns(rec, yobiFrom)
        Dim sql = "INSERT INTO " & table & " (" & String.Join(",", cols.Select(Function(c) c.Key)) &
                  ") VALUES (" & String.Join(",", cols.Select(Function(c) "?")) & ")"
        ' Insert is the one helper here that turns "NG" into an exception, naming the table.
        If Exec(sql, cols.Select(Function(c) c.Value)) = "NG" Then Throw New Exception(table & " の登録ができませんでした。")
    End Sub

    ' *Update_Open で開いた行を全項目 UPDATE し、Recordset と接続を閉じる
    Friend Sub UpdateOpened(Of T)(cnn As ADODB.Connection, rs As ADODB.Recordset, table As String, rec As T, yobiFrom As Integer, ParamArray keyCols() As String)
        ' The key values are read before rs.Close, because closing discards the current row. They
        ' are appended after the SET values to match the placeholder order.
        Dim keys = keyCols.Select(Function(k) rs.Fields(k).Value).ToList()
        rs.Close()
        Dim cols = Columns(rec, yobiFrom)
        Dim sql = "UPDATE " & table & " SET " & String.Join(",", cols.Select(Function(c) c.Key & " = ?")) &
                  " WHERE " & String.Join(" AND ", keyCols.Select(Function(k) k & " = ?"))
        ' Passing cnn stops Exec from closing the connection; the next line closes it instead.
        Exec(sql, cols.Select(Function(c) c.Value).Concat(keys), cnn)
        Call New ClassDB().DB_Disconnect(cnn)
    End Sub

    ' 1行を更新用に開く。行がなければ閉じて "NG"
    Friend Function OpenForUpdate(ByRef cnn As ADODB.Connection, rs As ADODB.Recordset, sql As String, ParamArray keys() As Object) As String
        Dim db As New ClassDB
        db.DB_Connect(cnn, "", "")
        OpenRs(cnn, rs, sql, keys)
        ' On "OK" the caller owns both the open recordset and cnn, which is ByRef so the caller
        ' receives it, and must finish with UpdateOpened.
        If Not rs.EOF Then Return "OK"
        rs.Close()
        db.DB_Disconnect(cnn)
        Return "NG"
    End Function

End Module
