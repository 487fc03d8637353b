''' <summary>
''' 部署マスタ(M10_Depart)。Depart_Cnt は最終Index（該当なしは -1）。
''' yobi1 棟(フロア)コード、yobi3 "ReadOnly"、yobi4 部署枠 Left|Top|幅|高さ、
''' yobi5 図面上の位置 Left|Top|幅|高さ|図面名、yobi6～8 部署コメント "TTTT|LLLL|文字"。
''' 部署コード "0000" の yobi2 は最後に採番した配置コード（GetNewArrangeCode）。
''' </summary>
Public Class ClassDepart

    Public Structure TYPE_Depart
        Public M10_delflg As String
        Public M10_DepartLock As String
        Public M10_DepartCode As String
        Public M10_DepartName As String
        Public M10_shortName1 As String
        Public M10_shortName2 As String
        Public M10_shortName3 As String
        Public M10_Line As Integer
        Public M10_DiagramAddress As String
        Public M10_Remarks As String
        Public M10_yobi1 As String
        Public M10_yobi2 As String
        Public M10_yobi3 As String
        Public M10_yobi4 As String
        Public M10_yobi5 As String
        Public M10_yobi6 As String
        Public M10_yobi7 As String
        Public M10_yobi8 As String
        Public M10_adddate As String
        Public M10_addid As String
        Public M10_addterminal As String
        Public M10_updatedate As String
        Public M10_updateid As String
        Public M10_updateterminal As String
    End Structure

    Private Const Table As String = "M10_Depart"

    Public KeyD_Depart As TYPE_Depart
    ''' <summary>
    ''' One blank record and Depart_Cnt = -1 make Get_Back_Depart(0) work before the first select.
    ''' </summary>
    Public Back_Depart() As TYPE_Depart = {NewRec(Of TYPE_Depart)(0)}
    Public Depart_Cnt As Integer = -1
    Private cnn As ADODB.Connection

    ''' <summary>
    ''' 10: 全部署（一覧・ツリー、呼出し側で yobi1 空白を除く）
    ''' 13: 全部署（DevStokTotal、部署コードの先頭2桁で集計するため部署コード順）
    ''' 12: KeyD_Depart.M10_DepartCode の1件
    ''' 16: key1 の部署の名称を key2、yobi5（図面上の位置）を key3 に返す（DevArrange 他部署小ラベル）
    ''' 17: yobi5 の最後の項目(図面名)が key3 の部署（図面の部署枠）
    ''' 順序はいずれも部署コード順。
    ''' </summary>
    Public Function DepartSelect(mode As Integer, Optional key1 As String = "", Optional ByRef key2 As String = "", Optional ByRef key3 As String = "") As String
        ' Every mode returns only delflg '0' rows. Modes 10, 13 and 17 add no SQL filter, and 10
        ' and 13 run the same query.
        Dim sql As String = "SELECT * FROM " & Table & " WHERE delflg = '0'"
        Dim prm As New List(Of Object)
        Select Case mode
            Case 12
                sql &= " AND departcode = ?"
                prm.Add(KeyD_Depart.M10_DepartCode)
            Case 16
                sql &= " AND departcode = ?"
                prm.Add(key1)
        End Select
        Dim rows As TYPE_Depart() = Query(Of TYPE_Depart)(sql & " ORDER BY departcode", prm, 0, 0)
        If mode = 17 Then
            Dim name As String = Trim(key3)
            ' Mode 17 filters in memory on the last "|" item of yobi5, trimmed, e.g.
            ' "10|20|300|200|1F-A" matches key3 "1F-A". A yobi5 without "|" is compared whole.
            rows = rows.Where(Function(r) Trim(r.M10_yobi5.Split("|"c).Last) = name).ToArray()
        End If
        Depart_Cnt = rows.Length - 1
        ' When nothing matches, one blank record is kept so index 0 stays readable while
        ' Depart_Cnt stays -1.
        Back_Depart = If(rows.Length > 0, rows, {NewRec(Of TYPE_Depart)(0)})
        ' key3 is an input for mode 17 but an output for mode 16. When mode 16 finds nothing, key2
        ' and key3 come from the blank record.
        If mode = 16 Then
            key2 = Back_Depart(0).M10_DepartName
            key3 = Back_Depart(0).M10_yobi5
        End If
        Return If(Depart_Cnt = -1, "NG", "OK")
    End Function

    Public Function GetDepart_Cnt() As Integer
        Return Depart_Cnt
    End Function

    Public Function Get_Back_Depart(i As Integer) As TYPE_Depart
        Return Back_Depart(i)
    End Function

    ''' <summary>
    ''' 部署の図面情報を返す。Departoperation は yobi2、分割位置(w_Split)は yobi4、図面上の位置(w_Room)は yobi5。
    ''' </summary>
    Public Function diagramaddressGet(DepartCode As String, ByRef DepartLock As String, ByRef DiagramAddress As String,
                                      ByRef Remarks1 As String, ByRef Remarks2 As String, ByRef Remarks3 As String,
                                      ByRef DepartExclusive As String, ByRef Departoperation As String, ByRef Updateterminal As String,
                                      ByRef w_Split As String, ByRef w_Room As String) As String
        ' KeyD_Depart keeps this code after the call, because mode 12 reads its key from that
        ' field.
        KeyD_Depart.M10_DepartCode = DepartCode
        ' On NG every ByRef output keeps the caller's value.
        If DepartSelect(12) = "NG" Then Return "NG"
        With Back_Depart(0)
            DepartLock = .M10_DepartLock
            DiagramAddress = .M10_DiagramAddress
            Remarks1 = .M10_yobi6
            Remarks2 = .M10_yobi7
            Remarks3 = .M10_yobi8
            DepartExclusive = .M10_yobi3
            Departoperation = .M10_yobi2
            Updateterminal = .M10_updateterminal
            w_Split = .M10_yobi4
            w_Room = .M10_yobi5
        End With
        Return "OK"
    End Function

    ''' <summary>
    ''' DepartCode は フロアコード(タブのTag)＋2文字。yobi1 がそのフロアの部署を部署コード順に
    ''' コンボ（部署名）とグリッドに表示し、R_DepartCode をコンボの並びで返す。DepartCode と同じ部署を選択する。
    ''' グリッド列: 0 部課ロック 1 部課コード 2 部課名 3 (yobi2) 4 図面名称 5 予備1 6 参照のみ(yobi3) 7 操作場所
    ''' </summary>
    Public Sub Cmb_DepartSet(Cmb_Dep As ComboBox, Dep_GridView As DataGridView, ByRef R_DepartCode() As String,
                             DepartCode As String, Optional para As String = "")
        ' The floor is the code minus its last two characters, e.g. "0105" gives "01". A code of
        ' two characters or fewer gives "", which matches departments whose yobi1 is blank.
        Dim floor As String = Trim(Left(DepartCode, Math.Max(0, Len(DepartCode) - 2)))
        DepartSelect(10)
        ' Take(Depart_Cnt + 1) drops the blank placeholder when nothing was found, so no
        ' departments yield an empty R_DepartCode, combo and grid.
        Dim rows = Back_Depart.Take(Depart_Cnt + 1).Where(Function(r) Trim(r.M10_yobi1) = floor).ToArray()
        ReDim R_DepartCode(rows.Length - 1)
        Cmb_Dep.Items.Clear()
        Dep_GridView.Rows.Clear()
        ' Columns and headers are set only when the grid has fewer than 8 columns; existing
        ' columns keep their headers.
        If Dep_GridView.ColumnCount < 8 Then
            Dep_GridView.ColumnCount = 8
            Dim ttl() As String = {"部課ロック", "部課コード", "部課名", "", "図面名称", "予備1", "参照のみ", "操作場所"}
            For c = 0 To 7
                Dep_GridView.Columns(c).HeaderText = ttl(c)
            Next
        End If
        For i = 0 To rows.Length - 1
            With rows(i)
                R_DepartCode(i) = .M10_DepartCode
                Cmb_Dep.Items.Add(.M10_DepartName)
                ' The order of these values must follow the column list above; index 3 shows yobi2
                ' under a blank header.
                Dep_GridView.Rows.Add(.M10_DepartLock, .M10_DepartCode, .M10_DepartName, .M10_yobi2,
                                      .M10_DiagramAddress, .M10_yobi1, .M10_yobi3, .M10_updateterminal)
            End With
        Next
        ' Combo index i and R_DepartCode(i) refer to the same department. IndexOf gives -1 when
        ' DepartCode is not on this floor, which leaves the combo with no selection.
        Cmb_Dep.SelectedIndex = Array.IndexOf(R_DepartCode, DepartCode)
    End Sub

    ''' <summary>部署 "0000" の yobi2 を 1 進めて8桁の配置コードを返す。採番できない場合は ""。</summary>
    Public Function GetNewArrangeCode() As String
        Dim code As String = ""
        Dim rs As New ADODB.Recordset
        If OpenForUpdate(cnn, rs, "SELECT yobi2 FROM " & Table & " WHERE departcode = '0000'") = "OK" Then
            ' yobi2 is read as a number, incremented and zero-padded: "00000041" gives "00000042"
            ' and an empty value gives "00000001".
            code = Format(Val(FieldText(rs.Fields("yobi2").Value)) + 1, "00000000")
            ' The read recordset is closed before the UPDATE runs on the same connection. If the
            ' update reports NG, the new code is discarded and "" is returned.
            rs.Close()
            If Exec("UPDATE " & Table & " SET yobi2 = ? WHERE departcode = '0000'", {code}, cnn) = "NG" Then code = ""
            ' A separate ClassDB instance closes the connection that OpenForUpdate put into cnn.
            Call New ClassDB().DB_Disconnect(cnn)
        End If
        Return code
    End Function

    ''' <summary>更新する1件を lobjrs に開く。</summary>
    Public Function DepartUpdate_Open(DepartCode As String, lobjrs As ADODB.Recordset) As String
        ' The connection is kept in the field cnn, which DepartUpdate then uses, so the two calls
        ' must be paired on the same instance.
        Return OpenForUpdate(cnn, lobjrs, "SELECT * FROM " & Table & " WHERE departcode = ?", DepartCode)
    End Function

    ''' <summary>DepartUpdate_Open で開いた行を Data_Depart の全項目で更新する。</summary>
    Public Sub DepartUpdate(Data_Depart As TYPE_Depart, lobjrs As ADODB.Recordset)
        UpdateOpened(cnn, lobjrs, Table, Data_Depart, 0, "departcode")
    End Sub

    Public Function DepartDelete(DepartCode As String) As String
        ' Removes the row outright, whatever its delflg.
        Return Exec("DELETE FROM " & Table & " WHERE departcode = ?", {DepartCode})
    End Function

End Class
