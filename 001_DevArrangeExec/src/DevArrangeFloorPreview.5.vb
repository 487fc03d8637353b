' Draws room outlines and room-name labels over the floor preview, scaled by R_SplitRatio, writes
' a code chosen in Cmb_DevCode beside each device icon, and adds user-chosen shapes to
' PictureBox_Split. Disp_Room_Init has to run before Disp_Room_Main, because it creates the
' Label_Room and PictureBox_Frame controls that Disp_Room_Main later moves and shows. Changing the
' combo reloads device records through ClassDevArrange and relabels each icon through
' Disp_Label_DevCode, which can also query M01_DevArrange for one device. Shapes are placed only
' at ratio 1: the ShapeSelector window calls Shape_Selected, which clears the handles and appends
' and saves a new ShapeArrange entry through Shape_Add.
Imports ADODB
Imports DevClassLib.ClassDevArrange.DevArrangeClassData


Partial Public Class DevArrangeFloorPreview
    Inherits System.Windows.Forms.Form

#Region "定数"

#End Region

#Region "変数"

    'ADO

    '部課存在フラグ

    'Icon数あり

    'Icon

    '図形

#End Region

#Region "Label定義（集約部門）"

    '集約枠名（Label)

#End Region

#Region "PictureBox定義（集約枠）"


#End Region

#Region "集約枠表示"

    '集約罫線表示処理（集約枠のみ）
    Private Sub Disp_Room_Main(
        ByVal roomIdx As Integer,
        ByVal rectLeft As Integer,
        ByVal rectTop As Integer,
        ByVal rectWidth As Integer,
        ByVal rectHeight As Integer,
        ByVal roomCode As String,
        ByVal roomName As String
        )

        PictureBox_Split.Refresh()

        ' Coordinates arrive at full scale and are multiplied by R_SplitRatio, then stored back
        ' into Integer parameters, so the result is rounded; for example, left 150 at ratio 0.5
        ' becomes 75.
        rectLeft = rectLeft * R_SplitRatio
        rectTop = rectTop * R_SplitRatio
        rectWidth = rectWidth * R_SplitRatio
        rectHeight = rectHeight * R_SplitRatio

        ' The label is offset 2 px from the top-left corner so that it sits inside the 2-px
        ' outline lines.
        Label_Room(roomIdx).Location = New Point(rectLeft + 2, rectTop + 2)
        Label_Room(roomIdx).Text = roomCode & roomName

        Label_Room(roomIdx).AutoSize = True
        Label_Room(roomIdx).BringToFront()
        Label_Room(roomIdx).Show()

        ' Room roomIdx owns frames roomIdx*4 to roomIdx*4+3, and i Mod 4 picks the edge: room 2
        ' uses frames 8 to 11, with 8 as top, 9 as bottom, 10 as left and 11 as right.
        ' PictureBox_Frame must therefore have been filled up to at least that index by
        ' Disp_Room_Init.
        Dim j As Integer = roomIdx * 4
        For i As Integer = j To roomIdx * 4 + 3

            Select Case i Mod 4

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
            ' Bringing each line to the front keeps the outline above other controls on the form.
            PictureBox_Frame(i).BringToFront()
            PictureBox_Frame(i).Show()

        Next

    End Sub

    '集約罫線インスタンス生成
    Private Sub Disp_Room_Init(Optional w_scale As Decimal = 1)

        Try

            ' Font size is Val of M90_yobi14 times w_scale. Val gives 0 for non-numeric text, and
            ' a Font of size 0 throws, which lands in the Catch below.
            Dim msitai As Integer = Val(Diagram_config(0).M90_yobi14) * w_scale

            '集約名label生成
            Dim druid_mod2 As New Drawing.Font("Meiryo UI", msitai, FontStyle.Regular)

            ' Exactly 100 room labels are created (indices 0 to 99), so any roomIdx passed to
            ' Disp_Room_Main must fall in that range. All of them share the single font object
            ' built above.
            For j As Integer = 0 To 99

                Label_Room(j) = New Label()
                Label_Room(j).Name = "Label_Room" & Trim(j)           '名称
                Label_Room(j).BackColor = Color.LightGray            '背景色
                Label_Room(j).ForeColor = Color.Blue                 '字色
                Label_Room(j).Font = druid_mod2                      '文字情報
                Label_Room(j).Size = New Size(Val(Diagram_config(0).M90_yobi15) * w_scale, Val(Diagram_config(0).M90_yobi16) * w_scale) '大きさ
                Label_Room(j).Text = ""
                Label_Room(j).Hide()
            Next
            ' The labels go into the form's own Controls, so their Location values are relative to
            ' the form rather than to PictureBox_Split.
            Me.Controls.AddRange(Label_Room)

            '集約枠生成
            For j As Integer = 0 To FrameCount

                ' The loop bound is inclusive, so FrameCount+1 frame boxes are created; they stay
                ' hidden until Disp_Room_Main positions them.
                PictureBox_Frame(j) = New PictureBox()
                PictureBox_Frame(j).Name = "PictureBox_Frame" & Trim(j)
                PictureBox_Frame(j).BackColor = Color.Red
                PictureBox_Frame(j).Hide()
            Next
            Me.Controls.AddRange(PictureBox_Frame)

        Catch ex As Exception
            ' Any failure, such as a non-numeric size setting, shows the error with this method's
            ' name as the caption and then returns, so controls after the failing one are not
            ' created or added.
            MessageBox.Show("マスタ設定を確認してください。" & ex.Message & vbNewLine & ex.StackTrace, System.Reflection.MethodBase.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

#End Region

#Region "Icon選択時表示"

    'label_DevCode'選択index更新
    Private Sub Cmb_DevCode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_DevCode.SelectedIndexChanged

        '用紙読み込み中は選択変更処理をスルーさせる
        If FLoad_sw <> "On" Then

            ' Skipped while FLoad_sw is "On", so filling the combo during sheet loading does not
            ' trigger a device reload.
            Cmb_DevCode_Select()    'iconを選択画面の値で更新

        End If

    End Sub

    '端末CDIcon更新
    Private Sub Cmb_DevCode_Select()

        ' Keeps the selected index and copies the combo text into Diagram_config(0).M90_yobi22.
        R_cmb_DevCode_SelIdx = Cmb_DevCode.SelectedIndex

        Diagram_config(0).M90_yobi22 = Cmb_DevCode.Text

        Dim clsDevArrange As New DevClassLib.ClassDevArrange
        Cursor.Current = Cursors.WaitCursor

        ' Labels are rebuilt only when DeviceSelect returns "OK"; otherwise they keep their old
        ' text, but they are still brought to the front.
        If clsDevArrange.DeviceSelect(FncCode.PF12, clsDevArrange.KeyD_DevArrange, R_DeviceChange, 0, 0, 0, 0, R_SplitName) = "OK" Then

            Dim i2 As Integer
            Dim j2 As Integer

            ' Runs from 0 to Device_Cnt inclusive but stops once i passes Dev_Count, so only
            ' indexes up to Dev_Count are relabelled.
            For i As Integer = 0 To clsDevArrange.Device_Cnt
                If i > Dev_Count Then
                    Exit For
                End If

                With clsDevArrange.Back_DevArrange(i)
                    ' Stored positions are shifted by 6 left and 76 up before scaling; for
                    ' example, left 106 and top 176 at ratio 0.5 give i2=50 and j2=50. j2 is
                    ' passed as the top and i2 as the left.
                    i2 = .M01_SplitIconLeft - 6
                    j2 = .M01_SplitIconTop - 76
                    i2 = i2 * R_SplitRatio
                    j2 = j2 * R_SplitRatio

                    ' "SelectOff" makes Disp_Label_DevCode use the record's own asset and serial
                    ' values without running a per-icon database query.
                    Disp_Label_DevCode(
                        i, .M01_DepartCode.Trim, j2, i2,
                        .M01_DeviceCode,
                        .M01_Assetno,
                        CType(.M01_serialno, Long), "SelectOff"
                        )
                End With

            Next
        End If

        DevCode_BringToFront()
        Cursor.Current = Cursors.Default
        clsDevArrange = Nothing

    End Sub

    'DevCode_BringToFront
    Private Sub DevCode_BringToFront()

        ' Walks 0 to Icon_Count inclusive and skips slots that hold no label.
        Dim i As Integer
        For i = 0 To Icon_Count
            If Not (Label_DevCode(i) Is Nothing) Then
                Label_DevCode(i).BringToFront()
            End If
        Next

    End Sub

    '端末CDviwe
    Private Sub Disp_Label_DevCode(
        ByVal ix As Integer,
        ByVal departCode As String,
        ByVal iconTop As Integer,
        ByVal iconLeft As Integer,
        Optional para_DeviceCode As String = "",
        Optional para_Assetno As String = "",
        Optional para_Serialno As Long = 0,
        Optional para_Select As String = "SelectOn"
        )

        Use_IconInfo(CType(PictureBox_DevArrange(ix).Tag, String))

        '管理コードとアイコン文字を付加
        If Label_DevCode(ix).Font.OriginalFontName <> "ＭＳ ゴシック" OrElse Label_DevCode(ix).Font.Size <> R_MojiFont - 1 OrElse Label_DevCode(ix).Font.Style <> FontStyle.Regular Then
            Label_DevCode(ix).Font = New Drawing.Font("ＭＳ ゴシック", R_MojiFont - 1, FontStyle.Regular)
        End If

        ' The combo text picks what the label shows; any other text blanks the label.
        Select Case Cmb_DevCode.Text

            Case "端末CD"
                Label_DevCode(ix).Text = para_DeviceCode

            Case "資産番号"

                ' The database lookup runs only when no asset number was passed and the mode is
                ' the default "SelectOn".
                If para_Assetno = "" Then
                    If para_Select = "SelectOn" Then
                        para_Assetno = Select_DevArrangeAssetno(departCode, para_DeviceCode, "assetno")
                    End If
                End If
                Label_DevCode(ix).Text = GetAssetNoDispText(para_Assetno)
            Case "連続番号"

                ' -1 means the serial number is unknown; with "SelectOn" it is fetched, and Val
                ' turns an empty result into 0.
                If para_Serialno = -1 Then
                    If para_Select = "SelectOn" Then
                        para_Serialno = Val(Select_DevArrangeAssetno(departCode, para_DeviceCode, "serialno"))
                    End If
                End If
                Label_DevCode(ix).Text = para_Serialno
            Case Else

                Label_DevCode(ix).Text = ""

        End Select

        Label_DevCode(ix).BackColor = Color.FromName(R_IconBackColor) 'HCLR
        Label_DevCode(ix).ForeColor = Color.FromName(R_IconForeColor) 'FCLR
        Label_DevCode(ix).AutoSize = True

        ' Because AutoSize has already applied the new text, the label sits directly above the
        ' icon; for example, iconTop 50 and label height 12 put it at top 38.
        Label_DevCode(ix).Location = New System.Drawing.Size(iconLeft, iconTop - Label_DevCode(ix).Height)
        ' During loading the label is always visible; otherwise it follows the icon picture's
        ' IsAccessible value.
        Label_DevCode(ix).Visible = If((FLoad_sw = "On"), True, PictureBox_DevArrange(ix).IsAccessible)
        Label_DevCode(ix).BringToFront()

        ' The label becomes a child of PictureBox_Split, so the location above is relative to that
        ' picture.
        PictureBox_Split.Controls.Add(Label_DevCode(ix))

    End Sub

    ''' <summary>
    ''' M90_yobi23 selects the cut, M90_yobi24 gives the length and M90_yobi25 gives the 1-based
    ''' start for Mid. For "AB12345", Right with 4 gives "2345" and Mid with start 3 and length 2
    ''' gives "12". Any other setting returns "".
    ''' </summary>
    Private Function GetAssetNoDispText(ByVal assetNo As String) As String

        Dim msg As String = ""
        Select Case Trim(Diagram_config(0).M90_yobi23)

            Case "Right"
                msg = Strings.Right(assetNo, Val(Diagram_config(0).M90_yobi24))

            Case "Left"
                msg = Strings.Left(assetNo, Val(Diagram_config(0).M90_yobi24))

            Case "Mid"
                msg = Mid(assetNo, Val(Diagram_config(0).M90_yobi25), Val(Diagram_config(0).M90_yobi24))

        End Select

        Return msg.Trim
    End Function

    '資産番号、連続番号
    Private Function Select_DevArrangeAssetno(ByVal w_DepartCode As String, ByVal w_Devicecode As String, Optional w_mode As String = "") As String

        Dim clsDb As New DevClassLib.ClassDB

        'ADOに接続
        clsDb.DB_Connect(cnn, HiKg, HiKan)

        'SQL文設定（キー）
        lstrSQL = "SELECT serialno,assetno "
        lstrSQL = lstrSQL & " FROM M01_DevArrange "                 '配置状況マスタ
        lstrSQL = lstrSQL & " Where delflg   = '0'"
        ' Single quotes are doubled so the codes stay inside the SQL string literals; only rows
        ' with delflg '0' are read.
        lstrSQL = lstrSQL & " And   departcode = '" & Replace(w_DepartCode, "'", "''") & "'"        '部門コード
        lstrSQL = lstrSQL & " And   devicecode = '" & Replace(w_Devicecode, "'", "''") & "'"        '端末コード


        'データセット読み込み
        lobjDevice.Open(lstrSQL, cnn, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockOptimistic)

        ' With no matching rows the result is "". With several rows each one overwrites the last,
        ' so the final row wins; any mode other than "serialno" returns the asset number.
        Select_DevArrangeAssetno = ""
        Do Until lobjDevice.EOF

            Select Case w_mode
                Case = "assetno"
                    Select_DevArrangeAssetno = Type_Null(lobjDevice.Fields("assetno").Value())
                Case = "serialno"
                    Select_DevArrangeAssetno = Type_Null(lobjDevice.Fields("serialno").Value())
                Case Else
                    Select_DevArrangeAssetno = Type_Null(lobjDevice.Fields("assetno").Value())
            End Select


            lobjDevice.MoveNext()
        Loop

        'データセットクローズ
        clsDb.DB_Disconnect(cnn)
        clsDb = Nothing

    End Function

#End Region

#Region "イベント処理"

    '形ボタン
    Private Sub Pf_Shape_Click(sender As Object, e As EventArgs) Handles Pf_Shape.Click

        '原図サイズの場合実行可能
        If R_SplitRatio <> 1 Then
            ' Shape editing is allowed only at full scale, so that shape coordinates match the
            ' unscaled picture.
            MessageBox.Show("編集モード（縮尺100%）で実行してください。", "図形選択", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' An existing, undisposed selector is reused and activated; otherwise a new one is
        ' created.
        If MainProc.cShapeSelector Is Nothing OrElse MainProc.cShapeSelector.IsDisposed Then
            MainProc.cShapeSelector = New ShapeSelector("FloorPreview", "", "")
            MainProc.cShapeSelector.Show()
        Else
            MainProc.cShapeSelector.Show()
            MainProc.cShapeSelector.Activate()
        End If

    End Sub

    '図形選択（ShapeSelectorからコールバック）
    Public Sub Shape_Selected()
        ' The callback does nothing when no selector exists, and it repeats the full-scale check
        ' because it can be reached from the selector window.
        If Not MainProc.cShapeSelector Is Nothing Then

            '原図サイズの場合実行可能
            If R_SplitRatio <> 1 Then
                MessageBox.Show("編集モード（縮尺100%）で実行してください。", "図形配置", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            '図形Handle初期化
            ShapeHandle_Init("Clear", -1)

            '図形追加
            Shape_Add(MainProc.cShapeSelector.ShapeName, MainProc.cShapeSelector.ShapeColor)

        End If
    End Sub

    '追加
    Private Sub Shape_Add(
                          ByVal shapeName As String,
                          ByVal shapeColor As String,
                          Optional ByVal shapeLeft As Integer = -999,
                          Optional ByVal shapeTop As Integer = -999,
                          Optional ByVal shapeWidth As Integer = 0,
                          Optional ByVal shapeHeight As Integer = 0)

        '配列追加
        ReDim Preserve ShapeArrange(ShapeArrangeCnt)
        ' ReDim Preserve grows the array to ShapeArrangeCnt+1 elements, so the new entry sits at
        ' index ShapeArrangeCnt; the counter is only incremented after the entry is built.
        With ShapeArrange(ShapeArrangeCnt)
            .Clear()

            ' The new code is one above the highest code among shapes not marked "Del", formatted
            ' as four digits: codes 0001 and 0003 give 0004, and an empty list gives 0001.
            .RoomCode = (Shape_GetMaxNumber() + 1).ToString("0000")
            .ShapeName = shapeName
            .ShapeColor = shapeColor

            Select Case .ShapeName
                ' Only these three shapes are flagged as free to change aspect; all other names
                ' keep a fixed aspect.
                Case "Oval", "Rectangle", "Triangle"
                    .IsFixedAspect = False
                Case Else
                    .IsFixedAspect = True
            End Select

            .Status = "Add"

            '大きさ
            If shapeWidth <= 0 OrElse shapeHeight <= 0 Then

                '標準
                shapeWidth = 200
                shapeHeight = 200

                Select Case .ShapeName
                    Case "Oval" _
                      , "Rectangle" _
                      , "Semicircle_Up" _
                      , "Semicircle_Down"
                        ' The defaults work out as 200x200 in general, 200x100 for these shapes,
                        ' 100x200 for left and right semicircles, and 100x100 for arrow, triangle
                        ' and star.
                        shapeHeight /= 2
                    Case "Semicircle_Left" _
                       , "Semicircle_Right"
                        shapeWidth /= 2
                    Case "Arrow" _
                       , "Triangle" _
                       , "Star"


                        shapeWidth = 100
                        shapeHeight = 100
                End Select

            Else

                '最小が30
                If shapeWidth < 30 Then
                    shapeWidth = 30
                End If

                If shapeHeight < 30 Then
                    shapeHeight = 30
                End If

                ' Given sizes are first raised to at least 30 and then cut to the size of
                ' PictureBox_Split.
                If (shapeWidth > PictureBox_Split.Width) Then

                    shapeWidth = PictureBox_Split.Width

                End If

                If (shapeHeight > PictureBox_Split.Height) Then

                    shapeHeight = PictureBox_Split.Height

                End If

            End If

            .ShapeWidth = shapeWidth
            .ShapeHeight = shapeHeight

            '位置
            If shapeLeft = -999 OrElse shapeTop = -999 Then

                'picturebox内で中央
                shapeLeft = (Panel_Base2.Width / 2 - PictureBox_Split.Left) - (shapeWidth / 2)
                ' With no position given, the shape is centred on the visible Panel_Base2 area and
                ' converted into PictureBox_Split coordinates: panel height 600, split top 0 and
                ' shape height 100 give top 250, and left uses the same formula.
                shapeTop = (Panel_Base2.Height / 2 - PictureBox_Split.Top) - (shapeHeight / 2)

            End If

            .ShapeLeft = shapeLeft
            .ShapeTop = shapeTop

            'Picture作成
            .Picture = New PictureBox()
            .Picture.Hide()
            ' The control name carries the array index, not the room code.
            .Picture.Name = "PicShape" & ShapeArrangeCnt
            .Picture.BackColor = Color.FromName(.ShapeColor)
            .Picture.Width = .ShapeWidth
            .Picture.Height = .ShapeHeight
            .Picture.Left = .ShapeLeft
            .Picture.Top = .ShapeTop
            .Picture.Cursor = Cursors.Hand
            ' Each shape picture gets its own mouse handlers, which let it be dragged and
            ' selected.
            AddHandler .Picture.MouseDown, AddressOf PicShape_MouseDown
            AddHandler .Picture.MouseMove, AddressOf PicShape_MouseMove
            AddHandler .Picture.MouseUp, AddressOf PicShape_MouseUp

            '形状
            Shape_SetRegion(.Picture, .ShapeName, 0)

            'Picture配置
            PictureBox_Split.Controls.Add(.Picture)
            ' Sending the shape to the back keeps it beneath the icon labels and other children of
            ' PictureBox_Split.
            .Picture.SendToBack()
            .Picture.Show()

        End With
        ' The count is raised first, so Shape_Save receives the index of the entry just added.
        ShapeArrangeCnt += 1

        '変更ファイル書込み
        Shape_Save(ShapeArrangeCnt - 1)

    End Sub




    'MAX部門コード
    Private Function Shape_GetMaxNumber() As Integer

        Shape_GetMaxNumber = 0

        ' Shapes marked "Del" are ignored, and a non-numeric code counts as 0 through Val.
        For i As Integer = 0 To ShapeArrangeCnt - 1
            If ShapeArrange(i).Status <> "Del" AndAlso
               Shape_GetMaxNumber < Val(ShapeArrange(i).RoomCode) Then
                Shape_GetMaxNumber = Val(ShapeArrange(i).RoomCode)
            End If
        Next

    End Function

#End Region


End Class
