' Partial code of the floor preview form that finishes a keyboard fine-adjustment of an icon,
' drives two context menus, shows or hides the sticky-note (remark) labels next to device icons,
' and writes changes back through UPDATE statements. Each device's remark data lives in its yobi0
' column as up to four pipe-delimited top|left|name triples. Use_Remarks unpacks one such string
' into the shared R_RemarksTop, R_RemarksLeft and R_RemarksName arrays, and Set_Remarks changes
' the slot chosen by R_RemarksPos and repacks all four. Use_Remarks must therefore run before
' Set_Remarks, or slots from another device would be written back. The update routines all reuse
' the shared cnn connection and lstrSQL string, opening and closing the connection on each call.
Imports ADODB
Imports System.Runtime.InteropServices
Imports DevClassLib
Imports System.Net

Partial Public Class DevArrangeFloorPreview
  Inherits System.Windows.Forms.Form


  'デバイス情報
  '**********************************************
  'メモリーアイコン(機能の位置、未確定)
  'デバイスラベル(機能の位置、未確定)
  '(共通項目) 備考位置と備考(一覧読込用項目)
  '付箋関連情報
  '**********************************************
  '内部パラメータ(DB未登録)
  '**********************************************
  'ロードフラグ
  'SQL用文字列
  '**********************************************
  '微調整情報(遷移先で参照)
  '**********************************************

  ''' <summary>
  ''' 小アイコンの微調整
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub Icon_AdjustmentFixed()

    ' AdjustmentInfo holds the state of the current fine-adjustment session: the icon index, its
    ' tag, its starting screen position and the database coordinates. The Finally block always
    ' turns KeyPreview off and clears that state, whether the code exits early, saves or fails.
    Try
      With PictureBox_DevArrange(AdjustmentInfo.IconIndex)
        '色の復旧
        If AdjustmentInfo.PicturePath = "" Then
          ' A colour-block icon (no picture path) gets its colours back from its pipe-delimited
          ' tag: field 1 is the back colour name and field 2 the fore colour name. The highlight
          ' flag overrides the back colour with red. A picture icon instead has its border set
          ' back to none.
          .BackColor = If(AdjustmentInfo.IsHighlight,
                          Color.Red,
                          System.Drawing.Color.FromName(GetTargetSplitData(1, AdjustmentInfo.IconTag, "|")))
          .ForeColor = System.Drawing.Color.FromName(GetTargetSplitData(2, AdjustmentInfo.IconTag, "|"))
        Else
          .BorderStyle = BorderStyle.None
        End If

        '変更があれば排他をかけて移動位置を登録
        Dim wSub_Y As Integer = .Top - AdjustmentInfo.StartPositionTop
        ' The on-screen shift is applied as a delta to the stored coordinates. For example, a
        ' start Left of 100 and a current Left of 103 give wSub_X = 3, so a stored IconLeft of 250
        ' is saved as 253, and SplitIconLeft moves by the same 3.
        Dim wSub_X As Integer = .Left - AdjustmentInfo.StartPositionLeft
        ' If the icon did not move, Exit Try skips the database write and the label moves, but the
        ' Finally cleanup still runs.
        If wSub_Y = 0 AndAlso wSub_X = 0 Then
          Exit Try
        End If
        ' Both coordinate pairs, normal and split view, are written in one UPDATE call, and the
        ' four unused name/value pairs are passed empty. The code-label and remark-label moves
        ' below happen only after this call succeeds.
        Update_Device(AdjustmentInfo.ArrangeCode,
                      "IconLeft", AdjustmentInfo.DB_IconLeft + wSub_X,
                      "IconTop", AdjustmentInfo.DB_IconTop + wSub_Y,
                      "SplitIconLeft", AdjustmentInfo.DB_SplitIconLeft + wSub_X,
                      "SplitIconTop", AdjustmentInfo.DB_SplitIconTop + wSub_Y,
                      "", "", "", "")
        'ラベル位置の更新
        Label_DevCode(AdjustmentInfo.IconIndex).Location = New Size(.Left, .Top - Label_DevCode(AdjustmentInfo.IconIndex).Height)
        'コメント設定
        If RemarksInfo(AdjustmentInfo.IconIndex).GetText <> "" Then
          ' The remark label is redrawn for the new icon position only when it has text. It is
          ' passed its own current top and left, with line breaks removed from the text first.
          Disp_Label_RemarksSetMain("Label", AdjustmentInfo.IconIndex, AdjustmentInfo.IconTag, Remarks_CrLfRemove(RemarksInfo(AdjustmentInfo.IconIndex).LblRemarks.Text),
                                    RemarksInfo(AdjustmentInfo.IconIndex).LblRemarks.Top, RemarksInfo(AdjustmentInfo.IconIndex).LblRemarks.Left)
        End If
      End With

    Catch ex As Exception
      ' Any failure in restoring colours, saving or moving labels ends up here, with the method
      ' name as the caption.
      MessageBox.Show("微調整できません。画面を再表示してからやり直してください。(" & ex.Message & ")" & vbCrLf,
                    Reflection.MethodBase.GetCurrentMethod().Name,
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
    Finally
      Me.KeyPreview = False
      AdjustmentInfo.Clear()
    End Try

  End Sub
  ''' <summary>
  ''' コンテキストメニューのクリックイベント
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub ContextMenuStrip4_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip4.ItemClicked

    Me.ContextMenuStrip4.Visible = False
    Me.ContextMenuStrip4.Close()
    Dim wTitle = e.ClickedItem.Text
    ' The action is chosen by the clicked item's display text, so renaming a menu item breaks the
    ' match. Any other item does nothing. The export first saves the client image of the floor and
    ' then builds the background button map.
    Select Case wTitle
      Case "表示イメージ出力"
        'フロア全体のコピー
        SaveFloorImageClient("Floor", False)
        '背景ボタンマップ作成
        SaveFloorImageMap("Floor", True)
      Case Else
    End Select

  End Sub
  ''' <summary>
  ''' Both actions work on the icon recorded in PlotRemarksInfo, and an IconIndex of -1 means there
  ''' is no target, so nothing happens.
  ''' </summary>
  Private Sub ContextMenuStrip5_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip5.ItemClicked

    Dim wTitle = e.ClickedItem.Text
    Select Case wTitle
      Case "アイコンコメント変更"
        '情報取得
        If PlotRemarksInfo.IconIndex = -1 Then Exit Sub
        '位置・備考の設定
        Dim wLbl_Remarks As Label = RemarksInfo(PlotRemarksInfo.IconIndex).LblRemarks
        Dim wPic_Comment As PictureBox = PictureBox_DevArrange(PlotRemarksInfo.IconIndex)
        TextBox1.Text = Remarks_CrLfRemove(wLbl_Remarks.Text)
        ' The label's current position is kept in the reserve fields before its internal label is
        ' cleared below. Disp_Remarks_Init later resets the top value.
        Lbl_RemarksTop_Reserve = wLbl_Remarks.Top
        Lbl_RemarksLeft_Reserve = wLbl_Remarks.Left
        '入力画面起動
        Dim wTop As Integer = Me.Panel_Base2.Top + PictureBox_Split.Top + wPic_Comment.Top
        ' The input box is placed in form coordinates by adding the panel, split-picture and icon
        ' offsets, 2 pixels right of the icon. For example, panel Left 10, split Left 20 and icon
        ' Right 300 give wLeft = 332.
        Dim wLeft As Integer = Me.Panel_Base2.Left + PictureBox_Split.Left + wPic_Comment.Right + 2
        Input_Remarks("Remarks", wTop, wLeft, 50, FrameCount)
        '内部ラベルのクリア
        Label_Remarks_Clear(PlotRemarksInfo.IconIndex)
      ' Deletion reloads all four slots from the icon's stored string and then has Set_Remarks
      ' blank only the slot at R_RemarksPos, so the other slots are written back unchanged. When
      ' R_RemarksPos is 0, Set_Remarks returns an empty string and the whole yobi0 value is
      ' cleared.
      Case "アイコンコメント削除"
        '情報取得
        If PlotRemarksInfo.IconIndex = -1 Then Exit Sub
        'コメントの空白設定
        Call Use_Remarks(PlotRemarksInfo.Yobi0)
        Dim wremarks As String = Set_Remarks("", "", "", "")
        Call Update_Remarks(PlotRemarksInfo.ArrangeCode, "yobi0", wremarks, "", "", "", "")
        '内部ラベルのクリア
        Label_Remarks_Clear(PlotRemarksInfo.IconIndex)
    End Select

  End Sub
  ''' <summary>
  ''' This runs when the DetailInput form closes. It re-enables this form and disposes the closed
  ''' one. It then takes the arrange code from field 0 of ContextMenuStrip3's pipe-delimited tag and
  ''' refreshes that icon's tooltip.
  ''' </summary>
  Private Sub DetailInput_Pf_Close_Click(sender As Object, e As FormClosedEventArgs)

    Dim wForm = DirectCast(sender, DetailInput)
    Me.Enabled = True
    wForm.Dispose()
    Dim wTag As String = ContextMenuStrip3.Tag.ToString
    Dim wArrangeCode = GetTargetSplitData(0, wTag, "|")
    Icon_ToolTipUpdate("DetailInput", GetIconIndex(wArrangeCode), wArrangeCode)

  End Sub
  Private Sub Cmb_RemarksDisp_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cmb_RemarksDisp.SelectedIndexChanged

    ' While FLoad_sw is "On" the combo changes are ignored, so setting the combo during loading
    ' does not trigger a redraw.
    If FLoad_sw = "On" Then Exit Sub
    Disp_Remarks()

  End Sub

  ''' <summary>
  ''' The combo's SelectedIndex becomes R_RemarksPos, which is the slot number (1 to 4, or 0 for
  ''' none) used later by Set_Remarks and the placement code.
  ''' </summary>
  Public Sub Disp_Remarks()
    '==============================================================================
    '   機能：付箋の表示切替
    '   引数：NONE
    '   戻値：NONE
    '==============================================================================
    Cursor.Current = Cursors.WaitCursor
    'ラベルの再描画
    R_RemarksPos = Cmb_RemarksDisp.SelectedIndex
    '** 全アイテムを消す
    For i As Integer = 0 To Icon_Count
      ' The loop hides the remark controls of every icon, from 0 to Icon_Count inclusive, before
      ' any are redrawn.
      RemarksInfo(i).HideCtrl()
    Next
    '**       付箋ラベルの表示
    Call Disp_Remarks_Init("On")
    '** フォーカス設定
    Me.Panel_Base2.Focus()
    Cursor.Current = Cursors.Default

  End Sub

  ''' <summary>
  ''' The device list is read and labels are placed only when the argument is "On". With the default
  ''' "Off" the method only resets the reserved top value around an empty layout suspension.
  ''' </summary>
  Private Sub Disp_Remarks_Init(Optional wDispsw As String = "Off")
    '==============================================================================
    '   機能：付箋位置・文字の表示
    '   戻値：なし
    '   備考：
    '==============================================================================
    Dim clsDevArrange As New ClassDevArrange

    ' Layout is suspended so that placing many labels does not relayout the form after each one.
    Me.SuspendLayout()

    If wDispsw = "On" Then
      '２）アイコンの読込
      '* 読込
      If clsDevArrange.DeviceSelect(272, clsDevArrange.KeyD_DevArrange, R_DeviceChange, 0, 0, 0, 0, R_SplitName) = "OK" Then
        '* アイコンの設定
        With clsDevArrange
          For i As Integer = 0 To .Device_Cnt
            '* 備考欄の設定
            With .Back_DevArrange(i)
              ' A device with a blank yobi0 is skipped. Otherwise its string is loaded into the
              ' shared slot arrays, which replaces the previous device's values.
              If Trim(.M01_yobi(0)) <> "" Then
                Use_Remarks(.M01_yobi(0))
                Dim wReckPlot As String = "Off"
                ' Index 0 plots nothing, and indexes 1 to 3 plot only when the matching slot has a
                ' non-blank name. Any other index leaves wReckPlot at "Off".
                Select Case Cmb_RemarksDisp.SelectedIndex
                  Case 0
                  Case 1 To 3
                    If Trim(R_RemarksName(Cmb_RemarksDisp.SelectedIndex - 1)) <> "" Then wReckPlot = "On"
                End Select
                '* コメントが1件も登録されていない場合は、対象外とする。
                If wReckPlot = "On" Then
                  Dim wRemarks_Top As Integer
                  Dim wRemarks_Left As Integer
                  Dim wRemarksName As String
                  Select Case R_RemarksPos
                    Case 1 To 4
                      ' The label position is the slot's stored offset plus the gap between the
                      ' split-view and normal coordinates, minus a fixed amount. For example,
                      ' stored left "120", SplitIconLeft 400 and IconLeft 380 give 120 + 20 - 6 =
                      ' 134. Stored top "200" with a gap of 20 gives 200 + 20 - 76 = 144. Val
                      ' turns a blank or non-numeric value into 0.
                      wRemarks_Left = Val(R_RemarksLeft(R_RemarksPos - 1)) + CDbl(.M01_SplitIconLeft - .M01_IconLeft) - 6
                      wRemarks_Top = Val(R_RemarksTop(R_RemarksPos - 1)) + CDbl(.M01_SplitIconTop - .M01_IconTop) - 76
                      wRemarksName = R_RemarksName(R_RemarksPos - 1)
                      If Trim(wRemarksName) <> "" Then
                        '付箋設置
                        Disp_Label_RemarksSetMain("Label", i, .M01_other, wRemarksName, wRemarks_Top, wRemarks_Left)
                      End If
                  End Select
                End If
              End If
            End With
          Next
        End With
      End If
    End If
    ' The reserved top value is reset on every call, including the "Off" path.
    Lbl_RemarksTop_Reserve = -9999
    Me.ResumeLayout()
    clsDevArrange = Nothing
  End Sub

  ''' <summary>
  ''' Parses a pipe-delimited remark string into the four shared slots.
  ''' </summary>
  Public Sub Use_Remarks(w_RemarksInfo As String)
    '==============================================================================
    '   機能：配列に展開されている付箋データを保持
    '   戻値：なし
    '   備考：付箋データは内部変数にセット
    '==============================================================================
    Dim w_remarks() As String
    ' All four slots are blanked first, so a shorter string never leaves values from the previous
    ' device.
    For i As Integer = 0 To 3
      R_RemarksTop(i) = ""
      R_RemarksLeft(i) = ""
      R_RemarksName(i) = ""
    Next
    If Trim(w_RemarksInfo) <> "" Then
      w_remarks = w_RemarksInfo.Split("|"c)
      ' The number of slots is the count of whole triples. For example, "10|20|A|30|40|B|" splits
      ' into 7 elements, Fix(7/3) = 2, and the trailing empty element is ignored.
      For k As Integer = 0 To Fix(w_remarks.Length / 3) - 1
        ' An error while copying a slot is swallowed, and the loop goes on with the next slot.
        Try
          R_RemarksTop(k) = w_remarks(k * 3 + 0)
          R_RemarksLeft(k) = w_remarks(k * 3 + 1)
          R_RemarksName(k) = w_remarks(k * 3 + 2)
        Catch ex As Exception
        End Try
      Next
    End If
  End Sub

  ''' <summary>
  ''' Writes the slot at R_RemarksPos and returns the packed string for all four slots.
  ''' </summary>
  Public Function Set_Remarks(para_RemarksTop As String, para_RemarksLeft As String, para_Remarksname As String, Optional mode As String = "") As String
    '==============================================================================
    '   機能：配列に展開されている付箋データを保持
    '   備考：付箋データは内部変数にセット
    '==============================================================================
    If R_RemarksPos = 0 Then
      Return ""
    End If
    ' In "Upd" mode the stored position is kept and only the name is replaced.
    If mode <> "Upd" Then
      R_RemarksTop(R_RemarksPos - 1) = para_RemarksTop
      R_RemarksLeft(R_RemarksPos - 1) = para_RemarksLeft
    End If
    R_RemarksName(R_RemarksPos - 1) = para_Remarksname
    Dim wremarks As String = ""
    ' Each slot adds three fields, each followed by "|", so the result always has 12 fields plus a
    ' trailing empty element. Use_Remarks reads it back as Fix(13/3) = 4 slots.
    For i As Integer = 0 To 3
      Try
        wremarks += R_RemarksTop(i) + "|"
        wremarks += R_RemarksLeft(i) + "|"
        wremarks += R_RemarksName(i) + "|"
      Catch ex As Exception
      End Try
    Next
    Return wremarks
  End Function

#Region "デバイス情報の登録/更新/読込"
  ''' <summary>
  ''' Builds an UPDATE on M01_DevArrange for a single arrange code with up to three column/value
  ''' pairs. It also stamps the update time, user code and host name, and only affects rows whose
  ''' delflg is '0'.
  ''' </summary>
  Private Sub Update_Remarks(ByVal w_ArrangeCode As String, ByVal w_sql As String, ByVal w_atai As String,
                        Optional ByVal w_sql2 As String = "", Optional ByVal w_atai2 As String = "",
                        Optional ByVal w_sql3 As String = "", Optional ByVal w_atai3 As String = "")
    '==============================================================================
    '   機能：デバイス情報の登録
    '   引数：w_ArrangeCode : 機能番号
    '         w_sql         : セットするカラムデータ名
    '         w_atai        : セットする値
    '   戻値：
    '   備考：
    '==============================================================================
    Dim clsDB As New ClassDB
    '２）データベース接続
    Call clsDB.DB_Connect(cnn, HiKg, HiKan)
    lstrSQL = "UPDATE M01_DevArrange SET "                                                          ' ////SQL文
    ' Column names are inserted as given, while values have single quotes doubled. An optional
    ' pair is added only when its column name is non-empty, and its value is ignored otherwise.
    lstrSQL = lstrSQL & w_sql & "        = '" & Replace(w_atai, "'", "''") & "'"
    If w_sql2 <> "" Then lstrSQL = lstrSQL & "," & w_sql2 & "        = '" & Replace(w_atai2, "'", "''") & "'"
    If w_sql3 <> "" Then lstrSQL = lstrSQL & "," & w_sql3 & "        = '" & Replace(w_atai3, "'", "''") & "'"
    ' The timestamp is the local time, formatted as text in the statement itself.
    lstrSQL = lstrSQL & ",updatedate     = '" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "'"
    lstrSQL = lstrSQL & ",updateid       = '" & cDevArrange.UserCode & "'"
    lstrSQL = lstrSQL & ",updateterminal = '" & Dns.GetHostName & "'"
    lstrSQL = lstrSQL & " Where delflg   = '" & "0" & "'"
    lstrSQL = lstrSQL & " And   ArrangeCode = '" & Replace(w_ArrangeCode, "'", "''") & "'"
    Try
      ' There is no Catch here, so an Execute error reaches the caller after Finally has closed
      ' the connection.
      Call cnn.Execute(lstrSQL)                                                                           'SQLを実行する
    Finally
      Call clsDB.DB_Disconnect(cnn)                                                                       'DBを切断する
    End Try
    clsDB = Nothing
  End Sub
  ''' <summary>
  ''' Follows the same pattern as Update_Remarks on M02_Room. Rows are keyed by department code and
  ''' room code, with up to eight column/value pairs.
  ''' </summary>
  Private Sub RoomInfoUpdate(ByVal w_DepartCode As String, ByVal w_RoomCode As String, ByVal w_sql As String, ByVal w_atai As String,
                       Optional ByVal w_sql2 As String = "", Optional ByVal w_atai2 As String = "",
                       Optional ByVal w_sql3 As String = "", Optional ByVal w_atai3 As String = "",
                       Optional ByVal w_sql4 As String = "", Optional ByVal w_atai4 As String = "",
                       Optional ByVal w_sql5 As String = "", Optional ByVal w_atai5 As String = "",
                       Optional ByVal w_sql6 As String = "", Optional ByVal w_atai6 As String = "",
                       Optional ByVal w_sql7 As String = "", Optional ByVal w_atai7 As String = "",
                       Optional ByVal w_sql8 As String = "", Optional ByVal w_atai8 As String = "")
    '==============================================================================
    '   機能：部屋情報の更新
    '   引数：w_DepartCode  : 部課コード
    '         w_RoomCode    : 部屋コード
    '         w_sql         : セットするカラムデータ名
    '         w_atai        : セットする値
    '         w_sql2        : セットするカラムデータ名2      Optional
    '         w_atai2       : セットする値2                  Optional
    '         w_sql3        : セットするカラムデータ名3      Optional
    '         w_atai3       : セットする値3                  Optional
    '   戻値：
    '   備考：
    '==============================================================================
    Dim clsDB As New ClassDB
    '２）データベース接続
    Call clsDB.DB_Connect(cnn, HiKg, HiKan)
    lstrSQL = "UPDATE M02_Room SET "                                                          ' ////SQL文
    lstrSQL = lstrSQL & w_sql & "        = '" & Replace(w_atai, "'", "''") & "'"
    If w_sql2 <> "" Then lstrSQL = lstrSQL & "," & w_sql2 & " = '" & Replace(w_atai2, "'", "''") & "'"
    If w_sql3 <> "" Then lstrSQL = lstrSQL & "," & w_sql3 & " = '" & Replace(w_atai3, "'", "''") & "'"
    If w_sql4 <> "" Then lstrSQL = lstrSQL & "," & w_sql4 & " = '" & Replace(w_atai4, "'", "''") & "'"
    If w_sql5 <> "" Then lstrSQL = lstrSQL & "," & w_sql5 & " = '" & Replace(w_atai5, "'", "''") & "'"
    If w_sql6 <> "" Then lstrSQL = lstrSQL & "," & w_sql6 & " = '" & Replace(w_atai6, "'", "''") & "'"
    If w_sql7 <> "" Then lstrSQL = lstrSQL & "," & w_sql7 & " = '" & Replace(w_atai7, "'", "''") & "'"
    If w_sql8 <> "" Then lstrSQL = lstrSQL & "," & w_sql8 & " = '" & Replace(w_atai8, "'", "''") & "'"
    lstrSQL = lstrSQL & ",updatedate     = '" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "'"
    lstrSQL = lstrSQL & ",updateid       = '" & cDevArrange.UserCode & "'"
    lstrSQL = lstrSQL & ",updateterminal = '" & Dns.GetHostName & "'"
    lstrSQL = lstrSQL & " Where delflg   = '" & "0" & "'"
    lstrSQL = lstrSQL & " And   departcode = '" & Replace(w_DepartCode, "'", "''") & "'"
    lstrSQL = lstrSQL & " And   Roomcode = '" & Replace(w_RoomCode, "'", "''") & "'"
    Try
      Call cnn.Execute(lstrSQL)                                                                           'SQLを実行する
    Finally
      Call clsDB.DB_Disconnect(cnn)                                                                       'DBを切断する
    End Try
    clsDB = Nothing
  End Sub
  ''' <summary>
  ''' Follows the same pattern on M09_Name with up to fourteen column/value pairs. Rows are keyed by
  ''' namecode alone, with no delflg condition.
  ''' </summary>
  Private Sub Update_Name(ByVal w_NameCode As String, ByVal w_sql As String, ByVal w_Data As String,
                                                    Optional ByVal w_sql2 As String = "", Optional ByVal w_Data2 As String = "",
                                                    Optional ByVal w_sql3 As String = "", Optional ByVal w_Data3 As String = "",
                                                    Optional ByVal w_sql4 As String = "", Optional ByVal w_Data4 As String = "",
                                                    Optional ByVal w_sql5 As String = "", Optional ByVal w_Data5 As String = "",
                                                    Optional ByVal w_sql6 As String = "", Optional ByVal w_Data6 As String = "",
                                                    Optional ByVal w_sqlYobi2 As String = "", Optional ByVal w_DataYobi2 As String = "",
                                                    Optional ByVal w_sqlYobi3 As String = "", Optional ByVal w_DataYobi3 As String = "",
                                                    Optional ByVal w_sqlYobi4 As String = "", Optional ByVal w_DataYobi4 As String = "",
                                                    Optional ByVal w_sqlYobi5 As String = "", Optional ByVal w_DataYobi5 As String = "",
                                                    Optional ByVal w_sqlYobi6 As String = "", Optional ByVal w_DataYobi6 As String = "",
                                                    Optional ByVal w_sqlYobi7 As String = "", Optional ByVal w_DataYobi7 As String = "",
                                                    Optional ByVal w_sqlYobi8 As String = "", Optional ByVal w_DataYobi8 As String = "")
    '==============================================================================
    '   機能：名称情報の更新
    '   引数：w_NameCode    : 名称コード
    '         w_sql         : セットするカラムデータ名
    '         w_Data        : セットする値
    '   戻値：
    '   備考：
    '==============================================================================
    Dim clsDB As New ClassDB
    '２）データベース接続
    Call clsDB.DB_Connect(cnn, HiKg, HiKan)
    lstrSQL = "UPDATE M09_Name SET " & w_sql & "  = '" & Replace(w_Data, "'", "''") & "'"
    If w_sql2 <> "" Then lstrSQL = lstrSQL & "," & w_sql2 & "  = '" & Replace(w_Data2, "'", "''") & "'"
    If w_sql3 <> "" Then lstrSQL = lstrSQL & "," & w_sql3 & "  = '" & Replace(w_Data3, "'", "''") & "'"
    If w_sql4 <> "" Then lstrSQL = lstrSQL & "," & w_sql4 & "  = '" & Replace(w_Data4, "'", "''") & "'"
    If w_sql5 <> "" Then lstrSQL = lstrSQL & "," & w_sql5 & "  = '" & Replace(w_Data5, "'", "''") & "'"
    If w_sql6 <> "" Then lstrSQL = lstrSQL & "," & w_sql6 & "  = '" & Replace(w_Data6, "'", "''") & "'"
    If w_sqlYobi2 <> "" Then lstrSQL = lstrSQL & "," & w_sqlYobi2 & "  = '" & Replace(w_DataYobi2, "'", "''") & "'"
    If w_sqlYobi3 <> "" Then lstrSQL = lstrSQL & "," & w_sqlYobi3 & "  = '" & Replace(w_DataYobi3, "'", "''") & "'"
    If w_sqlYobi4 <> "" Then lstrSQL = lstrSQL & "," & w_sqlYobi4 & "  = '" & Replace(w_DataYobi4, "'", "''") & "'"
    If w_sqlYobi5 <> "" Then lstrSQL = lstrSQL & "," & w_sqlYobi5 & "  = '" & Replace(w_DataYobi5, "'", "''") & "'"
    If w_sqlYobi6 <> "" Then lstrSQL = lstrSQL & "," & w_sqlYobi6 & "  = '" & Replace(w_DataYobi6, "'", "''") & "'"
    If w_sqlYobi7 <> "" Then lstrSQL = lstrSQL & "," & w_sqlYobi7 & "  = '" & Replace(w_DataYobi7, "'", "''") & "'"
    If w_sqlYobi8 <> "" Then lstrSQL = lstrSQL & "," & w_sqlYobi8 & "  = '" & Replace(w_DataYobi8, "'", "''") & "'"
    lstrSQL = lstrSQL & ",updatedate     = '" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "'"
    lstrSQL = lstrSQL & ",updateid       = '" & cDevArrange.UserCode & "'"
    lstrSQL = lstrSQL & ",updateterminal = '" & Dns.GetHostName & "'"
    lstrSQL = lstrSQL & " Where "                                                                       ' ////SQL文
    lstrSQL = lstrSQL & "        namecode = '" & Replace(w_NameCode, "'", "''") & "'"
    ' A database error here is shown to the user, and the connection is still closed.
    Try
      Call cnn.Execute(lstrSQL)                                                                           'SQLを実行する
    Catch ex As Exception
      MsgBox("M09_Nameの更新ができませんでした。" & vbCrLf & ex.Message)
    End Try
    Call clsDB.DB_Disconnect(cnn)                                                                       'DBを切断する
    clsDB = Nothing
  End Sub
#End Region

End Class
