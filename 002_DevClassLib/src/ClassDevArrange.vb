''' <summary>
''' 端末配置マスタ(M01_DevArrange)。Device_Cnt は最終Index（該当なしは -1）、GetRecordCount は件数。
''' delflg "0" が有効、"9" が削除済（復活可）。yobi3 は配置した図面名（分割図面）。
''' </summary>
Public Class ClassDevArrange

    Public Structure Type_DevArrange
        Public M01_ArrangeCode As String
        Public M01_DepartCode As String
        Public M01_RoomCode As String
        Public M01_DeviceChange As String
        Public M01_DeviceCode As String
        Public M01_DeviceType As String
        Public M01_DeviceSubtype As String
        Public M01_DeviceName As String
        Public M01_IconTop As Integer
        Public M01_IconTopHig As Integer
        Public M01_IconLeft As Integer
        Public M01_IconLeftWid As Integer
        Public M01_SplitIconTop As Integer
        Public M01_SplitIconLeft As Integer
        Public M01_other As String
        Public M01_remarks As String
        Public M01_Assetno As String
        Public M01_serialno As Long
        Public M01_MacAddress As String
        Public M01_mountingdate As String
        Public M01_supplement As String
        Public M01_delflg As String
        Public M01_yobi() As String         '0～99
        Public M01_adddate As String
        Public M01_addid As String
        Public M01_addterminal As String
        Public M01_updatedate As String
        Public M01_updateid As String
        Public M01_updateterminal As String
    End Structure

    Public Class DevArrangeClassData
        ' PF12: 図面全体のアイコン（DevArrangeFloorPreview、モード272 と同じ呼出し方）
        Public Enum FncCode
            ''' <summary>
            ''' The value equals DeviceSelect mode 272, so the code can be passed directly as the
            ''' mode.
            ''' </summary>
            PF12 = 272
        End Enum
    End Class

    ''' <summary>
    ''' Passed to NewRec and Query for every record this class creates or reads.
    ''' </summary>
    Private Const Yobi_Max As Integer = 99

    Public KeyD_DevArrange As Type_DevArrange
    ''' <summary>
    ''' One blank record and Device_Cnt = -1 keep index 0 readable before the first select.
    ''' </summary>
    Public Back_DevArrange() As Type_DevArrange = {NewRec(Of Type_DevArrange)(Yobi_Max)}
    Public Device_Cnt As Integer = -1

    ''' <summary>
    ''' 有効行(delflg='0')から、DeviceChange が空白でなければその配置区分のみ。
    ''' 13: 配置コードの1件 / 14: 部署の全アイコン（DevArrange）
    ''' 20, 202: 部署＋ルームの全アイコン（配置区分を問わない）/ 201: 同、KeyD の配置区分のみ（DevArrange）
    ''' 27: 部署の、図面 SplitName 上で x1～x2, y1～y2 内のアイコン（自部署小ラベル）
    ''' 271: 部署以外の、図面 SplitName 上のアイコン（他部署小ラベル、部署順）
    ''' 272: 図面 SplitName 上の全アイコン（Floor系画面、行位置がアイコン番号なので順序固定）
    ''' 28: 部署＋端末種別（空き端末コードの採番）/ 35: 端末種別（雛形、配置コード順）
    ''' 351: 部署＋種別＋サブ種別、端末コードの降順（次の端末コード）
    ''' 331: 資産番号 / 332: 資産番号（削除済も含む、331 が無い場合）（DevStokFloorPreview）
    ''' その他の順序は部署コード、端末コード、配置コード。
    ''' </summary>
    Public Function DeviceSelect(mode As Integer, KeyD As Type_DevArrange, Optional DeviceChange As String = "",
                                 Optional x1 As Integer = 0, Optional x2 As Integer = 0, Optional y1 As Integer = 0, Optional y2 As Integer = 0,
                                 Optional SplitName As String = "") As String
        ' Mode 332 drops the delflg filter and uses "1 = 1" so the later " AND" clauses still
        ' join; every other mode sees only delflg '0'.
        Dim where As String = If(mode = 332, "1 = 1", "delflg = '0'")
        Dim prm As New List(Of Object)
        ' This order applies to every mode except 35 and 351.
        Dim order As String = "departcode, devicecode, arrangecode"
        Select Case mode
            Case 13
                where &= " AND arrangecode = ?"
                prm.Add(KeyD.M01_ArrangeCode)
            Case 14, 27
                where &= " AND departcode = ?"
                prm.Add(KeyD.M01_DepartCode)
                If mode = 27 Then
                    where &= " AND yobi3 = ? AND SplitIconLeft BETWEEN ? AND ? AND SplitIconTop BETWEEN ? AND ?"
                    ' BETWEEN includes both ends. x limits SplitIconLeft and y limits
                    ' SplitIconTop, and x1 greater than x2 matches nothing. The values must follow
                    ' the markers: SplitName, x1, x2, y1, y2.
                    prm.AddRange({SplitName, x1, x2, y1, y2})
                End If
            ' 20 and 202 run the same query. 201 adds the KeyD devicechange, and Run can add the
            ' DeviceChange argument as a further devicechange filter.
            Case 20, 201, 202
                where &= " AND departcode = ? AND roomcode = ?"
                prm.AddRange({KeyD.M01_DepartCode, KeyD.M01_RoomCode})
                If mode = 201 Then
                    where &= " AND devicechange = ?"
                    prm.Add(KeyD.M01_DeviceChange)
                End If
            Case 271
                where &= " AND departcode <> ? AND yobi3 = ?"
                ' The key department is excluded, leaving the other departments' icons on the same
                ' drawing.
                prm.AddRange({KeyD.M01_DepartCode, SplitName})
            Case 272
                where &= " AND yobi3 = ?"
                prm.Add(SplitName)
            Case 28
                where &= " AND departcode = ? AND devicetype = ?"
                prm.AddRange({KeyD.M01_DepartCode, KeyD.M01_DeviceType})
            Case 331, 332
                where &= " AND assetno = ?"
                prm.Add(KeyD.M01_Assetno)
            Case 35
                where &= " AND devicetype = ?"
                prm.Add(KeyD.M01_DeviceType)
                order = "arrangecode"
            Case 351
                where &= " AND departcode = ? AND devicetype = ? AND devicesubtype = ?"
                prm.AddRange({KeyD.M01_DepartCode, KeyD.M01_DeviceType, KeyD.M01_DeviceSubtype})
                order = "devicecode DESC, arrangecode"
        End Select
        ' Modes not listed keep only the delflg and DeviceChange filters, so an unknown mode
        ' returns every valid row.
        Return Run(where, prm, DeviceChange, order)
    End Function

    ''' <summary>
    ''' 102: 有効行全件（KeyD の部署コードが空白でなければその部署）、DeviceChange の配置区分のみ（DevStokTotal）。
    ''' </summary>
    Public Function DeviceGetRows(mode As Integer, KeyD As Type_DevArrange, Optional DeviceChange As String = "") As String
        Dim prm As New List(Of Object)
        Dim where As String = "delflg = '0'"
        ' A department code that is blank after trimming widens the read to all departments.
        If Trim(KeyD.M01_DepartCode) <> "" Then
            where &= " AND departcode = ?"
            prm.Add(KeyD.M01_DepartCode)
        End If
        Return Run(where, prm, DeviceChange, "departcode, devicecode, arrangecode")
    End Function

    Private Function Run(where As String, prm As List(Of Object), DeviceChange As String, order As String) As String
        ' This filter is appended after the mode's own markers, so its value goes last into prm,
        ' matching the position of its ?.
        If Trim(DeviceChange) <> "" Then
            where &= " AND devicechange = ?"
            prm.Add(DeviceChange)
        End If
        Dim rows = Query(Of Type_DevArrange)("SELECT * FROM M01_DevArrange WHERE " & where & " ORDER BY " & order, prm, Yobi_Max, 0)
        Device_Cnt = rows.Length - 1
        ' On no rows Device_Cnt is -1 and one blank record keeps index 0 readable.
        Back_DevArrange = If(rows.Length > 0, rows, {NewRec(Of Type_DevArrange)(Yobi_Max)})
        Return If(Device_Cnt = -1, "NG", "OK")
    End Function

    Public Function GetDevice_Cnt() As Integer
        Return Device_Cnt
    End Function

    Public Function GetRecordCount() As Integer
        ' Gives 0 when the last select found nothing, since Device_Cnt is then -1.
        Return Device_Cnt + 1
    End Function

    Public Function Get_Back_DevArrange(i As Integer) As Type_DevArrange
        Return Back_DevArrange(i)
    End Function

    ''' <summary>1件登録する。失敗は例外で返す。</summary>
    Public Sub DeviceInsert(rec As Type_DevArrange)
        Insert("M01_DevArrange", rec, 0)
    End Sub

    ''' <summary>部署の端末配置を削除済も含めて全件削除する。</summary>
    Public Function DepartDeviceDelete(DepartCode As String) As String
        Return Exec("DELETE FROM M01_DevArrange WHERE departcode = ?", {DepartCode})
    End Function

    ''' <summary>項目名（"M01_" は省略可、yobi は "yobi15" の形、大文字小文字を問わない）の値。無い項目は ""。</summary>
    Public Function DataGridView_DataGet(FieldName As String, rec As Type_DevArrange) As String
        Dim col As String = Trim(FieldName)
        ' The prefix is removed ignoring case, so "m01_DeviceName" and "DeviceName" name the same
        ' column.
        If col.StartsWith("M01_", StringComparison.OrdinalIgnoreCase) Then col = col.Substring(4)
        For Each c In Columns(rec, 0)
            ' The first column whose key matches, ignoring case, wins, and FieldText turns its
            ' value into text.
            If String.Equals(c.Key, col, StringComparison.OrdinalIgnoreCase) Then Return FieldText(c.Value)
        Next
        Return ""
    End Function

    ''' <summary>0～Cnt の配置を、DataGridView_DataGet と同じ項目名（"M01_" なし）の列の表にする。</summary>
    Public Function DataTable_Create(wDevArrange() As Type_DevArrange, Cnt As Integer) As DataTable
        Dim dt As New DataTable
        ' Headers come from a blank record, so the table has its columns even when Cnt is -1 and
        ' no rows are added.
        For Each c In Columns(NewRec(Of Type_DevArrange)(Yobi_Max), 0)
            dt.Columns.Add(c.Key)
        Next
        For i = 0 To Cnt
            ' Each row lists that record's Columns as text, placed by position under the headers.
            ' wDevArrange needs at least Cnt+1 entries.
            dt.Rows.Add(Columns(wDevArrange(i), 0).Select(Function(c) FieldText(c.Value)).ToArray())
        Next
        Return dt
    End Function

End Class
