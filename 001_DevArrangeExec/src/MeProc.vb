Imports DevClassLib

''' <summary>Me 画面（MeReplenish / MeVerify / MeRentReturn）が共用するカレンダーと端末表示の処理。</summary>
Module MeProc

    ''' <summary>部課マスタ構造体（MeVerify と同じ。MeReplenish・MeRentReturn が使う）</summary>
    Friend Structure DepartMaster_Type
        ''' <summary>
        ''' MeRentReturn fills only DepartCode, DepartName and RidgeCode; the other fields stay
        ''' Nothing there.
        ''' </summary>
        Dim DepartCode As String
        Dim DepartName As String
        Dim ShortName1 As String
        Dim ImageFullPath As String
        Dim ImagePath As String
        Dim ImageFile As String
        Dim RidgeCode As String
        Dim Yobi4 As String
        Dim Yobi5 As String
        Dim BaseImageFile As String
    End Structure

    Friend Structure RidgeMaster_Type
        Dim RidgeCode As String
        Dim RidgeName As String
        Dim ShortName1 As String
    End Structure

    ''' <summary>
    ''' DepartCode links each room to its department, so MeRentReturn can filter the room list in
    ''' memory when a department is picked.
    ''' </summary>
    Friend Structure RoomMaster_Type
        Dim DepartCode As String
        Dim RoomCode As String
        Dim RoomName As String
    End Structure

    ''' <summary>Pic1 から順に count 個のカレンダー枠（PictureBox）を集める</summary>
    Public Function Calendar_Boxes(ByVal f As Form, ByVal first As Integer, ByVal count As Integer) As PictureBox()
        ' Boxes are ordered by the number in their name, not by screen position. For example,
        ' first 1 with count 14 gives Pic1 to Pic14. A missing name makes (0) throw, and a control
        ' that is not a PictureBox makes CType throw.
        Return Enumerable.Range(first, count).Select(Function(i) CType(f.Controls.Find("Pic" & i, True)(0), PictureBox)).ToArray
    End Function

    ''' <summary>
    ''' 月のカレンダーを描く：枠 i に (i － 1日の曜日 ＋ 1) 日の数字、月の外は空白。selectedDate の日は色を変える。
    ''' Tag はその日付（月の外は Nothing）。
    ''' </summary>
    Public Sub Calendar_Draw(ByVal boxes() As PictureBox, ByVal monthDate As Date, ByVal selectedDate As Date,
                             ByVal lblYear As Label, ByVal lblMonth As Label, ByVal lblMonthE As Label)
        ' The date is moved to the 1st, so any day of the month can be passed and the grid still
        ' starts from the same weekday.
        Dim wFirst As New Date(monthDate.Year, monthDate.Month, 1)
        lblYear.Text = wFirst.Year.ToString
        lblMonth.Text = wFirst.Month.ToString
        ' InvariantCulture keeps the English month name, such as "April", even though the thread
        ' culture is ja-JP.
        lblMonthE.Text = wFirst.ToString("MMMM", Globalization.CultureInfo.InvariantCulture)
        For i As Integer = 0 To boxes.Length - 1
            ' DayOfWeek counts from Sunday = 0, so the grid has seven columns starting on Sunday.
            ' If the 1st falls on a Wednesday (3), boxes 0 to 2 get day -2 to 0 and stay blank,
            ' and box 3 shows 1.
            Dim wDay As Integer = i - wFirst.DayOfWeek + 1
            ' A new bitmap is made on every draw. The size is kept at least 1 px because a Bitmap
            ' cannot have zero width or height.
            Dim bmp As New Bitmap(Math.Max(1, boxes(i).Width), Math.Max(1, boxes(i).Height))
            ' Tag and colour are reset first, so a box that held a day in the previously drawn
            ' month is cleared when it now falls outside the month.
            boxes(i).Tag = Nothing
            boxes(i).BackColor = Color.LightYellow
            If wDay >= 1 AndAlso wDay <= Date.DaysInMonth(wFirst.Year, wFirst.Month) Then
                boxes(i).Tag = wFirst.AddDays(wDay - 1)
                ' Only the date part of selectedDate is compared, so a time of day does not stop
                ' the highlight.
                If wFirst.AddDays(wDay - 1) = selectedDate.Date Then boxes(i).BackColor = Color.Orange
                Using g As Graphics = Graphics.FromImage(bmp), fnt As New Font("Meiryo UI", 9)
                    ' Column 0 of each week is Sunday, which is drawn in red.
                    g.DrawString(wDay.ToString, fnt, If(i Mod 7 = 0, Brushes.Red, Brushes.Black), 2, 2)
                End Using
            End If
            ' Boxes outside the month still get the empty bitmap, which wipes the number from the
            ' previous draw.
            boxes(i).Image = bmp
        Next
    End Sub

    ''' <summary>
    ''' 端末（配置コード）を読み、部署名・ルーム名・端末・資産番号の表示文字を返す。無ければ False。
    ''' </summary>
    Public Function Me_DeviceInfo(ByVal arrangeCode As String, ByRef rec As ClassDevArrange.Type_DevArrange, ByRef departName As String, ByRef roomName As String) As Boolean
        Dim cDev As New ClassDevArrange
        cDev.KeyD_DevArrange.M01_ArrangeCode = arrangeCode
        ' Only a missing device makes this return False. A missing department or room still
        ' returns True, with that name left as "".
        If cDev.DeviceSelect(13, cDev.KeyD_DevArrange, "") <> "OK" Then Return False
        rec = cDev.Back_DevArrange(0)
        Dim cDep As New ClassDepart
        cDep.KeyD_Depart.M10_DepartCode = rec.M01_DepartCode
        departName = If(cDep.DepartSelect(12) = "OK", cDep.Back_Depart(0).M10_DepartName, "")
        Dim cRoom As New ClassRoom
        cRoom.KeyD_Room.M02_DepartCode = rec.M01_DepartCode
        cRoom.KeyD_Room.M02_RoomCode = rec.M01_RoomCode
        roomName = If(cRoom.RoomSelect(11, cRoom.KeyD_Room) = "OK", cRoom.Back_Room(0).M02_RoomName, "")
        Return True
    End Function

End Module
