''' <summary>
''' ルームマスタ(M02_Room)。Room_Cnt は最終Index（該当なしは -1）。
''' </summary>
Public Class ClassRoom

    Public Structure TYPE_Room
        Public M02_delflg As String
        Public M02_DepartCode As String
        Public M02_RoomCode As String
        Public M02_RoomName As String
        Public M02_line As Integer
        Public M02_RoomLeft As Integer
        Public M02_RoomLeftWid As Integer
        Public M02_RoomWidth As Integer
        Public M02_RoomTop As Integer
        Public M02_RoomTopHig As Integer
        Public M02_RoomHeigth As Integer
        Public M02_remarks As String
        Public M02_yobi() As String         '1～20 を使用（0 は未使用）
        Public M02_adddate As String
        Public M02_addid As String
        Public M02_addterminal As String
        Public M02_updatedate As String
        Public M02_updateid As String
        Public M02_updateterminal As String
    End Structure

    Private Const Yobi_Max As Integer = 20

    Public KeyD_Room As TYPE_Room
    ''' <summary>
    ''' Back_Room starts as one blank record, so Get_Back_Room(0) returns empty text fields and a
    ''' 21-element yobi array before any select; Room_Cnt is still -1 then.
    ''' </summary>
    Public Back_Room() As TYPE_Room = {NewRec(Of TYPE_Room)(Yobi_Max)}
    Public Room_Cnt As Integer = -1
    Private cnn As ADODB.Connection

    ''' <summary>
    ''' 11: 部署コード＋ルームコードの1件（DevArrange, RoomDialog）
    ''' 12: 部署コードの全ルーム（DevArrange.Disp_DiagramRoomIcon）
    ''' 16: M02_DepartCode に "'A1','B2'" 形式で渡された部署のルーム（FloorCircle, FloorPreview, DevStokFloorPreview）
    ''' 10: 全ルーム（FacilityAssets、KeyD の部署コードは ""）
    ''' 順序は部署コード、ルームコード順。
    ''' </summary>
    Public Function RoomSelect(mode As Integer, KeyD As TYPE_Room) As String
        ' Only rows with delflg '0' are read. Mode 10, and any mode not listed, adds no other
        ' condition, so it returns every undeleted room.
        Dim sql As String = "SELECT * FROM M02_Room WHERE delflg = '0'"
        Dim prm As New List(Of Object)
        Select Case mode
            Case 11
                sql &= " AND departcode = ? AND roomcode = ?"
                prm.Add(KeyD.M02_DepartCode)
                prm.Add(KeyD.M02_RoomCode)
            Case 12
                sql &= " AND departcode = ?"
                prm.Add(KeyD.M02_DepartCode)
            Case 16
                ' "'A1', 'B2'" splits on commas and has spaces and single quotes trimmed, giving
                ' "A1" and "B2" and two ? placeholders. Empty entries are dropped. A Nothing value
                ' is treated as "".
                For Each code As String In Split(If(KeyD.M02_DepartCode, ""), ",")
                    If code.Trim.Trim("'"c) <> "" Then prm.Add(code.Trim.Trim("'"c))
                Next
                sql &= " AND departcode IN (" & String.Join(",", prm.Select(Function(p) "?")) & ")"
        End Select
        Dim rows As TYPE_Room() = {}
        ' If mode 16 yields no codes, no query runs, because "IN ()" is not valid SQL. The result
        ' is then "NG" with the blank record.
        If mode <> 16 OrElse prm.Count > 0 Then
            ' yobiFrom 1 reads columns yobi1..yobi20. Index 0 of M02_yobi stays "".
            rows = Query(Of TYPE_Room)(sql & " ORDER BY departcode, roomcode", prm, Yobi_Max, 1)
        End If
        Room_Cnt = rows.Length - 1
        ' When no rows are found, Back_Room becomes one blank record again, so index 0 stays
        ' readable while Room_Cnt is -1.
        Back_Room = If(rows.Length > 0, rows, {NewRec(Of TYPE_Room)(Yobi_Max)})
        Return If(Room_Cnt = -1, "NG", "OK")
    End Function

    Public Function GetRoom_Cnt() As Integer
        Return Room_Cnt
    End Function

    Public Function Get_Back_Room(i As Integer) As TYPE_Room
        Return Back_Room(i)
    End Function

    ''' <summary>更新する1件を lobjrs に開く。</summary>
    Public Function RoomUpdate_Open(DepartCode As String, RoomCode As String, lobjrs As ADODB.Recordset) As String
        ' The connection is opened into the private cnn field. On "OK" both it and lobjrs stay
        ' open until RoomUpdate closes them, so RoomUpdate must follow. On "NG" both are already
        ' closed.
        Return OpenForUpdate(cnn, lobjrs, "SELECT * FROM M02_Room WHERE departcode = ? AND roomcode = ?", DepartCode, RoomCode)
    End Function

    ''' <summary>RoomUpdate_Open で開いた行を Data_Room の全項目で更新する。</summary>
    Public Sub RoomUpdate(Data_Room As TYPE_Room, lobjrs As ADODB.Recordset)
        ' The WHERE keys come from the row opened by RoomUpdate_Open, not from Data_Room. Changed
        ' department or room codes in Data_Room therefore move that row to the new codes.
        UpdateOpened(cnn, lobjrs, "M02_Room", Data_Room, 1, "departcode", "roomcode")
    End Sub

    ''' <summary>ルームコードが "" の場合は部署の全ルームを削除する。</summary>
    Public Function RoomDelete(DepartCode As String, RoomCode As String) As String
        ' The delete is physical and ignores delflg. Exec returns "OK" even when no row matched,
        ' and "NG" only on an exception.
        If RoomCode = "" Then Return Exec("DELETE FROM M02_Room WHERE departcode = ?", {DepartCode})
        Return Exec("DELETE FROM M02_Room WHERE departcode = ? AND roomcode = ?", {DepartCode, RoomCode})
    End Function

End Class
