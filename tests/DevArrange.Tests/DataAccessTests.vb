Imports DevClassLib

''' <summary>The data access the screens rest on: the ADODB replacement, ClassDB and ClassCommon.</summary>
Public Class DataAccessTests

    ''' <summary>
    ''' ClassDB を新しいデータベースファイルに向ける。Data\schema から作るが、試用版の見本の行（M99_TrialData.sql）は
    ''' 入れない：テストは自分の行を入れる。
    ''' </summary>
    Public Shared Function FreshDb() As String
        ' Each call stores a new GUID-named file path in the shared ClassDB.DBFile. Every later
        ' DB_Connect in the process then opens that file until a test puts the saved path back in
        ' its Finally block.
        ClassDB.DBFile = Path.Combine(Path.GetTempPath(), "devarrange_" & Guid.NewGuid().ToString("N") & ".db")
        Dim cnn As New ADODB.Connection
        cnn.Open("Data Source=" & ClassDB.DBFile)
        ' The schema scripts run in ordinal file-name order, so their name prefixes decide which
        ' script runs first. The trial sample script is left out, so the tables hold only the rows
        ' the schema scripts insert themselves.
        For Each wSql As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "schema"), "*.sql").Where(Function(f) Path.GetFileName(f) <> "M99_TrialData.sql").OrderBy(Function(f) f, StringComparer.Ordinal)
            ' Each file's whole text goes to a single Execute call, so one script may hold several
            ' statements.
            cnn.Execute(File.ReadAllText(wSql))
        Next
        cnn.Close()
        ' Callers mostly ignore the returned path, because DBFile already points at the new file.
        Return ClassDB.DBFile
    End Function

    <Fact>
    Public Sub DB_Connect_MakesTheShippedSchemaOnAFreshMachine()
        ' DBFile is shared by every test, so its value is saved here and put back in Finally even
        ' when an assertion throws.
        Dim keep As String = ClassDB.DBFile
        Try
            ' The file returned by TrialDataTests.TrialDb must be absent, so DB_Connect starts
            ' with no database file and has to build the shipped schema itself.
            Assert.False(File.Exists(TrialDataTests.TrialDb()))
            Dim cnn As ADODB.Connection = Nothing
            Dim db As New ClassDB
            ' The connection goes in as Nothing and is filled through the ByRef argument. The
            ' other two arguments are also Nothing here.
            db.DB_Connect(cnn, Nothing, Nothing)
            Dim rs As ADODB.Recordset = cnn.Execute("SELECT yobi1, yobi6 FROM M90_Config WHERE configname = 'DepartInfo' AND number = 0")
            ' The fields are looked up as "YOBI1" and "Yobi6" although the SELECT names them in
            ' lower case, so lookup must ignore case. Yobi6 must come back as an empty string
            ' rather than DBNull.
            Assert.Equal("架空の施設", rs.Fields("YOBI1").Value)
            Assert.Equal("", rs.Fields("Yobi6").Value)
            For Each t In {"M01_DevArrange", "M02_Room", "M09_Name", "M10_Depart"}
                ' A COUNT(*) query must run and give back a result row for each listed table, so
                ' each table exists after DB_Connect.
                Assert.True(cnn.Execute("SELECT COUNT(*) FROM " & t).EOF = False)
            Next
            db.DB_Disconnect(cnn)
        Finally
            ' Restores the path saved at the start, whatever the test did to it.
            ClassDB.DBFile = keep
        End Try
    End Sub

    <Fact>
    Public Sub Recordset_BindsQuestionMarksByPosition_AndAcceptsJetDelete()
        Dim keep As String = ClassDB.DBFile
        Try
            ' A schema-only database, so the X05 rows inserted below are the only rows in that
            ' name division.
            FreshDb()
            Dim cnn As ADODB.Connection = Nothing
            Dim db As New ClassDB
            db.DB_Connect(cnn, Nothing, Nothing)
            For Each code In {"A", "B", "C"}
                ' Inserts three rows: A with nA, B with nB and C with nC.
                cnn.Execute("INSERT INTO M09_Name (namedivision, namecode, namename) VALUES ('X05', '" & code & "', 'n" & code & "')")
            Next
            ' ? は並び順に結び付く: 1つ目が SET、2つ目が WHERE
            Dim cmd As New ADODB.Command
            cmd.ActiveConnection = cnn
            cmd.CommandText = "UPDATE M09_Name SET namename = ? WHERE namecode = ?"
            ' Both parameters have empty names, so only the order of Append binds them. This first
            ' one ("changed") fills the SET, and the next one ("B") fills the WHERE. Swapping them
            ' would look for namecode "changed" and update nothing.
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, "changed"))
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, "B"))
            cmd.Execute()
            ' Jet-style "DELETE *" with extra spaces and a mixed-case Where must be accepted. It
            ' removes row C, leaving A and B.
            cnn.Execute("DELETE *   FROM  M09_Name Where namecode = 'C'")

            cmd = New ADODB.Command
            cmd.ActiveConnection = cnn
            ' The column names are written in mixed case here and read back below in yet other
            ' cases ("namecode", "NAMENAME").
            cmd.CommandText = "SELECT NameCode, namename FROM M09_Name WHERE namedivision = ? ORDER BY namecode"
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, "X05"))
            Dim rs As New ADODB.Recordset
            ' The Recordset is opened from the Command, so the one positional parameter binds
            ' "X05" to namedivision.
            rs.Open(cmd, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
            Dim got As New List(Of String)
            Do Until rs.EOF
                got.Add(rs.Fields("namecode").Value & "=" & rs.Fields("NAMENAME").Value)
                rs.MoveNext()
            Loop
            ' A keeps nA, B carries the value written by the positional UPDATE, and C is gone
            ' because of the Jet DELETE.
            Assert.Equal({"A=nA", "B=changed"}, got)
            ' 開いたままの Recordset は開き直せない。接続を閉じれば閉じたことになる
            Assert.Throws(Of InvalidOperationException)(Sub() rs.Open("SELECT * FROM M09_Name", cnn))
            ' Disconnecting through ClassDB closes the connection, and that also counts as closing
            ' rs. So the same Recordset object can be opened again after reconnecting.
            db.DB_Disconnect(cnn)
            db.DB_Connect(cnn, Nothing, Nothing)
            rs.Open("SELECT * FROM M09_Name", cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
            ' An unknown field name throws IndexOutOfRangeException rather than returning Nothing.
            Assert.Throws(Of IndexOutOfRangeException)(Function() rs.Fields("nosuchfield"))
            db.DB_Disconnect(cnn)
        Finally
            ClassDB.DBFile = keep
        End Try
    End Sub

    ''' <summary>
    ''' A 9 keeps leading zeros (12 with "9999" gives "0012"). A Z blanks a leading zero, and a
    ''' comma inside the blanked part turns into a space too. So 0 with "ZZZ,ZZ9" gives six spaces
    ''' and then the 0 kept by the final 9, and 1234 with "ZZZ,ZZZ" gives "  1,234".
    ''' </summary>
    <Theory>
    <InlineData(12, "9999", "0012")>
    <InlineData(5, "99", "05")>
    <InlineData(0, "ZZZZ", "    ")>
    <InlineData(0, "ZZZ,ZZ9", "      0")>
    <InlineData(1234, "ZZZ,ZZZ", "  1,234")>
    <InlineData(123, "ZZ,ZZZ,ZZ9", "       123")>
    <InlineData(1234567, "ZZ,ZZZ,ZZZ", " 1,234,567")>
    Public Sub Cobol_Format_EditsPictures(value As Object, picture As String, expected As String)
        ' InlineData passes the number as Object, and it goes to Cobol_Format as its string form
        ' through CStr.
        Assert.Equal(expected, New ClassCommon().Cobol_Format(CStr(value), picture))
    End Sub

    <Fact>
    Public Sub Get_Default_PointsAtShippedFolders_AndNoKeyShips()
        Dim c As New ClassCommon
        ' The base folder value is read under its Japanese key, and each folder key below is
        ' appended to it with plain concatenation.
        Dim basePath As String = c.Get_Default("資料先Path")
        For Each k In {"XslPath", "XslOutPath", "JpegPath", "JpegOutPath", "DiagramPath", "ManualPath", "ConfigPath"}
            ' Each folder key, joined onto the base path, must name a directory that exists in the
            ' test output. The key is passed as the failure message so a failure shows which
            ' folder is missing.
            Assert.True(Directory.Exists(basePath & c.Get_Default(k)), k)
        Next
        ' Get_Key returns an empty string for this key, so no value ships under it.
        Assert.Equal("", c.Get_Key("ConnecPassword4"))
    End Sub

    <Fact>
    Public Sub All_load_GivesBackWhatAll_UNloadSaved()
        Dim c As New ClassCommon
        Using f As New Form With {.Name = "DataAccessTestsForm", .StartPosition = FormStartPosition.Manual}
            ' The saved settings live in "<host name>-<form name>.INI" under the config folder.
            ' Deleting the file first makes the next All_load see no saved state.
            File.Delete(c.Get_Default("資料先Path") & c.Get_Default("ConfigPath") & "/" & Net.Dns.GetHostName & "-" & f.Name & ".INI")
            Dim txt As New TextBox, scale As String = "100", remarks As String = "", h As Integer = 7, w As Integer = 7
            ' With no file, All_load puts Top and Left at -1 and leaves the ByRef h, w and scale
            ' at the values passed in (7, 7 and "100").
            c.All_load(f, txt, "", scale, "", "", h, w, 0, 0, 0, 0, remarks)
            Assert.Equal({-1, -1, 7, 7}, {f.Top, f.Left, h, w})
            Assert.Equal("100", scale)

            ' SetBounds takes x, y, width, height, so Left becomes 30 and Top becomes 40.
            f.SetBounds(30, 40, 500, 300)
            ' All_UNload saves the form's current bounds together with the strings and numbers
            ' passed here.
            c.All_UNload(f, "150|title", "", "/some/dir", 600, 800, 594, 798, 100, 200, "a|1|b|2|")
            ' Moving and shrinking the form shows that the next All_load restores the saved bounds
            ' rather than keeping the current ones.
            f.SetBounds(0, 0, 200, 100)
            c.All_load(f, txt, "", scale, "", "", h, w, 0, 0, 0, 0, remarks)
            ' Top is 40 and Left is 30 from the saved bounds. h and w come back as 600 and 800,
            ' the first two numbers given to All_UNload.
            Assert.Equal({40, 30, 500, 300, 600, 800}, {f.Top, f.Left, f.Width, f.Height, h, w})
            ' The "150|title" string returns into scale, "/some/dir" into the TextBox, and the
            ' pipe-separated remarks come back unchanged, trailing pipe included.
            Assert.Equal({"150|title", "/some/dir", "a|1|b|2|"}, {scale, txt.Text, remarks})
        End Using
    End Sub
End Class
