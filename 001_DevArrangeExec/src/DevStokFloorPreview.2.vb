' Handles the floor-preview form's actions: saving the shown diagram as a JPEG, printing it scaled
' onto A3 landscape, choosing colour and transparency values, filtering by device change, entering
' remark and name text, dragging and clamping the diagram picture, copying icons with Ctrl, and
' laying out the panels. The handlers share the form's state. PictureBox_DevArrange and
' RemarksInfo are indexed 0 to Icon_Count, and the R_MATRIX values feed Disp_DiagramSplit. The
' flags FLoad_sw and FLoad_Cmb_MATRIX33 tell programmatic changes apart from user ones. bDrag and
' ptDragStart carry a drag between mouse events, and p_Width and p_Height pass the print size from
' Image_PrintSize to the PrintPage handler.
Imports System.Drawing.Drawing2D
Imports DevClassLib
Imports DevClassLib.ClassCommon
Imports DevClassLib.ClassDepart

Imports System.Drawing.Imaging
Imports System.Math
Imports System.Data.SqlClient
Imports DevClassLib.SQLConst
Imports System.Text
Partial Public Class DevStokFloorPreview
    Inherits System.Windows.Forms.Form

#Region "部署図を画像保存"
    ''' <summary>
    ''' Hides the remark labels that are currently shown and frames the visible area with four
    ''' border strips. It then renders PictureBox_Split into a bitmap, writes it as a JPEG, and
    ''' removes the strips. The Finally block shows the labels again. The result is False only when
    ''' an exception is caught, and msgFlg controls whether the error and success messages appear.
    ''' </summary>
    Public Function SaveFloorImageMap(Optional ByVal saveMode As String = "Floor",
                                      Optional ByVal msgFlg As Boolean = True) As Boolean

        ' The result starts as True, and only the Catch block changes it.
        SaveFloorImageMap = True
        Dim cClass As New ClassCommon
        ' j_File is joined to the document root path to build the output folder, but only j_File
        ' is shown in the success message.
        Dim j_File As String = cClass.Get_Default("JpegOutPath")
        '資料先は拡張マスタから取得
        Dim s_File As String = cClass.Get_Default("資料先Path") & j_File

        Try
            ' The loop includes Icon_Count itself. Slots whose PictureBox has no Tag are skipped.
            For F_Index = 0 To Me.Icon_Count
                If Not PictureBox_DevArrange(F_Index).Tag Is Nothing Then
                    With RemarksInfo(F_Index)
                        If Not .LblRemarksBack Is Nothing Then
                            If .LblRemarksBack.Visible = True Then
                                '←常に表示の場合にviseble=falseにしないと強制saveが発動してRemarksLabel画像がJPEGの一部に入ってしまう
                                .LblRemarksBack.Hide()
                                ' The Tag "1" marks labels that were hidden here, so the Finally
                                ' block re-shows only those and not labels that were already
                                ' hidden.
                                .LblRemarksBack.Tag = "1"
                            End If
                        End If
                    End With
                End If
            Next

            '分割された画面の色情報を取得して分割用のPictureBoxを追加する
            Dim B_Color As Color = Color.FromName(DevArrangeFloor_config(0).M90_yobi7)
            ' Val returns 0 for non-numeric configuration text, which would make every strip zero
            ' pixels thick.
            Dim B_Width As Integer = Val(DevArrangeFloor_config(0).M90_yobi8)
            '区切り幅
            Dim F_Width As Integer = Me.Panel_Base2.ClientSize.Width
            ' The strips are sized to the panel's visible client area, not to the full diagram
            ' picture.
            Dim F_Height As Integer = Me.Panel_Base2.ClientSize.Height

            'Buffer用のPictureBoxを設定
            Dim bmpPictureBoxs(3) As PictureBox
            ' Index 0 is the left strip, 1 the top, 2 the right and 3 the bottom. For example,
            ' with F_Width 800 and B_Width 10, the right strip gets Left 790 and Width 10.
            For s_Ctrl As Integer = 0 To 3
                bmpPictureBoxs(s_Ctrl) = New PictureBox
                bmpPictureBoxs(s_Ctrl).BackColor = B_Color
                Select Case s_Ctrl
                    Case 0 '左
                        bmpPictureBoxs(s_Ctrl).Left = 0
                        bmpPictureBoxs(s_Ctrl).Top = 0
                        bmpPictureBoxs(s_Ctrl).Width = B_Width
                        bmpPictureBoxs(s_Ctrl).Height = F_Height
                    Case 1 '上
                        bmpPictureBoxs(s_Ctrl).Left = 0
                        bmpPictureBoxs(s_Ctrl).Top = 0
                        bmpPictureBoxs(s_Ctrl).Width = F_Width
                        bmpPictureBoxs(s_Ctrl).Height = B_Width
                    Case 2 '右
                        bmpPictureBoxs(s_Ctrl).Left = F_Width - B_Width
                        bmpPictureBoxs(s_Ctrl).Top = 0
                        bmpPictureBoxs(s_Ctrl).Width = B_Width
                        bmpPictureBoxs(s_Ctrl).Height = F_Height
                    Case 3 '下
                        bmpPictureBoxs(s_Ctrl).Left = 0
                        bmpPictureBoxs(s_Ctrl).Top = F_Height - B_Width
                        bmpPictureBoxs(s_Ctrl).Width = F_Width
                        bmpPictureBoxs(s_Ctrl).Height = B_Width
                End Select
                ' The strips are added as children of PictureBox_Split so that the capture below
                ' includes them.
                Me.PictureBox_Split.Controls.Add(bmpPictureBoxs(s_Ctrl))
                ' The positions are computed in panel coordinates and converted into
                ' PictureBox_Split coordinates, less 2 pixels. For example, with the diagram
                ' scrolled to Left -150, the left strip's Left becomes 0 + 150 - 2 = 148, so the
                ' frame follows the visible viewport.
                bmpPictureBoxs(s_Ctrl).Left = bmpPictureBoxs(s_Ctrl).Left - PictureBox_Split.Left - 2
                bmpPictureBoxs(s_Ctrl).Top = bmpPictureBoxs(s_Ctrl).Top - PictureBox_Split.Top - 2

            Next

            Dim sb As StringBuilder = New System.Text.StringBuilder
            Call sb.Append(s_File)
            ' The name pattern is <s_File><separator>■<R_RidgeCode>_<first "."-field of
            ' R_SplitName>_<yyyyMMddHHmmss>Map.jpg. The timestamp is to the second, so two saves
            ' in the same second give the same name.
            Call sb.Append(System.IO.Path.DirectorySeparatorChar & "■" + Me.R_RidgeCode + "_")
            Call sb.Append(GetTargetSplitData(0, R_SplitName, ".") + "_")
            Call sb.Append(Now.ToString("yyyyMMddHHmmss"))
            Call sb.Append("Map.jpg")
            ' The full path is the document root, then the configured folder, then the name
            ' described above.
            Dim fileName As String = sb.ToString()

            '保存対象の画面のPointを取得して、大きさを取得
            Dim F_Left2 As Integer = PictureBox_Split.Width
            ' The capture covers the whole PictureBox_Split, which can be larger than the visible
            ' panel.
            Dim F_Top2 As Integer = PictureBox_Split.Height

            '対象のスクリーンをPicturebox2にDrawする
            Dim bmp2 As Bitmap = New Bitmap(F_Left2, F_Top2)
            ' MonoCapture.DrawToBitmap fills bmp2 over its full rectangle from PictureBox_Split,
            ' and the bitmap is then saved as JPEG.
            MonoCapture.DrawToBitmap(Me.PictureBox_Split, bmp2, New Rectangle(0, 0, F_Left2, F_Top2))
            ' A failure here, such as a missing folder, throws and goes to the Catch block with
            ' the result False.
            bmp2.Save(fileName, System.Drawing.Imaging.ImageFormat.Jpeg)
            bmp2.Dispose()
            ' The strips are removed from the diagram and disposed after the save, so they do not
            ' stay on screen.
            For ss_Ctrl As Integer = 0 To 3
                PictureBox_Split.Controls.Remove(bmpPictureBoxs(ss_Ctrl))
                bmpPictureBoxs(ss_Ctrl).Dispose()
            Next

        Catch ex As Exception
            ' Silent callers pass msgFlg False and receive only the False result. Otherwise the
            ' message shows the exception text and stack trace.
            If msgFlg Then
                MessageBox.Show("画像ファイルを保存できません。" + vbNewLine + ex.Message + vbNewLine + ex.StackTrace,
                                System.Reflection.MethodBase.GetCurrentMethod.Name,
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' Exit Function inside Catch still runs the Finally block, so the labels are restored
            ' on failure too.
            SaveFloorImageMap = False
            Exit Function
        Finally
            ' Runs on success and on failure, undoing the hiding done at the start.
            For F_Index = 0 To Me.Icon_Count
                If Not PictureBox_DevArrange(F_Index).Tag Is Nothing Then
                    With RemarksInfo(F_Index)
                        '常に表示の場合はSave後に常に表示する
                        If Not .LblRemarksBack Is Nothing _
                            AndAlso .LblRemarksBack.Visible = False _
                            AndAlso .LblRemarksBack.Tag = "1" Then
                            .LblRemarksBack.Show()
                            ' The Tag is cleared so the next save starts with no marked labels.
                            .LblRemarksBack.Tag = ""
                        End If
                    End With
                End If
            Next
        End Try

        ' The success message comes after the Try block, so it is reached only when no exception
        ' occurred.
        If msgFlg Then
            MessageBox.Show(j_File + " に保存しました。", "画像保存", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Function
#End Region

    ''' <summary>
    ''' Keeps a single shared list window. Any existing instance in MainProc is closed and disposed
    ''' before a new one opens for this ridge code.
    ''' </summary>
    Private Sub pf_search_Click(sender As System.Object, e As System.EventArgs) Handles pf_search.Click

        If DevArrangeExec.MainProc.cDevArrangeAllList2 Is Nothing = False Then
            DevArrangeExec.MainProc.cDevArrangeAllList2.Close()
            DevArrangeExec.MainProc.cDevArrangeAllList2.Dispose()
        End If
        DevArrangeExec.MainProc.cDevArrangeAllList2 = New DevArrangeAllList2(0, "Ridge", Me.R_RidgeCode)
        DevArrangeExec.MainProc.cDevArrangeAllList2.Show()

    End Sub

    Private Sub Pf_Floor_Click(sender As System.Object, e As System.EventArgs) Handles Pf_Floor.Click

        ' Uses the same single-instance pattern for the diagram preview dialog. TopMost is set to
        ' False after Show.
        If DevArrangeExec.MainProc.cDiagramDialogPreview Is Nothing = False Then
            DevArrangeExec.MainProc.cDiagramDialogPreview.Close()
            DevArrangeExec.MainProc.cDiagramDialogPreview.Dispose()
        End If
        DevArrangeExec.MainProc.cDiagramDialogPreview = New DevArrangeExec.DiagramDialogPreview("")
        DevArrangeExec.MainProc.cDiagramDialogPreview.Show()
        DevArrangeExec.MainProc.cDiagramDialogPreview.TopMost = False

    End Sub

    Private Sub Pf_Color_Click(sender As System.Object, e As System.EventArgs) Handles Pf_Color.Click

        ' ShowDialog is modal, so the user cannot open a second colour dialog while this one is
        ' up.
        Dim C_ColorDialog As New ColorDialog("", "", Color.Transparent, Color.Transparent, True)
        Dim F_Color As Color
        Dim F_Status As String
        Dim R_Red As Integer
        Dim R_Green As Integer
        Dim R_Blue As Integer

        '同時起動禁止
        C_ColorDialog.ShowDialog()

        '色情報返価
        F_Color = C_ColorDialog.Ret_BackColor
        F_Status = C_ColorDialog.Ret_Status
        C_ColorDialog.Close()

        ' Each colour channel from 0 to 255 becomes a fraction with one decimal. For example, 128
        ' gives 128/255 = 0.502, shown as "0.5", and 255 gives "1.0". Zero is set directly to
        ' "0.0".
        If F_Status = "OK" Then
            '色
            R_Red = Convert.ToString(F_Color.R, 10)
            R_Green = Convert.ToString(F_Color.G, 10)
            R_Blue = Convert.ToString(F_Color.B, 10)
            If R_Red = 0 Then
                R_MATRIX00 = "0.0"
            Else
                R_MATRIX00 = (R_Red / 255).ToString("0.0")
            End If
            If R_Green = 0 Then
                R_MATRIX11 = "0.0"
            Else
                R_MATRIX11 = (R_Green / 255).ToString("0.0")
            End If
            If R_Blue = 0 Then
                R_MATRIX22 = "0.0"
            Else
                R_MATRIX22 = (R_Blue / 255).ToString("0.0")
            End If
            ' FindStringExact returns -1 when the text is not in the list, which clears the
            ' selection.
            Cmb_MATRIX00.SelectedIndex = Cmb_MATRIX00.FindStringExact(R_MATRIX00)
            Cmb_MATRIX11.SelectedIndex = Cmb_MATRIX00.FindStringExact(R_MATRIX11)
            Cmb_MATRIX22.SelectedIndex = Cmb_MATRIX00.FindStringExact(R_MATRIX22)
            ' The diagram is redrawn with the new matrix values.
            Call Disp_DiagramSplit(Me.strRetPath, "")
        End If

    End Sub

    ''' <summary>
    ''' Opens the dropdown and sets the flag to Off, so the next index change is treated as a user
    ''' choice by Cmb_MATRIX33_SelectedIndexChanged.
    ''' </summary>
    Private Sub Pf_MatrixOnly_Click(sender As System.Object, e As System.EventArgs) Handles Pf_MatrixOnly.Click
        Cmb_MATRIX33.DroppedDown = True

        '自動処理中フラグ
        FLoad_Cmb_MATRIX33 = "Off"
    End Sub

    Private Sub Pf_SetBack_Click(sender As System.Object, e As System.EventArgs) Handles Pf_SetBack.Click

        ' Restores all four matrix values from the configuration fields yobi34 to yobi37, then
        ' redraws.
        R_MATRIX00 = Diagram_config(0).M90_yobi34
        R_MATRIX11 = Diagram_config(0).M90_yobi35
        R_MATRIX22 = Diagram_config(0).M90_yobi36
        R_MATRIX33 = Diagram_config(0).M90_yobi37

        Call Disp_DiagramSplit(Me.strRetPath, "")

    End Sub
    ''' <summary>
    ''' Only the IsInputWaiting check runs on a click; nothing else happens here.
    ''' </summary>
    Private Sub Cmb_DeviceChange_MouseClick(sender As System.Object, e As MouseEventArgs) Handles Cmb_DeviceChange.MouseClick
        Dim strMsgText As String = ""
        'コンボボックスクリック時の処理
        If Me.IsInputWaiting(strMsgText, True) = True Then
            Exit Sub
        End If
    End Sub
    Private Sub Cmb_DeviceChange_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles Cmb_DeviceChange.SelectedIndexChanged
        Dim strMsgText As String = ""

        '自動処理中
        If FLoad_sw = "On" Then
            Exit Sub
        End If

        If Me.IsInputWaiting(strMsgText, True) = True Then
            Exit Sub
        End If

        ' The icon tree window is unloaded and closed only when it exists and is not yet disposed.
        If Not DevArrangeExec.MainProc.cDevStokIconTree Is Nothing Then
            If DevArrangeExec.MainProc.cDevStokIconTree.IsDisposed = False Then
                DevArrangeExec.MainProc.cDevStokIconTree.Local_Unload()
                DevArrangeExec.MainProc.cDevStokIconTree.Close()
            End If
        End If

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The seventh character of the combo text is taken as the device-change number. Anything
        ' that Val does not read as 1 to 4, including non-digits that give 0, is stored as an
        ' empty string.
        Me.R_DeviceChange = Mid(Cmb_DeviceChange.Text, 7, 1)
        If Val(R_DeviceChange) < 1 Or Val(R_DeviceChange) > 4 Then
            Me.R_DeviceChange = ""
        End If
        ' Icons are redrawn before the remarks, so Disp_Remarks works on the refreshed icons.
        Call Disp_DiagramIcon("Off", 0, 0)
        Call Disp_Remarks()
        Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub
    Private Sub Cmb_MATRIX33_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Cmb_MATRIX33.MouseClick

        '自動処理中フラグ
        FLoad_Cmb_MATRIX33 = "Off"

    End Sub

    ''' <summary>
    ''' Acts only when the flag is Off, meaning a user choice. The flag is set back to On at the
    ''' end, so index changes raised during the unload and redraw are ignored.
    ''' </summary>
    Private Sub Cmb_MATRIX33_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles Cmb_MATRIX33.SelectedIndexChanged

        If FLoad_Cmb_MATRIX33 = "Off" Then
            Dim cClassDepart As New ClassDepart

            '最大透過度数バックアップ
            R_MATRIX00 = Cmb_MATRIX00.Text
            R_MATRIX11 = Cmb_MATRIX11.Text
            R_MATRIX22 = Cmb_MATRIX22.Text
            R_MATRIX33 = Cmb_MATRIX33.Text

            Call Local_Unload()
            Call Disp_DiagramSplit(Me.strRetPath, "")

            '自動処理中フラグ
            FLoad_Cmb_MATRIX33 = "On"
        End If

    End Sub

    ''' <summary>
    ''' SaveControlImage runs first, then Image_PrintSize, which sizes and prints MyImage.
    ''' </summary>
    Private Sub Pf_Print_Click(sender As System.Object, e As System.EventArgs)

        SaveControlImage(Me.PictureBox_Split)

        Me.Image_PrintSize(Me.PictureBox_Split)
    End Sub
    ''' <summary>
    ''' Sets A3 landscape with 100-unit left and top margins, in the PrintDocument's hundredths of
    ''' an inch. It then computes p_Width and p_Height so that MyImage fits the printable area while
    ''' keeping its aspect ratio, and prints if the user confirms the dialog.
    ''' </summary>
    Public Sub Image_PrintSize(ByVal c As Control)

        Using pd = New Printing.PrintDocument()
            ' プリンタが無いと用紙サイズの読み出しが例外になる：端末配置の印刷と同じくメッセージを出して続ける
            Try

            ' 標準余白サイズの設定
            pd.DefaultPageSettings.Margins = New Printing.Margins(100, 0, 100, 0)

            '　用紙の向きを横向きに変更
            pd.DefaultPageSettings.Landscape = True

            '　用紙サイズ設定
            For Each pkSize As Printing.PaperSize In pd.PrinterSettings.PaperSizes
                'A3の場合
                If pkSize.Kind = Printing.PaperKind.A3 Then
                    ' If the printer lists no A3 size, the printer's default paper size stays in
                    ' effect.
                    pd.DefaultPageSettings.PaperSize = pkSize
                    Exit For
                End If
            Next

            ' PrintPage イベントハンドラに関連付け
            AddHandler pd.PrintPage, AddressOf PrintDocument1_PrintPage

            '印字可能な、幅と高さのサイズを取得する
            Dim CanPrintWidth = pd.DefaultPageSettings.Bounds.Width - _
               pd.DefaultPageSettings.Margins.Left - pd.DefaultPageSettings.Margins.Right

            ' The printable size is the page bounds minus the margins. Landscape A3 is about 1654
            ' by 1169, which leaves 1554 by 1069.
            Dim CanPrintHeight = pd.DefaultPageSettings.Bounds.Height - _
               pd.DefaultPageSettings.Margins.Top - pd.DefaultPageSettings.Margins.Bottom

            ' An image smaller than the printable area in both directions is printed at its own
            ' size.
            If (MyImage.Width < CanPrintWidth) AndAlso (MyImage.Height < CanPrintHeight) Then
                p_Width = MyImage.Width
                p_Height = MyImage.Height
            ElseIf MyImage.Width > MyImage.Height Then
                ' For a wide image, the height is fitted first. For example, with a 2000×1000
                ' image and a 1554×1069 area, the height 1069 gives a width of 2138, which is too
                ' wide, so the width becomes 1554 and the height (1000×1554)\2000 = 777, which
                ' ends the loop. The \ operator truncates.
                Do
                    '高さ調整
                    p_Height = CanPrintHeight
                    '幅は高さの比率から求める
                    p_Width = (MyImage.Width * p_Height) \ MyImage.Height
                    'アスペクト比を保って幅がおさまった？
                    If p_Width <= CanPrintWidth Then
                        Exit Do
                    End If
                    '幅調整
                    p_Width = CanPrintWidth
                    '高さは高さの比率から求める
                    p_Height = (MyImage.Height * p_Width) \ MyImage.Width
                    'アスペクト比を保って高さがおさまった？
                Loop While p_Height > CanPrintHeight
            Else
                ' For a tall or square image, the width is fitted first, with the same fallback to
                ' fitting the height.
                Do
                    '幅調整
                    p_Width = CanPrintWidth
                    '高さは高さの比率から求める
                    p_Height = (MyImage.Height * p_Width) \ MyImage.Width
                    'アスペクト比を保って高さがおさまった？
                    If p_Height <= CanPrintHeight Then
                        Exit Do
                    End If
                    '高さ調整
                    p_Height = CanPrintHeight
                    '幅は高さの比率から求める
                    p_Width = (MyImage.Width * p_Height) \ MyImage.Height
                    'アスペクト比を保って幅がおさまった？
                Loop While p_Width > CanPrintWidth
            End If

            ' The settings chosen in the dialog are copied back to pd before Print, so the
            ' selected printer is used.
            Dim pdInstance As New PrintDialog()
            'PrintDialogインスタンスのDocumentに、PrintDocumnntインスタンスをセット。
            pdInstance.Document = pd

            ' ダイアログを表示
            If pdInstance.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' 印刷
                pd.PrinterSettings = pdInstance.PrinterSettings
                pd.Print()
            End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "印刷", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub
    '　PrintDocumentひとつの中にあるPrintPageイベントで印字処理するそれぞれを書く
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, _
                                         ByVal e As Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' Draws MyImage at the fixed offset 60,40 with the size computed in Image_PrintSize, so
        ' p_Width and p_Height must be set before printing starts.
        Dim g As Graphics = e.Graphics 'これの後「g.DrawImage(MyImage,x,y)」等で描く

        Dim r As New Rectangle(60, 40, p_Width, p_Height)
        g.DrawImage(MyImage, r)
    End Sub


    ''' <summary>
    ''' Enter commits the remark being edited for the selected icon, and Escape cancels it. Both act
    ''' only when Remarks_Room_Flg is "Remarks", and both end by hiding TextBox1.
    ''' </summary>
    Private Sub TextBox1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Dim strRemarksUpd As String

        Select Case e.KeyCode
            Case Keys.Enter
                '↑部材入力完了↑**********************************************************************t

                Select Case Me.Remarks_Room_Flg
                    Case "Remarks"
                        ' IconIndex -1 means no icon is selected. Returning here leaves the text
                        ' box visible.
                        If Me.PlotRemarksInfo.IconIndex = -1 Then
                            Exit Sub
                        End If
                        '↓備考欄ラベル更新↓******************************************************************
                        Dim iconInfo As PictureBox = PictureBox_DevArrange(Me.PlotRemarksInfo.IconIndex)

                        ' Text longer than R_iconCommenMoji triggers a warning and is cut to that
                        ' length, and the save still continues.
                        If TextBox1.Text.Length > R_iconCommenMoji Then
                            MessageBox.Show( _
                                "アイコンコメントの入力文字数が'" & R_iconCommenMoji & "'を超えました。" _
                                & vbCrLf & "入力文字数を'" & R_iconCommenMoji & "'以下にして下さい。" _
                                , "コメント入力" _
                                , MessageBoxButtons.OK, MessageBoxIcon.Warning _
                                )
                            TextBox1.Text = TextBox1.Text.Substring(0, R_iconCommenMoji)
                        End If

                        Dim iTopNew As String
                        Dim iLeftNew As String
                        Dim TopNew As Integer
                        Dim leftNew As Integer

                        Dim types As String

                        '左上座標の調整
                        If Lbl_RemarksTop_Reserve <> -9999 Then
                            '保持している座標を使用
                            types = "Upd"
                            iTopNew = Lbl_RemarksTop_Reserve
                            iLeftNew = Me.Lbl_RemarksLeft_Reserve
                            TopNew = CType(Val(iTopNew), Integer)
                            leftNew = CType(Val(iLeftNew), Integer)
                        Else
                            '新規の場合
                            types = "Add"
                            '**************************************************************************↑備考欄の座標調整↑
                            iTopNew = Trim(PlotRemarksInfo.IconTop + iconInfo.Height * 2)
                            iLeftNew = Trim(PlotRemarksInfo.IconLeft + iconInfo.Width * 2)
                            TopNew = CType(Val(iTopNew) + (Me.PlotRemarksInfo.SplitIconTop - Me.PlotRemarksInfo.IconTop) - 76, Integer)
                            leftNew = CType(Val(iLeftNew) + (Me.PlotRemarksInfo.SplitIconLeft - Me.PlotRemarksInfo.IconLeft) - 6, Integer)
                        End If

                        '*********************************************************************************************
                        '↓アイコン情報の更新↓********************************************************************************************************
                        '更新情報のロード
                        Call Use_Remarks(Me.PlotRemarksInfo.Yobi0)

                        'アイコン情報の更新
                        strRemarksUpd = Set_Remarks(iTopNew, iLeftNew, TextBox1.Text, types)

                        '↓変更のマスター更新↓*******************************************************************************************************
                        If Not TextBox1.Text.Trim = "" Then
                            Call Update_Remarks(PlotRemarksInfo.ArrangeCode, "yobi0", strRemarksUpd, "", "", "", "")

                            'プレビュー表示
                            Call Disp_Label_RemarksSetMain("Label", Me.PlotRemarksInfo.IconIndex, PictureBox_DevArrange(Me.PlotRemarksInfo.IconIndex).Tag, TextBox1.Text, TopNew, leftNew)
                        Else
                            strRemarksUpd = Set_Remarks("", "", "", "")
                            Call Update_Remarks(PlotRemarksInfo.ArrangeCode, "yobi0", strRemarksUpd, "", "", "", "")
                            Call Label_Remarks_Clear(Me.PlotRemarksInfo.IconIndex)
                        End If

                        ' The kept position is reset so the next edit starts as a new label unless
                        ' a position is kept again.
                        Lbl_RemarksTop_Reserve = -9999


                End Select
                TextBox1.Hide()
                '↑コメント入力完了↑**********************************************************************
                Panel_Base2.Focus()

            Case Keys.Escape
                '↑部材入力キャンセル↑**********************************************************************

                Select Case Me.Remarks_Room_Flg
                    Case "Remarks"
                        If Me.PlotRemarksInfo.IconIndex >= 0 Then
                            ' On cancel, an existing label is redrawn at its kept coordinates
                            ' using the current text box text.
                            If Lbl_RemarksTop_Reserve <> -9999 Then
                                Call Disp_Label_RemarksSetMain("Label", Me.PlotRemarksInfo.IconIndex, PictureBox_DevArrange(Me.PlotRemarksInfo.IconIndex).Tag, TextBox1.Text, Val(Lbl_RemarksTop_Reserve), Val(Lbl_RemarksLeft_Reserve))
                            End If

                            Lbl_RemarksTop_Reserve = -9999
                        End If

                End Select

                TextBox1.Hide()
                '↑コメント入力完了↑**********************************************************************
                Panel_Base2.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Enter saves the name: it trims the text to the length limit, updates the "namename" column
    ''' keyed by the third "|"-separated field of TextBox5.Tag, and refreshes the remark search
    ''' list. The box is moved off screen to Top -100 instead of being hidden.
    ''' </summary>
    Private Sub TextBox5_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown

        Dim cClass As New ClassCommon

        Select Case e.KeyCode
            Case Keys.Enter

                If TextBox5.Text.Length > R_iconCommenMoji Then

                    MessageBox.Show( _
                        "アイコンコメントの入力文字数が'" & R_iconCommenMoji & "'を超えました。" _
                        & vbCrLf & "入力文字数を'" & R_iconCommenMoji & "'以下にして下さい。" _
                        , "コメント入力" _
                        , MessageBoxButtons.OK, MessageBoxIcon.Warning _
                        )
                    TextBox5.Text = TextBox5.Text.Substring(0, R_iconCommenMoji)
                End If

                ' TextBox5.Tag must hold a string with at least three "|"-separated fields.
                Update_Name(GetTargetSplitData(2, TextBox5.Tag.ToString, "|"), "namename", TextBox5.Text, _
                            "", "", "", "", "", _
                            "", "", "", "", "", _
                            "", "", "", "", "", _
                            "", "", "", "", "", _
                            "", "", "", "")

                TextBox5.Top = -100
                Call Me.Select_LabelSearchRemarks(Me.Cmb_RemarksDisp.SelectedIndex)
                Panel_Base2.Focus()

            Case Keys.Escape
                TextBox5.Top = -100
                Panel_Base2.Focus()
        End Select
    End Sub


    ''' <summary>
    ''' A plain left click clears the shape handles and hides the scan panel. A right click opens
    ''' the context menu at the cursor's screen position.
    ''' </summary>
    Private Sub PictureBox_Split_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseClick
        Dim menuPoint As System.Drawing.Point
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                '**************************************************************************************

                Select Case Control.ModifierKeys


                    ' ModifierKeys is compared exactly, so combinations not listed here, such as
                    ' Ctrl+Alt, fall through to the plain-click handling.
                    Case Keys.Shift, Keys.Alt, _
                        Keys.Control, Keys.Shift Or Keys.Control
                        Exit Sub


                End Select
                Call ShapeHandle_Init("Clear", -1)
                PnlScanInput.Hide()
                '****************************************************************************

            Case Windows.Forms.MouseButtons.Right
                '************************************************************************************
                menuPoint = System.Windows.Forms.Cursor.Position

                ContextMenuStrip4.Show(menuPoint)


        End Select
    End Sub

    Private Sub PictureBox_Split_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseDown

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                '****************************************************************************
                Select Case Control.ModifierKeys
                    Case Keys.Shift, Keys.Alt, _
                        Keys.Control, Keys.Shift Or Keys.Control
                        Exit Sub
                End Select

                ' The press point is kept in PictureBox coordinates, and only the first press of a
                ' drag sets it.
                If Me.bDrag = False Then
                    Me.bDrag = True
                    '移動する距離と方向を求めるため、
                    'マウスが押された位置を覚えておく
                    Me.ptDragStart = e.Location
                End If
                '****************************************************************************
        End Select
    End Sub
    Private Sub PictureBox_Split_Mousemove(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseMove
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                '****************************************************************************
                If Me.bDrag = True Then
                    'マウスが動いた距離と方向を求め、
                    'PictureBoxコントロールの位置を移動する
                    Me.PictureBox_Split.Location = _
                        New Point(Me.PictureBox_Split.Left + e.X - ptDragStart.X, _
                                  Me.PictureBox_Split.Top + e.Y - ptDragStart.Y)
                    Me.PictureBox_Split.Refresh()
                End If
                '****************************************************************************
        End Select
    End Sub


    ''' <summary>
    ''' Ctrl on release copies the current icon to the cursor position. A plain release ends the
    ''' drag, clamps the picture, and stores its position in R_FloorTop and R_FloorLeft, which the
    ''' "Load" layout in Frm_Btnconfig reuses.
    ''' </summary>
    Private Sub PictureBox_Split_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox_Split.MouseUp
        Dim strKey As String


        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                '****************************************************************************
                Select Case Control.ModifierKeys
                    Case Keys.Control
                        ' An Icon_Pos below 1 exits, so slot 0 is never copied here.
                        If Me.Icon_Pos < 1 Then
                            Exit Sub
                        End If
                        strKey = PictureBox_DevArrange(Me.Icon_Pos).Tag
                        Call Use_IconInfo(strKey)
                        Dim pos As System.Drawing.Point = System.Windows.Forms.Cursor.Position
                        Call Me.Icon_Copy(pos.X, pos.Y)
                        Exit Sub
                    Case Keys.Shift, Keys.Alt, _
                        Keys.Shift Or Keys.Control
                        Exit Sub
                End Select

                Cursor.Current = System.Windows.Forms.Cursors.Default
                bDrag = False
                ' The picture is clamped before its position is stored.
                Call PictureBox_Split_Trim()

                Me.R_FloorTop = Me.PictureBox_Split.Top
                Me.R_FloorLeft = Me.PictureBox_Split.Left
                '****************************************************************************
        End Select

    End Sub

    ''' <summary>
    ''' Converts a screen point into diagram coordinates centred on the icon, then checks it against
    ''' the department area. It inserts a copy of the icon's record under a new arrange code and
    ''' displays it in the next icon slot.
    ''' </summary>
    Private Sub Icon_Copy(ByVal X_Pos As Integer, ByVal Y_Pos As Integer)

        Dim cClass As New ClassCommon
        Dim cClassDepart As New ClassDepart


        Dim F_Left As Integer, F_Top As Integer

        Dim CaptionHeight As Integer
        'フォームのキャプション高さを取得
        CaptionHeight = SystemInformation.CaptionHeight


        ' For example, X 500, form Left 100, diagram Left -50, panel Left 2 and icon width 32 give
        ' 500 - 100 + 50 - 2 - 16 = 432. The caption height is subtracted only for Y.
        F_Left = X_Pos - Me.Left - Me.PictureBox_Split.Left - Me.Panel_Base2.Left - (Me.R_IconWidth / 2)
        F_Top = Y_Pos - Me.Top - Me.PictureBox_Split.Top - Me.Panel_Base2.Top - CaptionHeight - (Me.R_IconHigth / 2)

        Dim iconTemp As String = PictureBox_DevArrange(Me.Icon_Pos).Tag
        Call Me.Use_IconInfo(iconTemp)

        Dim w_ArrangeCode As String = ""
        w_ArrangeCode = cClassDepart.GetNewArrangeCode()
        ' The copy's tag is the new code followed by the original Tag from its ninth character
        ' onward.
        Dim w_ArrangeCodeCopy As String = w_ArrangeCode & Mid(PictureBox_DevArrange(Me.Icon_Pos).Tag, 9)
        Dim DeviceClass As String = Me.DeviceCodeSet(R_DepartCode, R_DeviceType, R_DeviceSubType, R_DeviceTypeName)


        ' The device-change value is the 1-based index as a string. No selection (-1) gives "0".
        R_ParaDevChange = Trim(Cmb_DeviceChange.SelectedIndex + 1)

        ' "NG" from Floor_Depart_Pos means the point lies outside the department, and nothing is
        ' inserted.
        If Me.Floor_Depart_Pos(F_Left, F_Top) = "NG" Then
            MsgBox("アイコン複写で部署の範囲以外のため複写できません。")
            Exit Sub
        End If
        If Me.Insert_CopyDevice(F_Left, F_Top, w_ArrangeCode, Me.R_DepartCode, DeviceClass, R_DeviceType, R_DeviceSubType, R_DeviceTypeName, w_ArrangeCodeCopy, Me.Floor_LeftPos, Me.Floor_TopPos, Me.Depart_LeftPos, Me.Depart_TopPos, R_ParaDevChange) <> "OK" Then
            MsgBox("アイコンの追加ができませんでした。")
            Exit Sub
        Else
            Dim DChangeInfo As String
            DChangeInfo = "||||" & DeviceClass & "|" & ""
            ' Icon_Count is raised before Icon_Disp, so the new icon takes the next free slot.
            Me.Icon_Count += 1
            Me.Icon_Disp(Me.Icon_Count, w_ArrangeCodeCopy, F_Left, F_Top, 0, 0, R_DepartCode, DeviceClass, DChangeInfo)
        End If

    End Sub

    ''' <summary>
    ''' A picture that fits the panel is kept fully inside it. A larger picture can start no further
    ''' right than 2 pixels, and its right or bottom edge may not pass the panel's midpoint. For
    ''' example, with a panel width of 1000 and a picture width of 3000, the lowest allowed Left is
    ''' 1000 - 3000 - 500 = -2500.
    ''' </summary>
    Private Sub PictureBox_Split_Trim()

        '横方向
        If Me.PictureBox_Split.Width <= Me.Panel_Base2.Width Then
            If Me.PictureBox_Split.Left < 0 Then
                Me.PictureBox_Split.Left = 0
            End If

            If Me.PictureBox_Split.Right > Me.Panel_Base2.Right Then
                Me.PictureBox_Split.Left = Me.Panel_Base2.Right - Me.PictureBox_Split.Width
            End If

        Else
            If Me.PictureBox_Split.Left > 2 Then
                Me.PictureBox_Split.Left = 2
            End If

            If Me.PictureBox_Split.Right < Me.Panel_Base2.ClientRectangle.Right - (Me.Panel_Base2.ClientRectangle.Width \ 2) Then
                Me.PictureBox_Split.Left = Me.Panel_Base2.ClientRectangle.Width - Me.PictureBox_Split.Width - (Me.Panel_Base2.ClientRectangle.Width \ 2)
            End If

        End If

        '縦方向
        If Me.PictureBox_Split.Height <= Me.Panel_Base2.Height Then
            If Me.PictureBox_Split.Top < 0 Then
                Me.PictureBox_Split.Top = 0
            End If

            If Me.PictureBox_Split.Bottom > Me.Panel_Base2.Bottom Then
                Me.PictureBox_Split.Top = Me.Panel_Base2.Bottom - Me.PictureBox_Split.Height
            End If
        Else
            If Me.PictureBox_Split.Top > 2 Then
                Me.PictureBox_Split.Top = 2
            End If

            If Me.PictureBox_Split.Bottom < Me.Panel_Base2.ClientRectangle.Bottom - (Me.Panel_Base2.ClientRectangle.Height \ 2) Then
                Me.PictureBox_Split.Top = Me.Panel_Base2.ClientRectangle.Height - Me.PictureBox_Split.Height - (Me.Panel_Base2.ClientRectangle.Height \ 2)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Hides 400 department squares and clears 100 department labels, so both arrays need at least
    ''' those sizes.
    ''' </summary>
    Private Sub PicureBox_Clear()

        For Cnt = 0 To 399
            Me.PicBox_DepartSquare(Cnt).Visible = False
        Next

        For Cnt = 0 To 99
            Me.Label_Depart(Cnt).Text = ""
            Me.Label_Depart(Cnt).Visible = False
        Next

    End Sub


    ''' <summary>
    ''' Clears and hides both text boxes, then adjusts the layout for the given step, with layout
    ''' suspended until the end.
    ''' </summary>
    Private Sub Frm_Btnconfig(ByVal w_process As String, Optional ByVal w_mode As String = "")

        Me.SuspendLayout()

        TextBox1.Text = ""
        TextBox1.Visible = False
        TextBox5.Text = ""
        TextBox5.Top = -100
        Select Case w_process
            Case "Load"
                Dim winSize As Decimal = SystemInformation.CaptionHeight

                Me.Panel_Base2.BringToFront()
                Me.Panel_Base2.Top = Panel_button.Height + 5
                ' The panel leaves room for the button bar, the caption and a fixed 55 pixels in
                ' height, and 20 pixels in width.
                Me.Panel_Base2.Height = Me.Height - winSize - 55
                Me.Panel_Base2.Left = 2
                Me.Panel_Base2.Width = Me.Width - 20
                Me.Panel_Base2.BackColor = System.Drawing.Color.LightCyan
                Me.Panel_Base2.Visible = True
                Me.Panel_Base2.BringToFront()


                ' "Load" restores the diagram position kept by the last drag and sizes the picture
                ' to the panel.
                Me.PictureBox_Split.Top = Me.R_FloorTop
                Me.PictureBox_Split.Left = Me.R_FloorLeft
                Me.PictureBox_Split.Height = Me.Panel_Base2.Height
                Me.PictureBox_Split.Width = Me.Panel_Base2.Width
                Me.PictureBox_Split.BringToFront()
                Me.PictureBox_Split.Visible = True

                PictureBox_Remarks.Hide()
                PictureBox_Remarks.Height = Val(Diagram_config(0).M90_yobi5)
                Dim i_RemarksWidth As Integer = Val(Diagram_config(0).M90_yobi6)
                ' The remarks box is at least 150 wide, whatever width the configuration gives.
                If i_RemarksWidth < 150 Then
                    i_RemarksWidth = 150
                End If
                PictureBox_Remarks.Width = i_RemarksWidth

                Me.Panel_button.BringToFront()
                Me.Panel_button2.BringToFront()
                Me.Panel_button3.BringToFront()

            ' "Resize" resizes only the panel and leaves the diagram picture's position and size
            ' unchanged.
            Case "Resize"
                Dim winSize As Decimal = SystemInformation.CaptionHeight

                Me.Panel_Base2.BringToFront()
                Me.Panel_Base2.Top = Panel_button.Height + 5
                Me.Panel_Base2.Height = Me.Height - winSize - 55
                Me.Panel_Base2.Left = 2
                Me.Panel_Base2.Width = Me.Width - 20
                Me.Panel_Base2.BackColor = System.Drawing.Color.LightCyan

                Me.Panel_button.BringToFront()
                Me.Panel_button2.BringToFront()
                Me.Panel_button3.BringToFront()


            ' Swaps the remark display combo for the search buttons, and "Pf_RemarksSearch_Close"
            ' reverses this.
            Case "Pf_RemarksSearch"
                Me.Cmb_RemarksDisp.Hide()
                Me.Pf_Remarks1.Show()
                Me.Pf_Remarks2.Show()
                Me.Pf_Remarks3.Show()
                Me.Pf_RemarksClose.Show()

            Case "Pf_RemarksSearch_Close"
                Me.Cmb_RemarksDisp.Show()
                Me.Pf_Remarks1.Hide()
                Me.Pf_Remarks2.Hide()
                Me.Pf_Remarks3.Hide()
                Me.Pf_RemarksClose.Hide()
        End Select


        Me.ResumeLayout()
        Me.Refresh()

    End Sub
End Class
