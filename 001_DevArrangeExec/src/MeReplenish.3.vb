Imports DevClassLib

Partial Public Class MeReplenish
    Inherits System.Windows.Forms.Form

    ''' <summary>補充物品の1行（台帳項目 FieldName の値は "資産名称コード|補充数|単価|補充日付|時刻|時刻|コメント"）</summary>
    Private Structure MeGridData_Type
        Dim ColNumber As Integer
        Dim Category As String
        Dim FieldName As String
        ''' <summary>
        ''' Pf_Save writes only the rows whose Check is 1, and hasChangeData compares Check and
        ''' Quantity against the backup copy taken by Form_Backup.
        ''' </summary>
        Dim Check As Integer
        Dim AssetNameCode As String
        Dim AssetName As String
        ''' <summary>
        ''' Set from the asset master's price text through Val, so a code that is not in the master
        ''' gives 0; Price is UnitPrice times Quantity.
        ''' </summary>
        Dim UnitPrice As Long
        Dim Quantity As Integer
        Dim Price As Long
        Dim LastDate As Date
        Dim ReplenishCount As Integer
        ''' <summary>
        ''' This value, not UnitPrice, goes into the 単価 part of the saved string, and choosing an
        ''' item from GridMenu resets it to UnitPrice.
        ''' </summary>
        Dim ReplenishPrice As Long
    End Structure

    ''' <summary>資産名称マスタ（FacilityAssets と同じ）</summary>
    Private Structure AssetName_Type
        Dim AssetNameCode As String
        Dim AssetName As String
        ''' <summary>
        ''' Read from M09_shortname2 through Val, so text with no leading number gives 0.
        ''' </summary>
        Dim UnitPrice As Integer
        Dim CategoryName As String
    End Structure

    Private Sub Calendar_Init()
        ' Array.Copy needs PicCalendar to hold at least CalendarBoxCount slots. Each call adds
        ' another Click handler to every box, so a second call would make Pic_Click run twice per
        ' click.
        Dim wBoxes() As PictureBox = Calendar_Boxes(Me, 1, CalendarBoxCount)
        Array.Copy(wBoxes, PicCalendar, CalendarBoxCount)
        For Each wPic As PictureBox In wBoxes
            AddHandler wPic.Click, AddressOf Pic_Click
        Next
    End Sub

    Private Sub Calendar_Disp(ByVal targetDate As Date)
        ' The shown year and month are kept so that BtnMonth_Click can step from the first day of
        ' the month on screen.
        CalendarYear1 = targetDate.Year
        CalendarMonth1 = targetDate.Month
        Calendar_Draw(PicCalendar.Take(CalendarBoxCount).ToArray, targetDate, CalendarSelectedDate, LblYear1, LblMonth1, LblMonth1_E)
    End Sub

    ''' <summary>入力した端末の部署・ルーム・名称・資産番号と補充物品の一覧を出す</summary>
    Private Sub Disp_DeviceInfo(ByVal arrangeCode As String)
        Dim wDepart As String = "", wRoom As String = ""
        ' The form is cleared before the lookup. When the code is not found, the method returns
        ' after the message without showing the grid.
        Call Form_Clear("Device")
        ' Me_DeviceInfo fills TargetDeviceInfo and the department and room names through its
        ' arguments. On False, TxtDevice.Tag keeps the "" set by TxtDevice_Validating, so Pf_Save
        ' writes nothing.
        If Not Me_DeviceInfo(arrangeCode, TargetDeviceInfo, wDepart, wRoom) Then
            MessageBox.Show("機器コード「" & arrangeCode & "」がありません。", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        With TargetDeviceInfo
            ' The Tag holds the confirmed arrange code. Pf_Save writes to it, and
            ' TxtDevice_Validating compares against it to skip a repeat lookup.
            TxtDevice.Tag = .M01_ArrangeCode
            LblDepart.Text = .M01_DepartCode & " " & wDepart
            LblRoom.Text = .M01_RoomCode & " " & wRoom
            LblDevice.Text = .M01_DeviceCode & " " & .M01_DeviceName
            LblDeviceDetail.Text = .M01_yobi(15) & " " & .M01_yobi(17)
            LblAssetNo.Text = .M01_Assetno
        End With
        ' The grid is filled only after the device record has been read.
        Call GridMain_Disp()
    End Sub

    ''' <summary>開いた時（Form_Backup）から入力が変わったか</summary>
    Private Function hasChangeData(Optional ByVal mode As String = "All") As Boolean
        ' Any change in the header inputs returns True at once, without checking the grid.
        If Bak_UserCode <> TxtUser.Text OrElse Bak_DeviceCode <> TxtDevice.Text OrElse Bak_Date <> TxtDate.Text OrElse
           Bak_Time1 <> TxtTime1.Text OrElse Bak_Time2 <> TxtTime2.Text OrElse Bak_Comment <> TxtComment.Text Then Return True
        ' A missing backup, or a row beyond the backed-up rows, counts as a change; for example, 3
        ' rows in the backup and 4 now gives True at i = 3. Only Check and Quantity are compared
        ' per row.
        For i As Integer = 0 To MeGridData_Cnt - 1
            If Bak_MeGridData Is Nothing OrElse i >= Bak_MeGridData.Length OrElse
               MeGridData(i).Check <> Bak_MeGridData(i).Check OrElse MeGridData(i).Quantity <> Bak_MeGridData(i).Quantity Then Return True
        Next
        Return False
    End Function

    ''' <summary>補充した物品の数を端末の台帳項目（"資産名称コード|補充数|単価|補充日付|時刻|時刻|コメント"）に保存する</summary>
    Private Sub Pf_Save()
        ' With no confirmed device, nothing is saved and Form_Backup is not run, so hasChangeData
        ' keeps reporting the change.
        If TxtDevice.Tag Is Nothing OrElse TxtDevice.Tag.ToString = "" Then Return
        For i As Integer = 0 To MeGridData_Cnt - 1
            With MeGridData(i)
                ' Each checked row goes to its own FieldName as code|quantity|ReplenishPrice|date
                ' as yyyy/MM/dd|time1|time2|comment. For example, code A01, quantity 3 and price
                ' 500 start the string with "A01|3|500|". Unchecked rows are left as they are.
                If .Check = 1 Then Update_Device(TxtDevice.Tag.ToString, .FieldName, Join({.AssetNameCode, CStr(.Quantity), CStr(.ReplenishPrice), InputDate1.ToString("yyyy/MM/dd"), TxtTime1.Text.Trim, TxtTime2.Text.Trim, TxtComment.Text}, "|"))
            End With
        Next
        ' The saved input becomes the new baseline for hasChangeData.
        Call Form_Backup()
    End Sub

    Private Sub GetRidgeMaster()
        ' Reads name division K05. The array's upper bound is Math.Max(0, GetName_Cnt) and the
        ' loop fills indices 0 to GetName_Cnt; for example, 4 gives five entries, 0 to 4. A
        ' negative count leaves one empty entry and skips the loop.
        Dim cName As New ClassName
        cName.KeyD_Name.M09_namedivision = "K05"
        cName.NameSelect(12)
        ReDim RidgeMaster(Math.Max(0, cName.GetName_Cnt))
        For i As Integer = 0 To cName.GetName_Cnt
            RidgeMaster(i).RidgeCode = cName.Get_Back_Name(i).M09_namecode.Trim
            RidgeMaster(i).RidgeName = cName.Get_Back_Name(i).M09_namename.Trim
            RidgeMaster(i).ShortName1 = cName.Get_Back_Name(i).M09_shortname1.Trim
        Next
    End Sub

    Private Sub GetRoomMaster()
        ' The key's department code is set blank before RoomSelect(10). The array is sized and
        ' filled in the same way as in GetRidgeMaster.
        Dim cRoom As New ClassRoom
        cRoom.KeyD_Room.M02_DepartCode = ""
        cRoom.RoomSelect(10, cRoom.KeyD_Room)
        ReDim RoomMaster(Math.Max(0, cRoom.Room_Cnt))
        For i As Integer = 0 To cRoom.Room_Cnt
            RoomMaster(i).DepartCode = cRoom.Back_Room(i).M02_DepartCode.Trim
            RoomMaster(i).RoomCode = cRoom.Back_Room(i).M02_RoomCode.Trim
            RoomMaster(i).RoomName = cRoom.Back_Room(i).M02_RoomName.Trim
        Next
    End Sub

    ''' <summary>資産名称マスタ（名称マスタ S01）</summary>
    Private Sub GetAssetNameMaster()
        Dim cName As New ClassName
        cName.KeyD_Name.M09_namedivision = "S01"
        cName.NameSelect(12)
        ReDim AssetNameMaster(Math.Max(0, cName.GetName_Cnt))
        For i As Integer = 0 To cName.GetName_Cnt
            With cName.Get_Back_Name(i)
                AssetNameMaster(i).AssetNameCode = .M09_namecode.Trim
                AssetNameMaster(i).AssetName = .M09_namename.Trim
                ' Val takes the leading number, so "1200円" gives 1200; CInt then narrows it to
                ' Integer.
                AssetNameMaster(i).UnitPrice = CInt(Val(.M09_shortname2))
                AssetNameMaster(i).CategoryName = .M09_linkdivision1.Trim
            End With
        Next
    End Sub

    ''' <summary>資産名称コードの名称（mode "UnitPrice" は単価、"CategoryName" は区分）</summary>
    Private Function GetAssetName(ByVal code As String, Optional ByVal mode As String = "AssetName") As String
        ' This is a linear search, so with duplicate codes the first entry wins. Blank codes are
        ' skipped so that an unfilled slot never matches. A code that is not found gives "" in
        ' every mode, and callers that pass the result through Val get 0.
        For Each w As AssetName_Type In AssetNameMaster
            If w.AssetNameCode <> "" AndAlso w.AssetNameCode = code.Trim Then
                ' Any mode other than "UnitPrice" or "CategoryName" returns the asset name.
                Return If(mode = "UnitPrice", CStr(w.UnitPrice), If(mode = "CategoryName", w.CategoryName, w.AssetName))
            End If
        Next
        Return ""
    End Function

    Private Sub Txt_GotFocus(sender As Object, e As EventArgs) Handles TxtUser.GotFocus, TxtDevice.GotFocus, TxtDate.GotFocus, TxtTime1.GotFocus, TxtTime2.GotFocus, TxtComment.GotFocus
        ' Selecting the whole text lets new typing replace the old value.
        CType(sender, TextBox).SelectAll()
    End Sub

    ''' <summary>Enter で次の入力へ</summary>
    Private Sub Txt_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtUser.KeyDown, TxtDevice.KeyDown, TxtDate.KeyDown
        ' Moves forward through tab stops, including nested controls, and wraps after the last
        ' one.
        If e.KeyCode = Keys.Enter Then Me.SelectNextControl(CType(sender, Control), True, True, True, True)
    End Sub

    Private Sub TxtUser_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TxtUser.Validating
        ' Only the signed-in user's code from cDevArrange gets a name; any other code blanks the
        ' label.
        LblUser.Text = If(TxtUser.Text.Trim = cDevArrange.UserCode, cDevArrange.UserName, "")
    End Sub

    Private Sub TxtDevice_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TxtDevice.Validating
        ' An empty code, or the code already shown, skips the lookup so that the grid is not
        ' reloaded. Clearing the Tag first stops Pf_Save from writing to the previous device if
        ' the new lookup fails.
        If TxtDevice.Text.Trim = "" OrElse TxtDevice.Text.Trim = CStr(TxtDevice.Tag) Then Return
        TxtDevice.Tag = ""
        Call Disp_DeviceInfo(TxtDevice.Text.Trim)
    End Sub

    ''' <summary>カレンダーの日（Pic1～37 の Tag）を補充日にする</summary>
    Private Sub Pic_Click(sender As Object, e As EventArgs)
        ' Boxes with no Tag, the blank days, are ignored. A set Tag must convert with CDate.
        If CType(sender, PictureBox).Tag Is Nothing Then Return
        InputDate1 = CDate(CType(sender, PictureBox).Tag)
        CalendarSelectedDate = InputDate1
        ' TxtDate is only the display; InputDate1 is the date that Pf_Save writes.
        TxtDate.Text = InputDate1.ToString("yy/MM/dd (ddd)")
        Call Calendar_Disp(InputDate1)
    End Sub

    Private Sub BtnMonth_Click(sender As Object, e As EventArgs) Handles BtnMonthPrev.Click, BtnMonthNext.Click
        ' Stepping from the 1st avoids month-end overflow, and AddMonths carries the year, so
        ' going back from January shows December of the year before.
        Call Calendar_Disp(New Date(CalendarYear1, CalendarMonth1, 1).AddMonths(If(sender Is BtnMonthPrev, -1, 1)))
    End Sub

    ''' <summary>時刻の欄に「現在時刻／クリア」のメニューを出す</summary>
    Private Sub BtnTime_Click(sender As Object, e As EventArgs) Handles BtnTime1.Click, BtnTime2.Click, TxtTime1.Click, TxtTime2.Click
        ' The menu's Tag remembers which time box to fill: BtnTime1 or TxtTime1 gives TxtTime1,
        ' and any other sender gives TxtTime2.
        ContextTimeMenu.Tag = If(sender Is BtnTime1 OrElse sender Is TxtTime1, TxtTime1, TxtTime2)
        ' The menu opens just under the chosen text box.
        ContextTimeMenu.Show(CType(ContextTimeMenu.Tag, Control), 0, CType(ContextTimeMenu.Tag, Control).Height)
    End Sub

    Private Sub ContextTimeMenu_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextTimeMenu.ItemClicked
        ' Any item other than 現在時刻 clears the box; the current time is written as 24-hour HH:mm.
        CType(ContextTimeMenu.Tag, TextBox).Text = If(e.ClickedItem.Text = "現在時刻", Now.ToString("HH:mm"), "")
    End Sub

    Private Sub Pf_OK_Click(sender As Object, e As EventArgs) Handles Pf_OK.Click
        Call Pf_Save()
    End Sub

    ''' <summary>行を右クリックすると補充物品（資産名称マスタ）のメニューを出す</summary>
    Private Sub GridMain_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles GridMain.CellMouseClick
        ' Only right clicks on data rows count, because header clicks give a RowIndex of -1.
        If e.Button <> MouseButtons.Right OrElse e.RowIndex < 0 Then Return
        ' The menu is rebuilt from the master on every click. Items with blank codes are left out,
        ' and each item's Tag carries its asset code.
        GridMenu.Items.Clear()
        For Each w As AssetName_Type In AssetNameMaster
            If w.AssetNameCode <> "" Then GridMenu.Items.Add(w.AssetName).Tag = w.AssetNameCode
        Next
        ' The row index is kept for GridMenu_ItemClicked, which uses it as the MeGridData index as
        ' well as the grid row.
        GridMenu.Tag = e.RowIndex
        GridMenu.Show(Cursor.Position)
    End Sub

    ''' <summary>選んだ物品をその行の補充物品にする</summary>
    Private Sub GridMenu_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles GridMenu.ItemClicked
        With MeGridData(CInt(GridMenu.Tag))
            .AssetNameCode = CStr(e.ClickedItem.Tag)
            .AssetName = e.ClickedItem.Text
            ' The price comes back as text from GetAssetName and goes through Val, so an unknown
            ' code gives 0.
            .UnitPrice = CLng(Val(GetAssetName(.AssetNameCode, "UnitPrice")))
            .ReplenishPrice = .UnitPrice
            ' For example, a unit price of 500 and a quantity of 3 give a Price of 1500;
            ' ReplenishPrice is reset to 500 whatever it held before.
            .Price = .UnitPrice * .Quantity
            GridMain(Col_Name, CInt(GridMenu.Tag)).Value = .AssetName
        End With
        Call GridMain_ReDisp(CInt(GridMenu.Tag))
    End Sub

End Class
