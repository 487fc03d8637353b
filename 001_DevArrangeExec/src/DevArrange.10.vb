' Part of the device-arrangement form: it draws a department's floor diagram, room frames, remark
' labels, small device labels and device icons, and decides whether the form opens editable or
' read-only. Set_TabCont builds one tab per floor row and sets Set_DepartCode, which
' Disp_DiagramRoomIcon then uses for every lookup. Disp_DiagramRoomIcon takes a caller tag in
' wSyori that picks which stages run: a full load or department change rereads the department,
' rooms, icons and lock state, while the other tags redraw only part of the screen. Dropping one
' file on a room picture opens the room dialog for that room with the dropped file. The methods
' share form-level fields such as the R_ layout values, DepartLock, DepartExclusive and the label
' and picture-box arrays.
Imports DevClassLib
Imports System.Net

Partial Public Class DevArrange
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------------------------
    '   グローバル変数
    '-------------------------------------------------------------------------------
    '表示関連







    '部署関連

    'ロック関連



#Region "共通"
    ''' <summary>
    ''' Returns the remark with CR and LF both removed. The first loop strips CR. The second loop
    ''' rebuilds wRemarks2 from wRemarks1 on each pass, so only its last pass, the LF removal, is
    ''' kept, and that is enough because CR is already gone. Example: "A" &amp; vbCrLf &amp; "B"
    ''' gives "AB".
    ''' </summary>
    Private Function Remarks_CrLfRemove(ByVal w_Remarks As String) As String
        Dim wRemarks1 As String = ""
        Dim wRemarks2 As String = ""
        For Each strItem As Char In {Microsoft.VisualBasic.Chr(&HD)}
            wRemarks1 = w_Remarks.Replace(strItem, "")
        Next

        For Each strItem As Char In {Microsoft.VisualBasic.Chr(&HD), Microsoft.VisualBasic.Chr(&HA)}
            wRemarks2 = wRemarks1.Replace(strItem, "")
        Next

        Return wRemarks2


    End Function


    ''' <summary>
    ''' Shows the copy effect only when the dragged data is a file list; any other data gets no drop
    ''' effect.
    ''' </summary>
    Private Sub PictureBox_Room_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Dep_GridView.DragEnter

        ' イベントの送り主がFileDrop型オブジェクトかどうか調べる
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' FileDrop型のオブジェクトであればコピーとする
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Handles a drop on a room picture box. Only a single dropped file is processed. The sender's
    ''' name is compared with "Picture_Room" &amp; N for N from 0 to HeadCount2, and the room code
    ''' is "F" plus N+1 formatted with "99", so Picture_Room0 looks up room index 1.
    ''' </summary>
    Private Sub PictureBox_Room_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs)
        Dim ClassRoom As New ClassRoom

        Dim Class_Common As New ClassCommon
        Dim ClassConfig As New ClassConfig

        Dim f() As String = e.Data.GetData(DataFormats.FileDrop, False)
        ' ドラッグアンドドロップされたファイルが複数でない場合
        If f.Length = 1 Then
            Dim wPath As String
            ' RoomDialog receives documentIn's result, not the raw dropped path.
            wPath = documentIn(f(0))

            For wRoomCnt As Integer = 0 To HeadCount2
                If CType(sender, PictureBox).Name = "Picture_Room" & Trim(wRoomCnt) Then

                    ClassRoom.KeyD_Room.M02_DepartCode = Set_DepartCode
                    ClassRoom.KeyD_Room.M02_RoomCode = "F" & Class_Common.Cobol_Format(Trim(wRoomCnt + 1), "99")

                    ' Mode 11 reads the one room into Back_Room(0), which is redrawn in slot 0. If
                    ' the room is not found, nothing opens.
                    If ClassRoom.RoomSelect(11, ClassRoom.KeyD_Room) = "OK" Then
                        With ClassRoom.Back_Room(0)
                            Base_RoomSquare(0, .M02_RoomLeft, .M02_RoomTop, .M02_RoomWidth, .M02_RoomHeigth, .M02_RoomCode)
                        End With
                    Else
                        Exit Sub
                    End If

                    ClassConfig.KeyD_Config.M90_configname = "ルームマスタ保守"
                    ' The room-master maintenance config row must exist before the dialog is
                    ' allowed.
                    If ClassConfig.ConfigSelect(14, ClassConfig.KeyD_Config, "") = "NG" Then
                        MsgBox("ルームマスタ保守の設定データがありません。", vbOKOnly, "設定データエラー")
                        Exit Sub
                    Else
                        With ClassRoom.Back_Room(0)

                            Dim RoomDialog = New RoomDialog(.M02_DepartCode, .M02_RoomCode, wPath)
                            ' ShowDialog blocks until the user closes the dialog. The dialog is
                            ' then disposed, and the loop stops at the first matching picture box.
                            RoomDialog.ShowDialog()
                            RoomDialog.Close()
                            RoomDialog.Dispose()
                            RoomDialog = Nothing
                        End With
                    End If
                    Exit For
                End If
            Next wRoomCnt
        End If
        ClassRoom = Nothing


    End Sub

    ''' <summary>
    ''' Rebuilds the floor tabs from name rows of division "K05" filtered by R_linkdivision1.
    ''' sw_TabControl stays "Off" when no rows are found, and in that case the tabs stay empty and
    ''' the department is not changed.
    ''' </summary>
    Private Sub Set_TabCont()

        Dim ClassDepart As New ClassDepart
        Dim ClassName As New ClassName
        sw_TabControl = "Off"
        TabControl.TabPages.Clear()
        TabControl.Padding = New System.Drawing.Point(0, 0)

        ClassName.KeyD_Name.M09_namedivision = "K05"
        ClassName.KeyD_Name.M09_linkdivision1 = Trim(R_linkdivision1)
        If ClassName.NameSelect(14) = "OK" Then
            sw_TabControl = "On"
            For i = 0 To ClassName.GetName_Cnt()
                ' Add with the index creates a page whose text is the number. The text is replaced
                ' right away with the name padded by one space on each side, and the name code is
                ' kept in Tag.
                TabControl.TabPages.Add(i)
                Dim r_name As String = " " & Trim(ClassName.Back_Name(i).M09_namename) & " "
                TabControl.TabPages(i).Text = r_name
                TabControl.TabPages(i).Tag = ClassName.Back_Name(i).M09_namecode
            Next
            TabControl.SelectedIndex = TabControl_SelIdx
            Dim j As Integer = TabControl.SelectedIndex
            ' The department code is the selected tab's code with two trailing spaces appended.
            ' Cmb_DepartSet and Set_FloorName, which keeps the tab's padding spaces, receive it in
            ' that form.
            Set_DepartCode = TabControl.TabPages(j).Tag & "  "

            ClassDepart.Cmb_DepartSet(Cmb_Dep, Dep_GridView, R_DepartCode, Set_DepartCode, "")

            Set_FloorName = TabControl.TabPages(j).Text
        End If
        ClassDepart = Nothing
        ClassName = Nothing

    End Sub


    ''' <summary>
    ''' Redraws the department screen in stages. wDispsw "Off" skips the department reload and the
    ''' frame. wSyori names the caller: "" (full load), "Cmb_Dep", "ContextMenuStrip6", "Pf_Undo" or
    ''' "PictureBox_Split_MouseUp". Each Select Case below turns stages on or off for these tags.
    ''' </summary>
    Private Sub Disp_DiagramRoomIcon(Optional wDispsw As String = "On", Optional wSyori As String = "")
        Dim ClassDepart As New ClassDepart
        Dim ClassDevArrange As New ClassDevArrange
        Dim ClassRoom As New ClassRoom
        Dim Class_Common As New ClassCommon


        Dim w_Split As String = ""
        Dim w_Room As String = ""

        ' Layout is suspended for the whole redraw, and each exit path below calls ResumeLayout to
        ' match.
        Me.SuspendLayout()

        ' Only a full load or a department change rereads the department record. Other callers
        ' reuse R_DiagramAddress from the last load and leave w_Split and w_Room empty.
        If wDispsw <> "Off" AndAlso (wSyori = "" Or wSyori = "Cmb_Dep") Then
            Base_RoomHide()
            Sam_Pos = 0
            PictureBox_Base.Image = Nothing
            Dim wRemarks1 As String = ""
            Label_DepartRemarks(0).Visible = False
            Dim wRemarks2 As String = ""
            Label_DepartRemarks(1).Visible = False
            Dim wRemarks3 As String = ""
            Label_DepartRemarks(2).Visible = False
            If ClassDepart.diagramaddressGet(Set_DepartCode, DepartLock, R_DiagramAddress, wRemarks1, wRemarks2, wRemarks3, DepartExclusive, Departoperation, Updateterminal, w_Split, w_Room) = "OK" Then
                Try
                    ' w_Room holds left|top|width|height|name of the diagram split area. Val turns
                    ' non-numeric text into 0. A missing field throws, and the Catch resets all
                    ' five values to 0 and an empty name.
                    Dim r_split As String() = w_Room.Split("|")

                    R_SplitLeft_ScrollBarMoving = Val(r_split(0))                                                    'ダイアグラム配置場所  左
                    R_SplitTop_ScrollBarMoving = Val(r_split(1))                                                     'ダイアグラム配置場所  上
                    R_SplitWidth = Val(r_split(2))                                                                   'ダイアグラム配置場所  幅
                    R_SplitHeight = Val(r_split(3))                                                                  'ダイアグラム配置場所  高さ
                    R_SplitName = r_split(4)
                Catch ex As Exception
                    R_SplitLeft_ScrollBarMoving = 0                                                                  'ダイアグラム配置場所  左
                    R_SplitTop_ScrollBarMoving = 0                                                                   'ダイアグラム配置場所  上
                    R_SplitWidth = 0                                                                                 'ダイアグラム配置場所  幅
                    R_SplitHeight = 0                                                                                'ダイアグラム配置場所  高さ
                    R_SplitName = ""

                End Try

                If Trim(R_DiagramAddress) <> "" Then
                    Disp_Diagram(R_DiagramAddress, w_Split, "")
                    '備考設定

                    If Trim(wRemarks1) <> "" Then
                        ' Each remark is laid out as two 4-character numbers and then text from
                        ' character 11. Example: "0120,0045,Text" passes 120, 45 and "Text".
                        Disp_LabelDepartRemarks("disp", 0, Microsoft.VisualBasic.Mid(wRemarks1, 11), Val(Microsoft.VisualBasic.Mid(wRemarks1, 1, 4)), Val(Microsoft.VisualBasic.Mid(wRemarks1, 6, 4)))
                        Label_DepartRemarks(0).Text = Remarks_CrLfAdd(Microsoft.VisualBasic.Mid(wRemarks1, 11), 25, 10)
                    End If
                    If Trim(wRemarks2) <> "" Then
                        Disp_LabelDepartRemarks("disp", 1, Microsoft.VisualBasic.Mid(wRemarks2, 11), Val(Microsoft.VisualBasic.Mid(wRemarks2, 1, 4)), Val(Microsoft.VisualBasic.Mid(wRemarks2, 6, 4)))
                        Label_DepartRemarks(1).Text = Remarks_CrLfAdd(Microsoft.VisualBasic.Mid(wRemarks2, 11), 25, 10)
                    End If
                    If Trim(wRemarks3) <> "" Then
                        Disp_LabelDepartRemarks("disp", 2, Microsoft.VisualBasic.Mid(wRemarks3, 11), Val(Microsoft.VisualBasic.Mid(wRemarks3, 1, 4)), Val(Microsoft.VisualBasic.Mid(wRemarks3, 6, 4)))
                        Label_DepartRemarks(2).Text = Remarks_CrLfAdd(Microsoft.VisualBasic.Mid(wRemarks3, 11), 25, 10)
                    End If
                End If
            End If
        End If

        ' An empty wSyori and "PictureBox_Split_MouseUp" hide the small labels before they are
        ' drawn again below; the other values listed do nothing here.
        Select Case wSyori
            Case "ContextMenuStrip6", "Pf_Undo", "Cmb_Dep"
            Case "", "PictureBox_Split_MouseUp"
                DispNot_DepartSquareSmallLabel()
        End Select

        If wDispsw <> "Off" Then
            If Trim(R_DiagramAddress) <> "" Then
                Try

                    ' w_Split holds left|top|width|height of the department frame. When the record
                    ' was not reread, w_Split is empty, so the split has one element and index 1
                    ' throws. The Catch then zeroes the frame and Base_DepertSquare is skipped.
                    Dim r_split2 As String() = w_Split.Split("|")

                    R_BaseSquareLeft = Val(r_split2(0))                                                       '部署枠          左
                    R_BaseSquareTop = Val(r_split2(1))                                                        '部署枠          上
                    R_BaseSquareWidth = Val(r_split2(2))                                                      '部署枠          幅
                    R_BaseSquareHeight = Val(r_split2(3))                                                     '部署枠          高さ
                    Base_DepertSquare()

                Catch ex As Exception
                    R_BaseSquareLeft = 0                                                    '部署枠          左
                    R_BaseSquareTop = 0                                                     '部署枠          上
                    R_BaseSquareWidth = 0                                                   '部署枠          幅
                    R_BaseSquareHeight = 0                                                  '部署枠          高さ

                End Try

            End If
        End If
        Select Case wSyori
            Case "PictureBox_Split_MouseUp", "ContextMenuStrip6", "Pf_Undo"
                'スキップ
            Case "", "Cmb_Dep"
                ClassRoom.KeyD_Room.M02_DepartCode = Set_DepartCode
                ' Mode 12 loads every room of the department. Room_Cnt -1 means none were found.
                ClassRoom.RoomSelect(12, ClassRoom.KeyD_Room)
                If ClassRoom.Room_Cnt <> -1 Then
                    For row As Integer = 0 To ClassRoom.Room_Cnt
                        ' The slot comes from characters 2–3 of the room code, so "F03" goes to
                        ' slot 3 in Config_Room and in the room frames.
                        Dim wColpos As Integer = Val(Mid(ClassRoom.Back_Room(row).M02_RoomCode, 2, 2))
                        Config_Room(wColpos) = ClassRoom.Back_Room(row)
                        With ClassRoom.Back_Room(row)
                            Base_RoomSquare(wColpos, .M02_RoomLeft, .M02_RoomTop, .M02_RoomWidth, .M02_RoomHeigth, .M02_RoomCode)
                            Lock_RoomLock(wColpos, DepartLock, DepartExclusive, Updateterminal)
                        End With
                    Next
                End If
        End Select


        ' Small labels are drawn only when the icon config enables them and a split area name was
        ' loaded.
        If Trim(Icon_config_bass(0).M90_yobi9) = "DISP" Then
            If Trim(R_SplitName) <> "" Then

                '自部署小ラベル

                If Check_Smallicon1.Checked = True Then

                    ClassDevArrange.KeyD_DevArrange.M01_DepartCode = Set_DepartCode
                    ' Mode 27 is given the visible window of the split area: from the scroll
                    ' offset to the offset plus PictureBox_Base's width and height.
                    If ClassDevArrange.DeviceSelect(27, ClassDevArrange.KeyD_DevArrange, R_DeviceChange, R_SplitLeft_ScrollBarMoving, R_SplitLeft_ScrollBarMoving + PictureBox_Base.Width, R_SplitTop_ScrollBarMoving, R_SplitTop_ScrollBarMoving + PictureBox_Base.Height, R_SplitName) = "OK" Then
                        For wRow = 0 To ClassDevArrange.Device_Cnt
                            With ClassDevArrange.Back_DevArrange(wRow)
                                Disp_SmallLabel(wRow, .M01_other, .M01_SplitIconLeft, .M01_SplitIconTop, R_SplitLeft_ScrollBarMoving, R_SplitTop_ScrollBarMoving, .M01_DeviceCode, "", "", "", .M01_ArrangeCode, "自部署")
                            End With
                            ' The check runs after a row is drawn, so rows 0 through
                            ' Label_Small_Count are drawn. Example: with Label_Small_Count = 50,
                            ' 51 rows are drawn, matching the label arrays that
                            ' DispNot_DepartSquareSmallLabel hides.
                            If wRow > Label_Small_Count - 1 Then
                                Exit For
                            End If
                        Next
                    End If

                End If
                '他部署小ラベル
                If Check_Smallicon2.Checked = True Then
                    Dim wDepartname As String = ""
                    Dim wDepartkeytel As String = ""
                    ClassDevArrange.KeyD_DevArrange.M01_DepartCode = Set_DepartCode
                    ' Mode 271 uses zero bounds and returns rows tagged with their own department
                    ' codes.
                    If ClassDevArrange.DeviceSelect(271, ClassDevArrange.KeyD_DevArrange, R_DeviceChange, 0, 0, 0, 0, R_SplitName) = "OK" Then
                        Dim wDepart_Work As String = ""
                        For wRow = 0 To ClassDevArrange.Device_Cnt
                            With ClassDevArrange.Back_DevArrange(wRow)

                                ' The department is looked up again only when the code changes, so
                                ' rows grouped by department need one lookup per group.
                                If .M01_DepartCode <> wDepart_Work Then
                                    wDepart_Work = .M01_DepartCode
                                    ClassDepart.DepartSelect(16, wDepart_Work, wDepartname, wDepartkeytel)
                                End If
                                ' A label is drawn only when the returned keytel value contains at
                                ' least two "|" separators, that is, more than two parts.
                                If wDepartkeytel.Split("|").Length > 2 Then
                                    Disp_SmallLabel(wRow, .M01_other, .M01_SplitIconLeft, .M01_SplitIconTop, R_SplitLeft_ScrollBarMoving, R_SplitTop_ScrollBarMoving, .M01_DeviceCode, "", "", wDepart_Work, .M01_ArrangeCode, "他部署")
                                End If
                            End With
                            If wRow > Label_Small_Count - 1 Then
                                Exit For
                            End If
                        Next
                    End If


                End If

            End If
        End If
        Select Case wSyori
            Case "PictureBox_Split_MouseUp"
            Case "", "ContextMenuStrip6", "Pf_Undo", "Cmb_Dep"

                ClassDevArrange.KeyD_DevArrange.M01_DepartCode = Set_DepartCode
                ' Device icons are redrawn for every caller except the split mouse-up, which
                ' changes only the small labels.
                If ClassDevArrange.DeviceSelect(14, ClassDevArrange.KeyD_DevArrange, R_DeviceChange, 0, 0, 0, 0, "") = "OK" Then

                    Dim wH As Integer
                    Dim wW As Integer

                    For wRow = 0 To ClassDevArrange.Device_Cnt
                        With ClassDevArrange.Back_DevArrange(wRow)

                            wH = .M01_IconTop
                            wW = .M01_IconLeft
                            Dev_Pos = Val(.M01_DeviceCode)
                            ' Device codes that have no icon picture box are skipped.
                            If PictureBox_DevArrange(Dev_Pos) IsNot Nothing Then
                                DevCopy_Pos = Dev_Pos
                                IconInfo = .M01_other                                                   'アイコン設定情報

                                Use_IconInfo(IconInfo)
                                Dim wDeviceFlg As String = ""
                                ' R_PictureFlg is read after Use_IconInfo has processed this row's
                                ' settings. Values "2" and "3" pass "1" as the device flag to
                                ' Icon_Disp.
                                Select Case Trim(R_PictureFlg)
                                    Case "2", "3"
                                        wDeviceFlg = "1"
                                End Select

                                ' Rows whose icon settings are blank stay hidden, and their locks
                                ' are not applied.
                                If Trim(IconInfo) <> "" Then
                                    Icon_Disp("2", Dev_Pos, R_DMoji, R_DMoji2, R_IconBackColor, R_IconForeColor, wH, wW,
                                              R_IconHigth, R_IconWidth, R_MojiFont, IconInfo, R_DeviceType, R_DeviceTypeName, R_DeviceSubType, R_DeviceSubTypeName, Trim(.M01_yobi(10)),
                                              wDeviceFlg, R_PicturePath, Trim(.M01_RoomCode), .M01_Assetno, .M01_serialno, "SelectOff")
                                    Label_Remarks(Dev_Pos).Text = ""
                                    PictureBox_DevArrange(Dev_Pos).BringToFront()
                                    PictureBox_DevArrange(Dev_Pos).Visible = True
                                    Lock_IconLock(Dev_Pos, DepartLock, DepartExclusive, Updateterminal)
                                End If
                            End If
                        End With
                    Next
                    RDevice_Cnt = ClassDevArrange.GetDevice_Cnt
                    ' RDevice keeps a copy of the loaded rows. ReDim takes the upper bound, so
                    ' RDevice_Cnt + 1 rows are copied.
                    ReDim RDevice(RDevice_Cnt)
                    For wRow = 0 To RDevice_Cnt
                        RDevice(wRow) = ClassDevArrange.Get_Back_DevArrange(wRow)
                    Next

                End If
                Dev_Pos = -1 : DevCopy_Pos = -1     'アイコンはクリックされるまで選ばない

                ' Admins continue to the lock check below. A department staff user outside their
                ' own departments and a reference-only user are locked and leave at once.
                Select Case Trim(UserAuthority)
                    Case "管理者"
                    Case "部署担当"
                        If s_DepartTanto = "Off" Then
                            'テキストボックス使用不可
                            Frm_Btnconfig("Lock", "利用者が操作可能な部署でないため、この部署は参照モードで開いています。")
                            ' The early exit must resume layout itself, and it skips raising
                            ' Panel_button to the front.
                            Me.ResumeLayout()
                            Exit Sub
                        End If
                    Case "参照のみ"
                        Frm_Btnconfig("Lock", "参照のみの利用者のため、この部署は参照モードで開いています。")
                        Me.ResumeLayout()
                        Exit Sub

                End Select
                ' A "Lock" department is read-only. An empty or "UnLock" state first unlocks the
                ' buttons, and any other value leaves them unchanged.
                Select Case Trim(DepartLock)
                    Case "Lock"
                        Frm_Btnconfig("Lock", "この部署はLockされているため、参照モードで開いています。")
                    Case "", "UnLock"
                        Frm_Btnconfig("UnLock", "")
                        Select Case Trim(DepartExclusive)
                            Case "ReadOnly"
                                ' ReadOnly locks only other machines: the terminal whose host name
                                ' matches Updateterminal keeps edit mode.
                                If Trim(Updateterminal) <> Trim(Dns.GetHostName) Then
                                    Frm_Btnconfig("Lock", "この部署はReadOnlyのため、参照モードで開いています。")
                                End If
                        End Select
                End Select

        End Select

        ' The button panel is raised last so that icons and labels brought to the front above do
        ' not cover it.
        Panel_button.BringToFront()
        Me.ResumeLayout()
        ClassDepart = Nothing
        ClassDevArrange = Nothing
        ClassRoom = Nothing

    End Sub

    ''' <summary>
    ''' Hides own-department and other-department small labels with their backgrounds for indexes 0
    ''' through Label_Small_Count, which the label arrays must all cover.
    ''' </summary>
    Private Sub DispNot_DepartSquareSmallLabel()

        For Wi As Integer = 0 To Label_Small_Count
            Label_Small_DevArrange(Wi).Visible = False
            Label_Small_DevArrangeBack(Wi).Visible = False

        Next
        For Wi As Integer = 0 To Label_Small_Count
            Label_Small_DevArrangeOther(Wi).Visible = False
            Label_Small_DevArrangeOtherBack(Wi).Visible = False

        Next
        ' The four department-frame boxes are hidden together with the labels.
        For wCnt = 0 To 3
            PicBox_BaseSquare(wCnt).Visible = False
        Next
    End Sub
#End Region


End Class
