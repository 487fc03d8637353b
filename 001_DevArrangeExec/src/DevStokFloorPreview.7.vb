' Part of the floor preview form: it writes edited values back to three master tables and lays out
' the remark label and connector lines drawn beside each device icon. The three update routines
' share one pattern. Each opens the shared connection cnn, builds the statement in the shared
' field lstrSQL with a "?" for every supplied column, and collects the matching values in the same
' order. That list goes to Execute_ParamUpdate, which binds and runs it against cnn before the
' caller disconnects. Disp_Label_RemarksSetMain reads display settings from Diagram_config(0),
' wraps the text with Remarks_CrLfAdd, and places the label, its frame and two framed connector
' lines around the icon's PictureBox inside PictureBox_Split; the remaining handlers toggle
' department names, close the form after saving its layout, and read saved floor offsets from a
' per-host INI file.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports DevClassLib.ClassLibCommon

Partial Public Class DevStokFloorPreview
    Inherits System.Windows.Forms.Form

#Region "コントロールの定義"

#End Region

    '------------------------------------------------------------------------------------------------------------------------
    '  アイコンの色
    '                        1         2
    '               12345678901234567890
    '------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------
    '  コンボボックスの選択アイテムインデックスを保持
    '------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------
    '  ログインしているユーザー名（ユーザー資格のチェック用）
    '------------------------------------------------------------------------------------------------------------------------
    '----------------------------------------------
    '  更新処理
    '  配置間隔　機器間　系列間
    '----------------------------------------------
    Private Sub Update_Remarks(ByVal w_ArrangeCode As String, ByVal w_sql As String, ByVal w_atai As String, _
                                Optional ByVal w_sql2 As String = "", Optional ByVal w_atai2 As String = "", _
                                Optional ByVal w_sql3 As String = "", Optional ByVal w_atai3 As String = "")

        ' The connection is opened into the shared cnn, which Execute_ParamUpdate reads, so the
        ' connect must come before the statement runs and the disconnect after it.
        Dim ClassDB = New DevClassLib.ClassDB
        ClassDB.DB_Connect(cnn, HiKg, HiKan)

        Dim w_Params As New List(Of String)

        ' Up to three column/value pairs: the first is always written, a later pair only when its
        ' column name is non-empty, otherwise its value is ignored. For Update_Remarks("A1",
        ' "colA", "5", "colB", "3") the text is SET colA = ?,colB = ?,updatedate = '...',updateid
        ' = ?,updateterminal = '...' Where delflg = '0' And ArrangeCode = ?, with parameters "5",
        ' "3", RUserCode, "A1".
        lstrSQL = "UPDATE M01_DevArrange SET "
        lstrSQL = lstrSQL & w_sql & "        = ?"
        w_Params.Add(w_atai)
        If w_sql2 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql2 & "        = ?"
            w_Params.Add(w_atai2)
        End If
        If w_sql3 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql3 & "        = ?"
            w_Params.Add(w_atai3)
        End If

        ' Date and terminal name are embedded as literals while the user code uses a placeholder,
        ' so RUserCode is added to the list right here to keep its position in step with the ?
        ' order.
        lstrSQL = lstrSQL & ",updatedate     = '" & VB.Format(Now, "yyyy/MM/dd HH:mm:ss") & "'"
        lstrSQL = lstrSQL & ",updateid       = ?"
        w_Params.Add(RUserCode)
        lstrSQL = lstrSQL & ",updateterminal = '" & System.Net.Dns.GetHostName & "'"

        ' Only rows with delflg '0' are changed; a matching code with any other flag updates no
        ' row and raises no error.
        lstrSQL = lstrSQL & " Where delflg   = '0'"
        lstrSQL = lstrSQL & " And   ArrangeCode = ?"
        w_Params.Add(w_ArrangeCode)

        ' There is no Catch, so a failing update still disconnects and the exception then passes
        ' to the caller.
        Try
            Execute_ParamUpdate(w_Params)
        Finally
            ClassDB.DB_Disconnect(cnn)
        End Try

        ClassDB = Nothing

    End Sub
    '----------------------------------------------
    '  更新処理
    '----------------------------------------------
    Private Sub RoomInfoUpdate(ByVal w_DepartCode As String, ByVal w_RoomCode As String, ByVal w_sql As String, ByVal w_atai As String, _
                                Optional ByVal w_sql2 As String = "", Optional ByVal w_atai2 As String = "", _
                                Optional ByVal w_sql3 As String = "", Optional ByVal w_atai3 As String = "", _
                                Optional ByVal w_sql4 As String = "", Optional ByVal w_atai4 As String = "", _
                                Optional ByVal w_sql5 As String = "", Optional ByVal w_atai5 As String = "", _
                                Optional ByVal w_sql6 As String = "", Optional ByVal w_atai6 As String = "", _
                                Optional ByVal w_sql7 As String = "", Optional ByVal w_atai7 As String = "", _
                                Optional ByVal w_sql8 As String = "", Optional ByVal w_atai8 As String = "")

        Dim ClassDB = New DevClassLib.ClassDB
        ClassDB.DB_Connect(cnn, HiKg, HiKan)

        Dim w_Params As New List(Of String)

        ' Same pattern for M02_Room with up to eight column/value pairs; the row is chosen by
        ' department and room code.
        lstrSQL = "UPDATE M02_Room SET "
        lstrSQL = lstrSQL & w_sql & "        = ?"
        w_Params.Add(w_atai)
        If w_sql2 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql2 & " = ?"
            w_Params.Add(w_atai2)
        End If
        If w_sql3 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql3 & " = ?"
            w_Params.Add(w_atai3)
        End If
        If w_sql4 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql4 & " = ?"
            w_Params.Add(w_atai4)
        End If
        If w_sql5 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql5 & " = ?"
            w_Params.Add(w_atai5)
        End If
        If w_sql6 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql6 & " = ?"
            w_Params.Add(w_atai6)
        End If
        If w_sql7 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql7 & " = ?"
            w_Params.Add(w_atai7)
        End If
        If w_sql8 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql8 & " = ?"
            w_Params.Add(w_atai8)
        End If
        lstrSQL = lstrSQL & ",updatedate     = '" & VB.Format(Now, "yyyy/MM/dd HH:mm:ss") & "'"
        lstrSQL = lstrSQL & ",updateid       = ?"
        w_Params.Add(RUserCode)
        lstrSQL = lstrSQL & ",updateterminal = '" & System.Net.Dns.GetHostName & "'"

        ' Both key values are added after RUserCode because their placeholders come after updateid
        ' in the text, department first and room second.
        lstrSQL = lstrSQL & " Where delflg   = '0'"
        lstrSQL = lstrSQL & " And   departcode = ?"
        w_Params.Add(w_DepartCode)
        lstrSQL = lstrSQL & " And   Roomcode = ?"
        w_Params.Add(w_RoomCode)

        ' A failure here also propagates to the caller once the connection is closed.
        Try
            Execute_ParamUpdate(w_Params)
        Finally
            ClassDB.DB_Disconnect(cnn)
        End Try

        ClassDB = Nothing

    End Sub


    ''' <summary>
    ''' Updates the M09_Name row picked by namecode alone, with no delflg condition, setting up to
    ''' thirteen column/value pairs: the first always, each later one only when its column name is
    ''' non-empty.
    ''' </summary>
    Private Sub Update_Name(ByVal w_NameCode As String, ByVal w_sql As String, ByVal w_Data As String, _
                                Optional ByVal w_sql2 As String = "", Optional ByVal w_Data2 As String = "", _
                                Optional ByVal w_sql3 As String = "", Optional ByVal w_Data3 As String = "", _
                                Optional ByVal w_sql4 As String = "", Optional ByVal w_Data4 As String = "", _
                                Optional ByVal w_sql5 As String = "", Optional ByVal w_Data5 As String = "", _
                                Optional ByVal w_sql6 As String = "", Optional ByVal w_Data6 As String = "", _
                                Optional ByVal w_sqlYobi2 As String = "", Optional ByVal w_DataYobi2 As String = "", _
                                Optional ByVal w_sqlYobi3 As String = "", Optional ByVal w_DataYobi3 As String = "", _
                                Optional ByVal w_sqlYobi4 As String = "", Optional ByVal w_DataYobi4 As String = "", _
                                Optional ByVal w_sqlYobi5 As String = "", Optional ByVal w_DataYobi5 As String = "", _
                                Optional ByVal w_sqlYobi6 As String = "", Optional ByVal w_DataYobi6 As String = "", _
                                Optional ByVal w_sqlYobi7 As String = "", Optional ByVal w_DataYobi7 As String = "", _
                                Optional ByVal w_sqlYobi8 As String = "", Optional ByVal w_DataYobi8 As String = "")

        Dim ClassDB = New DevClassLib.ClassDB
        ClassDB.DB_Connect(cnn, HiKg, HiKan)

        Dim w_Params As New List(Of String)

        lstrSQL = "UPDATE M09_Name SET "
        lstrSQL = lstrSQL & w_sql & "  = ?"
        w_Params.Add(w_Data)
        If w_sql2 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql2 & "  = ?"
            w_Params.Add(w_Data2)
        End If
        If w_sql3 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql3 & "  = ?"
            w_Params.Add(w_Data3)
        End If
        If w_sql4 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql4 & "  = ?"
            w_Params.Add(w_Data4)
        End If
        If w_sql5 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql5 & "  = ?"
            w_Params.Add(w_Data5)
        End If
        If w_sql6 <> "" Then
            lstrSQL = lstrSQL & "," & w_sql6 & "  = ?"
            w_Params.Add(w_Data6)
        End If
        If w_sqlYobi2 <> "" Then
            lstrSQL = lstrSQL & "," & w_sqlYobi2 & "  = ?"
            w_Params.Add(w_DataYobi2)
        End If
        If w_sqlYobi3 <> "" Then
            lstrSQL = lstrSQL & "," & w_sqlYobi3 & "  = ?"
            w_Params.Add(w_DataYobi3)
        End If
        If w_sqlYobi4 <> "" Then
            lstrSQL = lstrSQL & "," & w_sqlYobi4 & "  = ?"
            w_Params.Add(w_DataYobi4)
        End If
        If w_sqlYobi5 <> "" Then
            lstrSQL = lstrSQL & "," & w_sqlYobi5 & "  = ?"
            w_Params.Add(w_DataYobi5)
        End If
        If w_sqlYobi6 <> "" Then
            lstrSQL = lstrSQL & "," & w_sqlYobi6 & "  = ?"
            w_Params.Add(w_DataYobi6)
        End If
        If w_sqlYobi7 <> "" Then
            lstrSQL = lstrSQL & "," & w_sqlYobi7 & "  = ?"
            w_Params.Add(w_DataYobi7)
        End If
        If w_sqlYobi8 <> "" Then
            lstrSQL = lstrSQL & "," & w_sqlYobi8 & "  = ?"
            w_Params.Add(w_DataYobi8)
        End If

        lstrSQL = lstrSQL & ",updatedate     = '" & VB.Format(Now, "yyyy/MM/dd HH:mm:ss") & "'"
        lstrSQL = lstrSQL & ",updateid       = ?"
        w_Params.Add(RUserCode)
        lstrSQL = lstrSQL & ",updateterminal = '" & System.Net.Dns.GetHostName & "'"

        ' The WHERE clause holds a single placeholder, so the name code must be the last value in
        ' the list.
        lstrSQL = lstrSQL & " Where "
        lstrSQL = lstrSQL & "        namecode = ?"
        w_Params.Add(w_NameCode)

        ' A failed update is shown to the user, and the disconnect below is still reached.
        Try
            Execute_ParamUpdate(w_Params)
        Catch ex As Exception
            MsgBox("M09_Nameの更新ができませんでした。" & vbCrLf & ex.Message)
        End Try

        ClassDB.DB_Disconnect(cnn)

        ClassDB = Nothing

    End Sub

    '----------------------------------------------
    '  パラメータ付き更新SQLの実行
    '----------------------------------------------
    Private Sub Execute_ParamUpdate(ByVal w_Params As List(Of String))
        ' Binds the values in w_Params by position to the ? marks of the shared lstrSQL and runs
        ' it on cnn, so callers must set lstrSQL, open cnn and add values in the same order as
        ' their placeholders.
        Dim Cmd As New ADODB.Command
        Cmd.ActiveConnection = cnn
        Cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        Cmd.CommandText = lstrSQL
        For Each w_Value As String In w_Params
            ' A Nothing value is sent as an empty string.
            Dim w_Text As String = If(w_Value, "")
            ' Every value goes as wide-character text input; the declared size is the text length,
            ' kept at 1 or more so an empty string still gets a positive size.
            Cmd.Parameters.Append(Cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, w_Text.Length), w_Text))
        Next
        ' Errors raised by the provider surface as exceptions in the calling update routine.
        Cmd.Execute()
    End Sub

    ''' <summary>
    ''' Places the remark for icon paraIcon_Count: the label at the given position scaled by
    ''' R_SplitRatio, a frame around it, and a vertical and a horizontal connector, each inside its
    ''' own frame, all finally moved into PictureBox_Split.
    ''' </summary>
    Private Sub Disp_Label_RemarksSetMain(ByVal syori As String, ByVal paraIcon_Count As Integer, ByVal paraIconInfo As String, ByVal paraRemarks As String, Optional ByVal Label_Pos_Top As Integer = 0, Optional ByVal Label_Pos_Left As Integer = 0)

        ' Label_Pos_Top 150 with R_SplitRatio 0.5 gives w_top 75; CInt rounds to the nearest
        ' integer.
        Dim w_top As Integer = CInt(Label_Pos_Top * R_SplitRatio)
        Dim w_left As Integer = CInt(Label_Pos_Left * R_SplitRatio)

        Dim w_Size As Integer
        Dim w_FontName As String
        ' Val returns 0 for an empty or non-numeric setting, which selects the 9-point default
        ' font; otherwise both size and font name come from the settings.
        If Val(Diagram_config(0).M90_yobi45) = 0 Then
            w_Size = 9
            w_FontName = "ＭＳ ゴシック"
        Else
            w_Size = Val(Diagram_config(0).M90_yobi45)
            w_FontName = VB.Trim(Diagram_config(0).M90_yobi44)
        End If
        Dim Cfont As New Font(w_FontName, w_Size, FontStyle.Regular)

        Dim lngIcon_Top As Integer
        Dim lngLabel_Device_Top As Integer
        Dim lngIcon_Bottom As Integer
        Dim lngIcon_Left As Integer
        Dim lngIcon_Yoko_C As Integer
        Dim lngIcon_Right As Integer


        lngIcon_Top = PictureBox_DevArrange(paraIcon_Count).Top
        ' When the device code label is hidden its top falls back to the icon top, so the
        ' above-icon connector then ends at the icon itself.
        If Label_DevCode(paraIcon_Count).Visible Then
            lngLabel_Device_Top = Label_DevCode(paraIcon_Count).Top
        Else
            lngLabel_Device_Top = lngIcon_Top
        End If
        lngIcon_Bottom = PictureBox_DevArrange(paraIcon_Count).Top + PictureBox_DevArrange(paraIcon_Count).Height
        lngIcon_Left = PictureBox_DevArrange(paraIcon_Count).Left
        ' Width / 2 is a floating division rounded when stored; with Left 100 and Width 40 the
        ' centre is 120.
        lngIcon_Yoko_C = PictureBox_DevArrange(paraIcon_Count).Left + PictureBox_DevArrange(paraIcon_Count).Width / 2
        lngIcon_Right = PictureBox_DevArrange(paraIcon_Count).Left + PictureBox_DevArrange(paraIcon_Count).Width

        Use_IconInfo(paraIconInfo)

        With RemarksInfo(paraIcon_Count)

            '-----------------------------------------------------------------
            '備考がない場合、以降処理なし
            If paraRemarks = "" Then
                ' Empty remarks, including a Nothing string, which VB compares equal to "", hide
                ' any existing controls and skip all layout.
                .HideCtrl()
                Return
            End If

            '-----------------------------------------------------------------
            '備考用コントロールの生成
            If .HasCtrl() = False Then
                ' Handlers and form registration happen only when the controls are first created,
                ' so repeated calls for the same icon do not attach the mouse handlers twice.
                .NewCtrl(paraIcon_Count)

                AddHandler .LblRemarks.MouseDown, AddressOf Label_Remarks_MouseDown
                AddHandler .LblRemarks.MouseMove, AddressOf Label_Remarks_MouseMove
                AddHandler .LblRemarks.MouseUp, AddressOf Label_Remarks_MouseUp

                ' The controls start out parented to the form; the later Controls.Add calls into
                ' PictureBox_Split and the frames move them, since a control has one parent at a
                ' time.
                Me.Controls.Add(.PicTate)
                Me.Controls.Add(.PicTateBack)
                Me.Controls.Add(.PicYoko)
                Me.Controls.Add(.PicYokoBack)
                Me.Controls.Add(.LblRemarks)
                Me.Controls.Add(.LblRemarksBack)

            End If

            '-----------------------------------------------------------------
            '備考の設定
            .LblRemarks.Top = w_top
            .LblRemarks.Left = w_left
            .LblRemarks.Width = 100

            ' A setting of "YES" takes the icon colours; any other value is used as a colour name,
            ' with M90_yobi18 giving the text colour.
            If Diagram_config(0).M90_yobi17.Trim = "YES" Then
                .LblRemarks.BackColor = System.Drawing.Color.FromName(R_IconBackColor)
                .LblRemarks.ForeColor = System.Drawing.Color.FromName(R_IconForeColor)
            Else
                .LblRemarks.BackColor = System.Drawing.Color.FromName(VB.Trim(Diagram_config(0).M90_yobi17))
                .LblRemarks.ForeColor = System.Drawing.Color.FromName(VB.Trim(Diagram_config(0).M90_yobi18))
            End If
            ' M90_yobi11 is passed as the characters per line and M90_yobi12 as the maximum line
            ' count.
            .LblRemarks.Text = Remarks_CrLfAdd(paraRemarks, Val(Diagram_config(0).M90_yobi11), Val(Diagram_config(0).M90_yobi12))
            .LblRemarks.Font = Cfont
            .LblRemarks.AutoSize = True
            ' The label, its frame and both connectors all take their visibility from the icon
            ' PictureBox's IsAccessible value.
            .LblRemarks.Visible = PictureBox_DevArrange(paraIcon_Count).IsAccessible()


            '-----------------------------------------------------------------
            '備考枠用の設定
            Dim w_LblRemarksBack As Integer = Val(Diagram_config(0).M90_yobi20) '枠の大きさ(初期値10pixel)

            ' The frame extends half the M90_yobi20 margin on each side; with a margin of 10 and a
            ' label at top 100, left 50, 80 wide and 20 high, the frame sits at top 95, left 45,
            ' 90 wide and 30 high.
            .LblRemarksBack.Top = .LblRemarks.Top - w_LblRemarksBack / 2
            .LblRemarksBack.Height = .LblRemarks.Height + w_LblRemarksBack

            .LblRemarksBack.Left = .LblRemarks.Left - w_LblRemarksBack / 2
            .LblRemarksBack.Width = .LblRemarks.Width + w_LblRemarksBack
            .LblRemarksBack.Visible = PictureBox_DevArrange(paraIcon_Count).IsAccessible

            ' Same "YES" rule as the label, but the frame only takes a back colour.
            If VB.Trim(Diagram_config(0).M90_yobi17) = "YES" Then
                .LblRemarksBack.BackColor = System.Drawing.Color.FromName(R_IconBackColor)
            Else
                .LblRemarksBack.BackColor = System.Drawing.Color.FromName(VB.Trim(Diagram_config(0).M90_yobi17))
            End If

            '-----------------------------------------------------------------
            '接続線縦
            .PicTate.Top = lngIcon_Top - 2
            .PicTate.Height = w_top - (lngIcon_Top - 2)
            .PicTate.Left = lngIcon_Left
            .PicTate.Width = 2
            .PicTate.BackColor = System.Drawing.Color.Blue

            '-----------------------------------------------------------------
            '接続線横
            .PicYoko.Top = w_top
            .PicYoko.Height = 2


            ' Position and size are captured after text, font and AutoSize are set, so the case
            ' tests below use the label's final extent before it is shifted into its frame.
            Dim chk_LblRemarks_Left As Integer = .LblRemarks.Left
            Dim chk_LblRemarks_Right As Integer = .LblRemarks.Right
            Dim chk_LblRemarks_Top As Integer = .LblRemarks.Top
            Dim chk_LblRemarks_Height As Integer = .LblRemarks.Height

            ' The default vertical length is the gap between label top and icon top; the three
            ' cases below replace it and cannot overlap, because they compare the label top with
            ' the icon's top and bottom.
            .PicTate.Height = Math.Abs(.LblRemarks.Top - lngIcon_Top)

            '-----------------------------------------------------------------
            '備考制限	INS  2016/05/15
            '-----------------------------------------------------------------
            '【アイコン横】
            If (chk_LblRemarks_Top >= lngIcon_Top) And (chk_LblRemarks_Top <= lngIcon_Bottom) Then


                ' Label top within the icon's height: the vertical line shrinks to a 2-pixel stub
                ' and the horizontal one joins the label's right edge to the icon's left, or the
                ' icon's right edge to the label's left. A label starting left of the icon but
                ' ending past its left edge matches neither branch.
                .PicTate.Top = chk_LblRemarks_Top
                .PicTate.Height = 2

                '備考枠が左
                If (chk_LblRemarks_Right < lngIcon_Left) Then
                    .PicYoko.Left = chk_LblRemarks_Right
                    .PicYoko.Width = lngIcon_Left - chk_LblRemarks_Right
                    .PicTate.Left = chk_LblRemarks_Right
                End If

                If (chk_LblRemarks_Left >= lngIcon_Left) Then
                    .PicYoko.Left = lngIcon_Right
                    .PicYoko.Width = chk_LblRemarks_Left - lngIcon_Right
                    .PicTate.Left = lngIcon_Right
                End If
            End If


            '-----------------------------------------------------------------
            '【アイコン上】
            If lngIcon_Top > chk_LblRemarks_Top Then
                ' Label above the icon: the vertical line runs at the icon's centre from the
                ' label's bottom down to the icon top when the device code box shows "空白", else
                ' down to the device code label's top, and the horizontal line is drawn at the
                ' label's bottom.
                .PicTate.Top = chk_LblRemarks_Top + .LblRemarks.Height
                If Cmb_DevCode.Text = "空白" Then
                    .PicTate.Height = lngIcon_Top - (chk_LblRemarks_Top + .LblRemarks.Height)
                Else
                    .PicTate.Height = lngLabel_Device_Top - (chk_LblRemarks_Top + .LblRemarks.Height)
                End If
                .PicTate.Left = lngIcon_Left + (PictureBox_DevArrange(paraIcon_Count).Width) / 2
                .PicYoko.Top = .PicTate.Top

                '備考枠が右
                If chk_LblRemarks_Left >= lngIcon_Left Then
                    ' With icon left 100, width 40 and label left 150, the line starts at the
                    ' centre 120 and is 30 wide.
                    .PicYoko.Left = lngIcon_Left + (PictureBox_DevArrange(paraIcon_Count).Width) / 2
                    .PicYoko.Width = chk_LblRemarks_Left - (lngIcon_Left + (PictureBox_DevArrange(paraIcon_Count).Width) / 2)
                    '備考枠にかすれるテストはやめて、備考の下左がアイコンの下の場合には	INS  2016/05/26
                    If lngLabel_Device_Top < (chk_LblRemarks_Top + chk_LblRemarks_Height) Then
                        ' When the label's bottom reaches below the device code label's top the
                        ' line starts at the icon's right edge instead, at 140 with width 10 in
                        ' the same example.
                        .PicYoko.Left = lngIcon_Left + (PictureBox_DevArrange(paraIcon_Count).Width)
                        .PicYoko.Width = chk_LblRemarks_Left - (lngIcon_Left + (PictureBox_DevArrange(paraIcon_Count).Width))
                    End If

                End If

                '備考枠が左
                If chk_LblRemarks_Right < lngIcon_Left Then
                    ' Label wholly left of the icon: the line runs from the label's right edge to
                    ' the icon centre, or only to the icon's left edge when the label's bottom
                    ' reaches below the device code label's top.
                    .PicYoko.Left = chk_LblRemarks_Right
                    .PicYoko.Width = lngIcon_Left + (PictureBox_DevArrange(paraIcon_Count).Width) / 2 - chk_LblRemarks_Right
                    '備考枠にかすれるテストはやめて、備考の下左がアイコンの下の場合には	INS  2016/05/26
                    If lngLabel_Device_Top < (chk_LblRemarks_Top + chk_LblRemarks_Height) Then
                        .PicYoko.Left = chk_LblRemarks_Right
                        .PicYoko.Width = lngIcon_Left - chk_LblRemarks_Right
                    End If
                End If
                '備考枠がアイコンの左端をまたぐ
                If chk_LblRemarks_Left < lngIcon_Left And lngIcon_Left < chk_LblRemarks_Right Then
                    ' A label straddling the icon's left edge needs no horizontal run, so the line
                    ' shrinks to 2 pixels and only the vertical line shows.
                    .PicYoko.Width = 2
                End If
            End If

            '-----------------------------------------------------------------
            '【アイコン下】
            If lngIcon_Bottom < chk_LblRemarks_Top Then
                ' Label below the icon: the vertical line drops at the icon centre from the icon
                ' bottom to the label top; the horizontal rules follow the above-icon case without
                ' the overlap adjustment.
                .PicTate.Top = lngIcon_Bottom
                .PicTate.Height = (chk_LblRemarks_Top) - (lngIcon_Bottom)
                .PicTate.Left = lngIcon_Yoko_C
                .PicTate.Width = 2

                '備考枠が右 
                If (chk_LblRemarks_Left >= lngIcon_Left) Then
                    .PicYoko.Left = lngIcon_Yoko_C
                    .PicYoko.Width = chk_LblRemarks_Left - lngIcon_Yoko_C
                End If

                '備考枠が左
                If (chk_LblRemarks_Right < lngIcon_Left) Then
                    .PicYoko.Left = chk_LblRemarks_Right
                    .PicYoko.Width = lngIcon_Yoko_C - chk_LblRemarks_Right
                End If
                '備考枠がアイコンの左端をまたぐ
                If chk_LblRemarks_Left < lngIcon_Left And lngIcon_Left < chk_LblRemarks_Right Then
                    .PicYoko.Width = 2
                End If

            End If

            '-----------------------------------------------------------------

            .PicYoko.BackColor = System.Drawing.Color.Blue

            '-----------------------------------------------------------------
            '接続Picture枠
            '-----------------------------------------------------------------
            Dim w_PictureBoxBack As Integer = Val(Diagram_config(0).M90_yobi21) '枠の大きさ(初期値10pixel)

            '縦
            .PicTateBack.Top = .PicTate.Top
            ' Each frame copies its connector's computed position and is widened by the M90_yobi21
            ' margin; this copy must come before the connector is reset to 2,2 inside the frame,
            ' or the absolute position would be lost.
            .PicTateBack.Height = .PicTate.Height
            .PicTateBack.Left = .PicTate.Left - w_PictureBoxBack / 2
            .PicTateBack.Width = .PicTate.Width + w_PictureBoxBack

            ' "YES" gives a white frame; any other value is used as a colour name.
            If VB.Trim(Diagram_config(0).M90_yobi19) = "YES" Then
                .PicTateBack.BackColor = System.Drawing.Color.White
            Else
                .PicTateBack.BackColor = System.Drawing.Color.FromName(VB.Trim(Diagram_config(0).M90_yobi19))
            End If


            .PicTate.Visible = PictureBox_DevArrange(paraIcon_Count).IsAccessible
            '位置は枠PictureBoxに対する相対座標
            .PicTate.Left = 2
            .PicTate.Top = 2
            .PicTateBack.Controls.Add(.PicTate)
            .PicTateBack.Visible = PictureBox_DevArrange(paraIcon_Count).IsAccessible
            ' Once added to PictureBox_Split, the frame leaves the form's controls and its
            ' coordinates are taken relative to PictureBox_Split.
            PictureBox_Split.Controls.Add(.PicTateBack)

            '横
            .PicYokoBack.Top = .PicYoko.Top - w_PictureBoxBack / 2
            ' The horizontal frame keeps the connector's left and width and grows only vertically
            ' by the margin.
            .PicYokoBack.Height = .PicYoko.Height + w_PictureBoxBack
            .PicYokoBack.Left = .PicYoko.Left
            .PicYokoBack.Width = .PicYoko.Width

            If VB.Trim(Diagram_config(0).M90_yobi19) = "YES" Then
                .PicYokoBack.BackColor = System.Drawing.Color.White
            Else
                .PicYokoBack.BackColor = System.Drawing.Color.FromName(VB.Trim(Diagram_config(0).M90_yobi19))
            End If


            .PicYoko.Visible = PictureBox_DevArrange(paraIcon_Count).IsAccessible
            '位置は枠PictureBoxに対する相対座標
            .PicYoko.Left = 2
            .PicYoko.Top = 2
            .PicYokoBack.Controls.Add(.PicYoko)

            .PicYokoBack.Visible = PictureBox_DevArrange(paraIcon_Count).IsAccessible
            PictureBox_Split.Controls.Add(.PicYokoBack)

            '-----------------------------------------------------------------
            '備考用コントロールの重ね合わせ
            '-----------------------------------------------------------------
            .LblRemarks.Left = .LblRemarksBack.Left + 2
            ' The label moves to 2 pixels inside its frame's corner, so with a margin of 10 and a
            ' requested left of 50 it ends up at 47.
            .LblRemarks.Top = .LblRemarksBack.Top + 2
            PictureBox_Split.Controls.Add(.LblRemarks)
            ' BringToFront puts the label at the top of PictureBox_Split's z-order so the frame
            ' added next stays behind it.
            .LblRemarks.BringToFront()

            PictureBox_Split.Controls.Add(.LblRemarksBack)

        End With


    End Sub

    '-------------------------------------------------------------------------------
    '備考の適切な長さで改行コードを付加する処理
    Private Function Remarks_CrLfAdd(ByVal paraRemarks As String, ByVal w_Length As Integer, ByVal w_LineSuu As Integer) As String

        Const Cr As String = vbCrLf
        Dim w_Remarks As String = ""

        Dim w_i As Integer
        ' Each pass takes the next w_Length characters of the trimmed text; a zero or negative
        ' line count returns an empty string.
        For w_i = 1 To w_LineSuu
            ' The blank test looks at w_i * w_Length characters, more than the piece added, so a
            ' blank piece is kept when text follows within that window. Example: "ABCDEFGHIJ" with
            ' length 4 and 2 lines gives "ABCD", "EFGH", and "IJ" is dropped.
            If Trim(Mid(VB.Trim(paraRemarks), (w_i - 1) * w_Length + 1, w_i * w_Length)) <> "" Then
                w_Remarks = w_Remarks & Mid(VB.Trim(paraRemarks), (w_i - 1) * w_Length + 1, w_Length) & Cr
            End If
        Next

        ' Every kept piece ends with vbCrLf, so a non-empty result always ends in a line break.
        Remarks_CrLfAdd = w_Remarks

    End Function


    '部所名表示の切替
    Private Sub Check_Depart_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check_Depart.CheckedChanged
        ' Checking the box zeroes R_M90_yobi33 and R_M90_yobi42 and blanks all 100 department
        ' labels and 396 department squares; unchecking restores both values from
        ' Diagram_config(0). Depart_Square runs in either case.
        If Check_Depart.Checked Then
            R_M90_yobi33 = 0
            R_M90_yobi42 = 0
            Dim i As Integer
            For i = 0 To 99 '部所名称の表示・非表示位置
                Label_Depart(i).Text = ""
                Label_Depart(i).Visible = False
            Next
            For i = 0 To 395
                PicBox_DepartSquare(i).Visible = False
            Next
        Else
            R_M90_yobi33 = CInt(Val(Diagram_config(0).M90_yobi33))
            R_M90_yobi42 = CInt(Val(Diagram_config(0).M90_yobi42))
        End If
        Depart_Square()
    End Sub

    Private Sub Pf_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pf_Close.Click
        Dim w_KeyValue As String = ""
        ' If IsInputWaiting returns True the close is abandoned and nothing is saved or closed.
        If IsInputWaiting(w_KeyValue, True) = True Then Exit Sub
        Pf_RemarksSearch_Close()
        '終了処理
        Local_Unload()

        '開いてるアイコン選択フォームを閉じる
        If MainProc.cDevStokIconTree IsNot Nothing Then
            ' Each tool form held by MainProc is closed and disposed only when its reference is
            ' set.
            MainProc.cDevStokIconTree.Close()
            MainProc.cDevStokIconTree.Dispose()
        End If
        If MainProc.cDevStokIconPlot IsNot Nothing Then
            MainProc.cDevStokIconPlot.Close()
            MainProc.cDevStokIconPlot.Dispose()
        End If
        If MainProc.cDevStokNameTreeView IsNot Nothing Then
            MainProc.cDevStokNameTreeView.Close()
            MainProc.cDevStokNameTreeView.Dispose()
        End If
        If MainProc.cShapeSelector IsNot Nothing Then
            MainProc.cShapeSelector.Close()
            MainProc.cShapeSelector.Dispose()
        End If

        ' Close runs after Local_Unload, so the layout is saved while the controls still exist.
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Saves the form state through All_UNload, then the floor scroll settings.
    ''' </summary>
    Sub Local_Unload()
        Dim ClassCommon = New DevClassLib.ClassCommon
        Dim slog As String

        ' slog is a pipe-separated list of label/value pairs such as "Pane_ButtonのLeft|12|"; the
        ' first two labels carry empty values.
        slog = "Panel_DeviceChange_Left||Panel_DeviceChange_Top||Cmb_DeviceChange_Name|" & Cmb_DeviceChange.SelectedItem & "|" & _
               "Pane_ButtonのLeft|" & Panel_button.Left & "|" & _
               "Pane_ButtonのTop|" & Panel_button.Top & "|" & _
               "透過率|" & R_MATRIX00 & "|" & R_MATRIX11 & "|" & R_MATRIX22 & "|" & R_MATRIX33 & "|"
        slog = slog & "Cmb_DevCodeの選択|" & CStr(R_cmb_DevCode_SelIdx) & "|"
        slog = slog & "Cmb_RemarksDispの選択|" & Cmb_RemarksDisp.SelectedIndex & "|"
        ClassCommon.All_UNload(Me, "", "", "", 0, 0, 0, 0, 0, 0, slog)

        '保存
        Local_Unload_FloorScroll()
    End Sub

#Region "フロアセット+スクロールバー"
    ''' <summary>
    ''' Reads the saved floor position for the current image from a per-host INI file into
    ''' R_FloorLeft and R_FloorTop, and rebuilds FloorScrollIni from the file's valid lines.
    ''' </summary>
    Private Sub Local_Load_FloorScroll()
        Dim ClassCommon = New DevClassLib.ClassCommon

        ' Without R_SplitName nothing is reset: the previous floor offsets and FloorScrollIni stay
        ' as they were.
        If R_SplitName Is Nothing Then Exit Sub

        ' These defaults of 2,2 and a single empty entry remain when the file is missing,
        ' unreadable or has no line for this image.
        R_FloorLeft = 2
        R_FloorTop = 2

        ReDim FloorScrollIni(0)
        FloorScrollIni(0).ImageFileName = ""
        FloorScrollIni(0).Left = 0
        FloorScrollIni(0).Top = 0

        '保存してある配置情報を読込み設定する
        Dim r_RoomPath As String
        Dim r_RoomDir As String
        Dim r_RoomName As String = Me.Name & "~" & "Scroll"

        Dim inputString As String
        Dim lineFromFile() As String
        Dim filenum As Long


        Try

            r_RoomPath = ClassCommon.Get_Default("資料先Path") & ClassCommon.Get_Default("ConfigPath")

            ' The file name is the host name, a dash and the form name with "~Scroll", so each
            ' machine keeps its own settings.
            r_RoomDir = r_RoomPath & "\" & System.Net.Dns.GetHostName & "-" & r_RoomName & ".INI"

            ' CreateDirectory does nothing when the folder already exists.
            System.IO.Directory.CreateDirectory(r_RoomPath)

            filenum = FreeFile()
            FileOpen(filenum, r_RoomDir, OpenMode.Input)

            Dim i As Integer = 0

            Do Until EOF(filenum)

                inputString = LineInput(filenum)

                lineFromFile = inputString.Split("|")
                ' A line needs at least three |-separated fields; shorter lines are skipped
                ' without taking an index. "plan.png|120|80" stores Left 120 and Top 80, and if
                ' plan.png equals the trimmed R_SplitName these become the floor offsets, a later
                ' matching line overriding an earlier one; Val turns a non-numeric field into 0.
                If lineFromFile.Length >= 3 Then
                    ReDim Preserve FloorScrollIni(i)
                    With FloorScrollIni(i)
                        .ImageFileName = lineFromFile(0).Trim
                        .Left = Val(lineFromFile(1))
                        .Top = Val(lineFromFile(2))

                        If .ImageFileName = R_SplitName.Trim Then
                            R_FloorLeft = .Left
                            R_FloorTop = .Top
                        End If
                    End With

                    i += 1
                End If

            Loop
        Catch ex As Exception

        Finally
            ' Any error, including a missing file, is swallowed so the form keeps the defaults;
            ' FileClose runs in every case.
            FileClose(filenum)

            ClassCommon = Nothing

        End Try


    End Sub

#End Region

End Class
