''' <summary>
''' 名称マスタ / 設置場所管理マスタ(M09_Name)の読込・追加。GetName_Cnt は最後の添字(0件は -1)。
''' </summary>
Public Class ClassName

    '名称マスタのレコード(列名は項目名から M09_ を除いたもの)
    Public Structure TYPE_Name
        Public M09_namedivision As String
        Public M09_namecode As String
        Public M09_namename As String
        Public M09_linkdivision1 As String
        Public M09_shortname1 As String
        Public M09_shortname2 As String
        Public M09_line As Integer
        Public M09_yobi1 As String
        Public M09_yobi2 As String
        Public M09_yobi3 As String
        Public M09_adddate As String
        Public M09_addid As String
        Public M09_addterminal As String
    End Structure

    Public KeyD_Name As TYPE_Name
    Public Back_Name() As TYPE_Name
    Private Name_Cnt As Integer = -1

    ''' <summary>
    ''' 名称マスタの読込(キーは KeyD_Name)。"OK" = 1件以上、"NG" = 0件(GetName_Cnt は -1、
    ''' Get_Back_Name(0) は空レコード)。
    ''' </summary>
    Public Function NameSelect(ByVal Mode As Integer) As String
        Dim sql As String = "SELECT * FROM M09_Name WHERE namedivision = ?"
        Dim p As New List(Of Object) From {KeyD_Name.M09_namedivision}
        Select Case Mode
            Case 13
                ' DevArrange.3 (K05 "00"), DevArrangeFloorPlot.3 / DevStokNameTreeView (a location name): one code.
                sql &= " AND namecode = ?"
                p.Add(KeyD_Name.M09_namecode)
            Case 14
                ' DevArrange.3/.7/.10, DevArrangeFloorPreview.4, DevStokFloorPreview.8, DevHelp (K04, K05, K08):
                ' the names of one link division, in code order (DevHelp's K08 tabs rely on it). Code "00" is the
                ' division's own row (K05 "00" holds the building count, which mode 12 callers skip by hand), so
                ' DevArrange.10 never gets it as a floor tab.
                sql &= " AND linkdivision1 = ? AND namecode <> '00'"
                p.Add(KeyD_Name.M09_linkdivision1)
            Case 17
                ' DevArrangeFloorPlot.3, DevStokNameTreeView: namedivision is a quoted list such as 'R01','R02'.
                p = KeyD_Name.M09_namedivision.Split(","c).Select(Function(s) CObj(Trim(s).Trim("'"c).Replace("''", "'"))).ToList()
                sql = "SELECT * FROM M09_Name WHERE namedivision IN (" & String.Join(",", p.Select(Function(s) "?")) & ")"
            Case 18
                ' DevStokNameTreeView.Insert_Name: a lookup on the clicked name's code, in any division (as its
                ' Update_Name); the caller adds 10 to the code found.
                sql = "SELECT * FROM M09_Name WHERE namecode = ?"
                p(0) = KeyD_Name.M09_namecode
        End Select
        ' 12 (DevStokTotal, DevArrangeFloorCircle.3, DevArrangeFloorPlot.3, DevStokNameTreeView, FacilityAssets.2):
        ' every name of the division. All come in division and code order.
        sql &= " ORDER BY namedivision, namecode"
        Back_Name = ClassConfig.Rec_Select(Of TYPE_Name)(sql, p.ToArray())
        Name_Cnt = Back_Name.Length - 1
        If Name_Cnt >= 0 Then Return "OK"
        Back_Name = {ClassConfig.Rec_Clear(Of TYPE_Name)()}
        Return "NG"
    End Function

    Public Function GetName_Cnt() As Integer
        Return Name_Cnt
    End Function

    Public Function Get_Back_Name(Optional ByVal Index As Integer = 0) As TYPE_Name
        Return Back_Name(Index)
    End Function

    Public Sub NameClear(ByRef Data_Name As TYPE_Name)
        Data_Name = ClassConfig.Rec_Clear(Of TYPE_Name)()
    End Sub

    ''' <summary>1行を追加する(全項目)。</summary>
    Public Sub NameInsert(ByVal Data_Name As TYPE_Name)
        Dim cDB As New ClassDB, cnn As ADODB.Connection = Nothing, HiKg As String = "", HiKan As String = ""
        Dim f = GetType(TYPE_Name).GetFields()
        cDB.DB_Connect(cnn, HiKg, HiKan)
        ClassConfig.Rec_Cmd(cnn, "INSERT INTO M09_Name (" & String.Join(",", f.Select(Function(x) x.Name.Substring(4))) & ") VALUES (" &
                            String.Join(",", f.Select(Function(x) "?")) & ")", f.Select(Function(x) x.GetValue(Data_Name)).ToArray()).Execute()
        cDB.DB_Disconnect(cnn)
    End Sub

End Class
