' Shows a colour picker form that lets the user choose a background colour and a foreground (text)
' colour, previewing both on a small two-line text icon. On load, DataIn reads a "ColorDialog"
' configuration row and builds the master background and foreground lists from the platform's
' known colours. Set_Color and MeisaiGrid_Disp then fill two FlowLayoutPanels with ColorChip
' controls, either as eight columns or as one flat run, depending on the radio buttons. Chip
' clicks go through CollectionSelectChange, which keeps the current chip in the panel's Tag and
' updates Set_BackColor or Set_ForeColor. OK copies those into the public Ret_ fields; Close
' leaves the values passed to the constructor.
Imports System.Drawing
Imports System.Windows.Forms

Public Class ColorDialog

    ''' <summary>
    ''' Working-area size of the primary screen, taken once when the form object is created.
    ''' </summary>
    Private Sagyou_heigth As Integer = Screen.PrimaryScreen.WorkingArea.Height  '作業領域の高さ(ﾀｽｸﾊﾞｰを除く)
    Private Sagyou_width As Integer = Screen.PrimaryScreen.WorkingArea.Width  '作業領域の幅(ﾀｽｸﾊﾞｰを除く)

    Private Form_Height As Integer      '高さ
    Private Form_Width As Integer       '幅
    Private Set_Char1 As String         '文字
    Private Set_Char2 As String  '文字
    Private Set_ForeColor As Color      '前景色
    Private Set_BackColor As Color      '背景色
    ''' <summary>
    ''' When True the form is used only to pick a background: the foreground panel and preview icon
    ''' are hidden, and the background exclusion list from configuration is ignored.
    ''' </summary>
    Private Set_Dialog As Boolean        '[TRUE :設定画面 ]

    ''' <summary>
    ''' Colour names split from the configuration on "|". Starting empty means UBound is -1, so the
    ''' matching loops in DataIn skip them when no configuration is found.
    ''' </summary>
    Dim wBackColor() As String = New String() {}
    Dim wForeColor() As String = New String() {}
    Dim wForeColorWhite() As String

    Dim wItemsB As Integer
    Dim wItemsF As Integer

    ''' <summary>
    ''' Master lists built once by DataIn. Set_Color copies them before sorting, so these keep
    ''' KnownColor enumeration order.
    ''' </summary>
    Dim ColorsListB As New List(Of Color)()
    Dim ColorsListF As New List(Of Color)()

    ''' <summary>
    ''' Last valid index (Count - 1) of each master list. The dispose loops use it to walk each
    ''' panel's chips, so it only holds while a panel contains exactly one chip per list entry.
    ''' </summary>
    Dim Collection_BCnt As Integer
    Dim Collection_FCnt As Integer
    Dim ColorGrid_Items As Integer
    Dim ColorGrid_Col As Integer

    Dim wColorDialog_Cnt As Int16

    ''' <summary>
    ''' Results read by the caller after the form closes. They start as the constructor colours, so
    ''' they stay unchanged unless OK is pressed.
    ''' </summary>
    Public Ret_BackColor As Color
    Public Ret_ForeColor As Color

    ''' <summary>
    ''' "OK" or "Close" depending on the button used; empty if neither button has run.
    ''' </summary>
    Public Ret_Status As String = ""

    Public Sub New(ByVal Char1 As String,
                   ByVal Char2 As String,
                   ByVal ColorB As System.Drawing.Color,
                   ByVal ColorF As System.Drawing.Color,
                   Optional ByVal Dialog As Boolean = False)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' Blank or whitespace-only text is stored as an empty string, so Icon_Create draws nothing
        ' on that line.
        If Trim(Char1) = "" Then
            Set_Char1 = ""
        Else
            Set_Char1 = Char1
        End If
        If Trim(Char2) = "" Then
            Set_Char2 = ""
        Else
            Set_Char2 = Char2
        End If

        Ret_BackColor = ColorB
        Ret_ForeColor = ColorF

        Set_BackColor = ColorB
        Set_ForeColor = ColorF
        Set_Dialog = Dialog

    End Sub

    ''' <summary>
    ''' Builds the whole picker before it is shown. The form stays hidden with layout suspended
    ''' until the chips exist, the layout is placed and the initial selection is made.
    ''' </summary>
    Private Sub ColorDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.ControlBox = False
        Me.MaximizeBox = False

        'コモンクラスインスタンス
        Dim classCommon As New DevClassLib.ClassCommon

        '開始時に表示するカーソルを指定する()
        Cursor.Current = Cursors.WaitCursor

        '初期表示時処理
        classCommon.All_load(Me, TextBox1, "", "100", "", "", 0, 0, 0, 0, 0, 0, "")

        'フォーム座標編集
        If (Me.Top = -1) And (Me.Left = -1) Then
            ' A position of -1, -1 means no placement was applied. The form is then put just under
            ' cMenu, overlapping it by 35 pixels, at the left edge.
            Me.Top = cMenu.Top + cMenu.Height - 35
            Me.Left = 2
        End If

        Me.Visible = False
        Me.SuspendLayout()

        '① デバイス色使用最新マスタから一覧データ取得
        RadioButton1.Checked = True
        ' DataIn must run before any Set_Color call, because Set_Color works from the lists DataIn
        ' fills.
        Call DataIn()

        '色の表示

        Dim tmpColors As New List(Of Color)()

        flpColorCollection1.Visible = False

        flpColorCollection1.FlowDirection = FlowDirection.TopDown

        ' Eight TopDown columns: column 0 holds greys and columns 1 to 7 hold hue bands. Each
        ' MeisaiGrid_Disp call ends its column with a flow break.
        For idx As Integer = 0 To 7
            tmpColors = New List(Of Color)()
            Call Set_Color("B", idx, tmpColors)
            MeisaiGrid_Disp(idx, flpColorCollection1, tmpColors)
        Next

        flpColorCollection1.Visible = True
        flpColorCollection1.Focus()

        Dim tmpColors2 As New List(Of Color)()

        flpColorCollection2.Visible = False

        flpColorCollection2.FlowDirection = FlowDirection.LeftToRight
        ' Foreground chips are laid out as a single LeftToRight run in configuration order. Mode
        ' -1 means no column break.
        Call Set_Color("F", 0, tmpColors2)
        MeisaiGrid_Disp(-1, flpColorCollection2, tmpColors2)

        flpColorCollection2.Visible = True

        Call Frm_Resize()

        Call Icon_Create()

        ' Pre-selects the chips whose colour equals the colours passed in, so the preview and Set_
        ' colours start in sync. Because the eight columns split the background list between them
        ' (greys plus hue ranges that together cover 0 to 360), the panel holds one chip per
        ' ColorsListB entry and the index range is valid.
        If Set_Dialog = False Then
            For idx = Collection_BCnt To 0 Step -1
                If flpColorCollection1.Controls(idx).BackColor = Set_BackColor Then
                    Dim chip As New ColorChip(Color.FromName(ColorTranslator.ToHtml(Set_BackColor)))
                    CollectionSelectChange(flpColorCollection1.Controls(idx), flpColorCollection1, "B")
                    Exit For
                End If
            Next


            ' Same search for the foreground. If no chip matches, nothing is selected and
            ' Set_ForeColor keeps the constructor value.
            For idx2 = Collection_FCnt To 0 Step -1
                If flpColorCollection2.Controls(idx2).BackColor = Set_ForeColor Then
                    Dim chip2 As New ColorChip(Color.FromName(ColorTranslator.ToHtml(Set_ForeColor)))
                    CollectionSelectChange(flpColorCollection2.Controls(idx2), flpColorCollection2, "F")
                    Exit For
                End If
            Next
        End If

        Me.ResumeLayout()
        Me.Visible = True
        'カーソルをもとに戻す()
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub Me_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd

    End Sub

    '------------------------------------------------------
    '   共通処理　フォームのサイズ変更処理
    '------------------------------------------------------
    Private Sub Frm_Resize()

        flpColorCollection1.Visible = False
        flpColorCollection2.Visible = False

        Pf_Close.Top = 1
        ' Close is pinned 20 pixels in from the right edge, and OK sits 10 pixels to its left.
        Pf_Close.Left = Me.Width - Pf_Close.Width - 20

        Pf_OK.Top = Pf_Close.Top
        Pf_OK.Left = Pf_Close.Left - Pf_OK.Width - 10

        GroupBox1.Top = Pf_Close.Top
        GroupBox1.Left = 14

        GroupBox1.Visible = True

        Pic_Icon.Top = Pf_Close.Top
        Pic_Icon.Left = Pf_OK.Left - Pic_Icon.Width - 220

        Label1.Top = GroupBox1.Top + GroupBox1.Height + 10
        Label1.Left = 14

        flpColorCollection1.Top = Label1.Top + Label1.Height + 5
        flpColorCollection1.Left = Label1.Left

        Label2.Top = flpColorCollection1.Top + flpColorCollection1.Height + 10
        Label2.Left = Label1.Left

        flpColorCollection2.Top = Label2.Top + Label2.Height + 5
        flpColorCollection2.Left = Label1.Left

        flpColorCollection1.Visible = True
        flpColorCollection2.Visible = True

        ' Form height follows the bottom of the foreground panel plus a 50-pixel margin. This is
        ' computed before the dialog-only hiding below, so that hidden area still counts toward
        ' the height.
        Me.Height = flpColorCollection2.Top + flpColorCollection2.Height + 50
        If Set_Dialog = True Then
            Pic_Icon.Visible = False
            flpColorCollection2.Visible = False
            Label2.Visible = False
        End If

    End Sub

    '------------------------------------------------------
    '   共通処理　文字アイコン作成処理
    '------------------------------------------------------
    Private Sub Icon_Create()

        Dim bmp As New Bitmap(50, 50)
        Dim g As Graphics = Graphics.FromImage(bmp)

        Dim linePt As Integer = 24  '1行目と2行目の間隔
        Dim ff As New System.Drawing.Font("Meiryo UI", 11, FontStyle.Regular)

        Pic_Icon.SizeMode = PictureBoxSizeMode.Normal
        Pic_Icon.BorderStyle = BorderStyle.FixedSingle
        Dim FontBrush As New System.Drawing.SolidBrush(Set_BackColor)
        Dim FontBrush2 As New System.Drawing.SolidBrush(Set_ForeColor)

        g.FillRectangle(FontBrush, g.VisibleClipBounds)

        '2行で表示する
        g.DrawString(Set_Char1, ff, FontBrush2, 0, 0)
        g.DrawString(Set_Char2, ff, FontBrush2, 0, CSng(linePt))

        g.Dispose()
        ff.Dispose()
        FontBrush.Dispose()
        FontBrush2.Dispose()

        ' The old image is disposed only after the new bitmap is assigned, so the PictureBox never
        ' points at a disposed image.
        Dim oldImage As Image = Pic_Icon.Image
        Pic_Icon.Image = bmp
        If oldImage IsNot Nothing Then oldImage.Dispose()

    End Sub


    '------------------------------------------------------
    '   共通処理　デバイス色使用最新マスタから一覧データ取得
    '------------------------------------------------------
    Private Sub DataIn()
        Dim BF_CNT As Integer
        Dim wCnt As Integer
        Dim wCnt2 As Integer
        Dim classConfig As New DevClassLib.ClassConfig


        ' -1 marks that no configuration row was read, so the field assignments below are skipped.
        wColorDialog_Cnt = -1
        classConfig.KeyD_Config.M90_configname = "ColorDialog"
        ' ConfigSelect returns "NG" when it cannot read the row. In that case every non-system
        ' colour goes into the background list and the foreground list stays empty
        ' (Collection_FCnt = -1).
        If classConfig.ConfigSelect(14, classConfig.KeyD_Config, "") <> "NG" Then
            wColorDialog_Cnt = classConfig.GetConfig_Cnt
            ReDim wColorDialog(wColorDialog_Cnt)
            For wCnt2 = 0 To wColorDialog_Cnt
                wColorDialog(wCnt2) = classConfig.Get_Back_Config(wCnt2)
            Next
        End If

        '画面項目へデータセット 
        If (wColorDialog_Cnt >= 0) Then
            ' M90_yobi1 lists colour names to leave out of the background list, and M90_yobi2
            ' lists the only names allowed in the foreground list. Both are separated by "|".
            wBackColor = wColorDialog(0).M90_yobi1.Split("|")
            wForeColor = wColorDialog(0).M90_yobi2.Split("|")
            wItemsB = Val(wColorDialog(0).M90_yobi4)
            wItemsF = Val(wColorDialog(0).M90_yobi5)

            Form_Height = Val(wColorDialog(0).M90_yobi9)
            Form_Width = Val(wColorDialog(0).M90_yobi10)

        End If

        Dim idx As Integer = 0
        ' Names must match Color.Name exactly (for example "Red"), because the comparison is a
        ' plain string equality.
        For Each c As KnownColor In [Enum].GetValues(GetType(KnownColor))
            Dim clr As Color = Color.FromName(c.ToString())
            If (Not clr.IsSystemColor) Then
                idx = 0

                ' In background-only mode the exclusion list is not checked, so every non-system
                ' colour is offered.
                If Set_Dialog = False Then
                    For i As Integer = 0 To UBound(wBackColor)
                        If clr.Name = wBackColor(i) Then
                            idx = 1
                            Exit For
                        End If
                    Next
                End If
                If idx = 0 Then
                    ColorsListB.Add(clr)
                End If

                idx = 0

                For i As Integer = 0 To UBound(wForeColor)
                    If clr.Name = wForeColor(i) Then
                        idx = 1
                        Exit For
                    End If
                Next

                If idx = 1 Then
                    ColorsListF.Add(clr)
                End If
            End If

        Next

        'カラー情報テーブル、黒用テーブルの件数を取得
        Collection_BCnt = ColorsListB.Count() - 1
        Collection_FCnt = ColorsListF.Count() - 1

        classConfig = Nothing

    End Sub

    '-----------------------------------------------------------------------------------------
    '     ｺｰﾄﾞ　     :  确定押下イベント処理
    '   戻り値  　:   
    '   機　能     :  
    '   備　考     :  ""
    '   備　考     :  ""
    '-----------------------------------------------------------------------------------------

    Private Sub Pf_OK_Click1(sender As Object, e As EventArgs) Handles Pf_OK.Click

        Ret_Status = "OK"
        Ret_BackColor = Set_BackColor
        Ret_ForeColor = Set_ForeColor

        'Main()を閉じる
        Call Pf_CloseMain()

    End Sub

    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click

        Ret_Status = "Close"

        'Main()を閉じる
        Call Pf_CloseMain()

    End Sub
    ''' <summary>
    ''' Shared close path for OK and Close. It runs the common unload routine before closing and
    ''' then clears the global cColorDialog reference.
    ''' </summary>
    Private Sub Pf_CloseMain()

        'コモンクラスインスタンス
        Dim classCommon As New DevClassLib.ClassCommon

        classCommon.All_UNload(Me, "Close", "", "", 0, 0, 0, 0, 0, 0, "")

        Me.Close()

        'クラス削除
        cColorDialog = Nothing

    End Sub

    '-----------------------------------------------------------------------------------------
    '   ｺｰﾄﾞ　     :  見出し行のラジオボタン押下イベント処理
    '   戻り値  　:   
    '   機　能     :  
    '   備　考     :  ""
    '   備　考     :  ""
    '-----------------------------------------------------------------------------------------
    Public Sub RadioButton1_Click(sender As Object, e As EventArgs) Handles RadioButton1.Click

        ''色の表示

        Dim tmpColors As List(Of Color)
        Dim idx As Integer

        flpColorCollection1.Visible = False
        For idx = Collection_BCnt To 0 Step -1
            flpColorCollection1.Controls(idx).Dispose()
        Next
        flpColorCollection1.FlowDirection = FlowDirection.TopDown

        For idx = 0 To 7
            tmpColors = New List(Of Color)()
            Call Set_Color("B", idx, tmpColors)
            MeisaiGrid_Disp(idx, flpColorCollection1, tmpColors)
        Next

        flpColorCollection1.Visible = True
        flpColorCollection1.Focus()

        Dim tmpColors2 As New List(Of Color)()

        flpColorCollection2.Visible = False
        For idx = Collection_FCnt To 0 Step -1
            flpColorCollection2.Controls(idx).Dispose()
        Next
        ' Here the foreground panel is set to TopDown, while Load sets LeftToRight. The height
        ' MeisaiGrid_Disp sets for Mode -1 is 55 in both cases.
        flpColorCollection2.FlowDirection = FlowDirection.TopDown

        Call Set_Color("F", 0, tmpColors2)
        MeisaiGrid_Disp(-1, flpColorCollection2, tmpColors2)
        flpColorCollection2.Visible = True

        Call Frm_Resize()

    End Sub

    '-----------------------------------------------------------------------------------------
    '   ｺｰﾄﾞ　     :  見出し行のラジオボタン押下イベント処理
    '   戻り値  　:   
    '   機　能     :  
    '   備　考     :  ""
    '   備　考     :  ""
    '-----------------------------------------------------------------------------------------
    Private Sub RadioButton2_Click(sender As Object, e As EventArgs) Handles RadioButton2.Click

        ''色の表示
        Dim ColorsList As New List(Of Color)(ColorsListB)
        Dim ColorsList2 As List(Of Color)
        Dim idx As Integer

        flpColorCollection1.Visible = False

        For idx = Collection_BCnt To 0 Step -1
            flpColorCollection1.Controls(idx).Dispose()
        Next

        flpColorCollection1.FlowDirection = FlowDirection.LeftToRight

        Call MeisaiGrid_Disp(-1, flpColorCollection1, ColorsList)

        flpColorCollection1.Visible = True
        flpColorCollection1.Focus()

        ColorsList2 = New List(Of Color)()

        flpColorCollection2.Visible = False

        For idx = Collection_FCnt To 0 Step -1
            flpColorCollection2.Controls(idx).Dispose()
        Next
        flpColorCollection2.FlowDirection = FlowDirection.LeftToRight

        Call Set_Color("F", 0, ColorsList2)
        Call MeisaiGrid_Disp(-1, flpColorCollection2, ColorsList2)

        flpColorCollection2.Visible = True

        Call Frm_Resize()

    End Sub

    '-----------------------------------------------------------------------------------------
    '   ｺｰﾄﾞ　     :  色の表示設定処理
    '   戻り値  　:   
    '   機　能     :  
    '   備　考     :  ""
    '   備　考     :  ""
    '-----------------------------------------------------------------------------------------


    Private Sub Set_Color(Mode As String, ColorIdx As Integer, ByRef ColorsList4 As List(Of Color))
        Dim wFCnt As Integer
        Dim ColorsList As List(Of Color)
        If Mode = "B" Then
            ColorsList = New List(Of Color)(ColorsListB)
        Else
            ColorsList = New List(Of Color)(ColorsListF)
        End If

        'Hueで並び替える
        If Mode = "B" Then

            ' Sorts by hikaku, which puts the brightest colours (largest R+G+B) first, so every
            ' column runs light to dark.
            ColorsList.Sort(Function(x As Color, y As Color) CInt(hikaku(x, y)))
            Select Case ColorIdx
                ' Column 0 holds only greys (R = G = B), including White and Black. Greys have no
                ' hue and are left out of every other column.
                Case 0
                    For Each clrr In ColorsList
                        If clrr.R = clrr.G And clrr.R = clrr.B Then
                            ColorsList4.Add(clrr)
                        End If
                    Next
                Case 1
                    For Each clrr In ColorsList
                        If Not (clrr.R = clrr.G And clrr.R = clrr.B) Then
                            Dim tmpD() As Single
                            tmpD = ConvertRGB2HSV(clrr.R, clrr.G, clrr.B)
                            Dim H As Decimal = tmpD(0)
                            Dim S As Decimal = tmpD(1)
                            Dim V As Decimal = tmpD(2)
                            ' Bands split hue at 0/30/60/120/180/240/300/360 degrees, so each
                            ' non-grey colour lands in exactly one column. Example: R=255, G=128,
                            ' B=0 gives H = 60*128/255, about 30.1, so it falls in column 2, not
                            ' column 1.
                            If (H >= 0 And H < 30) Then
                                ColorsList4.Add(clrr)
                            End If
                        End If
                    Next
                Case 2
                    For Each clrr In ColorsList
                        If Not (clrr.R = clrr.G And clrr.R = clrr.B) Then
                            Dim tmpD() As Single
                            tmpD = ConvertRGB2HSV(clrr.R, clrr.G, clrr.B)
                            Dim H As Decimal = tmpD(0)
                            Dim S As Decimal = tmpD(1)
                            Dim V As Decimal = tmpD(2)
                            If (H >= 30 And H < 60) Then
                                ColorsList4.Add(clrr)
                            End If
                        End If
                    Next
                Case 3
                    For Each clrr In ColorsList
                        If Not (clrr.R = clrr.G And clrr.R = clrr.B) Then
                            Dim tmpD() As Single
                            tmpD = ConvertRGB2HSV(clrr.R, clrr.G, clrr.B)
                            Dim H As Decimal = tmpD(0)
                            Dim S As Decimal = tmpD(1)
                            Dim V As Decimal = tmpD(2)
                            If (H >= 60 And H < 120) Then
                                ColorsList4.Add(clrr)
                            End If
                        End If
                    Next
                Case 4
                    For Each clrr In ColorsList
                        If Not (clrr.R = clrr.G And clrr.R = clrr.B) Then
                            Dim tmpD() As Single
                            tmpD = ConvertRGB2HSV(clrr.R, clrr.G, clrr.B)
                            Dim H As Decimal = tmpD(0)
                            Dim S As Decimal = tmpD(1)
                            Dim V As Decimal = tmpD(2)
                            If (H >= 120 And H < 180) Then
                                ColorsList4.Add(clrr)
                            End If
                        End If
                    Next
                Case 5
                    For Each clrr In ColorsList
                        If Not (clrr.R = clrr.G And clrr.R = clrr.B) Then
                            Dim tmpD() As Single
                            tmpD = ConvertRGB2HSV(clrr.R, clrr.G, clrr.B)
                            Dim H As Decimal = tmpD(0)
                            Dim S As Decimal = tmpD(1)
                            Dim V As Decimal = tmpD(2)
                            If (H >= 180 And H < 240) Then
                                ColorsList4.Add(clrr)
                            End If
                        End If
                    Next
                Case 6
                    For Each clrr In ColorsList
                        If Not (clrr.R = clrr.G And clrr.R = clrr.B) Then
                            Dim tmpD() As Single
                            tmpD = ConvertRGB2HSV(clrr.R, clrr.G, clrr.B)
                            Dim H As Decimal = tmpD(0)
                            Dim S As Decimal = tmpD(1)
                            Dim V As Decimal = tmpD(2)
                            If (H >= 240 And H < 300) Then
                                ColorsList4.Add(clrr)
                            End If
                        End If
                    Next
                Case 7
                    For Each clrr In ColorsList
                        If Not (clrr.R = clrr.G And clrr.R = clrr.B) Then
                            Dim tmpD() As Single
                            tmpD = ConvertRGB2HSV(clrr.R, clrr.G, clrr.B)
                            Dim H As Decimal = tmpD(0)
                            Dim S As Decimal = tmpD(1)
                            Dim V As Decimal = tmpD(2)
                            If (H >= 300 And H < 360) Then
                                ColorsList4.Add(clrr)
                            End If
                        End If
                    Next
            End Select

        Else
            ' Walks the configured names rather than the list, so the chip order follows the
            ' configuration string. A name listed twice would add its colour twice.
            For wFCnt = 0 To UBound(wForeColor)
                For Each clrr As Color In ColorsList
                    If clrr.Name = wForeColor(wFCnt) Then
                        ColorsList4.Add(clrr)
                        Exit For
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns {H, S, V}, with hue in degrees in [0, 360), saturation (max-min)/max in [0, 1], and
    ''' value max/255. The values assigned to H and S before the branches are always overwritten.
    ''' </summary>
    Private Function ConvertRGB2HSV(ByVal R As Integer, ByVal G As Integer, ByVal B As Integer) As Single()

        'C#のコードを一部VB.NETに修正

        Dim max As Integer = Math.Max(Math.Max(R, G), B)
        Dim min As Integer = Math.Min(Math.Min(R, G), B)
        Dim H As Single
        Dim S As Single
        Dim V As Single

        V = max

        H = CSng((max + min) / 2.0)
        S = max - min
        If max = min Then
            H = 0
        ElseIf max = R Then
            ' Red is the largest channel, giving a hue between -60 and 60. A negative result is
            ' wrapped below. Example: 255, 0, 128 gives about -30.1, which becomes 329.9 (column
            ' 7).
            H = CSng(60.0 * ((G - B) / (max - min)))
        ElseIf max = G Then
            H = CSng(60.0 * ((B - R) / (max - min)) + 120.0)
        ElseIf max = B Then
            H = CSng(60.0 * ((R - G) / (max - min)) + 240.0)
        End If
        If H < 0 Then
            H += 360
        End If

        If max = 0 Then
            S = 0
        Else
            S = CSng((max - min) / max)
        End If
        V = CSng(max / 255.0)

        Return New Single() {H, S, V}

    End Function


    ''' <summary>
    ''' Adds one chip per colour to the panel and wires its click handler by panel name. When Mode
    ''' &gt; -1, the last chip of the call gets a flow break, so each call forms its own column in a
    ''' TopDown panel. Panel heights are fixed values chosen by mode and panel, not measured from
    ''' content.
    ''' </summary>
    Private Sub MeisaiGrid_Disp(Mode As Integer, flp As FlowLayoutPanel, ColorsList As List(Of Color))


        Dim tmpCnt As Integer = 0

        flp.SuspendLayout()
        For Each c In ColorsList
            ' The colour goes through its HTML form before being turned back into a named colour
            ' for the ColorChip constructor.
            Dim sharpc As Color = ColorTranslator.FromHtml(ColorTranslator.ToHtml(c).Replace("#", "0x"))
            Dim chip As New ColorChip(Color.FromName(sharpc.Name))

            flp.Controls.Add(chip)

            If flp.Name = "flpColorCollection1" Then
                AddHandler chip.Click, AddressOf ColorChipB_Click
            Else
                AddHandler chip.Click, AddressOf ColorChipF_Click
            End If

            tmpCnt += 1

            If (Mode > -1 AndAlso tmpCnt = ColorsList.Count) Then
                flp.SetFlowBreak(chip, True)
            End If
        Next

        If Mode > -1 Then
            If flp.Name = "flpColorCollection1" Then
                flp.Height = 650
            Else
                flp.Height = 83
            End If
        Else
            If flp.Name = "flpColorCollection1" Then
                flp.Height = 515
            Else
                flp.Height = 55
            End If
        End If

        flp.ResumeLayout()

    End Sub
    ''' <summary>
    ''' Comparison for List.Sort. It returns y's channel sum minus x's, so a brighter x gets a
    ''' negative value and sorts first. Example: x = White (765), y = Black (0) gives -765, so White
    ''' comes before Black.
    ''' </summary>
    Shared Function hikaku(x As Color, y As Color) As Single

        Dim xx As Color = Color.FromArgb(x.A, x.R, x.G, x.B)
        Dim yy As Color = Color.FromArgb(y.A, y.R, y.G, y.B)
        Dim x1 As Single = xx.R
        Dim x2 As Single = xx.B
        Dim x3 As Single = xx.G

        Dim y1 As Single = yy.R
        Dim y2 As Single = yy.B
        Dim y3 As Single = yy.G

        Return y1 + y3 + y2 - (x1 + x3 + x2)
    End Function

    ''' <summary>
    ''' Picks black or white for contrast using the 0.299/0.587/0.114 luma weights. Example: Yellow
    ''' (255, 255, 0) gives 225.93, which is above 127.5, so it returns Black. Navy (0, 0, 128)
    ''' gives 14.59, so it returns White.
    ''' </summary>
    Public Function ToBackColor(Source As System.Drawing.Color) As System.Drawing.Color
        Dim temp As System.Drawing.Color
        Dim grayScale As Single

        grayScale = ((Source.R * 299) + (Source.G * 587) + (Source.B * 114)) / 1000.0F

        ' しきい値127.5より高ければ黒を表示する
        If grayScale > 127.5F Then
            temp = Color.Black
        Else
            temp = Color.White
        End If

        ToBackColor = temp

    End Function
    Private Sub ColorChipB_Click(sender As Object, e As EventArgs)

        ' 背景色
        Call CollectionSelectChange(DirectCast(sender, ColorChip), flpColorCollection1, "B")
        Call Icon_Create()

    End Sub

    Private Sub ColorChipF_Click(sender As Object, e As EventArgs)

        ' 前景色
        Call CollectionSelectChange(DirectCast(sender, ColorChip), flpColorCollection2, "F")
        ' With no text at all, a placeholder is drawn so the chosen foreground colour is visible
        ' in the preview.
        If Trim(Set_Char1 & Set_Char2) = "" Then
            Set_Char1 = "？？？"
        End If
        Call Icon_Create()

    End Sub

    ''' <summary>
    ''' Moves the selection mark within one panel. The panel's Tag holds the currently selected
    ''' chip, so only one chip per panel is marked. The chosen colour is parsed from the chip's Text
    ''' with ColorTranslator.FromHtml into Set_BackColor ("B") or Set_ForeColor (any other value).
    ''' </summary>
    Private Sub CollectionSelectChange(ChoiceColorChip As ColorChip, flp As FlowLayoutPanel, ChoiceColor As String)

        With flp
            .SuspendLayout()

            If .Tag IsNot Nothing Then
                ' タグに格納されているオブジェクトへの参照がある場合

                ' 選択フラグを降ろす
                DirectCast(.Tag, ColorChip).Selected = False

                ' タグをクリアする
                .Tag = Nothing
            End If

            ' Passing Nothing only clears the current selection and leaves the Set_ colours as
            ' they are.
            If ChoiceColorChip IsNot Nothing Then
                ' 引数に新たにタグに格納すべき要素が渡されている場合

                ' 選択フラグを上げる
                ChoiceColorChip.Selected = True

                ' タグに参照を格納する
                .Tag = ChoiceColorChip
                .ScrollControlIntoView(ChoiceColorChip)
                If ChoiceColor = "B" Then
                    Set_BackColor = ColorTranslator.FromHtml(ChoiceColorChip.Text)
                Else
                    Set_ForeColor = ColorTranslator.FromHtml(ChoiceColorChip.Text)
                End If

            End If

            .ResumeLayout()
        End With

    End Sub

End Class
