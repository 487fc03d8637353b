Imports DevClassLib

''' <summary>
''' フロア図面の各画面（DevArrangeFloorCircle / FloorPlot / FloorPreview、DevStokFloorPreview）が
''' 共用する処理。自分で同じ名前を持つ画面ではその画面のものが使われる。
''' </summary>
Module FloorProc

    ''' <summary>図面の設定（Diagram、DevArrangeFloor、DevIcon、移設図面 RelocationList）を共用の配列に読み込む</summary>
    Public Sub Floor_ConfigLoad()
        Dim cConf As New ClassConfig
        ' Each single-row setting array is re-created with one slot and then filled from the first
        ' row of its select.
        ReDim Diagram_config(0)
        ReDim DevArrangeFloor_config(0)
        ReDim Icon_config_bass(0)
        cConf.KeyD_Config.M90_configname = "Diagram"
        cConf.ConfigSelect(15, cConf.KeyD_Config, "")
        Diagram_config(0) = cConf.Get_Back_Config(0)
        cConf.KeyD_Config.M90_configname = "DevArrangeFloor"
        cConf.ConfigSelect(15, cConf.KeyD_Config, "")
        DevArrangeFloor_config(0) = cConf.Get_Back_Config(0)
        cConf.KeyD_Config.M90_configname = "DevIcon"
        cConf.ConfigSelect(19, cConf.KeyD_Config, "")
        Icon_config_bass(0) = cConf.Get_Back_Config(0)
        ' 端末アイコン（yobi1 "1","2"）とサブアイコン（"3"）
        Dim wMain As New List(Of ClassConfig.TYPE_Config)
        Dim wSub As New List(Of ClassConfig.TYPE_Config)
        ' The key still names "DevIcon", so this reads the icon rows. yobi1 "1" or "2" go to
        ' Icon_config, "3" to Icon_config2, and anything else is dropped. If the read fails, both
        ' arrays end up empty rather than keeping old entries.
        If cConf.ConfigSelect(16, cConf.KeyD_Config, "") = "OK" Then
            For i As Integer = 0 To cConf.GetConfig_Cnt
                Select Case cConf.Get_Back_Config(i).M90_yobi1.Trim
                    Case "1", "2" : wMain.Add(cConf.Get_Back_Config(i))
                    Case "3" : wSub.Add(cConf.Get_Back_Config(i))
                End Select
            Next
        End If
        Icon_config = wMain.ToArray
        Icon_config2 = wSub.ToArray
        ReDim RelocationList_config(0)
        cConf.KeyD_Config.M90_configname = "RelocationList"
        cConf.ConfigSelect(15, cConf.KeyD_Config, "")
        RelocationList_config(0) = cConf.Get_Back_Config(0)
    End Sub

    ''' <summary>"|" などで区切った文字列の targetIndex 番目（無ければ ""）</summary>
    Public Function GetTargetSplitData(ByVal targetIndex As Integer, ByVal srcString As String, Optional ByVal delimiter As String = "|") As String
        ' A null source is treated as "", which splits into one empty element. Any index out of
        ' range, including a negative one, returns ""; index 2 of "a|b|c" gives "c".
        Dim w() As String = Split(If(srcString, ""), delimiter)
        If targetIndex >= 0 AndAlso targetIndex < w.Length Then Return w(targetIndex)
        Return ""
    End Function

    ''' <summary>"キー|値|キー|値…" の targetKey（大文字小文字を問わない）の値（無ければ ""。DevArrangeFloorPlot と同じ）</summary>
    Public Function GetTargetSplitData(ByVal targetKey As String, ByVal srcString As String, Optional ByVal delimiter As String = "|") As String
        Dim w() As String = Split(If(srcString, ""), delimiter)
        ' Pairs are read in order and the first matching key wins; an odd trailing element is
        ' ignored. "Top|20|Left|10" with key "left" gives "10".
        For i As Integer = 0 To w.Length \ 2 - 1
            If String.Equals(w(i * 2), targetKey, StringComparison.OrdinalIgnoreCase) Then Return w(i * 2 + 1)
        Next
        Return ""
    End Function

    ''' <summary>画像を保存先の拡張子の形式で書く（.png は PNG、.tif・.tiff は TIFF、ほかは JPEG の符号器と設定で）</summary>
    Public Sub SaveImageAs(ByVal img As Image, ByVal fileName As String, ByVal jpegCodec As System.Drawing.Imaging.ImageCodecInfo, ByVal jpegParams As System.Drawing.Imaging.EncoderParameters)
        ' The extension test is case-insensitive, so ".PNG" is saved as PNG.
        Select Case System.IO.Path.GetExtension(fileName).ToLowerInvariant()
            Case ".png"
                img.Save(fileName, System.Drawing.Imaging.ImageFormat.Png)
            Case ".tif", ".tiff"
                img.Save(fileName, System.Drawing.Imaging.ImageFormat.Tiff)
            Case Else
                ' Any other extension, including none, uses the caller's JPEG encoder and
                ' parameters.
                img.Save(fileName, jpegCodec, jpegParams)
        End Select
    End Sub

    ''' <summary>画像ファイルを読み込む（ファイルは開いたままにせず、画像はメモリ上の写しから作る）</summary>
    Public Function CreateImage(ByVal filename As String) As Image
        ' The MemoryStream is not disposed here because Image.FromStream needs its stream for as
        ' long as the image exists.
        Return Image.FromStream(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(filename)))
    End Function

    ''' <summary>
    ''' 端末配置マスタの1件を、項目名と値の組（"IconLeft", 10, "IconTop", 20, …）で更新する。
    ''' 項目名が "" の組は飛ばす。値は ? で渡す。
    ''' </summary>
    Public Function Update_Device(ByVal arrangeCode As String, ByVal ParamArray itemList() As String) As Boolean
        Dim cDB As New ClassDB
        Dim cnn As ADODB.Connection = Nothing
        Try
            cDB.DB_Connect(cnn, "", "")
            Dim cmd As New ADODB.Command
            cmd.ActiveConnection = cnn
            ' Every update stamps date, user and host name first, then the item pairs, then the
            ' arrange code for the WHERE. Parameters are appended in that same order.
            Dim wSql As String = "UPDATE M01_DevArrange SET updatedate = ?, updateid = ?, updateterminal = ?"
            ' If cDevArrange is Nothing, the user code is Nothing and is bound as "".
            Dim wValues As New List(Of String) From {Format(Now, "yyyy/MM/dd HH:mm:ss"), cDevArrange?.UserCode, System.Net.Dns.GetHostName}
            ' A trailing unpaired item is ignored. A pair with a blank name is skipped together
            ' with its value, which keeps placeholders and values aligned.
            For i As Integer = 0 To itemList.Length \ 2 - 1
                If Trim(itemList(i * 2)) <> "" Then
                    wSql &= ", " & itemList(i * 2) & " = ?"
                    wValues.Add(itemList(i * 2 + 1))
                End If
            Next
            ' Only rows with delflg '0' are updated. An unknown or deleted arrange code updates
            ' nothing and still returns True.
            cmd.CommandText = wSql & " WHERE delflg = '0' AND arrangecode = ?"
            wValues.Add(arrangeCode)
            For Each wValue As String In wValues
                wValue = If(wValue, "")
                ' Every value, numbers included, is bound as a wide string sized to its own
                ' length, with a minimum size of 1.
                cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, wValue.Length), wValue))
            Next
            cmd.Execute()
            Return True
        Catch ex As Exception
            MessageBox.Show(arrangeCode & "のデバイス情報を更新できませんでした。" & ex.Message, "Update_Device", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            ' The connection is closed on both success and failure, and this is skipped if
            ' connecting never assigned one.
            If cnn IsNot Nothing Then cDB.DB_Disconnect(cnn)
        End Try
    End Function

    ''' <summary>端末のコメント（yobi0 など）を項目名と値の組で更新する（Update_Device と同じ）</summary>
    Public Sub Update_Remarks(ByVal w_ArrangeCode As String, ByVal w_sql As String, ByVal w_atai As String,
                              Optional ByVal w_sql2 As String = "", Optional ByVal w_atai2 As String = "",
                              Optional ByVal w_sql3 As String = "", Optional ByVal w_atai3 As String = "")
        ' Takes up to three name/value pairs; unused pairs default to a blank name, which
        ' Update_Device skips. Its Boolean result is discarded.
        Update_Device(w_ArrangeCode, w_sql, w_atai, w_sql2, w_atai2, w_sql3, w_atai3)
    End Sub

    ''' <summary>端末の備考（yobi0）。見つからなければ ""</summary>
    Public Function Select_DevArrangeRemarks(ByVal arrangeCode As String, Optional ByVal mode As String = "") As String
        Dim cDev As New ClassDevArrange
        cDev.KeyD_DevArrange.M01_ArrangeCode = arrangeCode
        If cDev.DeviceSelect(13, cDev.KeyD_DevArrange, "") <> "OK" Then Return ""
        Return cDev.Back_DevArrange(0).M01_yobi(0)
    End Function

    ''' <summary>コントロールの見えている姿をJPEGに保存する</summary>
    Public Function SaveFloorImage(ByVal target As Control, ByVal fileName As String, ByVal msgFlg As Boolean) As Boolean
        ' Backslashes become the platform separator before the folder is created.
        fileName = fileName.Replace("\"c, IO.Path.DirectorySeparatorChar)
        Try
            ' Creates the target folder and any missing parents; a folder that already exists is
            ' not an error.
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(IO.Path.GetFullPath(fileName)))
            Using bmp As New Bitmap(target.Width, target.Height)
                ' Draws the control at its full size. The file is always written as JPEG, whatever
                ' its extension.
                MonoCapture.DrawToBitmap(target, bmp, New Rectangle(0, 0, target.Width, target.Height))
                bmp.Save(fileName, Imaging.ImageFormat.Jpeg)
            End Using
        Catch ex As Exception
            ' msgFlg controls both the error and success messages, while the return value reports
            ' the outcome either way.
            If msgFlg Then MessageBox.Show("画像ファイルを保存できません。" & vbNewLine & ex.Message, "画像保存", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        If msgFlg Then MessageBox.Show(fileName & " に保存しました。", "画像保存", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return True
    End Function

    ''' <summary>画像出力先（資料先Path＋JpegOutPath）の "■連棟_図面_日時" ＋ 種類 ＋ ".jpg"</summary>
    Public Function FloorImageName(ByVal ridgeCode As String, ByVal splitName As String, ByVal kind As String) As String
        Dim cCom As New ClassCommon
        ' Uses only the split name up to its first "."; ridge "R1", split "3F.dwg" and kind "_P"
        ' give "\■R1_3F_", the 14-digit time, then "_P.jpg".
        Return cCom.Get_Default("資料先Path") & cCom.Get_Default("JpegOutPath") & "\■" & ridgeCode & "_" &
               GetTargetSplitData(0, splitName, ".") & "_" & Now.ToString("yyyyMMddHHmmss") & kind & ".jpg"
    End Function

    ''' <summary>
    ''' アイコンのコメント札を (remarksLeft, remarksTop) に出し、縦線・横線でアイコンとつなぐ。札の色は図面設定
    ''' yobi17 が "YES" ならアイコンの色、ほかは yobi17/yobi18。字体は yobi44/45、1行 yobi11 文字・yobi12 行まで。
    ''' </summary>
    Public Sub Floor_RemarksLabel(ByVal floor As Control, ByVal icon As PictureBox, ByVal lbl As Label, ByVal lblBack As Label,
                                  ByVal picTate As PictureBox, ByVal picTateBack As PictureBox, ByVal picYoko As PictureBox, ByVal picYokoBack As PictureBox,
                                  ByVal remarks As String, ByVal remarksTop As Integer, ByVal remarksLeft As Integer, ByVal iconBackColor As String, ByVal iconForeColor As String)
        With Diagram_config(0)
            Dim wYes As Boolean = .M90_yobi17.Trim = "YES"
            ' Characters per line and line count come from yobi11 and yobi12, each at least 1.
            Dim wCols As Integer = Math.Max(1, CInt(Val(.M90_yobi11))), wRows As Integer = Math.Max(1, CInt(Val(.M90_yobi12)))
            Dim wText As String = ""
            ' Breaks the text into lines of wCols characters and keeps at most wRows lines. 25
            ' characters at 10 by 2 give two lines of 10, and the last 5 are dropped.
            For i As Integer = 0 To Math.Min(wRows, (remarks.Length + wCols - 1) \ wCols) - 1
                wText &= If(i > 0, vbCrLf, "") & Mid(remarks, i * wCols + 1, wCols)
            Next
            ' A yobi45 size of 0 or blank falls back to ＭＳ ゴシック at 9; otherwise the font name in
            ' yobi44 is used.
            lbl.Font = New Font(If(Val(.M90_yobi45) = 0, "ＭＳ ゴシック", .M90_yobi44.Trim), If(Val(.M90_yobi45) = 0, 9, CSng(Val(.M90_yobi45))))
            lbl.Text = wText
            ' AutoSize is set before the label's Width and Height are read for the frame and the
            ' lines below.
            lbl.AutoSize = True
            lbl.BackColor = Color.FromName(If(wYes, iconBackColor, .M90_yobi17.Trim))
            lbl.ForeColor = Color.FromName(If(wYes, iconForeColor, .M90_yobi18.Trim))
            lbl.Location = New Point(remarksLeft, remarksTop)
            Dim wFrame As Integer = CInt(Val(.M90_yobi20))
            ' The backing label is yobi20 larger in each dimension and centred on the label to
            ' form a frame; yobi20 4 gives 2 pixels on each side.
            lblBack.Bounds = New Rectangle(remarksLeft - wFrame \ 2, remarksTop - wFrame \ 2, lbl.Width + wFrame, lbl.Height + wFrame)
            lblBack.BackColor = lbl.BackColor
        End With
        ' 札の上下中央とアイコンの中心を縦線・横線でつなぐ
        Dim cx As Integer = icon.Left + icon.Width \ 2, cy As Integer = remarksTop + lbl.Height \ 2
        ' The vertical line runs down the icon's horizontal centre, from the icon centre to the
        ' label's middle, starting from whichever is higher. It is 2 pixels wide and 2 pixels
        ' longer than the gap.
        picTate.Bounds = New Rectangle(cx, Math.Min(icon.Top + icon.Height \ 2, cy), 2, Math.Abs(icon.Top + icon.Height \ 2 - cy) + 2)
        ' The horizontal line runs along the label's middle, between the icon centre and the
        ' label's left edge, in either direction.
        picYoko.Bounds = New Rectangle(Math.Min(cx, remarksLeft), cy, Math.Abs(remarksLeft - cx) + 2, 2)
        picTate.BackColor = Color.Blue : picYoko.BackColor = Color.Blue
        ' The backing lines are shrunk to nothing, so only the blue lines show.
        picTateBack.Size = New Size(0, 0) : picYokoBack.Size = New Size(0, 0)
        ' Controls are added in this order with BringToFront each time, so the comment label ends
        ' up above its frame and the lines. All of them are visible only when the icon's
        ' IsAccessible is True.
        For Each c As Control In {picTateBack, picYokoBack, picTate, picYoko, lblBack, lbl}
            floor.Controls.Add(c)
            c.Visible = icon.IsAccessible
            c.BringToFront()
        Next
    End Sub

    ''' <summary>
    ''' 図形（ルームマスタに部署コード＝図面名、ルームコード＝図形番号で置く）を保存する。
    ''' status "Add" は追加、"Del" は削除（delflg '9'）、ほかは名前・色・位置・大きさの更新。
    ''' </summary>
    Public Sub Floor_ShapeSave(ByVal floorName As String, ByVal shapeCode As String, ByVal status As String, ByVal shapeName As String, ByVal shapeColor As String,
                               ByVal shapeLeft As Integer, ByVal shapeTop As Integer, ByVal shapeWidth As Integer, ByVal shapeHeight As Integer, ByVal userCode As String)
        Dim cDB As New ClassDB
        Dim cnn As ADODB.Connection = Nothing
        Dim wStamp() As String = {Format(Now, "yyyy/MM/dd HH:mm:ss"), userCode, System.Net.Dns.GetHostName}
        Dim wSql As String
        Dim wValues As New List(Of String)
        Select Case status
            Case "Add"
                ' The insert binds name, color (stored in remarks), position, size, the add stamp,
                ' then the floor name and shape code, matching the column list.
                wSql = "INSERT INTO M02_Room (delflg, RoomName, remarks, RoomLeft, RoomTop, RoomWidth, RoomHeigth, adddate, addid, addterminal, DepartCode, RoomCode)" &
                       " VALUES ('0', ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                wValues.AddRange({shapeName, shapeColor, shapeLeft, shapeTop, shapeWidth, shapeHeight})
            Case "Del"
                ' Deletion only flags the row and binds just the stamp and the two keys.
                wSql = "UPDATE M02_Room SET delflg = '9', updatedate = ?, updateid = ?, updateterminal = ? WHERE DepartCode = ? AND RoomCode = ?"
            Case Else
                wSql = "UPDATE M02_Room SET RoomName = ?, remarks = ?, RoomLeft = ?, RoomTop = ?, RoomWidth = ?, RoomHeigth = ?," &
                       " updatedate = ?, updateid = ?, updateterminal = ? WHERE delflg = '0' AND DepartCode = ? AND RoomCode = ?"
                wValues.AddRange({shapeName, shapeColor, shapeLeft, shapeTop, shapeWidth, shapeHeight})
        End Select
        ' The stamp and the two keys go last for all three statements, matching each statement's
        ' final placeholders.
        wValues.AddRange(wStamp)
        wValues.AddRange({floorName, shapeCode})
        Try
            cDB.DB_Connect(cnn, "", "")
            Dim cmd As New ADODB.Command
            cmd.ActiveConnection = cnn
            cmd.CommandText = wSql
            For Each wValue As String In wValues
                wValue = If(wValue, "")
                cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, wValue.Length), wValue))
            Next
            cmd.Execute()
        Catch ex As Exception
            ' Errors are shown only in a message box; this Sub gives the caller no result.
            MessageBox.Show("図形を保存できませんでした。" & ex.Message, "Shape_Save", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn IsNot Nothing Then cDB.DB_Disconnect(cnn)
        End Try
    End Sub

    ''' <summary>
    ''' アイコン情報（M01 other）を画面 f の R_～（Public）に分解する：0 配置コード、1 背景色、2 文字色、4/5 サブ種別、
    ''' 6/7 文字、8 文字の大きさ、9/10 高さ/幅、11/12 種別、18 画像
    ''' </summary>
    Public Sub Floor_UseIconInfo(ByVal f As Object, ByVal iconInfo As String)
        ' Always builds 19 fields, filling missing ones with "", so a short string still sets
        ' every member. Fields 3 and 13 to 17 are not used.
        Dim w() As String = Enumerable.Range(0, 19).Select(Function(i) GetTargetSplitData(i, iconInfo)).ToArray
        ' These assignments are late-bound, so each R_ member named here must exist on the passed
        ' object at run time.
        f.R_ArrangeCode = w(0) : f.R_IconBackColor = w(1).Trim : f.R_IconForeColor = w(2).Trim
        f.R_DeviceSubType = w(4) : f.R_DeviceSubTypeName = w(5) : f.R_DMoji = w(6) : f.R_DMoji2 = w(7)
        ' A font size below 2, including blank, becomes 9; "12" gives 12 and "1" gives 9.
        f.R_MojiFont = If(Val(w(8)) < 2, 9, CInt(Val(w(8))))
        f.R_IconHigth = CInt(Val(w(9))) : f.R_IconWidth = CInt(Val(w(10))) : f.R_DeviceType = w(11) : f.R_DeviceTypeName = w(12)
        f.R_PicturePath = w(18).Trim : f.R_PictureFlg = If(w(18).Trim = "", "", "1")
    End Sub

    ''' <summary>アイコンのツールチップ（iconInfo は 資産番号|機器区分|機器モデル|設置場所|端末CD|棚卸）</summary>
    Public Function Floor_IconToolTip(ByVal departCode As String, ByVal deviceCode As String, ByVal iconInfo As String) As String
        ' Fields are read by position, with location (field 3) listed before asset number, class
        ' and model. Field 5 is not shown.
        Return "部署ＣＤ：" & departCode & vbCrLf & "端末ＣＤ：" & deviceCode & vbCrLf & "設置場所：" & GetTargetSplitData(3, iconInfo) & vbCrLf &
               "資産番号：" & GetTargetSplitData(0, iconInfo) & vbCrLf & "機器区分：" & GetTargetSplitData(1, iconInfo) & vbCrLf & "機器モデル：" & GetTargetSplitData(2, iconInfo)
    End Function

    ''' <summary>端末配置マスタから作るツールチップ。端末が無ければ ""（assetNo にその資産番号）</summary>
    Public Function Floor_DeviceToolTip(ByVal arrangeCode As String, ByRef assetNo As String) As String
        Dim cDev As New ClassDevArrange
        cDev.KeyD_DevArrange.M01_ArrangeCode = arrangeCode
        If cDev.DeviceSelect(13, cDev.KeyD_DevArrange, "") <> "OK" Then Return ""
        With cDev.Back_DevArrange(0)
            ' assetNo is set only when the device is found; otherwise it keeps the caller's value.
            assetNo = .M01_Assetno.Trim
            Return "部署ＣＤ：" & .M01_DepartCode.Trim & vbCrLf & "設置場所：" & .M01_yobi(9).Trim & vbCrLf & "端末名称：" & .M01_DeviceName.Trim & vbCrLf &
                   "資産番号：" & assetNo & vbCrLf & "機器区分：" & .M01_yobi(15).Trim & vbCrLf & "機器モデル：" & .M01_yobi(17).Trim
        End With
    End Function

    ''' <summary>
    ''' アイコン情報（M01 other: 配置コード|背景色|文字色|…|文字1(6)|文字2(7)|文字の大きさ(8)|高さ(9)|幅(10)|…|画像(18)）
    ''' からアイコンの PictureBox を作り直す。画像があれば画像、無ければ背景色に文字を描く。
    ''' </summary>
    Public Sub Floor_IconPicture(ByVal pic As PictureBox, ByVal iconInfo As String, ByVal picImage As Image)
        ' Width comes from field 10 and height from field 9; 0 or blank gives 24 pixels.
        Dim w As Integer = Val(GetTargetSplitData(10, iconInfo)), h As Integer = Val(GetTargetSplitData(9, iconInfo))
        pic.Size = New Size(If(w > 0, w, 24), If(h > 0, h, 24))
        pic.Tag = iconInfo
        ' A blank background name defaults to White, and a blank text color below defaults to
        ' Black.
        pic.BackColor = Color.FromName(If(GetTargetSplitData(1, iconInfo).Trim = "", "White", GetTargetSplitData(1, iconInfo).Trim))
        If picImage IsNot Nothing Then
            pic.SizeMode = PictureBoxSizeMode.Zoom
            pic.Image = picImage
        Else
            Dim bmp As New Bitmap(pic.Width, pic.Height)
            ' The text size is in pixels and at least 6. The two text fields are joined on two
            ' lines, trimmed, and wrapped inside the icon bounds.
            Using g As Graphics = Graphics.FromImage(bmp), f As New Font("Meiryo UI", Math.Max(6, Val(GetTargetSplitData(8, iconInfo))), FontStyle.Regular, GraphicsUnit.Pixel),
                  b As New SolidBrush(Color.FromName(If(GetTargetSplitData(2, iconInfo).Trim = "", "Black", GetTargetSplitData(2, iconInfo).Trim)))
                g.DrawString(Trim(GetTargetSplitData(6, iconInfo) & vbCrLf & GetTargetSplitData(7, iconInfo)), f, b, New RectangleF(0, 0, pic.Width, pic.Height))
            End Using
            pic.Image = bmp
        End If
    End Sub

End Module
