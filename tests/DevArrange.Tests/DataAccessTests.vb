Imports DevClassLib

' 画面のテストは同じデータベースと開いているフォームを使うので、並べて走らせない
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The data access the screens rest on: the ADODB replacement, ClassDB and ClassCommon.</summary>
Public Class DataAccessTests

    ''' <summary>ClassDB を新しい空のデータベースファイルに向ける（初回接続で Data\schema から作られる）。</summary>
    Public Shared Function FreshDb() As String
        ClassDB.DBFile = Path.Combine(Path.GetTempPath(), "devarrange_" & Guid.NewGuid().ToString("N") & ".db")
        Return ClassDB.DBFile
    End Function

    <Fact>
    Public Sub DB_Connect_MakesTheShippedSchemaOnAFreshMachine()
        Dim keep As String = ClassDB.DBFile
        Try
            Assert.False(File.Exists(FreshDb()))
            Dim cnn As ADODB.Connection = Nothing
            Dim db As New ClassDB
            db.DB_Connect(cnn, Nothing, Nothing)
            Dim rs As ADODB.Recordset = cnn.Execute("SELECT yobi1, yobi6 FROM M90_Config WHERE configname = 'DepartInfo' AND number = 0")
            Assert.Equal("架空の施設", rs.Fields("YOBI1").Value)
            Assert.Equal("", rs.Fields("Yobi6").Value)
            For Each t In {"M01_DevArrange", "M02_Room", "M09_Name", "M10_Depart"}
                Assert.True(cnn.Execute("SELECT COUNT(*) FROM " & t).EOF = False)
            Next
            db.DB_Disconnect(cnn)
        Finally
            ClassDB.DBFile = keep
        End Try
    End Sub

    <Fact>
    Public Sub Recordset_BindsQuestionMarksByPosition_AndAcceptsJetDelete()
        Dim keep As String = ClassDB.DBFile
        Try
            FreshDb()
            Dim cnn As ADODB.Connection = Nothing
            Dim db As New ClassDB
            db.DB_Connect(cnn, Nothing, Nothing)
            For Each code In {"A", "B", "C"}
                cnn.Execute("INSERT INTO M09_Name (namedivision, namecode, namename) VALUES ('K05', '" & code & "', 'n" & code & "')")
            Next
            ' ? は並び順に結び付く: 1つ目が SET、2つ目が WHERE
            Dim cmd As New ADODB.Command
            cmd.ActiveConnection = cnn
            cmd.CommandText = "UPDATE M09_Name SET namename = ? WHERE namecode = ?"
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, "changed"))
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, "B"))
            cmd.Execute()
            cnn.Execute("DELETE *   FROM  M09_Name Where namecode = 'C'")

            cmd = New ADODB.Command
            cmd.ActiveConnection = cnn
            cmd.CommandText = "SELECT NameCode, namename FROM M09_Name WHERE namedivision = ? ORDER BY namecode"
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, "K05"))
            Dim rs As New ADODB.Recordset
            rs.Open(cmd, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
            Dim got As New List(Of String)
            Do Until rs.EOF
                got.Add(rs.Fields("namecode").Value & "=" & rs.Fields("NAMENAME").Value)
                rs.MoveNext()
            Loop
            Assert.Equal({"A=nA", "B=changed"}, got)
            ' 開いたままの Recordset は開き直せない。接続を閉じれば閉じたことになる
            Assert.Throws(Of InvalidOperationException)(Sub() rs.Open("SELECT * FROM M09_Name", cnn))
            db.DB_Disconnect(cnn)
            db.DB_Connect(cnn, Nothing, Nothing)
            rs.Open("SELECT * FROM M09_Name", cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
            Assert.Throws(Of IndexOutOfRangeException)(Function() rs.Fields("nosuchfield"))
            db.DB_Disconnect(cnn)
        Finally
            ClassDB.DBFile = keep
        End Try
    End Sub
End Class
