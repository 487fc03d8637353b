Imports DevClassLib

''' <summary>ClassExcel's jobs through the Excel stand-in, on rows put in a fresh database; the files it writes are read back.</summary>
Public Class ExcelTests
    Implements IDisposable

    ''' <summary>
    ''' Dispose puts ClassDB.DBFile back to the value read here, since the fresh database that New
    ''' sets up may change it.
    ''' </summary>
    Private ReadOnly _db As String = ClassDB.DBFile
    Private ReadOnly Xsl As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Xsl")

    Public Sub New()
        ' Every test starts from an empty database, so only the rows it inserts through Sql are
        ' seen.
        DataAccessTests.FreshDb()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ClassDB.DBFile = _db
        ' 成功時に利用者へ残される Excel の画面を閉じる
        For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Text.EndsWith(" - Excel")).ToList()
            f.Close()
        Next
    End Sub

    Private Sub Sql(ParamArray lines() As String)
        Dim cnn As ADODB.Connection = Nothing
        Dim db As New ClassDB
        ' All statements run on one connection, which is closed after the last one. An empty lines
        ' array only opens and closes it.
        db.DB_Connect(cnn, "", "")
        For Each s In lines
            cnn.Execute(s)
        Next
        db.DB_Disconnect(cnn)
    End Sub

    ' スタンドインが印刷（プレビュー）したシートの行
    Private Function Printed(book As String) As String()
        ' Each printed sheet is written as tab-separated lines to "<book>.txt" in the temp folder.
        ' A "#sheet, range, print area" header line comes first, then one line per row: the row
        ' number, then its cell values.
        Return File.ReadAllLines(Path.Combine(Path.GetTempPath(), book & ".txt"))
    End Function

    Private Function Grid(headers() As String, ParamArray rows()() As String) As DataGridView
        ' With AllowUserToAddRows off, the grid has no trailing new row, so its row count equals
        ' the rows passed in.
        Dim g As New DataGridView With {.AllowUserToAddRows = False}
        For Each h In headers
            g.Columns.Add(h, h)
        Next
        For Each r In rows
            ' Each string array fills one row's cells, column by column in header order.
            g.Rows.Add(r)
        Next
        Return g
    End Function

    <Fact>
    Public Sub Excel_LabelPrint_PreviewsTheDeviceValuesAtTheConfiguredCells()
        ' 3・4 は行だけ・列だけの設定で、どこにも書かない
        Sql("INSERT INTO M01_DevArrange (ArrangeCode, DepartCode, DeviceCode, DeviceName, delflg) VALUES ('A0001', 'D1', 'PC-001', '受付PC', '0')",
            "INSERT INTO M90_Config (configname, number, value, yobi45, yobi46) VALUES ('DevArrangeName', 0, 'DeviceCode', '3', '2')",
            "INSERT INTO M90_Config (configname, number, value, yobi45, yobi46) VALUES ('DevArrangeName', 1, 'DeviceName', '4', '2')",
            "INSERT INTO M90_Config (configname, number, value, yobi45, yobi46) VALUES ('DevArrangeName', 2, 'remarks', '', '')",
            "INSERT INTO M90_Config (configname, number, value, yobi45, yobi46) VALUES ('DevArrangeName', 3, 'DeviceCode', '7', '')",
            "INSERT INTO M90_Config (configname, number, value, yobi45, yobi46) VALUES ('DevArrangeName', 4, 'DeviceName', '', '2')")
        Dim dev As New ClassDevArrange
        dev.KeyD_DevArrange.M01_ArrangeCode = "A0001"
        ' DeviceSelect loads the device row for ArrangeCode A0001 into Back_DevArrange. Element 0
        ' is what the label print reads.
        Assert.Equal("OK", dev.DeviceSelect(13, dev.KeyD_DevArrange, "", 0, 0, 0, 0, ""))
        ' The dump from any earlier run is deleted, so the file read below comes from this print.
        File.Delete(Path.Combine(Path.GetTempPath(), "端末ラベル.xlsx.txt"))

        Using closer As New DialogCloser()
            Assert.Equal("OK", New ClassExcel().Excel_LabelPrint("", dev.Back_DevArrange(0)))
            Assert.Single(closer.Texts)   ' プレビュー画面
        End Using
        Dim p = Printed("端末ラベル.xlsx")
        ' Config rows 0 and 1 give row 3 col 2 and row 4 col 2, so "PC-001" and "受付PC" land beside
        ' the template's labels. Row 2 has no cell, and rows 3 and 4 have only one coordinate, so
        ' nothing reaches row 7 and the range stays A1:B6.
        Assert.Equal({"#端末ラベル" & vbTab & "A1:B6" & vbTab & "$A$1:$B$6", "1" & vbTab & "端末ラベル", "2" & vbTab & "配置コード",
                      "3" & vbTab & "端末CD" & vbTab & "PC-001", "4" & vbTab & "端末名" & vbTab & "受付PC", "5" & vbTab & "資産番号", "6" & vbTab & "備考"}, p)
    End Sub

    <Fact>
    Public Sub MissingTemplate_StopsBeforeExcelWithNG()
        Dim label As String = Path.Combine(Xsl, "端末ラベル.xlsx")
        ' The template is moved aside and put back in Finally, so a failing assert still leaves it
        ' in place for other tests.
        File.Move(label, label & ".away")
        Try
            Using closer As New DialogCloser()
                ' With no template, the call returns NG and shows one message that names the
                ' missing file.
                Assert.Equal("NG", New ClassExcel().Excel_LabelPrint("", New ClassDevArrange().Back_DevArrange(0)))
                Assert.Contains("端末ラベル.xlsx", closer.Texts.Single())
            End Using
        Finally
            File.Move(label & ".away", label)
        End Try
    End Sub

    <Fact>
    Public Sub Excel_Print_FacilityAssetsCnt_SavesTheGridWithTitleNumbersAndTrimmedSheet()
        Dim g = Grid({"種別", "台数", "金額"}, {"PC", "3", "150000"}, {"プリンタ", "1", "30000"})
        Dim saved As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "XslOut", "資産管理集計表＜PC＞.xlsx")
        Dim stok As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "XslOut", "棚卸詳細表-01.xlsx")
        ' Outputs left by an earlier run are deleted, so the files read below come from this run.
        File.Delete(saved)
        File.Delete(stok)
        Using closer As New DialogCloser(DialogResult.OK)
            ' 保存ダイアログでは「Save」を押す
            closer.Before = Sub(f) f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Save")?.PerformClick()
            ' FacilityAssets.2.vb の Pf_Cnt と同じ引数
            Assert.Equal("OK", New ClassExcel().Excel_Print("FacilityAssetsCnt", "XslPath", "MS Gothic", 9, "", "", g, 2, 1, "", "1", 0, 0, 0, Nothing, 0, "", "＜PC＞", 0, 0, 1, 1, Nothing))
            ' 資産管理詳細も一覧を書く
            Assert.Equal("OK", New ClassExcel().Excel_Print("FacilityAssetsMeisai", "XslPath", "MS Gothic", 9, "", "", g, 2))
            ' Only the "OK" status of the detail list is checked. Its output is removed straight
            ' away.
            File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "XslOut", "資産管理詳細一覧1.xlsx"))
            ' DevArrangeAllList2.vb の Pf_Excel と同じ引数で、テンプレートの範囲（100行目）を越える99行
            Assert.Equal("OK", New ClassExcel().Excel_Print("StokMeisai", "XslPath", "MS Gothic", 9, "01", "01", Grid({"資産番号"}, Enumerable.Range(1, 99).Select(Function(i) {"S-" & i}).ToArray()), 2))
        End Using
        ' The passed suffix "＜PC＞" is wrapped again in ＜＞ in both sheet name and title. Column A
        ' gets a № header and running numbers 1 and 2. The range A1:D4 covers the title row, the
        ' header row and two data rows, and no print area follows the tab.
        Assert.Equal({"#資産管理集計表＜＜PC＞＞" & vbTab & "A1:D4" & vbTab, "1" & vbTab & "資産管理集計表＜＜PC＞＞",
                      "2" & vbTab & "№" & vbTab & "種別" & vbTab & "台数" & vbTab & "金額",
                      "3" & vbTab & "1" & vbTab & "PC" & vbTab & "3" & vbTab & "150000",
                      "4" & vbTab & "2" & vbTab & "プリンタ" & vbTab & "1" & vbTab & "30000"}, File.ReadAllLines(saved))
        File.Delete(saved)
        ' 棚卸詳細表は最後の行も残る
        Assert.Equal("101" & vbTab & "99" & vbTab & "S-99", File.ReadAllLines(stok).Last())
        File.Delete(stok)
    End Sub

    <Fact>
    Public Sub Excel_UsageGuidePrint_LaysOutTheIconsOfADeviceTwoToARow()
        ' Three icons, all with devicechange 1 and yobi1 1, to be laid out on the guide sheet.
        Sql("INSERT INTO M90_Config (configname, number, value, remarks, devicechange, yobi1, yobi3) VALUES ('DevIcon', 1, 'PC', 'パソコン', '1', '1', 'PC')",
            "INSERT INTO M90_Config (configname, number, value, remarks, devicechange, yobi1, yobi3) VALUES ('DevIcon', 2, 'PR', 'プリンタ', '1', '1', 'PR')",
            "INSERT INTO M90_Config (configname, number, value, remarks, devicechange, yobi1, yobi3) VALUES ('DevIcon', 3, 'HUB', 'ハブ', '1', '1', 'HUB')")
        Using New DialogCloser(DialogResult.OK)
            Assert.Equal("OK", New ClassExcel().Excel_UsageGuidePrint("1", "0"))
        End Using
        ' Each row holds two icons. The first has its name in B and code in C. The second has its
        ' name in G and code in H. The third icon starts row 2. A1:J36 is one page of 36 rows.
        Assert.Equal({"#凡例 (2)" & vbTab & "A1:J36" & vbTab, "1" & vbTab & vbTab & "パソコン" & vbTab & "PC" & vbTab & vbTab & vbTab & vbTab & "プリンタ" & vbTab & "PR",
                      "2" & vbTab & vbTab & "ハブ" & vbTab & "HUB"}, Printed("アイコン凡例.xlsx"))
        ' 75個：1ページ（36行）に72個、73個目からは2ページ目の始め（37行目）から
        Sql(Enumerable.Range(4, 72).Select(Function(i) "INSERT INTO M90_Config (configname, number, value, remarks, devicechange, yobi1, yobi3) VALUES ('DevIcon', " & i & ", 'I" & i & "', 'アイコン" & i & "', '1', '1', 'I" & i & "')").ToArray())
        Using New DialogCloser(DialogResult.OK)
            Assert.Equal("OK", New ClassExcel().Excel_UsageGuidePrint("1", "0"))
        End Using
        ' Skip(37) passes the header line and the 36 rows of page 1, which hold 72 icons (36 rows
        ' × 2). Row 37 holds icons 73 and 74, and row 38 holds icon 75.
        Assert.Equal({"37" & vbTab & vbTab & "アイコン73" & vbTab & "I73" & vbTab & vbTab & vbTab & vbTab & "アイコン74" & vbTab & "I74", "38" & vbTab & vbTab & "アイコン75" & vbTab & "I75"},
                     Printed("アイコン凡例.xlsx").Skip(37))
    End Sub

    <Fact>
    Public Sub FacilityAssets_Excel_Print_WritesTitleHeadersAndNumberedRowsOnThePassedSheet()
        ' CreateObject late-binds Excel.Application. The test opens the template itself and hands
        ' the application and sheet to the method, which writes onto that sheet.
        Dim xl As Object = CreateObject("Excel.Application")
        Dim book As Object = xl.Workbooks.Open(Path.Combine(Xsl, "資産管理一覧表.xlsx"))
        Dim sheet As Object = book.Sheets(1)
        Dim g = Grid({"資産番号", "数量", "金額"}, {"S-1", "2", "1200"}, {"S-2", "", "800"})
        Assert.Equal("OK", New ClassExcel().FacilityAssets_Excel_Print("MS Gothic", 9, g, 2, "資産管理集計表＜PC＞", xl, sheet))
        Dim saved As String = Path.GetTempFileName()
        ' SaveAs writes the same tab-separated dump that is read back below.
        book.SaveAs(saved)
        ' The empty quantity of S-2 stays an empty cell between two tabs.
        Assert.Equal({"#Sheet1" & vbTab & "A1:D4" & vbTab, "1" & vbTab & "資産管理集計表＜PC＞", "2" & vbTab & "№" & vbTab & "資産番号" & vbTab & "数量" & vbTab & "金額",
                      "3" & vbTab & "1" & vbTab & "S-1" & vbTab & "2" & vbTab & "1200", "4" & vbTab & "2" & vbTab & "S-2" & vbTab & vbTab & "800"}, File.ReadAllLines(saved))
        File.Delete(saved)
    End Sub

    <Fact>
    Public Sub Get_SheetName_ListsTheSheetsFromOne_AndNGForAMissingFile()
        Dim names() As String = Nothing
        Assert.Equal("OK", New ClassExcel().Get_SheetName(Path.Combine(Xsl, "一覧表スクエア.xlsx"), 0, names))
        ' Names are stored from index 1, so element 0 stays Nothing. This template has two sheets.
        Assert.Equal({Nothing, "図面", "一覧"}, names)
        ' A missing workbook gives NG.
        Assert.Equal("NG", New ClassExcel().Get_SheetName(Path.Combine(Xsl, "無い.xlsx"), 0, names))
    End Sub
End Class
