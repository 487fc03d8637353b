Partial Class MeRentReturn
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 宣言された全コントロール（MeRentReturn.vb と2つの designer）を作り、いちばん簡単な並びに置く：
    ''' 左に入力欄を上から順に、右に2か月のカレンダー（Pic1～37、Pic38～74）、その下に部署・フロアの図。
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        For Each p In Me.GetType.GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.DeclaredOnly)
            If GetType(Control).IsAssignableFrom(p.PropertyType) AndAlso p.CanWrite Then
                Dim c As Control = CType(Activator.CreateInstance(p.PropertyType), Control)
                c.Name = p.Name
                p.SetValue(Me, c)
            End If
        Next
        Me.SuspendLayout()
        Dim wInput As New FlowLayoutPanel With {.Dock = DockStyle.Left, .Width = 330, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True}
        Dim wPairs(,) As Object = {{Label1, "利用者", TxtUser}, {Label16, "", LblUser}, {Label3, "部署", CmbDepart}, {Label4, "ルーム", CmbRoom},
            {Label15, "", LblDepart}, {Label6, "", LblRoom}, {Label5, "機器コード", TxtDevice}, {Label2, "", LblDevice}, {LblProcMode, "", LblDeviceDetail},
            {LblSaveMode, "", LblAssetNo}, {Label7, "貸出日", TxtDate1}, {Label8, "返却日", TxtDate2}, {Label9, "", BtnUndecided}}
        For i As Integer = 0 To wPairs.GetUpperBound(0)
            CType(wPairs(i, 0), Label).AutoSize = True
            If wPairs(i, 1).ToString <> "" Then CType(wPairs(i, 0), Label).Text = wPairs(i, 1).ToString
            CType(wPairs(i, 2), Control).Width = 300
            wInput.Controls.Add(CType(wPairs(i, 0), Control))
            wInput.Controls.Add(CType(wPairs(i, 2), Control))
        Next
        LstTime1.Height = 60 : LstTime2.Height = 60
        BtnUndecided.Text = "返却日未定"
        Pf_OK.Text = "保存" : Pf_Close.Text = "×"
        wInput.Controls.AddRange({LstTime1, LstTime2, Pf_OK, Pf_Close, TextBox1})
        TextBox1.Visible = False
        Dim wDays() As String = {"日", "月", "火", "水", "木", "金", "土"}
        Dim wCal() As Panel = {PnlCalendar1, PnlCalendar2}
        Dim wHead()() As Control = {New Control() {LblYear1, LblMonth1, LblMonth1_E, Label10, Label11, Label12, Label14, Label17, Label18, Label19},
                                    New Control() {LblYear2, LblMonth2, LblMonth2_E, Label22, Label23, Label24, Label25, Label26, Label27, Label28}}
        For k As Integer = 0 To 1
            wCal(k).Bounds = New Rectangle(340 + k * 300, 30, 290, 250)
            For j As Integer = 0 To 9
                wHead(k)(j).Bounds = If(j < 3, New Rectangle(j * 60, 0, 60, 18), New Rectangle((j - 3) * 40, 20, 40, 18))
                If j >= 3 Then wHead(k)(j).Text = wDays(j - 3)
                wCal(k).Controls.Add(wHead(k)(j))
            Next
            For i As Integer = 0 To 36
                Dim wPic As Control = CType(Me.GetType.GetProperty("Pic" & (k * 37 + i + 1), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(Me), Control)
                wPic.Bounds = New Rectangle((i Mod 7) * 40, 40 + (i \ 7) * 33, 40, 32)
                CType(wPic, PictureBox).BorderStyle = BorderStyle.FixedSingle
                wCal(k).Controls.Add(wPic)
            Next
        Next
        BtnMonthPrev.Bounds = New Rectangle(340, 2, 60, 24) : BtnMonthPrev.Text = "〈 前月"
        BtnMonthNext.Bounds = New Rectangle(405, 2, 60, 24) : BtnMonthNext.Text = "翌月 〉"
        LblCalendarTitle.Bounds = New Rectangle(480, 6, 150, 18) : LblCalendarTitle.Text = "カレンダー"
        PnlDepart.Bounds = New Rectangle(340, 290, 290, 250) : PnlFloor.Bounds = New Rectangle(640, 290, 290, 250)
        LblDepartTitle.Text = "部署" : LblFloorTitle.Text = "フロア"
        PnlDepart.Controls.AddRange({LblDepartTitle, PicDepart}) : PnlFloor.Controls.AddRange({LblFloorTitle, PicFloor})
        PicDepart.Bounds = New Rectangle(0, 20, 290, 230) : PicFloor.Bounds = New Rectangle(0, 20, 290, 230)
        PicTmp.Visible = False
        Me.Controls.AddRange({wInput, PnlCalendar1, PnlCalendar2, BtnMonthPrev, BtnMonthNext, LblCalendarTitle, PnlDepart, PnlFloor, PicTmp})
        Me.ClientSize = New Size(940, 550)
        Me.Name = "MeRentReturn"
        Me.ResumeLayout(False)
    End Sub

End Class
