Imports DevClassLib

''' <summary>The settings (M90_Config) and names (M09_Name) the screens read through ClassConfig and ClassName.</summary>
Public Class ConfigNameTests
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run before the constructor body, so this holds the database path from
    ''' before FreshDb; Dispose puts it back for the tests that follow.
    ''' </summary>
    Private ReadOnly keep As String = ClassDB.DBFile

    Public Sub New()
        DataAccessTests.FreshDb()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ClassDB.DBFile = keep
    End Sub

    ''' <summary>
    ''' Runs every statement in order on one connection opened through ClassDB, so a DELETE listed
    ''' first clears old rows before the INSERTs that follow.
    ''' </summary>
    Private Sub Sql(ParamArray rows() As String)
        Dim cnn As ADODB.Connection = Nothing
        Dim db As New ClassDB
        db.DB_Connect(cnn, Nothing, Nothing)
        For Each r In rows
            cnn.Execute(r)
        Next
        db.DB_Disconnect(cnn)
    End Sub

    ''' <summary>
    ''' GetConfig_Cnt is the last index, not the count, so the range takes cnt + 1 rows. Each row
    ''' becomes name plus number: DevIcon number 2 gives "DevIcon2", and DevIcon2 number 1 gives
    ''' "DevIcon21".
    ''' </summary>
    Private Function Configs(c As ClassConfig) As String()
        Return Enumerable.Range(0, c.GetConfig_Cnt() + 1).Select(Function(i) c.Get_Back_Config(i).M90_configname & c.Get_Back_Config(i).M90_number).ToArray()
    End Function

    <Fact>
    Public Sub ConfigSelect_EachModeGivesItsCallersRowsInNumberOrder()
        ' Rows go in with the higher number first, so the expected order shows that the result is
        ' sorted by number and not by insertion order.
        Sql("DELETE FROM M90_Config WHERE configname = 'DevStokTotal'",
            "INSERT INTO M90_Config (configname, number, yobi1, yobi3, devicechange, value) VALUES ('DevIcon', 2, '2', 'PR', '2', 'PR')",
            "INSERT INTO M90_Config (configname, number, yobi1, yobi3, devicechange, value) VALUES ('DevIcon', 1, '1', 'PC', '1', 'PC')",
            "INSERT INTO M90_Config (configname, number, yobi1, yobi3, devicechange, value) VALUES ('DevIcon2', 1, '3', 'PR1', '2', 'PR')",
            "INSERT INTO M90_Config (configname, number, yobi5) VALUES ('DevStokTotal', 1, 'a'), ('DevStokTotal', 0, '280')")
        Dim c As New ClassConfig
        c.KeyD_Config.M90_configname = "DevStokTotal"
        ' Mode 14 returns both DevStokTotal rows, 0 before 1. Row 0 carries the yobi5 value '280'.
        Assert.Equal("OK", c.ConfigSelect(14, c.KeyD_Config))
        Assert.Equal({"DevStokTotal0", "DevStokTotal1"}, Configs(c))
        Assert.Equal("280", c.Get_Back_Config(0).M90_yobi5)
        ' 16 (DevStokTotal, ClassExcel, FacilityAssets): the icons and their "DevIcon2" sub-icons
        c.KeyD_Config.M90_configname = "DevIcon"
        Assert.Equal("OK", c.ConfigSelect(16, c.KeyD_Config, ""))
        ' DevIcon number 0 is not inserted here, so it must come from the fresh database. All
        ' DevIcon rows come before the DevIcon2 row.
        Assert.Equal({"DevIcon0", "DevIcon1", "DevIcon2", "DevIcon21"}, Configs(c))
        ' 19: the base row only; 151: the row of one device type, narrowed by the icon set when given
        Assert.Equal("OK", c.ConfigSelect("19", c.KeyD_Config, ""))
        ' The mode is passed as a string here. A count of 0 means one row, and its "DISP" comes
        ' from the fresh database.
        Assert.Equal({0, "DISP"}, {c.GetConfig_Cnt(), c.Get_Back_Config(0).M90_yobi9})
        c.KeyD_Config.M90_yobi3 = "PR"
        ' Among the inserted rows only DevIcon number 2 has yobi3 exactly 'PR' (DevIcon2's is
        ' 'PR1'), so it alone matches.
        Assert.Equal("OK", c.ConfigSelect(151, c.KeyD_Config, "2"))
        Assert.Equal({"DevIcon2"}, Configs(c))
        ' With "1" in place of "2", no row fits the key, and the call answers "NG".
        Assert.Equal("NG", c.ConfigSelect(151, c.KeyD_Config, "1"))
        ' After "NG" the count is -1 and row 0 still answers with blank fields
        Assert.Equal(-1, c.GetConfig_Cnt())
        ' Callers may read index 0 after a miss without checking the count.
        Assert.Equal({"", ""}, {c.Get_Back_Config(0).M90_yobi9.Trim, c.Get_Back_Config(0).M90_devicechange})
        c.KeyD_Config.M90_configname = "DepartInfo"
        ' Mode 15 is called without the third argument. The DepartInfo row and its yobi1 text come
        ' from the fresh database.
        Assert.Equal("OK", c.ConfigSelect(15, c.KeyD_Config))
        Assert.Equal("架空の施設", c.Get_Back_Config(0).M90_yobi1)
    End Sub

    <Fact>
    Public Sub ConfigUpdate_WritesBackOnlyTheOpenedLine()
        ' As FormSize does: read "Diagram", open its line, save the changed record
        Dim c As New ClassConfig, rs As New ADODB.Recordset
        c.KeyD_Config.M90_configname = "Diagram"
        c.ConfigSelect(14, c.KeyD_Config, "")
        Dim d As ClassConfig.TYPE_Config = c.Get_Back_Config(0)
        d.M90_yobi7 = "700"
        ' The recordset must be opened on the row's line before ConfigUpdate writes the record
        ' into it.
        Assert.Equal("OK", c.ConfigUpdate_Open(d.M90_line, rs))
        c.ConfigUpdate(d, rs)
        c.ConfigSelect(14, c.KeyD_Config, "")
        ' yobi7 takes the new value, while yobi4 keeps '800' because d was read from the same row.
        Assert.Equal({"700", "800"}, {c.Get_Back_Config(0).M90_yobi7, c.Get_Back_Config(0).M90_yobi4})
        c.KeyD_Config.M90_configname = "DepartInfo"
        c.ConfigSelect(15, c.KeyD_Config)
        ' DepartInfo's yobi7 stays empty, so only the opened Diagram line was written.
        Assert.Equal("", c.Get_Back_Config(0).M90_yobi7)
        ' An unknown line is "NG" and leaves the recordset closed, so it can be opened again
        Assert.Equal("NG", c.ConfigUpdate_Open(9999, rs))
        Assert.Equal("OK", c.ConfigUpdate_Open(d.M90_line, rs))
    End Sub

    <Fact>
    Public Sub LayoutReaders_GiveTheValuesRoomDialogLaysOutWith()
        ' Rows as RoomDialog reads them: No, Ttl, Wd, 使用, 入力, Col; settings rows keyed by value
        Sql("DELETE FROM M90_Config WHERE configname = 'RoomMaintenance'",
            "INSERT INTO M90_Config (configname, number, yobi1, yobi2, yobi3, yobi4, yobi6) VALUES ('RoomMaintenance', 0, '', '', '', '', '')",
            "INSERT INTO M90_Config (configname, number, yobi1, yobi2, yobi3, yobi4, yobi6) VALUES ('RoomMaintenance', 4, 'ルーム名', '120', '1', '1', '2')",
            "INSERT INTO M90_Config (configname, number, yobi1, yobi2, yobi3, yobi4, yobi6) VALUES ('RoomMaintenance', 3, 'ルームCD', '60', '1', '0', '1')",
            "INSERT INTO M90_Config (configname, number, yobi1, yobi2, yobi3, yobi4, yobi6) VALUES ('RoomMaintenance', 5, '未使用', '60', '0', '1', '7')",
            "INSERT INTO M90_Config (configname, number, value, yobi1) VALUES ('RoomMaintenance', 90, '明細行数', '30'), ('RoomMaintenance', 91, 'FontSize', '10.5')")
        Dim c As New ClassConfig
        c.KeyD_Config.M90_configname = "RoomMaintenance"
        Assert.Equal("OK", c.ConfigSelect(14, c.KeyD_Config, ""))
        Dim cnt As Integer = c.GetConfig_Cnt()
        Dim rows(cnt) As ClassConfig.TYPE_Config
        For i = 0 To cnt
            rows(i) = c.Get_Back_Config(i)
        Next
        Dim num() As Integer = Nothing, pos() As Integer = Nothing, use() As Integer = Nothing, inp() As Integer = Nothing, ttl() As String = Nothing
        ' Labels map to columns as the comment above says: No is number, Ttl yobi1, 使用 yobi3, 入力
        ' yobi4, Col yobi6. Each array is filled by row index.
        c.Row_ConfigInt("RoomMaintenance", cnt, rows, "No", num, 0)
        c.Row_ConfigInt("RoomMaintenance", cnt, rows, "Col", pos, 0)
        c.Row_ConfigInt("RoomMaintenance", cnt, rows, "使用", use, 0)
        c.Row_ConfigStr("RoomMaintenance", cnt, rows, "Ttl", ttl, 0)
        ' pos must already be filled, because inp is indexed by column position and not by row:
        ' pos(1)=1 gives inp(1)=0 from ルームCD's yobi4.
        c.Row_ConfigIntCol("RoomMaintenance", cnt, rows, "入力", pos, inp, 0)
        ' The rows come back in number order (3 before 4), although they were inserted as 4 then
        ' 3.
        Assert.Equal({0, 3, 4, 5, 90, 91}, num)
        Assert.Equal({"ルームCD", "ルーム名"}, {ttl(1), ttl(2)})
        Assert.Equal({0, 1}, {inp(pos(1)), inp(pos(2))})
        ' The unused row at 7 does not widen the grid
        Assert.Equal(2, c.Row_Count(use, pos, cnt))
        Dim items As Integer, font As String = "", size As Decimal
        ' Each reader finds the row whose value matches the key and reads yobi1 from it. 明細行数
        ' gives 30 over the default 25, FontSize gives 10.5 over 9.75, and FontName has no row, so
        ' it keeps "MS Gothic".
        c.ConfigInt("RoomMaintenance", cnt, rows, "明細行数", 25, items, 0)
        c.ConfigStr("RoomMaintenance", cnt, rows, "FontName", "MS Gothic", font, 0)
        c.ConfigDec("RoomMaintenance", cnt, rows, "FontSize", 9.75D, size, 0)
        Assert.Equal({30D, 10.5D}, {CDec(items), size})
        Assert.Equal("MS Gothic", font)
        ' DetailListInput's sort: numeric for Col/Num, text otherwise, ties keep their order
        Dim sorted(cnt) As ClassConfig.TYPE_Config
        ' With "Col", Yobi2 compares as numbers, descending: 120, then the two 60s. The two 60s
        ' keep the input order, ルームCD (number 3) before 未使用 (number 5).
        c.Data_Sort("Col", SortOrder.Descending, 0, cnt, rows, "Yobi2", sorted)
        Assert.Equal({"120", "60", "60"}, sorted.Take(3).Select(Function(r) r.M90_yobi2))
        Assert.Equal({"ルームCD", "未使用"}, {sorted(1).M90_yobi1, sorted(2).M90_yobi1})
        ' Compared as text, the three blank Yobi2 values come first and '120' sorts before '60'.
        ' So '120' lands at index 3 (cnt - 2, with cnt 5); as a number it would be last.
        c.Data_Sort("", SortOrder.Ascending, 0, cnt, rows, "Yobi2", sorted)
        Assert.Equal("120", sorted(cnt - 2).M90_yobi2)
    End Sub

    <Fact>
    Public Sub NameSelect_EachModeGivesItsCallersRowsInCodeOrder()
        Sql("INSERT INTO M09_Name (namedivision, namecode, namename, linkdivision1) VALUES ('K05', '03', '3F', '1'), ('K05', '02', '2F', '1'), ('K05', '11', '別館1F', '2')",
            "INSERT INTO M09_Name (namedivision, namecode, namename) VALUES ('R02', '0130', 'b'), ('R01', '0120', 'a2'), ('R01', '0110', 'a1'), ('R03', '0900', 'x')")
        Dim n As New ClassName
        Dim codes = Function() Enumerable.Range(0, n.GetName_Cnt() + 1).Select(Function(i) n.Back_Name(i).M09_namecode).ToArray()
        ' 13 at start: the building count; 14: the floor tabs of building 1, without the "00" row
        n.KeyD_Name.M09_namedivision = "K05"
        n.KeyD_Name.M09_namecode = "00"
        ' Mode 13 reads one record by division and code. Its linkdivision1 "1" comes from the
        ' fresh database.
        Assert.Equal("OK", n.NameSelect(13))
        Assert.Equal("1", n.Get_Back_Name().M09_linkdivision1)
        n.KeyD_Name.M09_linkdivision1 = "1"
        ' Code 01 comes from the fresh database. Code 11 is left out because its linkdivision1 is
        ' '2', and 00 is left out as well.
        Assert.Equal("OK", n.NameSelect(14))
        Assert.Equal({"01", "02", "03"}, codes())
        ' Mode 12 takes every K05 code, both 00 and 11 included.
        Assert.Equal("OK", n.NameSelect(12))
        Assert.Equal({"00", "01", "02", "03", "11"}, codes())
        ' 17: the divisions of a quoted list; an empty list finds nothing
        n.KeyD_Name.M09_namedivision = "'R01','R02'"
        ' The division key is a quoted SQL list. R03 is left out, and the codes of R01 and R02
        ' come back merged in code order.
        Assert.Equal("OK", n.NameSelect(17))
        Assert.Equal({"0110", "0120", "0130"}, codes())
        n.KeyD_Name.M09_namedivision = ""
        Assert.Equal("NG", n.NameSelect(17))
        Assert.Equal(-1, n.GetName_Cnt())
        ' After "NG" the count is -1, and row 0 still answers with blank fields.
        Assert.Equal("", n.Get_Back_Name(0).M09_namename.Trim)
        ' 18: the clicked code, whatever its division (DevStokNameTreeView adds 10 to it)
        n.KeyD_Name.M09_namecode = "0120"
        Assert.Equal("OK", n.NameSelect(18))
        Assert.Equal({"0120", "R01"}, {n.Back_Name(0).M09_namecode, n.Back_Name(0).M09_namedivision})
        ' NameInsert as DevStokNameTreeView does after NameClear
        Dim rec As New ClassName.TYPE_Name
        ' NameClear resets the record first. The unset shortname2 then comes back as "" on the
        ' read-back below.
        n.NameClear(rec)
        rec.M09_namecode = "0910" : rec.M09_namename = "新" : rec.M09_namedivision = "R01" : rec.M09_line = 121 : rec.M09_yobi1 = "1"
        n.NameInsert(rec)
        n.KeyD_Name.M09_namedivision = "R01"
        n.KeyD_Name.M09_namecode = "0910"
        Assert.Equal("OK", n.NameSelect(13))
        Assert.Equal({"新", "1", "", "121"}, {n.Get_Back_Name().M09_namename, n.Get_Back_Name().M09_yobi1, n.Get_Back_Name().M09_shortname2, CStr(n.Get_Back_Name().M09_line)})
    End Sub
End Class
