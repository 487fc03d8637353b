Imports DevClassLib

''' <summary>フロア図面の画面（DevArrangeFloorCircle / FloorPlot / FloorPreview）のコメント・色の共用処理</summary>
Module FloorJobs

    ''' <summary>
    ''' 図面の各端末のコメント欄 slot（1～3）：{アイコン番号, アイコン情報, 文字, 上, 左}。位置はアイコンの
    ''' 分割画面との差と -6/-76 で補正する（DevArrangeFloorPreview.Disp_Remarks_Init と同じ）
    ''' </summary>
    Public Function Floor_Remarks(ByVal splitName As String, ByVal deviceChange As String, ByVal slot As Integer) As List(Of Object())
        Dim wList As New List(Of Object())
        Dim cDev As New ClassDevArrange
        ' Returns an empty list for a slot below 1, or when the icon rows for the split drawing
        ' cannot be read.
        If slot < 1 OrElse cDev.DeviceSelect(272, cDev.KeyD_DevArrange, deviceChange, 0, 0, 0, 0, splitName) <> "OK" Then Return wList
        For i As Integer = 0 To cDev.Device_Cnt
            With cDev.Back_DevArrange(i)
                ' Each slot uses three "|" fields of yobi(0) in the order top, left, text; slot 2
                ' reads fields 3, 4 and 5.
                Dim wName As String = GetTargetSplitData((slot - 1) * 3 + 2, .M01_yobi(0))
                ' Keeps only entries whose text is not blank. The first element is the position in
                ' the read result, not an arrange code. The stored top and left are shifted by the
                ' split-view offset (SplitIconTop - IconTop, SplitIconLeft - IconLeft).
                If Trim(wName) <> "" Then wList.Add({i, .M01_other, wName, CInt(Val(GetTargetSplitData((slot - 1) * 3, .M01_yobi(0)))) + .M01_SplitIconTop - .M01_IconTop - 76,
                                                     CInt(Val(GetTargetSplitData((slot - 1) * 3 + 1, .M01_yobi(0)))) + .M01_SplitIconLeft - .M01_IconLeft - 6})
            End With
        Next
        Return wList
    End Function

    ''' <summary>コメント入力欄の文字。図面設定の 1行の文字数×行数（無ければ 50）を超えたら知らせて切り詰める</summary>
    Public Function Floor_RemarksText(ByVal tb As TextBox) As String
        ' A blank or non-numeric setting makes the product 0, which falls back to 50; 10
        ' characters by 3 lines allows 30.
        Dim wMax As Integer = Val(Diagram_config(0).M90_yobi11) * Val(Diagram_config(0).M90_yobi12)
        If wMax = 0 Then wMax = 50
        If tb.Text.Length > wMax Then
            MessageBox.Show("アイコンコメントの入力文字数が'" & wMax & "'を超えました。" & vbCrLf & "入力文字数を'" & wMax & "'以下にして下さい。",
                            "コメント入力", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Truncates the textbox itself, so the caller's box shows the shortened text as well.
            tb.Text = tb.Text.Substring(0, wMax)
        End If
        Return tb.Text
    End Function

    ''' <summary>色の設定で選んだ色の赤・緑・青を図面の色の係数（"0.0"～"1.0"）で返す。選ばなければ Nothing</summary>
    Public Function Floor_ColorMatrix() As String()
        Using dlg As New ColorDialog("", "", Color.Transparent, Color.Transparent, True)
            dlg.ShowDialog()
            If dlg.Ret_Status <> "OK" Then Return Nothing
            ' Each channel is divided by 255 and formatted to one decimal; red 128 becomes "0.5".
            Return {(dlg.Ret_BackColor.R / 255).ToString("0.0"), (dlg.Ret_BackColor.G / 255).ToString("0.0"), (dlg.Ret_BackColor.B / 255).ToString("0.0")}
        End Using
    End Function

    ''' <summary>図面の色・透過率を図面設定（M90_Config Diagram の yobi34～37）に登録し、読み直す</summary>
    Public Sub Floor_SaveMatrix(ByVal ParamArray values() As String)
        Dim cDB As New ClassDB
        Dim cnn As ADODB.Connection = Nothing
        cDB.DB_Connect(cnn, "", "")
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = cnn
        cmd.CommandText = "UPDATE M90_Config SET yobi34 = ?, yobi35 = ?, yobi36 = ?, yobi37 = ? WHERE configname = ?"
        ' Parameters are positional, so the caller must pass exactly four values in yobi34..yobi37
        ' order; "Diagram" is appended for the WHERE. Each parameter's size is at least 1.
        For Each wValue As String In values.Concat({"Diagram"})
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(wValue)), wValue))
        Next
        cmd.Execute()
        cDB.DB_Disconnect(cnn)
        ' Reloads the shared settings so Diagram_config holds the values just saved.
        Floor_ConfigLoad()
    End Sub

    ''' <summary>アイコンの右クリックでアイコンのメニュー（詳細入力・微調整）を出す。メニューの Tag はそのアイコンの情報（DevStokFloorPreview と同じ）</summary>
    Public Sub Floor_IconMenu(ByVal pic As PictureBox, ByVal menu As ContextMenuStrip)
        ' The menu's Tag is set from the icon at the moment of the click, so one shared menu can
        ' serve every icon.
        AddHandler pic.MouseUp, Sub(sender As Object, e As MouseEventArgs)
                                    If e.Button <> MouseButtons.Right Then Return
                                    menu.Tag = pic.Tag
                                    menu.Show(Cursor.Position)
                                End Sub
    End Sub

End Module
