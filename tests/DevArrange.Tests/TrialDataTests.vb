Imports System.Diagnostics
Imports DevArrangeExec
Imports DevClassLib
Imports S = DevArrange.Tests.StartTests

''' <summary>
''' 試用版のデータベース（Data\schema の全ファイル、見本の行 M99_TrialData.sql も入る）と、見本の行が無いときの画面。
''' 画面はメニュー（MainProc.Main）から開く。
''' </summary>
Public Class TrialDataTests

    ''' <summary>ClassDB を新しいファイルに向ける。初回の接続で Data\schema の全ファイルから作られる（利用者の試用版と同じ）。</summary>
    Public Shared Function TrialDb() As String
        ' The hyphen-free GUID makes each call a separate file, so no two tests share trial data.
        ClassDB.DBFile = Path.Combine(Path.GetTempPath(), "devarrange_" & Guid.NewGuid().ToString("N") & ".db")
        Return ClassDB.DBFile
    End Function

    ' 端末配置を開いて部署を出す
    Private Shared Function ShowDepartment(wCode As String, wName As String) As DevArrangeExec.DevArrange
        ' The closer covers only the messages shown while the arrangement screen opens.
        ' Diagram_Dsp then draws the given department directly, without picking it on screen.
        Using New DialogCloser(DialogResult.OK)
            cMenu.Pf_DevArrange.PerformClick()
        End Using
        cDevArrange.Diagram_Dsp(wCode, wName, "")
        Return cDevArrange
    End Function

    ' 端末の種類が1つも無いデータベースでも資産管理は（空で）開く
    <Fact>
    Public Sub FacilityAssets_OpensEmpty_WithNoDeviceType()
        ' FreshDb is used instead of TrialDb, so the sample rows are absent, and RunMain drives
        ' the screens from the menu.
        DataAccessTests.FreshDb()
        S.RunMain(Sub()
                      Using New DialogCloser(DialogResult.OK)
                          cMenu.Pf_FacilityAssets.PerformClick()
                      End Using
                      Assert.True(cFacilityAsset.Visible)
                      ' Both counts are zero: no tabs and no grid rows.
                      Assert.Equal({0, 0}, {cFacilityAsset.TabControl.TabCount, cFacilityAsset.MeisaiGridView.Rows.Count})
                  End Sub)
    End Sub

    ' 試用版：アイコンの右クリック → ラベル印刷 で、端末ラベルの B 列に配置コード・端末CD・端末名・資産番号が入る
    <Fact>
    Public Sub LabelPrint_OnTheTrialDatabase_WritesTheDeviceValues()
        TrialDb()
        S.Exec("INSERT INTO M01_DevArrange (ArrangeCode, DepartCode, RoomCode, DeviceChange, DeviceCode, DeviceType, DeviceName, IconTop, IconTopHig, IconLeft, IconLeftWid, other, assetno, delflg, serialno) " &
               "VALUES ('00000001', '0101', '', '1', '0003', 'PC', '受付のパソコン', 200, 232, 300, 332, '00000001|LightBlue|Black|10|||PC||200|300|32|PC|パソコン|32|0000|0099||||', 'AS-1', '0', 0)")
        ' The output is deleted first, so the read below sees only what this run wrote.
        Dim wOut As String = Path.Combine(Path.GetTempPath(), "端末ラベル.xlsx.txt")
        File.Delete(wOut)
        S.RunMain(Sub()
                      Dim wDev = ShowDepartment("0101", "総務課")
                      ' False limits Find to the form's direct children.
                      Dim wIcon As Control = wDev.Controls.Find("PictureBox3", False)(0)
                      S.Raise(wIcon, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
                      Using New DialogCloser(DialogResult.OK)
                          S.Raise(wDev.ContextMenuStrip1, "OnItemClicked", New ToolStripItemClickedEventArgs(wDev.印刷ToolStripMenuItem))
                      End Using
                  End Sub)
        ' The first two lines are skipped, and each of the next four holds a row number, a label
        ' and a value separated by tabs. The values match the inserted row: code 00000001, device
        ' 0003, its name and asset AS-1.
        Assert.Equal({"2" & vbTab & "配置コード" & vbTab & "00000001", "3" & vbTab & "端末CD" & vbTab & "0003",
                      "4" & vbTab & "端末名" & vbTab & "受付のパソコン", "5" & vbTab & "資産番号" & vbTab & "AS-1"}, File.ReadAllLines(wOut).Skip(2).Take(4))
    End Sub

    ' 使用期限の過ぎた試用版：起動したところで断られ、メニューのほかの画面（棚卸管理）は使えない（別のプロセスで起動する）
    <Fact>
    Public Sub ExpiredTrial_IsRefusedAtTheStart_BeforeAnyMenuScreen()
        Dim wDb As String = DataAccessTests.FreshDb()
        ' The DepartInfo config row is given a use-by value that has already passed.
        S.Exec("UPDATE M90_Config SET yobi4 = '2000/01/31', yobi6 = '2000/01/01' WHERE configname = 'DepartInfo'")
        Dim wBin As String = AppDomain.CurrentDomain.BaseDirectory
        ' The script host is copied next to the test binaries, which is the child process's
        ' working directory.
        File.Copy("/usr/lib/mono/4.5/csharp.exe", Path.Combine(wBin, "csharp.exe"), True)
        Dim wStart As New ProcessStartInfo("mono", "csharp.exe ExpiredStart.csx") With {.WorkingDirectory = wBin, .UseShellExecute = False, .RedirectStandardOutput = True}
        ' Environment variables give the script the database path and the name of the menu button
        ' to press.
        wStart.EnvironmentVariables("DEVARRANGE_DB") = wDb
        wStart.EnvironmentVariables("DEVARRANGE_BUTTON") = "Pf_DevStokDialogPreview"
        Using p As Process = Process.Start(wStart)
            ' Standard output is read to the end before waiting, so a full pipe cannot stall the
            ' child. The wait is capped at 60 seconds.
            Dim wOut As String = p.StandardOutput.ReadToEnd()
            Assert.True(p.WaitForExit(60000))
            Assert.Contains("このデータベース(試用版)は、使用期限（2000/01/31）が過ぎています。", wOut)
            ' The missing OPENED marker shows that the button's screen never opened after the
            ' refusal.
            Assert.DoesNotContain("OPENED", wOut)
        End Using
    End Sub

    ' 部署変更で略称を入れると、棚卸集計表にその部署の行が出て台数・資産数・棚卸数が数えられる
    <Fact>
    Public Sub ShortName_SetInDepartmentSettings_GivesTheDepartmentItsRowInTheStockTotals()
        DataAccessTests.FreshDb()
        S.Exec("INSERT INTO M10_Depart (delflg, DepartCode, DepartName, yobi1) VALUES ('0', '0101', '総務課', '01')")
        S.Exec("INSERT INTO M90_Config (configname, number, value, remarks, devicechange, yobi1, yobi3) VALUES ('DevIcon', 1, 'PC', 'パソコン', '1', '1', 'PC')")
        For i As Integer = 1 To 3
            ' Three PC devices are added to 0101. Assets AS1 and AS2 go on the first two and the
            ' third has none, and only the first has yobi5 '*'. That gives 3 devices, 2 assets and
            ' 1 checked.
            S.Exec("INSERT INTO M01_DevArrange (ArrangeCode, DepartCode, DeviceChange, DeviceCode, DeviceType, assetno, delflg, yobi5) VALUES ('0000000" & i & "', '0101', '1', '000" & i & "', 'PC', '" & If(i < 3, "AS" & i, "") & "', '0', '" & If(i = 1, "*", "") & "')")
        Next
        S.RunMain(Sub()
                      Dim wDev = ShowDepartment("0101", "総務課")
                      MaintenanceTests.OnDialog(Of RoomDialog)(Sub() S.Raise(wDev.ContextMenuStrip3, "OnItemClicked", New ToolStripItemClickedEventArgs(wDev.部署保守)),
                                              Sub(f)
                                                  ' The row labelled 略称 gets 総務 only if it is present,
                                                  ' and OK saves it either way.
                                                  Dim wShort = f.DataGridView1.Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(r) CStr(r.Cells(0).Value) = "略称")
                                                  If wShort IsNot Nothing Then wShort.Cells(1).Value = "総務"
                                                  f.BtnOK.PerformClick()
                                              End Sub)
                      Using New DialogCloser(DialogResult.OK)
                          cMenu.Pf_DevStokTotal.PerformClick()
                      End Using
                      ' The department row is found by its short name. If that name were not
                      ' saved, Single would find no row and throw.
                      Dim wRow As DataGridViewRow = cDevStokTotal.DepGridView.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(1).Value) = "総務")
                      Assert.Equal({"3", "2", "1"}, Enumerable.Range(2, 3).Select(Function(i) Trim(CStr(wRow.Cells(i).Value))).ToArray)
                  End Sub)
    End Sub

    ' 試用版：点検登録の点検区分は一覧から選ぶ
    <Fact>
    Public Sub MeVerify_OnTheTrialDatabase_OffersTheDivisions()
        TrialDb()
        S.RunMain(Sub()
                      cMenu.Pf_MeVerify.PerformClick()
                      ' The trial database lists exactly these three divisions, in this order.
                      Assert.Equal({"定期点検", "臨時点検", "故障対応"}, cMenu.cMeVerify.CmbVerifyDiv.Items.Cast(Of String))
                  End Sub)
    End Sub

    ' 試用版：部署のルームが図面に出て、ルーム変更（ルームのラベルの右クリック）で名前を変えられる
    <Fact>
    Public Sub RoomRename_OnTheTrialDatabase_RenamesTheDepartmentsRoom()
        TrialDb()
        S.RunMain(Sub()
                      Dim wDev = ShowDepartment("0102", "医事課")
                      Dim wRoom As Control = wDev.Controls.Find("Label_Room2", False)(0)
                      ' The room label shows F02 followed by the room name.
                      Assert.Equal("F02診察室", wRoom.Text)
                      S.Raise(wRoom, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
                      MaintenanceTests.OnDialog(Of RoomDialog)(Sub() S.Raise(wDev.ContextMenuStrip2, "OnItemClicked", New ToolStripItemClickedEventArgs(wDev.ルーム保守ToolStripMenuItem)),
                                              Sub(f)
                                                  ' Column 1 of row 1 holds the room name that is
                                                  ' edited here.
                                                  f.DataGridView1(1, 1).Value = "処置室"
                                                  f.BtnOK.PerformClick()
                                              End Sub)
                      ' ラベルは保存した行を読み直して出る
                      Assert.Equal("F02処置室", wRoom.Text)
                  End Sub)
    End Sub
End Class
