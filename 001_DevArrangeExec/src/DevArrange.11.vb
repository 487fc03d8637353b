' Handles the toolbar clicks of the device-arrangement form. The buttons cycle the device-change
' page, leave the split view or close the form, and restore the latest deleted icon. They also
' delete or register the department diagram, crop a new diagram image, and export or print a
' capture of the form. Most handlers stop when DeviceSub_Select returns "NG". After a change they
' redraw the view by calling Frm_initialConfig, Frm_Btnconfig, IconInit, Disp_DiagramRoomIcon and
' Disp_Remarks_Init in that order. Shared state includes Set_DepartCode, R_DeviceChange, FLoad_sw,
' MyImage and SelectPath. Export and print always follow the same sequence: Me_Form_scale("Small")
' saves the window bounds and shrinks the form, a capture fills MyImage, and Me_Form_scale("Undo")
' puts the saved bounds back.
Imports System.Net
Imports ADODB
Imports DevClassLib

Partial Public Class DevArrange
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moves R_DeviceChange up by one on a click, or down by one on Ctrl+left-click, and wraps it
    ''' within 1 to M90_yobi8 of the first icon config row. The view is then rebuilt when FLoad_sw
    ''' is "Off".
    ''' </summary>
    Private Sub Pf_DeviceChange_MouseClick(sender As Object, e As MouseEventArgs) Handles Pf_DeviceChange.MouseClick

        TextBox4.Top = -100

        If DeviceSub_Select() = "NG" Then Exit Sub
        Dim w_Common As New ClassCommon

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Set_DepartCode = R_DepartCode(Cmb_Dep.SelectedIndex)
        Set_DepartName = Cmb_Dep.Text

        ' ModifierKeys is compared with Keys.Control for equality, so Ctrl must be the only
        ' modifier held; Ctrl+Shift+click counts as a plain click and steps forward.
        If e.Button = System.Windows.Forms.MouseButtons.Left And Control.ModifierKeys = Keys.Control Then
            'Ctrlキーを押しながら左クリックされた
            R_DeviceChange = Trim(Val(R_DeviceChange) - 1)
        Else
            'クリックのみ
            R_DeviceChange = Trim(Val(R_DeviceChange) + 1)
        End If

        ' Wraps in both directions. With M90_yobi8 = "3", a click on page 3 gives 4, which becomes
        ' "1". A Ctrl-click on page 1 gives 0, which the next check turns into "3". Val of a blank
        ' or non-numeric page is 0, so the first click yields "1".
        If Val(R_DeviceChange) > Val(Icon_config_bass(0).M90_yobi8) Then
            R_DeviceChange = "1"
        End If

        If Val(R_DeviceChange) = 0 Then
            R_DeviceChange = Icon_config_bass(0).M90_yobi8
        End If

        ' The steps run in a fixed order. Loaded data is unloaded before the icon controls switch
        ' to the new page, and the remarks search is closed before the form, buttons and icons are
        ' initialised and the diagram is redrawn.
        If FLoad_sw = "Off" Then

            '全データのUnLoad
            Call Local_Unload()

            Call iconControls_Change(R_DeviceChange)

            Call Pf_RemarksSearch_Close()

            Call Frm_initialConfig("Off", "Off", 1)
            Call Frm_Btnconfig("Pf_deviceChange", "")
            Call IconInit("On")

            Call Disp_DiagramRoomIcon("On", "")
            Call Disp_Remarks_Init("On")
            Panel_Base.Focus()
        End If


        ' FLoad_sw is forced to "Off" whenever the click gets past the NG check, so the next click
        ' always rebuilds the view.
        FLoad_sw = "Off"


        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Does two different things. While the split (cropping) view is shown, it leaves that view and
    ''' restores the normal layout. Otherwise it hides the form, unloads all data and goes back to
    ''' DepSearch.
    ''' </summary>
    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        Dim w_Common As New ClassCommon

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        TextBox4.Top = -100

        If DeviceSub_Select() = "NG" Then Exit Sub
        ' If Pf_RemarksSearch_Close returns "YES", the click is used up: an open remarks search is
        ' closed and the form stays.
        If Pf_RemarksSearch_Close() = "YES" Then Exit Sub

        ' Me_Form_scale("Undo") restores the bounds saved on entering the split view and hides the
        ' split controls. The close button then goes back to the top-right corner of Panel_Base.
        If PictureBox_Split.Visible = True Then
            Call Me_Form_scale("Undo", "")
            Pf_Close.Top = Panel_Base.Top + 2
            Pf_Close.Left = Me.Width - Pf_Close.Width - 20

            Call Frm_initialConfig("Off", "On", 1)
            Call Disp_Remarks_Init("On")

            With w_Common
                ' The base size passed here is 6 px shorter and 2 px narrower than the panel. For
                ' a 600×800 panel that is 594×798, and the same figures are kept in the R_ fields
                ' below.
                Call .All_UNload(Me, "Close", "", "",
                                    Panel_Base.Height, Panel_Base.Width,
                                    Panel_Base.Height - 6, Panel_Base.Width - 2,
                                    PictureBox_Remarks.Height, PictureBox_Remarks.Width, "")
            End With
            R_PanelHeight = Panel_Base.Height
            R_PanelWidth = Panel_Base.Width
            R_BaseHeight = Panel_Base.Height - 6
            R_BaseWidth = Panel_Base.Width - 2
            R_RemarksHeight = PictureBox_Remarks.Height
            R_RemarksWidth = PictureBox_Remarks.Width
            Call Frm_Btnconfig("Close", "")
            Exit Sub
        Else
            Me.Hide()

            '全データのUnLoad
            Call Local_Unload()

            Call DepSearch()
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        w_Common = Nothing

    End Sub

    ''' <summary>
    ''' Restores the most recently deleted icon (delflg '9') for the current department and
    ''' device-change page. It gives the icon a fresh device code and puts it back as active in room
    ''' R99.
    ''' </summary>
    Private Sub Pf_Undo_Click(sender As Object, e As EventArgs) Handles Pf_Undo.Click

        TextBox4.Top = -100

        If DeviceSub_Select() = "NG" Then Exit Sub

        Dim w_Arrange As String
        Dim w_DeviceCode As String
        Dim w_DeviceType As String

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        If FLoad_sw = "Off" Then
            w_Arrange = ""
            w_DeviceCode = ""
            w_DeviceType = ""

            Dim w_DB As New ClassDB
            w_DB.DB_Connect(cnn, HiKg, HiKan)
            ' Rows come sorted by updatedate, then arrangeCode, and the loop overwrites the
            ' variables on each row. The last row, meaning the latest deletion, is the one
            ' restored. For example, rows ("…10:00", A5) and ("…10:05", A2) restore A2.
            lstrSQL = "SELECT * "
            lstrSQL += " FROM M01_DevArrange "
            lstrSQL += " Where delflg   = '9'"
            lstrSQL += " And   departcode = ?"
            lstrSQL += " And   devicechange = ?"
            lstrSQL += " Order by  updatedate , arrangeCode "
            Dim w_Cmd As New ADODB.Command
            w_Cmd.ActiveConnection = cnn
            w_Cmd.CommandText = lstrSQL
            ' ADODB binds these parameters by position to the ? marks, so the order of the Append
            ' calls must match the order of the ? marks in the SQL. A Nothing value is sent as an
            ' empty string.
            w_Cmd.Parameters.Append(w_Cmd.CreateParameter("departcode", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, If(Set_DepartCode, "")))
            w_Cmd.Parameters.Append(w_Cmd.CreateParameter("devicechange", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, If(R_DeviceChange, "")))
            lobjDevice.Open(w_Cmd, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
            Do Until lobjDevice.EOF
                w_Arrange = Type_Null(lobjDevice.Fields("arrangeCode").Value)
                w_DeviceCode = Type_Null(lobjDevice.Fields("DeviceCode").Value)
                w_DeviceType = Type_Null(lobjDevice.Fields("DeviceType").Value)
                lobjDevice.MoveNext()
            Loop
            w_DB.DB_Disconnect(cnn)
            w_DB = Nothing

            ' No deleted row for this department and page means there is nothing to restore, so
            ' only a message is shown.
            If w_Arrange = "" Then
                MsgBox("復活するアイコンはありません。")
            Else
                ' Get_DeviceCode derives a new device code from the deleted row's code. A blank
                ' result skips the update silently, and no message is shown.
                Dim w_NewDeviceCode As String = Get_DeviceCode(Set_DepartCode, w_DeviceCode)
                If Trim(w_NewDeviceCode) <> "" Then
                    w_DB = New ClassDB
                    w_DB.DB_Connect(cnn, HiKg, HiKan)
                    lstrSQL = "UPDATE M01_DevArrange SET "
                    lstrSQL += " delflg         = '0'"
                    lstrSQL += ",roomcode       = 'R99'"
                    lstrSQL += ",DeviceCode     = ?"
                    lstrSQL += ",updatedate     = ?"
                    lstrSQL += ",updateid       = ?"
                    lstrSQL += ",updateterminal = ?"
                    ' Repeating delflg = '9' in the WHERE clause restricts the update to a row
                    ' that is still deleted, matched by department and arrange code.
                    lstrSQL += " Where delflg   = '9'"
                    lstrSQL += " AND DepartCode = ?"
                    lstrSQL += " AND arrangeCode= ?"
                    w_Cmd = New ADODB.Command
                    w_Cmd.ActiveConnection = cnn
                    w_Cmd.CommandText = lstrSQL
                    w_Cmd.Parameters.Append(w_Cmd.CreateParameter("DeviceCode", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, w_NewDeviceCode))
                    ' The timestamp is stored as fixed-width, zero-padded text. Text ordering of
                    ' such values therefore matches time order, which the select above relies on
                    ' through "Order by updatedate".
                    w_Cmd.Parameters.Append(w_Cmd.CreateParameter("updatedate", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Format(Now, "yyyy/MM/dd HH:mm:ss")))
                    w_Cmd.Parameters.Append(w_Cmd.CreateParameter("updateid", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, If(UserCode, "")))
                    w_Cmd.Parameters.Append(w_Cmd.CreateParameter("updateterminal", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Dns.GetHostName()))
                    w_Cmd.Parameters.Append(w_Cmd.CreateParameter("DepartCode", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, If(Set_DepartCode, "")))
                    w_Cmd.Parameters.Append(w_Cmd.CreateParameter("arrangeCode", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, w_Arrange))
                    w_Cmd.Execute()
                    w_DB.DB_Disconnect(cnn)
                    w_DB = Nothing

                    Call Disp_DiagramRoomIcon("Off", "Pf_Undo")
                    Call Disp_Remarks_Init("On")
                    ' The icon count is refreshed for the device type of the restored row.
                    Call Icon_Count(Set_DepartCode, w_DeviceType)
                End If
                Panel_Base.Focus()
            End If
        End If

        FLoad_sw = "Off"

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub


    Private Sub Pf_DiagramSelect_Click(sender As Object, e As EventArgs) Handles Pf_DiagramSel.Click

    End Sub


    ''' <summary>
    ''' Needs two confirmations, Yes and then OK. Update_Depart takes column-name/value pairs: it
    ''' blanks diagramaddress and yobi3 to yobi8 for the department, and the remaining pairs are
    ''' passed empty.
    ''' </summary>
    Private Sub Pf_DiagramDelete_Click(sender As Object, e As EventArgs) Handles Pf_DiagramDel.Click

        If DeviceSub_Select() = "NG" Then Exit Sub
        Dim w_Result As MsgBoxResult

        Dim w_Common As New ClassCommon
        Dim w_DB As New ClassDB

        w_Result = MsgBox("図面の削除を行う場合は「はい(Y)」を押して下さい。" + vbCrLf +
                          "削除をしない場合は「いいえ(N)」を押して下さい。",
                        vbYesNo)
        ' ボタンが押されたこところの処理
        Select Case w_Result
            Case vbYes
                If MsgBox("部署コード「" & Set_DepartCode & "」の図面を削除します。" + vbCrLf +
                          "削除すると元の状態に戻すことはできません。",
                        vbOKCancel) = vbOK Then
                    Call Update_Depart(Set_DepartCode,
                                        "diagramaddress", "",
                                        "yobi3", "",
                                        "yobi4", "",
                                        "yobi5", "",
                                        "yobi6", "",
                                        "yobi7", "",
                                        "yobi8", "",
                                        "", "",
                                        "", "",
                                        "", "",
                                        "", "",
                                        "", "",
                                        "", "",
                                        "", "")
                Else
                    Exit Sub
                End If
            Case vbNo
                Exit Sub
        End Select


        ' The deletion path is the only one that reaches this point. The view is redrawn in the
        ' same order as a page change, without the unload step.
        Call Frm_initialConfig("Off", "Off", 1)
        Call Frm_Btnconfig("Pf_DiagramDel", "")
        Call IconInit("On")

        Call Disp_DiagramRoomIcon("On", "")
        Call Disp_Remarks_Init("On")

    End Sub

    ''' <summary>
    ''' Loads the department with DepartSelect(12, …). It refuses to continue if the department is
    ''' missing or already has a diagram address. Otherwise it lets the user pick an image and shows
    ''' it in the split view for cropping.
    ''' </summary>
    Private Sub Pf_DiagramSplit_Click(sender As Object, e As EventArgs) Handles Pf_DiagramSplit.Click

        If DeviceSub_Select() = "NG" Then Exit Sub
        Dim w_Common As New ClassCommon

        Dim w_Dep As New ClassDepart

        Dim w_Ret As String
        Dim sw_Err As String = "OK"

        ' strRetPath is cleared first, so a path left from an earlier run cannot start the split
        ' view when the dialog is skipped on an error.
        strRetPath = ""

        w_Dep.KeyD_Depart.M10_DepartCode = Set_DepartCode
        With w_Dep
            w_Ret = .DepartSelect(12, "", "", "")
            If w_Ret = "NG" Then
                MsgBox("部署コード「" + Set_DepartCode + "」がありません。")
                sw_Err = "NG"
            Else
                If Trim(w_Dep.Back_Depart(0).M10_DiagramAddress) <> "" Then
                    MsgBox("部署コード「" + Set_DepartCode + "」の図面が表示されています。" + vbCrLf +
                       "[図面削除]をしてから、再度、処理を行って下さい。")
                    sw_Err = "NG"
                End If
            End If

            If sw_Err = "OK" Then
                ' The two defaults are joined with no separator added, so the "資料先Path" value must
                ' end with one for the folder to resolve as intended.
                Dim suggestPath = w_Common.Get_Default("資料先Path") + w_Common.Get_Default("JpegPath")

                ' 色々な情報を取得
                Dim fileinfo = New System.IO.FileInfo(suggestPath)
                Dim dlg = New FrmImgDialog(fileinfo.FullName, "")
                dlg.ShowDialog()
                ' RetPath is read before the dialog is closed. An empty value means nothing was
                ' chosen, and the test below then skips the split view.
                strRetPath = dlg.RetPath
                dlg.Close()
            End If
        End With

        If strRetPath <> "" AndAlso sw_Err = "OK" Then
            ' The form is shrunk and the display scale reset to 100%, matching the scale of 1
            ' passed to Disp_DiagramSplit. Split_BaseSquare runs after the image is in place.
            Call Me_Form_scale("Small", "")
            Cmb_DispScaling.Text = "100%"
            Call Disp_DiagramSplit(strRetPath, 1)

            Call Split_BaseSquare()
        End If
        w_Common = Nothing
        w_Dep = Nothing
    End Sub

    ''' <summary>
    ''' Shows the image in a scrollable Panel_Base2 that covers the whole form. PictureBox_Split
    ''' starts at the configured diagram size times 1.17 and grows to the scaled image size when the
    ''' image does not fit.
    ''' </summary>
    Private Sub Disp_DiagramSplit(ByVal w_Path As String,
                                  Optional w_scale As Decimal = 1)

        Panel_Base2.Top = 0
        Panel_Base2.Height = Me.Height - System.Windows.Forms.SystemInformation.CaptionHeight - 20
        Panel_Base2.Left = 0
        Panel_Base2.Width = Me.Width - 20
        Panel_Base2.Visible = True

        ' AutoScrollは、一旦、Offする
        Panel_Base2.AutoScroll = False
        Panel_Base2.AutoScroll = True
        Panel_Base2.BringToFront()


        PictureBox_Split.Top = 2
        ' The configured size is scaled by 1.17. For example, M90_yobi3 = "600" gives a box 702 px
        ' high. A non-numeric value gives 0.
        PictureBox_Split.Height = Val(Diagram_config(0).M90_yobi3) * 1.17

        PictureBox_Split.Left = 2

        PictureBox_Split.Width = Val(Diagram_config(0).M90_yobi4) * 1.17

        PictureBox_Split.BringToFront()
        PictureBox_Split.Visible = True

        Pf_Close.BringToFront()
        Pf_Close.Top = 2
        Pf_Close.Left = Me.Width - Pf_Close.Width - System.Windows.Forms.SystemInformation.HorizontalScrollBarThumbWidth - 30
        Panel_DispScaling.Visible = True        '倍率は切出し画面で使う
        Panel_DispScaling.BringToFront()


        Try
            ' 図面描画
            Dim img1 = CreateImage(w_Path)
            Dim w_Names() As String
            Dim w_len As Integer

            w_Names = w_Path.Split("\"c, "/"c)
            w_len = w_Names.Length()
            ' Keeps only the file name after the last backslash or slash. A path with neither is kept
            ' whole.
            R_SplitName = w_Names(w_len - 1)

            '2014/10/04 小
            'いつもの倍率の変更（マウスで）
            Dim w_Height As Decimal = (PictureBox_Split.Height * w_scale) / img1.Height
            Dim w_Width As Decimal = (PictureBox_Split.Width * w_scale) / img1.Width
            '2014/10/04 大

            If PictureBox_Split.Height <= (img1.Height * w_scale) Or
                    PictureBox_Split.Width <= (img1.Width * w_scale) Then
                ' The box grows to the scaled image if either dimension does not fit. For a
                ' 702×936 box (height × width), an 800-wide, 1000-high image at scale 1 makes the
                ' box 1000×800. A 400×500 image leaves the box at 702×936 and is drawn at natural
                ' size in the top-left corner.
                PictureBox_Split.Height = img1.Height * w_scale
                PictureBox_Split.Width = img1.Width * w_scale
            End If

            ' The new bitmap has the box size, and the image is drawn at the origin. When the
            ' image is smaller, the rest of the bitmap stays empty.
            Dim newPictureBox = New Bitmap(PictureBox_Split.Width(),
                                    PictureBox_Split.Height())
            Dim pictureBoxGraphics = Graphics.FromImage(newPictureBox)

            If PictureBox_Split.Height <= (img1.Height * w_scale) Or
                    PictureBox_Split.Width <= (img1.Width * w_scale) Then
                pictureBoxGraphics.DrawImage(img1, 0, 0,
                                        img1.Width * w_scale,
                                        img1.Height * w_scale)
            Else
                pictureBoxGraphics.DrawImage(img1, 0, 0,
                                        img1.Width * 1,
                                        img1.Height * 1)
            End If
            ' The old image is disposed only after it has been replaced, so the box never holds a
            ' disposed image.
            Dim oldImage As Image = PictureBox_Split.Image
            PictureBox_Split.Image = newPictureBox
            If oldImage IsNot Nothing Then oldImage.Dispose()
            img1.Dispose()
            pictureBoxGraphics.Dispose()

            Panel_Base2.Controls.Add(PictureBox_Split)
        Catch ex As Exception
            MsgBox("図面が選択されていません。", vbOKOnly, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Requires a diagram image to be shown already and the department to exist. It then passes
    ''' Update_Diagram a single string of the form "configured path|full path", where the two parts
    ''' are split by '|'.
    ''' </summary>
    Private Sub Pf_DiagramAdd_Click(sender As Object, e As EventArgs) Handles Pf_DiagramAdd.Click

        If DeviceSub_Select() = "NG" Then Exit Sub

        If PictureBox_Base.Image Is Nothing Then
            MsgBox("部署コード「" & Set_DepartCode & "」の図面がありません。" + vbCrLf +
                   "処理を中止します。")
            Exit Sub
        End If

        Dim w_Common As New ClassCommon
        Dim w_Dep As New ClassDepart

        ' Both defaults and a trailing backslash are joined. GetFullPath resolves this relative to
        ' the current directory and keeps the trailing separator.
        Dim w_DiagramPath As String = w_Common.Get_Default("資料先Path") & w_Common.Get_Default("DiagramPath") & "\"

        w_Dep.KeyD_Depart.M10_DepartCode = Set_DepartCode
        Dim w_FullPath As String
        If w_Dep.DepartSelect(12, "", "", "") = "NG" Then
            MsgBox("部署コード「" + Set_DepartCode + "」がありません。")
            Exit Sub
        End If

        w_FullPath = System.IO.Path.GetFullPath(w_DiagramPath)
        Call Update_Diagram(w_DiagramPath & "|" & w_FullPath)

        w_Common = Nothing
    End Sub

    ''' <summary>
    ''' Shrinks the form, shows the banner labels and hides the controls. It refreshes the form so
    ''' the capture shows that layout, then captures it into MyImage. The file is saved either
    ''' through a dialog or straight into SelectPath.
    ''' </summary>
    Private Sub Pf_JpegOutput_Click(sender As Object, e As EventArgs) Handles Pf_JpegOutput.Click

        If DeviceSub_Select() = "NG" Then Exit Sub
        Dim w_Common As New ClassCommon
        Me_Form_scale("Small", "")

        Call Disp_Building_Depert()

        Label1.Text = ""
        Label1.Top = -500
        TextBox2.Visible = False
        Pf_Clipboard.Visible = False
        Pf_DiagramSplit.Visible = False
        Panel_button.Visible = False

        Me.Refresh()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Call Screen_Caputure(MyImage)
        Call Image_PrintSize("JPEG")
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' An empty SelectPath means an interactive save. The FileOk handler writes MyImage while
        ' ShowDialog is still open, which is why MyImage is disposed only after the dialog
        ' returns.
        If Trim(SelectPath) = "" Then
            SaveFileDialog1.Title = "PNG,TIF,JPEGファイルの保存"
            SelectPath = w_Common.Get_Default("資料先Path") & w_Common.Get_Default("JpegOutPath")
            SaveFileDialog1.InitialDirectory = System.IO.Path.GetFullPath(SelectPath)
            ' The default name is built from department code, department name and page. For
            ' example, "D01", "総務" and "2" give "D01-総務(配置図)-2".
            SaveFileDialog1.FileName = Set_DepartCode + "-" + Set_DepartName + "(配置図)-" + R_DeviceChange ' 2014/10/02　R_DeviceChange
            SaveFileDialog1.AddExtension = True
            SaveFileDialog1.Filter = "PNG,TIF,JPEGファイル(*.png;*.tif;*.jpg;*.jpeg)|*.png;*.tif;*.jpg;*.jpeg"

            SaveFileDialog1.RestoreDirectory = True
            SaveFileDialog1.CreatePrompt = False
            SaveFileDialog1.OverwritePrompt = True
            SaveFileDialog1.ShowDialog()
            ' 2014/08/25　小
            MyImage.Dispose()
            ' 2014/08/25　大

            Back_SelectPath = SaveFileDialog1.FileName
            SaveFileDialog1.Dispose()
            ' SelectPath is cleared, so the next export opens the dialog again.
            SelectPath = ""

            Try
                If Output_sw = "Off" Then
                    ' With Output_sw "Off", the saved file is opened in its associated program. An
                    ' exception here, such as an empty file name after a cancelled dialog, is
                    ' ignored.
                    Process.Start(SaveFileDialog1.FileName)
                End If
            Catch ex As Exception
                ' 処理なし
            End Try

        Else
            ' A non-interactive save keeps SelectPath. For "DevPlotExcelOutput" it writes a JPEG
            ' named code-page, for example "D01-2.jpg"; other modes write a PNG whose name also
            ' includes the department name.
            If R_OutputMode = "DevPlotExcelOutput" Then
                MyImage.Save(System.IO.Path.Combine(SelectPath, Set_DepartCode & "-" & R_DeviceChange & ".jpg"), System.Drawing.Imaging.ImageFormat.Jpeg)
            Else
                MyImage.Save(System.IO.Path.Combine(SelectPath, Set_DepartCode + "-" + Set_DepartName + "(配置図)-" + R_DeviceChange + ".png"), System.Drawing.Imaging.ImageFormat.Png)
            End If
            MyImage.Dispose()
        End If

        Label3.Visible = False
        Label4.Visible = False
        ' Label1 was moved to -500 before the capture. Here its position comes back from M90_yobi4
        ' of the icon config.
        Label1.Top = Icon_config_bass(0).M90_yobi4
        TextBox2.Visible = True
        Pf_Clipboard.Visible = True
        Pf_DiagramSplit.Visible = True
        Panel_button.Visible = True

        Call Me_Form_scale("Undo", "")
        Call Base_DepertSquare()
        Me.Text = "端末配置（" & DepartInfo_config(0).M90_yobi1 & "）"

        w_Common = Nothing
    End Sub

    ''' <summary>
    ''' Runs while the save dialog is open and the user confirms a name. Quality 100 is passed as a
    ''' Long, which selects the Long overload of EncoderParameter. jpgImageCodecInfo stays Nothing
    ''' if no JPEG encoder is registered.
    ''' </summary>
    Private Sub SaveFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        ' JPEG 品質 0 - 100
        Dim lp As Long = 100

        ' 変換先のイメージの形式を取得します
        Dim jpgImageCodecInfo As System.Drawing.Imaging.ImageCodecInfo = Nothing
        ' Takes the first JPEG encoder. This handler runs when the user confirms the save dialog
        ' and writes the capture in the format of the chosen extension, JPEG at quality 100.
        For Each ImageCodec As System.Drawing.Imaging.ImageCodecInfo In System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
            If ImageCodec.FormatID = System.Drawing.Imaging.ImageFormat.Jpeg.Guid Then
                jpgImageCodecInfo = ImageCodec
                Exit For
            End If
        Next

        ' コーデック パラメータを設定します
        Dim Params As System.Drawing.Imaging.EncoderParameters = Nothing
        Dim enc As System.Drawing.Imaging.EncoderParameter = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, lp)
        Params = New System.Drawing.Imaging.EncoderParameters(1)
        Params.Param(0) = enc

        ' 保存します
        SaveImageAs(MyImage, SaveFileDialog1.FileName, jpgImageCodecInfo, Params)
    End Sub

    ''' <summary>
    ''' Uses the same capture sequence as the image export. The combo text is prefixed with the
    ''' floor name only for the capture and is set back from Set_DepartName afterwards.
    ''' </summary>
    Private Sub Pf_Print_Click(sender As Object, e As EventArgs) Handles Pf_Print.Click
        If DeviceSub_Select() = "NG" Then Exit Sub

        TextBox2.Visible = False
        Pf_Clipboard.Visible = False
        Pf_DiagramSplit.Visible = False
        Panel_button.Visible = False

        Me_Form_scale("Small", "")

        Call Disp_Building_Depert()
        Set_DepartName = Cmb_Dep.Text
        If Set_FloorName <> "" Then
            ' For example, floor "3F" and department "総務" make the captured combo read "3F-総務".
            Cmb_Dep.Text = Trim(Set_FloorName) & "-" & Trim(Cmb_Dep.Text)
        End If
        Me.Refresh()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Call Screen_Caputure(MyImage)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Call Image_PrintSize("")

        MyImage.Dispose()

        TextBox2.Visible = True
        Pf_Clipboard.Visible = True
        Pf_DiagramSplit.Visible = True
        Panel_button.Visible = True

        Call Me_Form_scale("Undo", "")
        Call Base_DepertSquare()
        Cmb_Dep.Text = Set_DepartName
        Label3.Visible = False
        Label4.Visible = False

    End Sub

    ''' <summary>
    ''' Lays a green banner with the department text over the combo area. It places a blue
    ''' facility-name label in the bottom-right corner of Panel_Base, and it adds the facility and
    ''' floor to the window title for the capture.
    ''' </summary>
    Private Sub Disp_Building_Depert()
        Dim w_font As New Drawing.Font("MS ゴシック", 12, FontStyle.Bold)

        Label3.Visible = True

        Label3.BringToFront()
        Label3.Text = Cmb_Dep.Text
        Label3.Top = Cmb_Dep.Top
        Label3.Left = Cmb_Dep.Left
        Label3.Height = Panel_Base.Top - Cmb_Dep.Top - 5
        Label3.Width = Pf_DeviceChange.Left + Pf_DeviceChange.Width

        Label3.BackColor = Color.LightGreen
        Label3.ForeColor = Color.Black
        Label3.Font = w_font

        Label4.Visible = True

        Label4.BringToFront()
        Label4.Text = DepartInfo_config(0).M90_yobi1
        ' AutoSize is set before Label4 is positioned, so the Height and Width used for the corner
        ' position already fit the text.
        Label4.AutoSize = True
        Label4.Top = Panel_Base.Top + Panel_Base.Height - Label4.Height - 4
        Label4.Left = Panel_Base.Left + Panel_Base.Width - Label4.Width - 4

        Label4.BackColor = Color.Blue
        Label4.ForeColor = Color.White

        If DepartInfo_config(0).M90_yobi1 = "架空の施設" Then
            Dim w_font84 As New Drawing.Font("MS ゴシック", 84, FontStyle.Bold)
            ' For this one facility name, the label moves to a third of the panel's bottom and
            ' right edges, with an 84 pt font. For example, a panel top of 50 and height of 700
            ' give a Top of 250.
            Label4.Top = (Panel_Base.Top + Panel_Base.Height) / 3
            Label4.Left = (Panel_Base.Left + Panel_Base.Width) / 3
            Label4.Font = w_font84
        End If

        Me.Text = "端末配置（" & DepartInfo_config(0).M90_yobi1 & "：" & Trim(Set_FloorName) & "）"
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' "Small" stores the current bounds and then shrinks the form to fit Panel_Base, or fills the
    ''' work area in "Max" mode. "Undo" restores the stored bounds and hides the split and square
    ''' controls. A second "Small" before "Undo" overwrites the saved bounds with the shrunken ones.
    ''' </summary>
    Private Sub Me_Form_scale(ByVal sw_scale As String, Optional ByVal sw_mode As String = "")
        '2014.08.05 ここから
        Select Case sw_scale
            Case "Small"
                Me_TopSave = Me.Top
                Me_HeightSave = Me.Height
                Me_LeftSave = Me.Left
                Me_WidthSave = Me.Width

                Select Case sw_mode
                    Case "Max"
                        Me.Top = 1
                        Me.Height = Sagyou_heigth
                        Me.Left = 1
                        Me.Width = Sagyou_width
                    Case Else

                        ' The height fits the panel's bottom edge plus the menu height and a 20 px
                        ' margin. For example, a panel at top 80 and 600 high gives 680 +
                        ' MenuHeight + 20.
                        Me.Height = Panel_Base.Top + Panel_Base.Height + SystemInformation.MenuHeight + 20
                        Me.Width = Panel_Base.Left + Panel_Base.Width + 40

                End Select

                '2014.08.05 ここまで
            Case "Undo"
                Dim i As Integer

                Me.Top = Me_TopSave
                Me.Left = Me_LeftSave
                Me.Height = Me_HeightSave
                Me.Width = Me_WidthSave
                ' Each square array is hidden at indices 0 to 3, which are the four entries the
                ' loop expects.
                For i = 0 To 3
                    PicBox_SplitBaseSquare(i).Visible = False
                    PicBox_BaseSquare(i).Visible = False
                Next

                PictureBox_Split.Visible = False
                Panel_Base2.Visible = False
                Panel_DispScaling.Visible = False
        End Select
        Me.Refresh()

    End Sub


    Private Sub Screen_Caputure(ByRef R_MyImage As Image)

        'サイズ指定して、ビットマップオブジェクトを作成する
        R_MyImage = New Bitmap(Me.Width, Me.Height)
        'ImageオブジェクトのGraphicsオブジェクトを作成すよ
        Dim g As Graphics = Graphics.FromImage(R_MyImage)
        'フォームを描画させるのよ（User32 の PrintWindow の代わりに MonoCapture.DrawToBitmap）
        ' The bitmap has the form's outer size. ByRef hands the new bitmap to the caller, who must
        ' dispose it.
        MonoCapture.DrawToBitmap(Me, CType(R_MyImage, Bitmap), New Rectangle(0, 0, Me.Width, Me.Height))
        'Graphicsオブジェクトを破棄する
        g.Dispose()

    End Sub


End Class
