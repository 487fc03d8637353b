' Draws the floor preview on the PictureBox_Split canvas: room outlines with name labels, a code
' label for each device, and shapes the user places. Disp_Room_Init must run first, because it
' builds the fixed pools of 100 room labels and the frame PictureBoxes that Disp_Room and
' Disp_Room_Main later position and move onto the canvas. Stored coordinates for rooms and devices
' are shifted by (-6, -76) and then multiplied by R_SplitRatio, so the preview scale follows that
' shared ratio. Changing the Cmb_DevCode selection reloads the devices and rewrites each
' Label_DevCode through Disp_Label_DevCode, whose text depends on the combo text. Shapes can be
' added only at ratio 1: Shape_Selected hands the shape chosen in cShapeSelector to Shape_Add,
' which appends it to ShapeArrange and saves it.
Partial Public Class DevStokFloorPreview
    Inherits System.Windows.Forms.Form

    '図形配置用


    ''' <summary>
    ''' 室内容表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Disp_Room(Optional ByVal mode As String = "")
        Dim i As Integer
        Dim Rect_Left As Integer
        Dim Rect_Top As Integer

        'コンフィグより
        If mode = "Redisp" Then
            ' "Redisp" redraws from the Config_Room records cached by an earlier DB load, so no
            ' query is made; the first entry whose M02_yobi is Nothing ends the loop.
            For i = 0 To Config_Room.Length - 1
                With Config_Room(i)
                    If .M02_yobi Is Nothing Then Exit For
                    If .M02_yobi(1).Trim <> "" AndAlso .M02_yobi(2).Trim <> "" Then
                        ' M02_yobi(1) and (2) hold the stored left and top as text; for example
                        ' "106" and "176" give 100 and 100 before Disp_Room_Main applies
                        ' R_SplitRatio. A room with either value blank is skipped and its label
                        ' stays hidden.
                        Rect_Left = Val(.M02_yobi(1)) - 6
                        Rect_Top = Val(.M02_yobi(2)) - 76
                        Disp_Room_Main(i, Rect_Left, Rect_Top, .M02_RoomWidth, .M02_RoomHeigth, .M02_RoomCode, .M02_RoomName)
                        Label_Room(i).BringToFront()
                    End If
                End With
            Next
        Else
            'DBより
            Dim clsRoom As New DevClassLib.ClassRoom
            Dim lstr_DepartCode As String = ""
            ' Builds a quoted, comma-separated list of every department code in ridge R_RidgeCode,
            ' such as 'A1','B2', to pass as the room search key; the trailing comma is trimmed
            ' afterwards.
            For i = 0 To DepartMaster.Length - 1
                If DepartMaster(i).RidgeCode = R_RidgeCode Then
                    lstr_DepartCode &= "'" & DepartMaster(i).DepartCode & "',"
                End If
            Next
            lstr_DepartCode = lstr_DepartCode.TrimEnd(","c)
            clsRoom.KeyD_Room.M02_DepartCode = lstr_DepartCode
            clsRoom.RoomSelect(16, clsRoom.KeyD_Room)
            ' Room_Cnt is the last valid index, so -1 means no rooms were found and the cache is
            ' left unchanged.
            If clsRoom.Room_Cnt <> -1 Then
                Dim cnt As Integer = 0
                For i = 0 To clsRoom.Room_Cnt
                    ' Only 100 rooms are drawn, because Disp_Room_Init creates exactly
                    ' Label_Room(0..99).
                    If i > 99 Then Exit For
                    ' Because cnt starts at 0, the first ReDim Preserve shrinks Config_Room to one
                    ' element, so the cache ends up holding exactly the rooms loaded now, ready
                    ' for a later "Redisp" call.
                    ReDim Preserve Config_Room(cnt)
                    Config_Room(cnt) = clsRoom.Back_Room(i)
                    With clsRoom.Back_Room(i)
                        If .M02_yobi(1).Trim <> "" AndAlso .M02_yobi(2).Trim <> "" Then
                            Rect_Left = Val(.M02_yobi(1)) - 6
                            Rect_Top = Val(.M02_yobi(2)) - 76
                            Disp_Room_Main(cnt, Rect_Left, Rect_Top, .M02_RoomWidth, .M02_RoomHeigth, .M02_RoomCode, .M02_RoomName)
                        End If
                    End With
                    ' Every loaded room, even one without coordinates, has its four frame bars
                    ' (indexes cnt*4 to cnt*4+3) and its label moved from the form onto
                    ' PictureBox_Split so they draw over the floor image.
                    For ii As Integer = 0 To 3
                        PictureBox_Split.Controls.Add(PictureBox_Frame(cnt * 4 + ii))
                    Next
                    PictureBox_Split.Controls.Add(Label_Room(cnt))
                    Label_Room(cnt).BringToFront()
                    cnt += 1
                Next
            End If
            clsRoom = Nothing
        End If
    End Sub
    ''' <summary>
    ''' 室内容表示本処理
    ''' </summary>
    ''' <param name="roomIdx"></param>
    ''' <param name="rectLeft"></param>
    ''' <param name="rectTop"></param>
    ''' <param name="rectWidth"></param>
    ''' <param name="rectHeight"></param>
    ''' <param name="roomCode"></param>
    ''' <param name="roomName"></param>
    ''' <remarks></remarks>
    Private Sub Disp_Room_Main(ByVal roomIdx As Integer, ByVal rectLeft As Integer, ByVal rectTop As Integer, _
                               ByVal rectWidth As Integer, ByVal rectHeight As Integer, ByVal roomCode As String, ByVal roomName As String)
        Dim wLoopEndIdx As Integer
        Dim wLoopStartIdx As Integer
        Dim i As Integer

        PictureBox_Split.Refresh()

        ' Position and size are scaled here, so callers pass unscaled values; with a ratio of 0.5,
        ' a room at (100, 100) that is 300 by 200 draws at (50, 50) and is 150 by 100.
        rectLeft = CInt(rectLeft * R_SplitRatio)
        rectTop = CInt(rectTop * R_SplitRatio)
        rectWidth = CInt(rectWidth * R_SplitRatio)
        rectHeight = CInt(rectHeight * R_SplitRatio)

        Label_Room(roomIdx).Location = New Point(rectLeft + 2, rectTop + 2)
        ' The room code and name are joined with no separator.
        Label_Room(roomIdx).Text = roomCode & roomName
        Label_Room(roomIdx).AutoSize = True

        Label_Room(roomIdx).BringToFront()
        Label_Room(roomIdx).Show()

        ' Each room owns four consecutive frame PictureBoxes; room 3, for example, uses frames 12
        ' to 15.
        wLoopEndIdx = roomIdx * 4 + 3
        wLoopStartIdx = roomIdx * 4

        For i = wLoopStartIdx To wLoopEndIdx

            ' Index mod 4 picks the edge: 0 is the top bar, 1 the bottom bar, 2 the left bar and 3
            ' the right bar, each 2 pixels thick. This forms a red rectangle outline without any
            ' drawing calls.
            Select Case (i Mod 4)
                Case 0
                    PictureBox_Frame(i).Top = rectTop
                    PictureBox_Frame(i).Height = 2
                    PictureBox_Frame(i).Left = rectLeft
                    PictureBox_Frame(i).Width = rectWidth
                Case 1
                    PictureBox_Frame(i).Top = rectTop + rectHeight
                    PictureBox_Frame(i).Height = 2
                    PictureBox_Frame(i).Left = rectLeft
                    PictureBox_Frame(i).Width = rectWidth
                Case 2
                    PictureBox_Frame(i).Top = rectTop
                    PictureBox_Frame(i).Height = rectHeight
                    PictureBox_Frame(i).Left = rectLeft
                    PictureBox_Frame(i).Width = 2
                Case 3
                    PictureBox_Frame(i).Top = rectTop
                    PictureBox_Frame(i).Height = rectHeight
                    PictureBox_Frame(i).Left = rectLeft + rectWidth
                    PictureBox_Frame(i).Width = 2
            End Select

            PictureBox_Frame(i).BringToFront()
            PictureBox_Frame(i).Show()

        Next
    End Sub
    ''' <summary>
    ''' 室内容表示初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Disp_Room_Init(Optional ByVal w_scale As Decimal = 1)
        Dim i As Integer
        Dim font_size As Integer
        Dim wfont As Font
        Try
            ' The font size and label size come from Diagram_config(0) and are multiplied by
            ' w_scale, so a scale of 0.5 halves them. A failure here, for example missing config
            ' rows, reaches the message box in the Catch block and leaves the label pools partly
            ' built.
            font_size = CInt(Val(Diagram_config(0).M90_yobi14) * w_scale)
            wfont = New Font("Meiryo UI", font_size, FontStyle.Regular)

            ' The 100-label pool matches the 100-room limit in Disp_Room; labels start hidden and
            ' empty until Disp_Room_Main fills them.
            For i = 0 To 99
                Label_Room(i) = New Label
                Label_Room(i).Name = "Label_Room" & Trim(CStr(i))
                Label_Room(i).BackColor = Color.LightGray
                Label_Room(i).ForeColor = Color.Blue
                Label_Room(i).Font = wfont
                Label_Room(i).Size = New Size(CInt(Val(Diagram_config(0).M90_yobi15) * w_scale), CInt(Val(Diagram_config(0).M90_yobi16) * w_scale))
                Label_Room(i).Text = ""  '名称
                Label_Room(i).Hide()
            Next
            Me.Controls.AddRange(Label_Room)

            '--------------------------------------------------------------------------
            'フレーム用PictureBoxコントロールの作成
            For i = 0 To FrameCount
                PictureBox_Frame(i) = New PictureBox
                PictureBox_Frame(i).Name = "PictureBox_Frame" & Trim(CStr(i))
                PictureBox_Frame(i).BackColor = Color.Red
                PictureBox_Frame(i).Hide()
            Next
            Me.Controls.AddRange(PictureBox_Frame)


        Catch ex As Exception
            MessageBox.Show("マスタ設定を確認してください。" & ex.Message & vbCrLf & ex.StackTrace,
                            System.Reflection.MethodBase.GetCurrentMethod.Name,
                            MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try
    End Sub

    ''' <summary>
    ''' 端末別配置状況コード選択処理(フォント、表示位置変更時)
    ''' </summary>
    ''' <param name="sender">
    ''' イベントソース
    ''' </param>
    ''' <param name="e">
    ''' イベント引数
    ''' </param>
    ''' <remarks>
    ''' </remarks>
    ''' <hisotry>
    ''' </hisotry>
    Private Sub Cmb_DevCode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmb_DevCode.SelectedIndexChanged
        ' FLoad_sw = "On" while the form is loading, which stops the combo's setup from triggering
        ' a device reload.
        If FLoad_sw <> "On" Then
            Cmb_DevCode_Select()
        End If
    End Sub

    ''' <summary>
    ''' 端末別配置状況コード選択処理(図面変更、フォント、表示位置変更時)
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <hisotry>
    ''' </hisotry>
    Private Sub Cmb_DevCode_Select()
        '現在の選択indexを記憶
        R_cmb_DevCode_SelIdx = Cmb_DevCode.SelectedIndex

        'ユーザー設定として記録
        Diagram_config(0).M90_yobi22 = Cmb_DevCode.Text


        Dim w_ClassDevArrange As New DevClassLib.ClassDevArrange
        Dim ret As String
        Dim Disp_SplitIconLeft As Integer, Disp_SplitIconTop As Integer

        '--------------------------------------------------------------------------
        'データの取得処理
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' The result is "OK" on success; any other value leaves every device label as it was.
        ret = w_ClassDevArrange.DeviceSelect(272, w_ClassDevArrange.KeyD_DevArrange, R_DeviceChange, 0, 0, 0, 0, R_SplitName)

        If ret = "OK" Then
            For ii As Integer = 0 To w_ClassDevArrange.Device_Cnt
                ' Stops at Dev_Count so the index never passes the Label_DevCode and
                ' PictureBox_DevArrange arrays.
                If ii > Dev_Count Then
                    Exit For
                End If
                With w_ClassDevArrange.Back_DevArrange(ii)
                    ' Uses the same (-6, -76) offset and R_SplitRatio scaling as room outlines, so
                    ' device labels stay aligned with the rooms.
                    Disp_SplitIconLeft = .M01_SplitIconLeft - 6
                    Disp_SplitIconTop = .M01_SplitIconTop - 76

                    Disp_SplitIconLeft = CInt(Disp_SplitIconLeft * R_SplitRatio)
                    Disp_SplitIconTop = CInt(Disp_SplitIconTop * R_SplitRatio)
                    ' Top is passed before Left, matching the parameter order. "SelectOff" passes
                    ' the asset and serial numbers from this query directly, so no database lookup
                    ' is made for each device.
                    Disp_Label_DevCode(ii _
                                       , .M01_DepartCode.Trim _
                                       , Disp_SplitIconTop _
                                       , Disp_SplitIconLeft _
                                       , .M01_DeviceCode _
                                       , .M01_Assetno _
                                       , .M01_serialno _
                                       , "SelectOff")
                End With
            Next
        End If
        ' Raises every existing device label again after redrawing, so none is left underneath a
        ' room frame or label.
        DevCode_BringToFront()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        w_ClassDevArrange = Nothing
    End Sub

    Private Sub DevCode_BringToFront()
        For ii As Integer = 0 To Icon_Count
            If Label_DevCode(ii) IsNot Nothing Then
                Label_DevCode(ii).BringToFront()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Label_DevCode表示処理
    ''' </summary>
    ''' <param name="ix">インデックス</param>
    ''' <param name="iconTop">iconTop</param>
    ''' <param name="iconLeft">iconLeft</param>
    ''' <param name="para_DeviceCode">DeviceCode</param>
    ''' <param name="para_Assetno">資産番号</param>
    ''' <param name="para_Serialno">連続番号</param>
    ''' <remarks></remarks>
    Private Sub Disp_Label_DevCode(ByVal ix As Integer _
                                 , ByVal departCode As String _
                                 , ByVal iconTop As Integer _
                                 , ByVal iconLeft As Integer _
                                 , Optional ByVal para_DeviceCode As String = "" _
                                 , Optional ByVal para_Assetno As String = "" _
                                 , Optional ByVal para_Serialno As Long = 0 _
                                 , Optional ByVal para_Select As String = "SelectOn" _
                                 )
        ' Font is replaced only when its name, size or style differs, which avoids making a new
        ' Font on every redraw.
        Use_IconInfo(PictureBox_DevArrange(ix).Tag)
        If Label_DevCode(ix).Font.OriginalFontName <> "ＭＳ ゴシック" OrElse Label_DevCode(ix).Font.Size <> R_MojiFont - 1 OrElse Label_DevCode(ix).Font.Style <> FontStyle.Regular Then
            Label_DevCode(ix).Font = New System.Drawing.Font("ＭＳ ゴシック", R_MojiFont - 1, FontStyle.Regular)
        End If
        ' The combo text chooses the label content: device code, asset number shortened by
        ' GetAssetNoDispText, or serial number; any other text gives an empty label.
        Select Case Cmb_DevCode.Text
            Case "端末CD"
                Label_DevCode(ix).Text = "" & para_DeviceCode
            Case "資産番号"
                'selectから来る場合は資産番号を取得する
                If para_Assetno = "" AndAlso para_Select = "SelectOn" Then
                    para_Assetno = Select_DevArrangeAssetno(departCode, para_DeviceCode, "assetno")
                End If
                'フォーム資産番号表示
                Label_DevCode(ix).Text = GetAssetNoDispText(para_Assetno)
            Case "連続番号"
                ' -1 marks an unknown serial number; it is fetched only for "SelectOn" calls. The
                ' default of 0 is shown as it is.
                If para_Serialno = -1 AndAlso para_Select = "SelectOn" Then
                    para_Serialno = Val(Select_DevArrangeAssetno(departCode, para_DeviceCode, "serialno"))
                End If
                'フォーム入力域に表示
                Label_DevCode(ix).Text = "" & para_Serialno
            Case Else
                Label_DevCode(ix).Text = ""
        End Select
        ' Colors are looked up by name with Color.FromName.
        Label_DevCode(ix).BackColor = System.Drawing.Color.FromName(R_IconBackColor)
        Label_DevCode(ix).ForeColor = System.Drawing.Color.FromName(R_IconForeColor)
        Label_DevCode(ix).AutoSize = True
        ' The label sits above the icon by its own height divided by M90_yobi13; for example,
        ' height 12 and divisor 2 place it 6 pixels above iconTop.
        Label_DevCode(ix).Location = New Size(iconLeft, CInt(iconTop - (Label_DevCode(ix).Height / Val(DevArrangeFloor_config(0).M90_yobi13))))

        ' During loading every label is shown; after that, visibility follows the IsAccessible
        ' flag of the matching PictureBox_DevArrange.
        If FLoad_sw = "On" OrElse PictureBox_DevArrange(ix).IsAccessible = True Then
            Label_DevCode(ix).Visible = True
        Else
            Label_DevCode(ix).Visible = False
        End If

        PictureBox_Split.Controls.Add(Label_DevCode(ix))
        Label_DevCode(ix).BringToFront()
    End Sub

    ''' <summary>
    ''' Cuts the asset number as set by M90_yobi23 (length in yobi24, Mid start in yobi25, 1-based);
    ''' for example, "AB12345" with Right 4 gives "2345", and Mid start 3 length 3 gives "123". Any
    ''' other mode gives "".
    ''' </summary>
    Private Function GetAssetNoDispText(ByVal assetNo As String) As String
        GetAssetNoDispText = ""
        Dim pstr_Buf As String = ""
        Select Case Trim(Diagram_config(0).M90_yobi23)
            Case "Right"
                pstr_Buf = Strings.Right(assetNo, CInt(Val(Diagram_config(0).M90_yobi24)))
            Case "Left"
                pstr_Buf = Strings.Left(assetNo, CInt(Val(Diagram_config(0).M90_yobi24)))
            Case "Mid"
                pstr_Buf = Mid(assetNo, CInt(Val(Diagram_config(0).M90_yobi25)), CInt(Val(Diagram_config(0).M90_yobi24)))
        End Select
        GetAssetNoDispText = pstr_Buf.Trim
    End Function

    ''' <summary>
    ''' 資産番号、切替連続番号選択処理
    ''' </summary>
    ''' <param name="w_Devicecode"></param>
    ''' <returns>資産番号</returns>
    ''' <remarks></remarks>
    Private Function Select_DevArrangeAssetno(ByVal w_DepartCode As String, ByVal w_Devicecode As String, Optional ByVal w_mode As String = "") As String
        Dim cls As New DevClassLib.ClassDB

        ' Uses the connection cnn and recordset lobjDevice, both shared at form level; the
        ' connection is closed again before returning.
        cls.DB_Connect(cnn, HiKg, HiKan)

        '(2)データセット作成処理
        lstrSQL = "SELECT serialno,assetno "
        lstrSQL = lstrSQL & " FROM M01_DevArrange "
        lstrSQL = lstrSQL & " Where delflg   = '0'"
        ' Doubling single quotes keeps a quote in the codes from ending the SQL string literal.
        lstrSQL = lstrSQL & " And   departcode = '" & Replace(w_DepartCode, "'", "''") & "'"
        lstrSQL = lstrSQL & " And   devicecode = '" & Replace(w_Devicecode, "'", "''") & "'"

        lobjDevice.Open(lstrSQL, cnn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)

        Select_DevArrangeAssetno = ""
        ' Every matching row overwrites the result, so the last row read wins; when nothing
        ' matches the result is "".
        Do Until lobjDevice.EOF       '終わりのレコードになるまで
            Select Case w_mode
                Case "assetno"
                    Select_DevArrangeAssetno = Type_Null(lobjDevice.Fields("assetno").Value)
                Case "serialno"
                    Select_DevArrangeAssetno = Type_Null(lobjDevice.Fields("serialno").Value)
                ' Any mode other than "serialno" returns the asset number.
                Case Else
                    Select_DevArrangeAssetno = Type_Null(lobjDevice.Fields("assetno").Value)
            End Select
            lobjDevice.MoveNext()  '次のレコードの取得
        Loop
        cls.DB_Disconnect(cnn)
        cls = Nothing
    End Function

    Private Sub Pf_Shape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pf_Shape.Click
        ' Shapes are stored in unscaled canvas pixels, so editing is refused unless the preview is
        ' at 100%.
        If R_SplitRatio <> 1 Then
            MessageBox.Show("編集モード（縮尺100%）で実行してください。", "図形選択", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Only one ShapeSelector window exists at a time; a new one is made only if none exists or
        ' the old one was closed and disposed.
        If cShapeSelector Is Nothing OrElse cShapeSelector.IsDisposed Then
            'ShapeSelector未表示ならば表示
            cShapeSelector = New ShapeSelector("StokFloorPreview", "", "")
            cShapeSelector.Show()
        Else
            'ShapeSelector表示中ならアクティブ化
            cShapeSelector.Show()
            cShapeSelector.Activate()
        End If
    End Sub
    ''' <summary>
    ''' Adds the shape currently chosen in cShapeSelector, using its name and color. It repeats the
    ''' 100% check because the window can stay open while the scale changes.
    ''' </summary>
    Public Sub Shape_Selected()
        If cShapeSelector IsNot Nothing Then
            If R_SplitRatio <> 1 Then
                MessageBox.Show("編集モード（縮尺100%）で実行してください。", "図形配置", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ShapeHandle_Init("Clear", -1)
            Shape_Add(cShapeSelector.ShapeName, cShapeSelector.ShapeColor)
        End If
    End Sub
    Private Sub Shape_Add(ByVal shapeName As String, ByVal shapeColor As String, Optional ByVal shapeLeft As Integer = -999, Optional ByVal shapeTop As Integer = -999, Optional ByVal shapeWidth As Integer = 0, Optional ByVal shapeHeight As Integer = 0)

        ' Appends a new entry at index ShapeArrangeCnt; the count is raised only after the entry
        ' is fully built.
        ReDim Preserve ShapeArrange(ShapeArrangeCnt)
        With ShapeArrange(ShapeArrangeCnt)
            .Clear()
            ' The new code is one more than the largest code among shapes not marked "Del", padded
            ' to four digits: with "0001" and "0003" live it is "0004", and with no shapes it is
            ' "0001".
            .RoomCode = (Shape_GetMaxNumber() + 1).ToString("0000")
            .ShapeName = shapeName
            .ShapeColor = shapeColor

            Select Case .ShapeName
                ' Oval, Rectangle and Triangle can be stretched freely; every other shape keeps a
                ' fixed aspect ratio.
                Case "Oval", "Rectangle", "Triangle"
                    .IsFixedAspect = False
                Case Else
                    .IsFixedAspect = True
            End Select


            .Status = "Add"

            ' A missing or non-positive size uses defaults: 200 by 100 for Oval and Rectangle, 200
            ' by 100 for up and down semicircles, 100 by 200 for left and right semicircles, 100
            ' by 100 for Arrow, Triangle and Star, and 200 by 200 for anything else.
            If shapeWidth <= 0 OrElse shapeHeight <= 0 Then
                'Scratchパネル図形・空間図形表示は半サイズで。
                shapeWidth = 200
                shapeHeight = 200

                Select Case .ShapeName
                    Case "Oval", "Rectangle"
                        shapeHeight = shapeHeight / 2
                    Case "Semicircle_Up", "Semicircle_Down"
                        shapeHeight = shapeHeight / 2
                    Case "Semicircle_Left", "Semicircle_Right"
                        shapeWidth = shapeWidth / 2
                    Case "Arrow", "Triangle", "Star"
                        shapeWidth = 100  '正三角形配置
                        shapeHeight = 100  '正三角形配置
                End Select
            Else
                ' A supplied size is limited to between 30 pixels and the size of
                ' PictureBox_Split.
                If shapeWidth < 30 Then shapeWidth = 30
                If shapeHeight < 30 Then shapeHeight = 30
                If shapeWidth > PictureBox_Split.Width Then shapeWidth = PictureBox_Split.Width
                If shapeHeight > PictureBox_Split.Height Then shapeHeight = PictureBox_Split.Height
            End If

            .ShapeWidth = shapeWidth
            .ShapeHeight = shapeHeight

            ' -999 means no position was given. The shape is then centered in the visible
            ' Panel_Base2 area, allowing for the canvas offset: a panel of 800 by 600, a canvas at
            ' (-100, -50) and a shape of 200 by 100 give (400, 300).
            If shapeLeft = -999 OrElse shapeTop = -999 Then
                '図形表示位置は左上ではなく、中央に
                shapeLeft = Panel_Base2.Width / 2 - PictureBox_Split.Left - shapeWidth / 2
                shapeTop = Panel_Base2.Height / 2 - PictureBox_Split.Top - shapeHeight / 2
            End If
            .ShapeLeft = shapeLeft
            .ShapeTop = shapeTop

            ' The PictureBox stays hidden until its size, mouse handlers and shaped region are set
            ' up.
            .Picture = New PictureBox
            .Picture.Hide()
            .Picture.Name = "PicShape" & ShapeArrangeCnt
            .Picture.BackColor = System.Drawing.Color.FromName(.ShapeColor)
            .Picture.Width = .ShapeWidth
            .Picture.Height = .ShapeHeight
            .Picture.Left = .ShapeLeft
            .Picture.Top = .ShapeTop
            .Picture.Cursor = System.Windows.Forms.Cursors.Hand
            AddHandler .Picture.MouseDown, AddressOf PicShape_MouseDown
            AddHandler .Picture.MouseMove, AddressOf PicShape_MouseMove
            AddHandler .Picture.MouseUp, AddressOf PicShape_MouseUp
            Shape_SetRegion(.Picture, .ShapeName, 0)

            PictureBox_Split.Controls.Add(.Picture)
            ' Sent to the back so room frames, room labels and device labels stay above shapes.
            .Picture.SendToBack()
            .Picture.Show()
        End With

        ShapeArrangeCnt += 1
        ' The count has already been raised, so ShapeArrangeCnt - 1 is the index of the shape just
        ' added.
        Shape_Save(ShapeArrangeCnt - 1)
    End Sub

    Private Function Shape_GetMaxNumber() As Integer
        Shape_GetMaxNumber = 0
        For ii As Integer = 0 To ShapeArrangeCnt - 1
            ' Codes are compared as numbers with Val, and deleted shapes are ignored, so the code
            ' of a deleted top shape can be given out again.
            If ShapeArrange(ii).Status <> "Del" AndAlso Shape_GetMaxNumber < Val(ShapeArrange(ii).RoomCode) Then
                Shape_GetMaxNumber = Val(ShapeArrange(ii).RoomCode)
            End If
        Next
    End Function
End Class
