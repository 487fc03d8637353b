Imports DevClassLib

''' <summary>部署・ルーム・端末配置マスタの選択モード、最終Index、"NG" の扱いと更新・削除。</summary>
Public Class DepartRoomDevArrangeTests

    ''' <summary>
    ''' The select classes report the last index, not the count, so cnt + 1 rows are taken. A last
    ''' index of 1 gives two codes, and -1 after "NG" gives an empty array.
    ''' </summary>
    Private Shared Function Codes(Of T)(rows As IEnumerable(Of T), cnt As Integer, f As Func(Of T, String)) As String()
        Return rows.Take(cnt + 1).Select(f).ToArray()
    End Function

    <Fact>
    Public Sub RoomSelect_ModesCountsAndNG_UpdateAndDeleteHitTheRightRows()
        Dim keep As String = ClassDB.DBFile
        Try
            DataAccessTests.FreshDb()
            ' The codes are inserted out of order, so the sorted results below must come from the
            ' queries themselves.
            For Each r In {"B1F02", "A1F05", "A1F01", "C1F01"}
                Dim rec = NewRec(Of ClassRoom.TYPE_Room)(20)
                ' Each string splits into a two-character department ("B1") and a room code
                ' ("F02").
                rec.M02_delflg = "0" : rec.M02_DepartCode = r.Substring(0, 2) : rec.M02_RoomCode = r.Substring(2)
                Insert("M02_Room", rec, 1)
            Next
            Dim c As New ClassRoom
            Dim rc = Function(x As ClassRoom.TYPE_Room) x.M02_DepartCode & x.M02_RoomCode
            c.KeyD_Room.M02_DepartCode = "A1"
            ' Mode 12 with department A1 returns only A1's rooms, sorted by room code. F01 comes
            ' before F05 even though F05 was inserted first.
            Assert.Equal("OK", c.RoomSelect(12, c.KeyD_Room))
            Assert.Equal({"A1F01", "A1F05"}, Codes(c.Back_Room, c.Room_Cnt, rc))
            ' Mode 16 takes the department key as a quoted, comma-separated list.
            c.KeyD_Room.M02_DepartCode = "'A1','B1'"
            c.RoomSelect(16, c.KeyD_Room)
            ' The result is sorted by department and then room, and its last index is read through
            ' GetRoom_Cnt.
            Assert.Equal({"A1F01", "A1F05", "B1F02"}, Codes(c.Back_Room, c.GetRoom_Cnt, rc))
            ' 部署が無い一覧は "NG"、最終Index -1、先頭レコードは空で yobi も確保済み
            c.KeyD_Room.M02_DepartCode = ""
            Assert.Equal("NG", c.RoomSelect(16, c.KeyD_Room))
            Assert.Equal(-1, c.Room_Cnt)
            ' After "NG", slot 0 still gives a record whose yobi array reaches index 20 and whose
            ' name is empty. So reading slot 0 after a miss neither throws nor shows old data.
            Assert.Equal("", c.Get_Back_Room(0).M02_yobi(20) & c.Get_Back_Room(0).M02_RoomName)

            ' RoomDialog の保存: 開いた行だけが書き換わる
            c.KeyD_Room.M02_DepartCode = "A1" : c.KeyD_Room.M02_RoomCode = "F05"
            ' Mode 11 uses both the department and the room code of the key, and returns the
            ' single A1/F05 row.
            Assert.Equal("OK", c.RoomSelect(11, c.KeyD_Room))
            Dim d = c.Get_Back_Room(0)
            d.M02_RoomName = "会議室" : d.M02_yobi(1) = "120" : d.M02_RoomTop = 40
            Dim rs As New ADODB.Recordset
            ' A key with no row (F09) returns "NG". The call for the existing F05 returns "OK",
            ' and RoomUpdate then writes d through that recordset.
            Assert.Equal("NG", c.RoomUpdate_Open("A1", "F09", rs))
            Assert.Equal("OK", c.RoomUpdate_Open("A1", "F05", rs))
            c.RoomUpdate(d, rs)
            c.RoomSelect(10, c.KeyD_Room)
            ' Mode 10 lists all four rooms in department/room order. Only A1F05 shows the edits,
            ' joined as name, yobi(1) 120 and RoomTop 40 into "会議室12040". A RoomTop of 0 renders
            ' empty, so untouched rows show their codes only.
            Assert.Equal({"A1F01", "A1F05会議室12040", "B1F02", "C1F01"},
                         Codes(c.Back_Room, c.Room_Cnt, Function(x) rc(x) & x.M02_RoomName & x.M02_yobi(1) & If(x.M02_RoomTop = 0, "", x.M02_RoomTop)))

            Assert.Equal("OK", c.RoomDelete("B1", "F02"))
            ' An empty room code deletes every room of A1, both F01 and F05, so only C1F01 is
            ' left.
            Assert.Equal("OK", c.RoomDelete("A1", ""))
            c.RoomSelect(10, c.KeyD_Room)
            Assert.Equal({"C1F01"}, Codes(c.Back_Room, c.Room_Cnt, rc))
        Finally
            ClassDB.DBFile = keep
        End Try
    End Sub

    <Fact>
    Public Sub DepartSelect_Modes_DiagramAddress_Combo_ArrangeCode_UpdateDelete()
        Dim keep As String = ClassDB.DBFile
        Try
            DataAccessTests.FreshDb()
            ' Each string holds the code, delflg, name, floor (yobi1) and an image name that ends
            ' yobi5. 0103 has delflg 9.
            For Each r In {"0102|0|総務|01|floor1.jpg", "0201|0|経理|02|floor2.jpg", "0101|0|人事|01|floor1.jpg", "0103|9|旧|01|floor1.jpg"}
                Dim v = r.Split("|"c)
                Dim rec = NewRec(Of ClassDepart.TYPE_Depart)(0)
                rec.M10_DepartCode = v(0) : rec.M10_delflg = v(1) : rec.M10_DepartName = v(2) : rec.M10_yobi1 = v(3)
                rec.M10_yobi4 = "10|20|300|200" : rec.M10_yobi5 = "100|50|800|600|" & v(4)
                Insert("M10_Depart", rec, 0)
            Next
            Dim c As New ClassDepart
            Dim dc = Function(x As ClassDepart.TYPE_Depart) x.M10_DepartCode
            ' 13: 部署コード順、削除済(delflg 9)は出ない。0000 は採番用の行
            Assert.Equal("OK", c.DepartSelect(13))
            ' Besides the three live departments, mode 13 includes 0000, which comes from the
            ' schema scripts.
            Assert.Equal({"0000", "0101", "0102", "0201"}, Codes(c.Back_Depart, c.GetDepart_Cnt, dc))
            ' Mode 17 with floor1.jpg returns 0101 and 0102. 0103 names the same image but is
            ' deleted.
            Assert.Equal("OK", c.DepartSelect(17, "", "", "floor1.jpg"))
            Assert.Equal({"0101", "0102"}, Codes(c.Back_Depart, c.Depart_Cnt, dc))
            Dim name As String = "", keytel As String = ""
            ' Mode 16 returns the department's name and its yobi5 through the ByRef third and
            ' fourth arguments.
            c.DepartSelect(16, "0102", name, keytel)
            Assert.Equal({"総務", "100|50|800|600|floor1.jpg"}, {name, keytel})
            c.KeyD_Depart.M10_DepartCode = "0103"
            ' Mode 12 for the deleted 0103 returns "NG", sets the last index to -1 and leaves an
            ' empty record in slot 0.
            Assert.Equal("NG", c.DepartSelect(12, "", "", ""))
            Assert.Equal(-1, c.Depart_Cnt)
            Assert.Equal("", c.Get_Back_Depart(0).M10_yobi1)

            ' DevArrange の部署コンボ: タブのフロア "01" の部署、R_DepartCode はコンボの並び
            Dim cmb As New ComboBox, grid As New DataGridView, depCodes() As String = Nothing
            ' The floor key is the padded four-character "01  ". The combo gets the names of floor
            ' 01's live departments, and depCodes gets their codes in the same order. 0201 is on
            ' floor 02, and 0103 is deleted.
            c.Cmb_DepartSet(cmb, grid, depCodes, "01  ", "")
            Assert.Equal({"0101", "0102"}, depCodes)
            Assert.Equal({"人事", "総務"}, cmb.Items.Cast(Of String).ToArray())
            ' The key matches no department code, so nothing is selected.
            Assert.Equal(-1, cmb.SelectedIndex)
            ' A key that is a department code selects it: 0102 is the second item, index 1.
            c.Cmb_DepartSet(cmb, grid, depCodes, "0102", "")
            Assert.Equal(1, cmb.SelectedIndex)
            ' Grid row 1, column 1 holds the code of the department at combo index 1.
            Assert.Equal("0102", grid.Rows(1).Cells(1).Value)

            ' 部署の保存と図面情報
            Dim d = c.Get_Back_Depart(2)                              ' Cmb_DepartSet は全部署を読む
            d.M10_DepartLock = "Lock" : d.M10_DiagramAddress = "plan.jpg" : d.M10_yobi3 = "ReadOnly" : d.M10_yobi7 = "0120|0300|Hello" : d.M10_updateterminal = "pc1"
            Dim rs As New ADODB.Recordset
            ' The update recordset must open on 0102 before DepartUpdate writes d through it.
            Assert.Equal("OK", c.DepartUpdate_Open("0102", rs))
            c.DepartUpdate(d, rs)
            Dim o(9) As String
            ' The ten values come back through ByRef arguments into o.
            Assert.Equal("OK", c.diagramaddressGet("0102", o(0), o(1), o(2), o(3), o(4), o(5), o(6), o(7), o(8), o(9)))
            ' The order is DepartLock, DiagramAddress, yobi7 fourth, yobi3 sixth, the update
            ' terminal eighth, then yobi4 and yobi5 last. Slots 2, 4 and 6 were not set and come
            ' back empty.
            Assert.Equal({"Lock", "plan.jpg", "", "0120|0300|Hello", "", "ReadOnly", "", "pc1", "10|20|300|200", "100|50|800|600|floor1.jpg"}, o)
            ' "01  " is a floor key, not a department code, so the lookup fails.
            Assert.Equal("NG", c.diagramaddressGet("01  ", o(0), o(1), o(2), o(3), o(4), o(5), o(6), o(7), o(8), o(9)))

            ' 配置コードは部署 0000 で1つずつ採番される
            Assert.Equal({"00000001", "00000002"}, {c.GetNewArrangeCode(), c.GetNewArrangeCode()})
            Assert.Equal("OK", c.DepartDelete("0000"))
            ' With 0000 deleted there is no numbering row, and an empty string comes back instead
            ' of a code.
            Assert.Equal("", c.GetNewArrangeCode())
            c.DepartSelect(10)
            ' Mode 10 no longer lists 0000, and the deleted 0103 stays out.
            Assert.Equal({"0101", "0102", "0201"}, Codes(c.Back_Depart, c.Depart_Cnt, dc))
            ' The back list lines up with the codes, so names follow code order: 人事 (0101) and
            ' then 総務 (0102).
            Assert.Equal("人事総務", c.Back_Depart(0).M10_DepartName & c.Back_Depart(1).M10_DepartName)
        Finally
            ClassDB.DBFile = keep
        End Try
    End Sub

    <Fact>
    Public Sub DeviceSelect_ModesAndOrder_RecordCount_Insert_DataGet_Delete()
        Dim keep As String = ClassDB.DBFile
        Try
            DataAccessTests.FreshDb()
            Dim c As New ClassDevArrange
            ' 配置コード|部署|ルーム|配置区分|端末コード|サブ種別|分割Left=Top|資産番号|delflg
            For Each r In {"00000001|0101|F01|1|0002|a|150|X1|0", "00000002|0101|F01|2|0001|b|900|X1|0",
                           "00000003|0102|F02|1|0003|a|200||0", "00000004|0101|F01|1|0001|a|160|Y9|9",
                           "00000005|0101|F01|1|0005|a|170||0"}
                ' Left and top get the same split value from the seventh field. Row 4 is deleted,
                ' row 2 has arrangement type 2 and subtype b, and row 3 sits in 0102/F02.
                Dim v = r.Split("|"c)
                Dim rec = NewRec(Of ClassDevArrange.Type_DevArrange)(99)
                rec.M01_ArrangeCode = v(0) : rec.M01_DepartCode = v(1) : rec.M01_RoomCode = v(2) : rec.M01_DeviceChange = v(3)
                rec.M01_DeviceCode = v(4) : rec.M01_DeviceType = "PC" : rec.M01_DeviceSubtype = v(5)
                rec.M01_SplitIconLeft = v(6) : rec.M01_SplitIconTop = v(6) : rec.M01_Assetno = v(7) : rec.M01_delflg = v(8)
                rec.M01_yobi(3) = "floor1.jpg"
                c.DeviceInsert(rec)
            Next
            ' Rows are identified by the last digit of their arrangement code.
            Dim ac = Function(x As ClassDevArrange.Type_DevArrange) Right(x.M01_ArrangeCode, 1)
            ' Every query uses room F01, type PC and subtype a. x1 and x2 are passed twice, as the
            ' left range and the top range.
            Dim sel = Function(mode As Integer, dep As String, chg As String, x1 As Integer, x2 As Integer)
                          c.KeyD_DevArrange.M01_DepartCode = dep
                          c.KeyD_DevArrange.M01_RoomCode = "F01"
                          c.KeyD_DevArrange.M01_DeviceType = "PC"
                          c.KeyD_DevArrange.M01_DeviceSubtype = "a"
                          If c.DeviceSelect(mode, c.KeyD_DevArrange, chg, x1, x2, x1, x2, "floor1.jpg") = "NG" Then Return "NG"
                          Return String.Join(",", Codes(c.Back_DevArrange, c.Device_Cnt, ac))
                      End Function
            ' Row 1 has device 0002 and row 5 has device 0005, so device-code order gives "1,5".
            Assert.Equal("1,5", sel(14, "0101", "1", 0, 0))       ' 削除済と他の配置区分は出ない、端末コード順
            ' Mode 27 keeps rows whose split position lies in 100..180. Here that is row 1 at 150
            ' and row 5 at 170.
            Assert.Equal("1,5", sel(27, "0101", "1", 100, 180))
            ' No split position of rows 1 or 5 falls in 0..100, so the call returns "NG".
            Assert.Equal("NG", sel(27, "0101", "1", 0, 100))
            ' Mode 271 yields only row 3, the one live row outside department 0101 and room F01.
            Assert.Equal("3", sel(271, "0101", "1", 0, 0))
            ' With no department, row 3 from 0102/F02 joins in after 0101's rows, although the key
            ' still names room F01.
            Assert.Equal("1,5,3", sel(272, "", "1", 0, 0))         ' 部署、端末コード順
            ' Row 2, with device 0001, leads, and it is listed even though its subtype is b.
            Assert.Equal("2,1,5", sel(202, "0101", "", 0, 0))      ' 配置区分を問わない
            ' Device 0005 comes before 0002, and row 2 is absent from this mode.
            Assert.Equal("5,1", sel(351, "0101", "", 0, 0))        ' 端末コードの降順

            c.KeyD_DevArrange.M01_Assetno = "X1"
            Assert.Equal("OK", c.DeviceSelect(331, c.KeyD_DevArrange, "", 0, 0, 0, 0, ""))
            ' GetRecordCount is a count, not a last index: rows 1 and 2 both carry asset number
            ' X1, so it returns 2.
            Assert.Equal(2, c.GetRecordCount())
            c.KeyD_DevArrange.M01_Assetno = "Y9"
            ' Y9 belongs only to the deleted row 4, so mode 331 finds nothing.
            Assert.Equal("NG", c.DeviceSelect(331, c.KeyD_DevArrange))
            Assert.Equal({0, -1}, {c.GetRecordCount(), c.Device_Cnt})
            ' After the miss, slot 0 is an empty record whose yobi array reaches index 99.
            Assert.Equal("", c.Get_Back_DevArrange(0).M01_yobi(99) & c.Get_Back_DevArrange(0).M01_ArrangeCode)
            Assert.Equal("OK", c.DeviceSelect(332, c.KeyD_DevArrange))
            ' Mode 332 does return the deleted row 4, so it keeps delflg 9 rows.
            Assert.Equal("4", ac(c.Get_Back_DevArrange(0)))

            c.KeyD_DevArrange.M01_ArrangeCode = "00000003"
            Assert.Equal("OK", c.DeviceSelect(13, c.KeyD_DevArrange, ""))
            Dim d = c.Get_Back_DevArrange(0)
            ' Column names are accepted with or without the M01_ prefix and in any case. They
            ' return yobi3, the department code and the split left of row 3.
            Assert.Equal({"floor1.jpg", "0102", "200"}, {c.DataGridView_DataGet("M01_yobi3", d), c.DataGridView_DataGet("departcode", d), c.DataGridView_DataGet("SplitIconLeft", d)})
            ' The DataTable has a DepartCode column that a DataView RowFilter can query, and it is
            ' built from the one-row back list.
            Dim dv As New DataView(c.DataTable_Create(c.Back_DevArrange, c.Device_Cnt)) With {.RowFilter = "DepartCode = '0102'"}
            Assert.Equal(1, dv.Count)

            ' Removes department 0101's rows, so only row 3 of 0102 can still match below.
            Assert.Equal("OK", c.DepartDeviceDelete("0101"))
            c.KeyD_DevArrange.M01_DepartCode = ""
            ' Mode 102 with an empty department and arrangement type 1 leaves row 3 as the only
            ' result.
            Assert.Equal("OK", c.DeviceGetRows(102, c.KeyD_DevArrange, "1"))
            Assert.Equal({"3"}, Codes(c.Back_DevArrange, c.GetDevice_Cnt, ac))
        Finally
            ClassDB.DBFile = keep
        End Try
    End Sub

End Class
