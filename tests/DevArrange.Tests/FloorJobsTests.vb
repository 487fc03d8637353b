Imports System.Drawing
Imports System.Reflection
Imports DevArrangeExec
Imports DevClassLib

''' <summary>
''' フロア図面（丸・情報設定・Preview）の画面の仕事：コメント、部署囲い、アイコン切替、図面の移動、
''' 色・透過率、一覧の行のプロット、定型文、図面の選択と出力。データは FloorScreensTests.Setup のもの。
''' </summary>
Public Class FloorJobsTests

    ''' <summary>
    ''' Runs one statement on its own connection. For a SELECT it returns the first column of the
    ''' first row, or "" when there is no row. Any other statement also returns "". StartsWith is
    ''' case-sensitive, so a lowercase "select" returns "" as well.
    ''' </summary>
    Private Shared Function Sql(wSql As String) As String
        Dim cnn As ADODB.Connection = Nothing
        Dim db As New ClassDB
        db.DB_Connect(cnn, "", "")
        Dim rs As ADODB.Recordset = cnn.Execute(wSql)
        Dim w As String = If(wSql.StartsWith("SELECT") AndAlso Not rs.EOF, CStr(rs.Fields(0).Value), "")
        db.DB_Disconnect(cnn)
        Return w
    End Function

    ' コントロールのイベントを起こす（OnMouseDown, OnKeyDown など）
    Private Shared Sub Raise(c As Object, wMethod As String, args As EventArgs)
        ' Unlike the other test class, no parameter types are passed, so GetMethod throws
        ' AmbiguousMatchException if the named On* method is overloaded.
        c.GetType().GetMethod(wMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {args})
    End Sub

    Private Shared Sub Choose(menu As ContextMenuStrip, text As String)
        ' Picks the first menu item whose Text matches exactly and hands it to
        ' FloorScreensTests.ItemClick. First throws if no item matches.
        FloorScreensTests.ItemClick(menu, menu.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = text))
    End Sub

    Private Shared Function Remark(floor As PictureBox, text As String) As Label
        ' Returns Nothing when no visible Label_Remarks label carries the text; the tests use this
        ' to assert that a comment is hidden. SingleOrDefault throws if two visible labels carry
        ' the same text.
        Return floor.Controls.OfType(Of Label).SingleOrDefault(Function(l) l.Name.StartsWith("Label_Remarks") AndAlso l.Text = text AndAlso l.Visible)
    End Function

    <Fact>
    Public Sub Circle_ShowsAndEditsComments_HidesDepartmentFrames_SwitchesIconLayout_AndPansTheFloor()
        FloorScreensTests.Setup()
        ' yobi0 is pipe-separated and field 2 holds the comment shown on the label. The leading
        ' 300 and 250 must survive an edit, as the StartsWith check on the saved value shows.
        Sql("UPDATE M01_DevArrange SET yobi0 = '300|250|古い|||||||||' WHERE ArrangeCode = 'A0000002'")
        Using New DialogCloser(DialogResult.OK)
            Dim c As New DevArrangeFloorCircle("A0000002", "1", "", "", "")
            c.Show()
            ' コメントの札を右クリック → 変更 → 入力して Enter で保存
            Raise(Remark(c.PictureBox_Split, "古い"), "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
            Choose(c.ContextMenuStrip5, "アイコンコメント変更")
            Assert.Equal("古い", c.TextBox1.Text)
            c.TextBox1.Text = "新しい"
            ' Enter saves: field 2 becomes 新しい and fields 0 and 1 stay 300 and 250.
            Raise(c.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Assert.StartsWith("300|250|新しい|", Sql("SELECT yobi0 FROM M01_DevArrange WHERE ArrangeCode = 'A0000002'"))
            Assert.NotNull(Remark(c.PictureBox_Split, "新しい"))
            ' Display option index 2 hides the comment labels, even though the saved comment is
            ' unchanged.
            c.Cmb_RemarksDisp.SelectedIndex = 2
            Assert.Null(Remark(c.PictureBox_Split, "新しい"))
            ' 部署囲い非表示
            Dim depart As Func(Of Label) = Function() c.PictureBox_Split.Controls.OfType(Of Label).FirstOrDefault(Function(l) l.Text.Contains("総務課") AndAlso l.Visible)
            ' Checking Check_Depart hides the department frame label; unchecking it shows the
            ' label again.
            c.Check_Depart.Checked = True
            Assert.Null(depart())
            c.Check_Depart.Checked = False
            Assert.NotNull(depart())
            ' アイコン切替2 には端末が無い
            c.Cmb_DeviceChange.SelectedIndex = 1
            Assert.Empty(FloorScreensTests.Icons(c.PictureBox_Split).Where(Function(p) p.Visible))
            ' 左ドラッグで図面が動く
            Dim at As Point = c.PictureBox_Split.Location
            Raise(c.PictureBox_Split, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
            Raise(c.PictureBox_Split, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 30, 40, 0))
            Raise(c.PictureBox_Split, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 30, 40, 0))
            Assert.Equal(at + New Size(20, 30), c.PictureBox_Split.Location)
            c.Pf_Close.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub Plot_DropsAListRowOnAnIcon_SavesItWithThePlaceName_AndExportsTheView()
        ' Setup returns the floor image path that the plot screen is built from.
        Dim jpg As String = FloorScreensTests.Setup()
        Using closer As New DialogCloser(DialogResult.Yes)
            cDevArrangeFloorPlot = New DevArrangeFloorPlot("", "", jpg, "")
            Dim p As DevArrangeFloorPlot = cDevArrangeFloorPlot
            p.Show()
            p.pf_search.PerformClick()
            ' 一覧の1行目（AS1）を押し、出たラベルを A0000002 のアイコンの上で離す
            Dim grid As DataGridView = cDevArrangeAllListPlot.MeisaiGridView
            ' A left mouse-down on row 0 (AS1) starts a drag and shows Label_GenData.
            Raise(grid, "OnCellMouseDown", New DataGridViewCellMouseEventArgs(0, 0, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)))
            Assert.True(p.Label_GenData.Visible)
            Dim icon As PictureBox = FloorScreensTests.Icons(p.PictureBox_Split).Single(Function(i) i.Tag.ToString.StartsWith("A0000002"))
            ' Adds the panel, floor and icon offsets to convert the icon's position into form
            ' coordinates. The extra (2,2) lands the drop inside the icon rather than on its edge.
            p.Label_GenData.Location = p.Panel_Base2.Location + p.PictureBox_Split.Location + icon.Location + New Size(2, 2)
            ' Releasing over the icon enables the place combo. Enter then saves the row's asset
            ' number and the place into yobi9 and greys the source row.
            Raise(p.Label_GenData, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Assert.True(p.CmbLocation.Enabled)
            p.CmbLocation.Text = "3F東"
            Raise(p.CmbLocation, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Assert.Equal("AS1|3F東", Sql("SELECT assetno || '|' || yobi9 FROM M01_DevArrange WHERE ArrangeCode = 'A0000002'"))
            Assert.Equal(Color.LightGray, grid.Rows(0).DefaultCellStyle.BackColor)
            ' 右クリックのメニュー：表示イメージ出力は見えている範囲と図面全体を画像出力先に保存する
            Dim dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "JpegOut")
            ' Empties the output folder first, so the count of exactly 2 files, the visible range
            ' and the whole floor, is not skewed by earlier runs.
            For Each wFile In Directory.GetFiles(dir) : File.Delete(wFile) : Next
            Raise(p.PictureBox_Split, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
            Assert.True(p.ContextMenuStrip4.Visible)
            Choose(p.ContextMenuStrip4, "表示イメージ出力")
            Assert.Equal(2, Directory.GetFiles(dir).Length)
            cDevArrangeAllListPlot.Close()
            p.Pf_Close.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub Preview_PastesAndEditsTemplateComments_SetsColourAndTransparency_AndOpensTheFloorList()
        Dim jpg As String = FloorScreensTests.Setup()
        ' Adds one K04 template row, which becomes the single visible template label.
        Sql("INSERT INTO M09_Name (namedivision, namecode, linkdivision1, namename) VALUES ('K04', '01', '1', '定型文A')")
        Using closer As New DialogCloser(DialogResult.OK)
            ' 色の設定では赤の色見本を選んで OK
            closer.Before = Sub(f)
                                If Not TypeOf f Is DevArrangeExec.ColorDialog Then Return
                                Dim all As Func(Of Control, IEnumerable(Of Control)) = Nothing
                                ' The lambda calls itself through all, so all is declared as
                                ' Nothing first and assigned afterwards. It yields every nested
                                ' control, depth-first.
                                all = Function(c) c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(all(x)))
                                Raise(all(f).OfType(Of ColorChip).First(Function(c) c.Text = "Red" AndAlso c.Parent.Name = "flpColorCollection1"), "OnClick", EventArgs.Empty)
                                Raise(CType(f, DevArrangeExec.ColorDialog).Pf_OK, "OnClick", EventArgs.Empty)
                            End Sub
            Dim v As New DevArrangeFloorPreview("", "", jpg, "")
            v.Show()
            ' コメント検索：定型文を右クリックで直して Enter、左ドラッグで A0000001 のアイコンに置いて Enter
            v.Pf_RemarksSearch.PerformClick()
            Dim tpl As Label = v.Controls.OfType(Of Label).Single(Function(l) l.Name.StartsWith("Label_SearchRemarks") AndAlso l.Visible)
            ' A right mouse-down opens editing in TextBox5. Enter then renames the template both
            ' in M09_Name and on the label.
            Raise(tpl, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
            v.TextBox5.Text = "定型文B"
            Raise(v.TextBox5, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Assert.Equal("定型文B", Sql("SELECT namename FROM M09_Name WHERE namedivision = 'K04' AND namecode = '01'"))
            Assert.Equal("定型文B", tpl.Text)
            ' A left mouse-down starts a drag. Dropping on A0000001's icon copies the template
            ' into TextBox1, and Enter saves it into field 2 of that device's yobi0.
            Raise(tpl, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Dim icon As PictureBox = FloorScreensTests.Icons(v.PictureBox_Split).Single(Function(i) i.Tag.ToString.StartsWith("A0000001"))
            tpl.Location = v.Panel_Base2.Location + v.PictureBox_Split.Location + icon.Location + New Size(2, 2)
            Raise(tpl, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Assert.Equal("定型文B", v.TextBox1.Text)
            Raise(v.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Assert.Equal("定型文B", Sql("SELECT yobi0 FROM M01_DevArrange WHERE ArrangeCode = 'A0000001'").Split("|"c)(2))
            Assert.NotNull(Remark(v.PictureBox_Split, "定型文B"))
            ' Ctrl＋右クリックで図面の色のメニュー：色（選んだ色の係数）、透過率、戻す、設定マスタ登録
            Raise(v.PictureBox_Split, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
            Choose(v.ContextMenuStrip2, "図面色設定")
            ' After the hook picked red, the two combos read 1.0 and 0.0. Choosing 設定を戻す returns
            ' Cmb_MATRIX11 to 1.0.
            Assert.Equal({"1.0", "0.0"}, {v.Cmb_MATRIX00.Text, v.Cmb_MATRIX11.Text})
            Choose(v.ContextMenuStrip2, "設定を戻す")
            Assert.Equal("1.0", v.Cmb_MATRIX11.Text)
            Choose(v.ContextMenuStrip2, "透過率設定")
            ' Index 5 is expected to save 0.5 into yobi37 of the Diagram config row.
            v.Cmb_MATRIX33.SelectedIndex = 5
            Choose(v.ContextMenuStrip2, "設定マスタ登録")
            Assert.Equal("0.5", Sql("SELECT yobi37 FROM M90_Config WHERE configname = 'Diagram'"))
            ' フロア：フロア図面の選択を開く（ボタンは設計で隠れている）
            Raise(v.Pf_Floor, "OnClick", EventArgs.Empty)
            Assert.True(cDiagramDialogPreview.Visible)
            cDiagramDialogPreview.Pf_Close.PerformClick()
            v.Pf_Close.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub DiagramDialog_FromTheMenu_ListsTheFloors_OpensOne_AndOffersToSaveTheTickedOnes()
        FloorScreensTests.Setup()
        ' The default answer is None. Before answers OK for the "を出力します" confirmation and Cancel
        ' for every other dialog, so the save dialog writes no file.
        Using closer As New DialogCloser(DialogResult.None)
            ' 確認は OK、保存のダイアログはやめる
            closer.Before = Sub(f) f.DialogResult = If(closer.Texts.Last.Contains("を出力します"), DialogResult.OK, DialogResult.Cancel)
            cMenu.Show()
            cMenu.Pf_DiagramDialogPreview.PerformClick()
            ' Single fails unless exactly one dialog-list label mentions "floor".
            Dim floor As Label = cDiagramDialogPreview.flpDialogList.Controls.Cast(Of Control).SelectMany(Function(p) p.Controls.OfType(Of Label)).Single(Function(l) l.Text.Contains("floor"))
            ' A double click opens the preview for that floor, which shows both devices' icons.
            Raise(floor, "OnDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
            Assert.Equal(2, FloorScreensTests.Icons(cDevArrangeFloorPreview.PictureBox_Split).Length)
            cDevArrangeFloorPreview.Pf_Close.PerformClick()
            ' Ticks the check box that sits in the same panel as the floor label, which marks it
            ' for output.
            floor.Parent.Controls.OfType(Of CheckBox).Single.Checked = True
            cDiagramDialogPreview.Pf_JpegOutput.PerformClick()
            ' The assertion checks the exact order: the confirmation first, then the save dialog.
            Assert.Equal({"floor.jpgを出力します。", "PNG,TIF,JPEGファイルの保存"}, closer.Texts)
            cDiagramDialogPreview.Pf_Close.PerformClick()
            cMenu.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub CommentInput_BlocksALayoutChange_EscKeepsTheComment_CutsLongText_AndEmptyTextClearsTheSlot()
        FloorScreensTests.Setup()
        Sql("UPDATE M01_DevArrange SET yobi0 = '300|250|古い|||||||||' WHERE ArrangeCode = 'A0000002'")
        Using closer As New DialogCloser(DialogResult.OK)
            Dim c As New DevArrangeFloorCircle("A0000002", "1", "", "", "")
            c.Show()
            ' The comment label is found by name from the device's icon index, so it stays
            ' reachable after its text changes or it is hidden.
            Dim label As Label = c.PictureBox_Split.Controls.OfType(Of Label).Single(Function(l) l.Name = "Label_Remarks" & c.GetIconIndex("A0000002"))
            ' Opens the comment editor through the menu, types the text and finishes with the
            ' given key.
            Dim edit = Sub(text As String, key As Keys)
                           Raise(label, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
                           Choose(c.ContextMenuStrip5, "アイコンコメント変更")
                           c.TextBox1.Text = text
                           Raise(c.TextBox1, "OnKeyDown", New KeyEventArgs(key))
                       End Sub
            ' Reads field 2 of yobi0, the saved comment.
            Dim slot As Func(Of String) = Function() Sql("SELECT yobi0 FROM M01_DevArrange WHERE ArrangeCode = 'A0000002'").Split("|"c)(2)
            ' 入力中はアイコン切替を受け付けない
            Raise(label, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
            Choose(c.ContextMenuStrip5, "アイコンコメント変更")
            c.Cmb_DeviceChange.SelectedIndex = 1
            Assert.Contains("コメントの入力中です。入力を終了してください。", closer.Texts)
            Assert.Equal(2, FloorScreensTests.Icons(c.PictureBox_Split).Count(Function(p) p.Visible))
            Raise(c.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.Escape))
            Assert.False(c.TextBox1.Visible)
            ' Escape discards the typed text, so the stored comment is still 古い.
            edit("捨てる", Keys.Escape)
            Assert.Equal("古い", slot())
            ' 上限（1行の文字数×行数）を超えると知らせて切り詰める
            Dim limit As Integer = Val(Diagram_config(0).M90_yobi11) * Val(Diagram_config(0).M90_yobi12)
            edit(New String("長"c, limit + 3), Keys.Enter)
            Assert.Contains(closer.Texts, Function(m) m.Contains("'" & limit & "'を超えました"))
            Assert.Equal(New String("長"c, limit), slot())
            ' Saving empty text clears field 2 and hides the comment label.
            edit("", Keys.Enter)
            Assert.Equal("", slot())
            Assert.False(label.Visible)
            c.Pf_Close.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub Transparency_ChangesOnlyByTheUser_AndAClosedColourDialogChangesNothing()
        Dim jpg As String = FloorScreensTests.Setup()
        ' Every dialog is answered Cancel, so the colour dialog opened by 図面色設定 changes nothing.
        Using New DialogCloser(DialogResult.Cancel)
            Dim p As New DevArrangeFloorPlot("", "", jpg, "")
            p.Show()
            ' Registers the current settings through the menu, then reads yobi36|yobi37 back.
            Dim saved As Func(Of String) = Function()
                                               Choose(p.ContextMenuStrip2, "設定マスタ登録")
                                               Return Sql("SELECT yobi36 || '|' || yobi37 FROM M90_Config WHERE configname = 'Diagram'")
                                           End Function
            ' The starting values are read before any change, as a baseline.
            Dim shipped As String = Sql("SELECT yobi36 || '|' || yobi37 FROM M90_Config WHERE configname = 'Diagram'")
            ' Setting the index in code, without any user interaction, is expected to leave the
            ' saved values equal to the baseline.
            p.Cmb_MATRIX33.SelectedIndex = 3
            Choose(p.ContextMenuStrip2, "図面色設定")
            Assert.Equal(shipped, saved())
            ' After a user mouse click on the combo, index 4 is saved as 0.4, while yobi36 keeps
            ' its baseline value.
            Raise(p.Cmb_MATRIX33, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            p.Cmb_MATRIX33.SelectedIndex = 4
            Assert.Equal(shipped.Split("|"c)(0) & "|0.4", saved())
            p.Pf_Close.PerformClick()
        End Using
    End Sub

End Class
