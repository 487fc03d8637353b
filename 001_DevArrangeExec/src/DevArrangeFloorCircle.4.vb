' Draws room outlines and device captions over the floor-plan picture, and runs the relocation
' drawing export from the sub-mode menu. Disp_Room_Init must run first: it creates 100 room labels
' and 401 red frame boxes, and Disp_Room then positions them per room through Disp_Room_Main and
' moves them into PictureBox_Split. The device-code combo box sets which field each device caption
' shows. Disp_Label_DevCode can read a missing asset or serial number from M01_DevArrange through
' Select_DevArrangeAssetno. RelocationListOutput reads a target list, saves two images per device,
' and builds the Excel workbook. Its loop reads the BtnSubModeOk.Tag value that the two sub-mode
' button handlers set to "Stop".
Imports DevClassLib

Partial Public Class DevArrangeFloorCircle
    Inherits System.Windows.Forms.Form

    ' HikanConst      ※01以降 追加
    ' GetDBmaster     ※01以降 追加

    ' SQL用

    Private Const FrameCount As Integer = 400

    ''' <summary>
    ''' Loads the rooms of the departments that belong to the current ridge and lays out at most 100
    ''' of them; rooms beyond index 99 are ignored.
    ''' </summary>
    Private Sub Disp_Room()

        Dim ClassRoom As New ClassRoom

        Dim w_DepartCode As String = ""

        ' Builds a quoted, comma-separated list of department codes. For example, codes D1 and D2
        ' give "'D1','D2',", and the trim below turns it into "'D1','D2'". If no department
        ' matches, the list stays empty.
        For ix As Integer = 0 To DepartMaster.Length - 1
            If (DepartMaster(ix).RidgeCode = R_RidgeCode) Then
                w_DepartCode = w_DepartCode & "'" & DepartMaster(ix).DepartCode & "',"
            End If
        Next

        w_DepartCode = w_DepartCode.TrimEnd(",")

        ClassRoom.KeyD_Room.M02_DepartCode = w_DepartCode
        Call ClassRoom.RoomSelect(16, ClassRoom.KeyD_Room)

        ' Room_Cnt of -1 means no rows. Any other value is the last valid index of Back_Room, so
        ' the loop runs inclusive to it.
        If ClassRoom.Room_Cnt <> -1 Then
            ' 処理対象データあり
            For ix As Integer = 0 To ClassRoom.Room_Cnt
                If (ix > 99) Then
                    Exit For
                End If
                ' In VB, a local declared without an initializer inside a loop keeps its value
                ' between iterations, so w_TmpIx counts 0, 1, 2... in step with the increment at
                ' the end of the body.
                Dim w_TmpIx As Integer
                Config_Room(w_TmpIx) = ClassRoom.Back_Room(ix)

                With ClassRoom.Back_Room(ix)
                    ' Only rooms with both stored coordinates are drawn. A room without them still
                    ' uses a slot, and its hidden label and frames are still added below.
                    If .M02_yobi(1).Trim <> "" AndAlso .M02_yobi(2).Trim <> "" Then
                        ' The stored coordinates are shifted by the same -6/-76 offset used for
                        ' device icons. For example, stored values 106 and 176 place the outline
                        ' at (100, 100).
                        Dim w_x As Integer = Val(.M02_yobi(1)) - 6
                        Dim w_y As Integer = Val(.M02_yobi(2)) - 76
                        Call Disp_Room_Main(w_TmpIx, w_x, w_y, .M02_RoomWidth, .M02_RoomHeigth, .M02_RoomCode, .M02_RoomName)
                    End If
                End With

                ' Adding the four frames and the label to PictureBox_Split moves them out of the
                ' form's own Controls collection, where Disp_Room_Init put them, so they are drawn
                ' inside the floor picture.
                For ix_F = 0 To 3
                    PictureBox_Split.Controls.Add(PictureBox_Frame((w_TmpIx * 4) + ix_F))
                Next

                PictureBox_Split.Controls.Add(Label_Room(w_TmpIx))
                Label_Room(w_TmpIx).BringToFront()

                w_TmpIx = w_TmpIx + 1
            Next


        End If
        ClassRoom = Nothing
    End Sub

    ''' <summary>
    ''' Draws one room as its label plus four 2-pixel red bars. Frame slots roomIdx*4 to roomIdx*4+3
    ''' belong to the room; for example, room 3 uses frames 12 to 15.
    ''' </summary>
    Private Sub Disp_Room_Main(ByVal roomIdx As Integer, ByVal rectLeft As Integer, ByVal rectTop As Integer,
                               ByVal rectWidth As Integer, ByVal rectHeight As Integer, ByVal roomCode As String, ByVal roomName As String)

        PictureBox_Split.Refresh()

        'ラベルを描く
        Label_Room(roomIdx).Location = New Point(rectLeft + 2, rectTop + 2)
        Label_Room(roomIdx).Text = roomCode & roomName
        Label_Room(roomIdx).AutoSize = True
        Label_Room(roomIdx).BringToFront()
        Label_Room(roomIdx).Show()

        Dim startIx As Integer = roomIdx * 4
        Dim frameIx As Integer = 0

        For ix = startIx To (roomIdx * 4) + 3
            ' The slot's position within its group of four picks the edge: 0 is the top edge, 1
            ' the bottom edge at top+height, 2 the left edge, and 3 the right edge at left+width.
            frameIx = ix Mod 4

            Select Case frameIx
                Case 0
                    PictureBox_Frame(ix).Top = rectTop
                    PictureBox_Frame(ix).Height = 2
                    PictureBox_Frame(ix).Left = rectLeft
                    PictureBox_Frame(ix).Width = rectWidth
                Case 1
                    PictureBox_Frame(ix).Top = rectTop + rectHeight
                    PictureBox_Frame(ix).Height = 2
                    PictureBox_Frame(ix).Left = rectLeft
                    PictureBox_Frame(ix).Width = rectWidth
                Case 2
                    PictureBox_Frame(ix).Top = rectTop
                    PictureBox_Frame(ix).Height = rectHeight
                    PictureBox_Frame(ix).Left = rectLeft
                    PictureBox_Frame(ix).Width = 2
                Case 3
                    PictureBox_Frame(ix).Top = rectTop
                    PictureBox_Frame(ix).Height = rectHeight
                    PictureBox_Frame(ix).Left = rectLeft + rectWidth
                    PictureBox_Frame(ix).Width = 2
            End Select

            PictureBox_Frame(ix).BringToFront()
            PictureBox_Frame(ix).Show()
        Next

    End Sub

    ''' <summary>
    ''' Allocates the reusable room labels, frame boxes and Config_Room. Label font and size come
    ''' from the diagram configuration multiplied by w_scale. Any failure, such as bad configuration
    ''' values, is shown in a message box that names this method.
    ''' </summary>
    Private Sub Disp_Room_Init(Optional ByVal w_scale As Decimal = 1)

        Try
            ' The configured font size is scaled, then converted to a whole number when stored in
            ' an Integer.
            Dim w_MojiFont As Integer = Val(Diagram_config(0).M90_yobi14) * w_scale

            ' フォントオブジェクトを生成します.
            Dim font As New Font("Meiryo UI", w_MojiFont, FontStyle.Regular)

            For ix As Integer = 0 To 99

                Label_Room(ix) = New Label
                Label_Room(ix).Name = "Label_Room" & Trim(ix)
                Label_Room(ix).BackColor = Color.LightGray
                Label_Room(ix).ForeColor = Color.Blue
                Label_Room(ix).Font = font
                Label_Room(ix).Size = New Size(Val(Diagram_config(0).M90_yobi15) * w_scale, Val(Diagram_config(0).M90_yobi16) * w_scale)
                Label_Room(ix).Text = ""
                ' Labels start hidden and empty; Disp_Room_Main fills them in and shows only the
                ' rooms that are drawn.
                Label_Room(ix).Hide()
            Next

            Me.Controls.AddRange(Label_Room)

            For ix As Integer = 0 To FrameCount
                PictureBox_Frame(ix) = New PictureBox
                PictureBox_Frame(ix).Name = "PictureBox_Frame" & Trim(ix)
                PictureBox_Frame(ix).BackColor = Color.Red
                PictureBox_Frame(ix).Hide()
            Next

            Me.Controls.AddRange(PictureBox_Frame)

            ' ReDim without Preserve resets Config_Room to 100 empty entries, matching the 0 to 99
            ' limit in Disp_Room.
            ReDim Config_Room(99)

        Catch ex As Exception
            MessageBox.Show("マスタ設定を確認してください。" & ex.Message & vbCrLf & ex.StackTrace, System.Reflection.MethodBase.GetCurrentMethod.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Cmb_DevCode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DevCode.SelectedIndexChanged
        ' Ignored while the form is still loading, so setting the combo box during load does not
        ' reload every device.
        If FLoad_sw = "On" Then
            Exit Sub
        End If
        R_cmb_DevCode_SelIdx = Cmb_DevCode.SelectedIndex
        ' The selected caption field is written back into the diagram configuration as M90_yobi22.
        Diagram_config(0).M90_yobi22 = Cmb_DevCode.Text

        Dim w_MsgID As String
        Dim ClassDevArrange As New ClassDevArrange

        Dim w_X As Integer
        Dim w_Y As Integer

        Cursor.Current = Cursors.WaitCursor
        w_MsgID = ClassDevArrange.DeviceSelect(272, ClassDevArrange.KeyD_DevArrange, R_DeviceChange, 0, 0, 0, 0, R_SplitName)
        If w_MsgID = "OK" Then
            For ix = 0 To ClassDevArrange.Device_Cnt
                ' Stops at Dev_Count so that ix never goes past the range of device labels and
                ' icon boxes.
                If (ix > Dev_Count) Then
                    Exit For
                End If

                ' 画面在籍データ読込
                With ClassDevArrange.Back_DevArrange(ix)

                    w_X = .M01_SplitIconLeft - 6
                    w_Y = .M01_SplitIconTop - 76
                    ' "SelectOff" stops Disp_Label_DevCode from querying the database for each
                    ' device; it shows only the values this select already returned. Top is passed
                    ' before left, matching that method's parameter order.
                    Call Disp_Label_DevCode(ix, .M01_DepartCode.Trim, w_Y, w_X, .M01_DeviceCode, .M01_Assetno, .M01_serialno, "SelectOff")

                End With
            Next
        End If
        ' Runs even when the select does not return "OK", so existing captions are still raised
        ' above other controls.
        Call DevCode_BringToFront()
        Cursor.Current = Cursors.Default
        ClassDevArrange = Nothing
    End Sub

    ''' <summary>
    ''' Raises every created device caption from 0 to Icon_Count; empty slots are skipped.
    ''' </summary>
    Private Sub DevCode_BringToFront()
        For ix_icon = 0 To Icon_Count
            If Label_DevCode(ix_icon) IsNot Nothing Then
                Label_DevCode(ix_icon).BringToFront()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the caption above one device icon. The text depends on the combo box selection: device
    ''' code, shortened asset number, or serial number.
    ''' </summary>
    Private Sub Disp_Label_DevCode(ix As Integer, departCode As String, iconTop As Integer, iconLeft As Integer, Optional para_DeviceCode As String = "", Optional para_Assetno As String = "", Optional para_Serialno As Long = 0, Optional para_Select As String = "SelectOn")

        IconInfo = PictureBox_DevArrange(ix).Tag
        Call Use_IconInfo(IconInfo)

        ' A new font is created only when the current one differs in name, size or style, so
        ' repeated calls reuse the label's existing font.
        If Label_DevCode(ix).Font.OriginalFontName <> "ＭＳ ゴシック" OrElse Label_DevCode(ix).Font.Size <> R_MojiFont - 1 OrElse Label_DevCode(ix).Font.Style <> FontStyle.Regular Then
            Label_DevCode(ix).Font = New Font("ＭＳ ゴシック", R_MojiFont - 1, FontStyle.Regular)
        End If

        Select Case Cmb_DevCode.Text
            Case "端末CD"
                Label_DevCode(ix).Text = para_DeviceCode
            Case "資産番号"
                ' An asset number is looked up only when none was given and the caller asked for a
                ' lookup ("SelectOn").
                If para_Assetno = "" AndAlso para_Select = "SelectOn" Then
                    para_Assetno = Select_DevArrangeAssetno(departCode, para_DeviceCode, "assetno")
                End If
                Label_DevCode(ix).Text = GetAssetNoDispText(para_Assetno)
            Case "連続番号"
                ' The serial lookup runs only for an explicit -1. The default value of 0 is shown
                ' as is.
                If para_Serialno = -1 AndAlso para_Select = "SelectOn" Then
                    para_Serialno = Val(Select_DevArrangeAssetno(departCode, para_DeviceCode, "serialno"))
                End If
                Label_DevCode(ix).Text = para_Serialno
            Case Else
                Label_DevCode(ix).Text = ""
        End Select

        Label_DevCode(ix).BackColor = Color.FromName(R_IconBackColor)
        Label_DevCode(ix).ForeColor = Color.FromName(R_IconForeColor)

        Label_DevCode(ix).AutoSize = True
        ' The caption sits just above the icon: its top is the icon top minus the label's height,
        ' measured after AutoSize has fitted the text.
        Label_DevCode(ix).Location = New Size(iconLeft, iconTop - Label_DevCode(ix).Height)

        ' With the startup filter active, the caption follows the icon's IsAccessible flag.
        ' Otherwise the caption is also forced visible while the form is loading.
        If (Me.Flg_StartUpFilter) Then
            Label_DevCode(ix).Visible = PictureBox_DevArrange(ix).IsAccessible
        Else
            Label_DevCode(ix).Visible = (FLoad_sw = "On") OrElse PictureBox_DevArrange(ix).IsAccessible
        End If
        Label_DevCode(ix).BringToFront()
        PictureBox_Split.Controls.Add(Label_DevCode(ix))

    End Sub

    ''' <summary>
    ''' Shortens an asset number as the configuration directs. M90_yobi23 chooses Right, Left or
    ''' Mid, M90_yobi24 is the length, and M90_yobi25 is Mid's 1-based start. For example, "AB12345"
    ''' gives "2345" with Right and length 4, and "12" with Mid, start 3 and length 2. Any other
    ''' mode gives an empty string.
    ''' </summary>
    Private Function GetAssetNoDispText(assetNo As String) As String

        GetAssetNoDispText = ""

        Dim assetNoDispText As String = ""

        Select Case Trim(Diagram_config(0).M90_yobi23)
            Case "Right"
                assetNoDispText = Strings.Right(assetNo, Val(Diagram_config(0).M90_yobi24))
            Case "Left"
                assetNoDispText = Strings.Left(assetNo, Val(Diagram_config(0).M90_yobi24))
            Case "Mid"
                assetNoDispText = Mid(assetNo, Val(Diagram_config(0).M90_yobi25), Val(Diagram_config(0).M90_yobi24))
        End Select

        GetAssetNoDispText = assetNoDispText.Trim

    End Function

    ''' <summary>
    ''' Reads the serial number or asset number of one active (delflg '0') device in the given
    ''' department. If no row matches, the result is empty. If several rows match, the last row read
    ''' wins, because each row overwrites the result.
    ''' </summary>
    Private Function Select_DevArrangeAssetno(w_DepartCode As String, w_Devicecode As String, Optional w_mode As String = "") As String

        Select_DevArrangeAssetno = ""

        Dim DB As New ClassDB

        Call DB.DB_Connect(cnn, HiKg, HiKan)

        lstrSQL = "SELECT serialno,assetno "
        lstrSQL += " FROM M01_DevArrange "
        lstrSQL += " Where delflg   = '0'"
        ' Single quotes in the codes are doubled so each value stays inside its SQL string
        ' literal.
        lstrSQL += " And   departcode = " & "'" & Replace(w_DepartCode, "'", "''") & "'"
        lstrSQL += " And   devicecode = " & "'" & Replace(w_Devicecode, "'", "''") & "'"

        lobjDevice.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)

        Select_DevArrangeAssetno = ""

        Do Until lobjDevice.EOF
            Select Case w_mode
                Case "assetno"
                    Select_DevArrangeAssetno = Type_Null(lobjDevice.Fields("assetno").Value)
                Case "serialno"
                    Select_DevArrangeAssetno = Type_Null(lobjDevice.Fields("serialno").Value)
                Case Else
                    Select_DevArrangeAssetno = Type_Null(lobjDevice.Fields("assetno").Value)
            End Select


            lobjDevice.MoveNext()
        Loop
        Call DB.DB_Disconnect(cnn)
        DB = Nothing

    End Function

#Region "サブモード共通メニュー処理"

    ''' <summary>
    ''' The button's caption selects the action. During an export, RelocationListOutput_BtnCtrl
    ''' changes the caption to "中断", so a click here asks to stop and sets Tag to "Stop". The output
    ''' loop checks that Tag before each device.
    ''' </summary>
    Private Sub BtnSubModeOk_Click(sender As Object, e As EventArgs) Handles BtnSubModeOk.Click

        Select Case R_Proc
            Case "RelocationList"
                Select Case BtnSubModeOk.Text
                    Case "印刷"
                        Call RelocationListPrint()
                    Case "出力"
                        Call RelocationListOutput()
                    Case "中断"
                        If (MessageBox.Show("処理を中断しますか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes) Then
                            BtnSubModeOk.Tag = "Stop"
                        End If
                    Case Else
                End Select
        End Select

    End Sub

    Private Sub BtnSubModeCancel_Click(sender As Object, e As EventArgs) Handles BtnSubModeCancel.Click
        Select Case R_Proc
            Case "RelocationList"
                ' Pf_Close is disabled only while an export runs. An enabled button therefore
                ' means idle, so the form just closes; otherwise the user is asked whether to
                ' stop.
                If Pf_Close.Enabled Then
                    Pf_Close.PerformClick()
                ElseIf (MessageBox.Show("ただいま処理中です。中断して終了しますか？", "移設図面出力", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes) Then
                    BtnSubModeOk.Tag = "Stop"
                End If
            Case Else
                PnlSubModeMenu.Hide()
        End Select
    End Sub

    ''' <summary>
    ''' Exports relocation drawings for the devices named in the target list file in two phases.
    ''' Phase one centers each device and saves a client image and a map image. Phase two builds an
    ''' Excel workbook from those images, then opens it.
    ''' </summary>
    Private Sub RelocationListOutput()

        ' The confirmation is shown only when an Excel process is already running; Cancel ends the
        ' export before anything is read.
        If Diagnostics.Process.GetProcessesByName("EXCEL").Length > 0 Then
            Dim result = MessageBox.Show("この処理を行うと、" & vbCrLf & "Excelを起動して移設図面を出力します。" & vbCrLf & vbCrLf, "処理確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
            If result = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        End If

        Dim classCommon As New ClassCommon

        RelocationInfo.Clear()
        RelocationInfo.baseDirName = classCommon.Get_Default("資料先Path")
        RelocationInfo.inputDirName = classCommon.Get_Default("XslPath")
        RelocationInfo.outputDirName = classCommon.Get_Default("XslOutPath")
        RelocationInfo.outputSubDirName = "移設"
        RelocationInfo.outputPath = RelocationInfo.baseDirName & RelocationInfo.outputDirName & "\" & RelocationInfo.outputSubDirName
        ' A relative path starting with ".." is resolved against the current working directory.
        If (RelocationInfo.outputPath.StartsWith("..")) Then
            RelocationInfo.outputPath = IO.Path.GetFullPath(RelocationInfo.outputPath)
        End If
        RelocationInfo.buttonName = BtnSubModeOk.Text
        RelocationInfo.departCode = R_ProcSub
        classCommon = Nothing

        Dim targetListFileName As String = ""
        Dim outputTmpSubDirName As String = "Relocation_Tmp"

        Dim freeNumber As Long

        Dim targetDevCodes() As String = {""}
        Dim targetLineIx As Integer = 0
        Dim readLine As String

        targetListFileName = RelocationInfo.outputPath & "\" & outputTmpSubDirName & "\Target" & RelocationInfo.departCode & ".Txt"
        Try
            freeNumber = FreeFile()

            FileOpen(freeNumber, targetListFileName, OpenMode.Input)
            ' Lines starting with "#" are headers: "#|FileHeader" carries the floor image name,
            ' and any other "#" line is skipped. Each other non-empty line is one device code. For
            ' example, the lines "#x", "A001", "", "A002" give {"A001", "A002"} and a targetLineIx
            ' of 2.
            Do Until EOF(freeNumber)
                readLine = LineInput(freeNumber)

                If (readLine.Length > 0) Then
                    If (readLine.Substring(0, 1) = "#") Then
                        If (readLine.StartsWith("#|FileHeader")) Then
                            RelocationInfo.floorFileName = GetTargetSplitData("FloorImage", readLine, "|")
                            RelocationInfo.floorName = GetTargetSplitData(0, RelocationInfo.floorFileName, ".")
                        End If
                    Else
                        ReDim Preserve targetDevCodes(targetLineIx)
                        targetDevCodes(targetLineIx) = readLine
                        targetLineIx = targetLineIx + 1
                    End If
                End If
            Loop

        Catch ex As Exception
            MessageBox.Show("出力対象一覧(" & targetListFileName & ")を取得できませんでした。移設図面出力一覧画面に戻って、もう一度実行してください。" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, "移設図面出力", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Finally
            ' The file number is released whether reading succeeded or failed.
            FileClose(freeNumber)
        End Try

        If (targetLineIx = 0) Then
            MessageBox.Show("出力対象端末はありません。", "移設図面出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        '作成する Excelファイルフルパス名を形成する
        Try
            Using sfd As New SaveFileDialog
                With sfd
                    .Title = "移設図面の保存ファイル名を指定"
                    .Filter = "Excelファイル|*.xlsx"
                    ' The default name is the configured prefix, the department code and today's
                    ' date, for example prefix_D1_20XX0101.xlsx. If the dialog fails or is
                    ' cancelled, the path is left empty, which later counts as a cancel.
                    .FileName = RelocationList_config(0).M90_yobi8 & "_" & RelocationInfo.departCode & "_" & Now.ToString("yyyyMMdd") & ".xlsx"
                    .InitialDirectory = RelocationInfo.outputPath
                End With

                If sfd.ShowDialog() = DialogResult.OK Then
                    RelocationInfo.outputExcelFullPath = sfd.FileName
                Else
                    RelocationInfo.outputExcelFullPath = ""
                End If
            End Using
        Catch ex As Exception
            RelocationInfo.outputExcelFullPath = ""
        End Try

        '指定された場合
        If (Trim(RelocationInfo.outputExcelFullPath) <> "") Then

            Dim fileInfo As IO.FileInfo = New System.IO.FileInfo(RelocationInfo.outputExcelFullPath)
            Dim excelName As String = fileInfo.Name
            If (fileInfo.Exists) Then
                Try
                    ' Renaming an existing file to .BK and back checks that no other process has
                    ' it locked. MoveTo repoints fileInfo to the .BK name, which is why the
                    ' original name is saved in excelName and used to move it back.
                    fileInfo.MoveTo(fileInfo.DirectoryName & "\" & fileInfo.Name & ".BK")
                    fileInfo.MoveTo(fileInfo.DirectoryName & "\" & excelName)
                Catch ex As Exception
                    MessageBox.Show("【" & fileInfo.Name & "】は" & vbCrLf & "他のユーザーが使用中のため保存できませんでした。" & vbCrLf & "", "処理結果", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    RelocationInfo.outputExcelFullPath = ""
                End Try
            End If

        End If

        '作成ファイル名が取得できなければキャンセルとみなす
        If (RelocationInfo.outputExcelFullPath <> "") Then

            RelocationListOutput_BtnCtrl(False)
            ' This Tag marks a running export; it is replaced by "Stop" if either sub-mode button
            ' asks to stop.
            BtnSubModeOk.Tag = "Start"
            LblSubModeMsg.Text = "移設図面出力処理 【フェーズ1】：イメージ出力中..."
            LblSubModeMsg.Refresh()

            Cursor.Current = Cursors.WaitCursor
            Dim targetTmp_SubdirName As String = outputTmpSubDirName & "\" & RelocationInfo.departCode
            Dim jpegFileName As String = ""
            Dim jobExecStatus As Boolean = True
            Dim outputCtrCount As Integer = 0
            Dim skipCtrCount As Integer = 0

            PicCircle.BringToFront()

            Try
                'Dir存在確認
                System.IO.Directory.CreateDirectory(RelocationInfo.outputPath)
                'フィルタ用Dir作成
                Dim directoryName As String = RelocationInfo.outputPath & "\" & targetTmp_SubdirName

                System.IO.Directory.CreateDirectory(directoryName)
                'フィルタ用Dir作成
                Try
                    ' Creating, deleting and recreating the folder leaves an empty temporary image
                    ' folder for this department. A failure to delete is ignored, and the Finally
                    ' block still makes sure the folder exists.
                    IO.Directory.Delete(directoryName, True)
                Catch ex As Exception

                Finally
                    System.IO.Directory.CreateDirectory(directoryName)
                End Try

                For cnt As Integer = 0 To targetLineIx - 1

                    If (BtnSubModeOk.Tag.ToString = "Stop") Then
                        Exit For
                    End If

                    ' Lets pending button clicks run, so a stop request can set Tag before the
                    ' next check.
                    Application.DoEvents()

                    LblSubModeMsg2.Text = (1 + cnt).ToString & " / " & targetLineIx.ToString
                    LblSubModeMsg2.Refresh()

                    '対象客先呼出IDに対して該当アイコンを表示する
                    If (Not Disp_TargetIconToCenter(targetDevCodes(cnt), "RelocationList")) Then
                        skipCtrCount = skipCtrCount + 1
                    Else
                        'フロアマップと端末一覧を作成(フロアマップ→端末一覧)

                        Me.Refresh() 'Required

                        ' Image names carry a 1-based sequence number. For example, the first code
                        ' A001 gives Client_1_A001.jpg and Map_1_A001.jpg.
                        jpegFileName = (1 + cnt).ToString & "_" & targetDevCodes(cnt) & ".jpg"

                        '客先・Map独自フロア画像一括出力
                        targetListFileName = RelocationInfo.outputPath & "\" & targetTmp_SubdirName & "\Client_" & jpegFileName
                        jobExecStatus = SaveFloorImageClient("RelocationList", False, targetListFileName)
                        If Not jobExecStatus Then
                            Exit For
                        End If

                        targetListFileName = RelocationInfo.outputPath & "\" & targetTmp_SubdirName & "\Map_" & jpegFileName
                        jobExecStatus = SaveFloorImageMap("RelocationList", False, targetListFileName)
                        If Not jobExecStatus Then
                            Exit For
                        End If
                        ' Counts only devices whose client and map images were both saved; phase
                        ' two runs only if this is above zero.
                        outputCtrCount = outputCtrCount + 1
                    End If

                Next

                If Not jobExecStatus Then
                    MessageBox.Show("画像ファイル(" & jpegFileName & ")を保存できません。移設図面出力一覧画面に戻って、もう一度実行してください。", "移設図面出力", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

            Catch ex As Exception
                MessageBox.Show("一時ファイルを作成できませんでした。移設図面出力一覧画面に戻って、もう一度実行してください。" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, "移設図面出力", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            Finally
                ' Controls are re-enabled even when phase one ends early, so the form does not
                ' stay locked.
                RelocationListOutput_BtnCtrl(True)
                Cursor.Current = Cursors.Default
            End Try

            ' A stop request skips the Excel phase and closes the form.
            If BtnSubModeOk.Tag.ToString = "Stop" Then
                Pf_Close.PerformClick()
                Exit Sub
            End If

            RelocationListOutput_BtnCtrl(False)
            Cursor.Current = Cursors.WaitCursor
            LblSubModeMsg.Text = "移設図面出力処理 【フェーズ2】：Excel出力中..."
            LblSubModeMsg.Refresh()

            LblSubModeMsg2.Text = "準備中"
            LblSubModeMsg2.Refresh()

            If (outputCtrCount = 0) Then
                MessageBox.Show("出力対象端末はありません。", "移設図面出力", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else

                ' The floor name is derived again from floorFileName, which was read from the
                ' target list header, before the workbook is built.
                RelocationInfo.floorName = GetTargetSplitData(0, RelocationInfo.floorFileName, ".")

                If Not RelocationListOutput_Excel(targetDevCodes, "Excel") Then
                    MessageBox.Show("移設図面を作成できませんでした。移設図面出力一覧画面に戻って、もう一度実行してください。", "移設図面出力", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else

                    LblSubModeMsg.Text = "移設図面出力処理 【出力完了】"
                    MessageBox.Show("移設図面の作成が完了しました。保存先：" & RelocationInfo.outputExcelFullPath, "移設図面出力", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    'Excelで開く
                    ExcelPreview(RelocationInfo.outputExcelFullPath)
                End If
            End If

            GC.Collect()
            RelocationListOutput_BtnCtrl(True)
            Cursor.Current = Cursors.Default

            ' The form closes after phase two whatever its result.
            Pf_Close.PerformClick()

        End If

    End Sub

    ''' <summary>
    ''' Locks or unlocks the controls around an export. While locked, the OK button reads "中断" so a
    ''' click stops the run, and the disabled Pf_Close tells the cancel handler that work is in
    ''' progress. Unlocking restores the caption saved in RelocationInfo.buttonName.
    ''' </summary>
    Private Sub RelocationListOutput_BtnCtrl(enableFlg As Boolean)
        If (enableFlg) Then
            BtnSubModeOk.Text = RelocationInfo.buttonName
        Else
            BtnSubModeOk.Text = "中断"
        End If

        PF_Filter.Enabled = enableFlg
        Pf_Close.Enabled = enableFlg

        Cmb_DevCode.Enabled = enableFlg
        Cmb_RemarksDisp.Enabled = enableFlg
        Check_Depart.Enabled = enableFlg
    End Sub

#End Region

End Class
