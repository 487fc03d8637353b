Imports DevClassLib

''' <summary>
''' 保守：設定マスタ保守・画面サイズ変更・詳細一覧項目登録・色の設定を開く。
''' 保守画面で設定が更新されると Update_sw が "On" になり、設定名の一覧を読み直す。
''' </summary>
Public Class Maintenance
    Inherits System.Windows.Forms.Form

    ''' <summary>保守画面が設定を更新したら "On"</summary>
    Public Update_sw As String = "Off"

    ''' <summary>
    ''' DropDownList keeps Text equal to one of the loaded config names, or "" when the list is
    ''' empty. That text is passed as two arguments to ConfigInput.
    ''' </summary>
    Friend WithEvents Cmb_Config As New ComboBox With {.Width = 200, .DropDownStyle = ComboBoxStyle.DropDownList}
    Friend WithEvents Pf_ConfigInput As New Button With {.Text = "設定マスタ保守"}
    Friend WithEvents Pf_FormSize As New Button With {.Text = "画面サイズ変更"}
    Friend WithEvents Pf_DetailListInput As New Button With {.Text = "詳細一覧項目登録"}
    Friend WithEvents Pf_ColorDialog As New Button With {.Text = "色の設定"}
    Friend WithEvents Pf_Close As New Button With {.Text = "×"}

    Public Sub New()
        Dim Panel_Maintenance As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
        Panel_Maintenance.Controls.AddRange({Cmb_Config, Pf_ConfigInput, Pf_FormSize, Pf_DetailListInput, Pf_ColorDialog, Pf_Close})
        ' Only the buttons get the fixed 120×30 size. The combo box keeps its width of 200, and
        ' the flow panel lays everything out in the order added.
        For Each wButton As Button In Panel_Maintenance.Controls.OfType(Of Button)
            wButton.Size = New Size(120, 30)
        Next
        Controls.Add(Panel_Maintenance)
        Text = "保守"
        StartPosition = FormStartPosition.Manual
        ' cMenu is read in the constructor, so the menu must already exist. The window opens at
        ' the left edge, 40 px above the menu's bottom. For example, a menu at Top 0 with Height
        ' 500 gives Y 460.
        Location = New Point(0, cMenu.Top + cMenu.Height - 40)
        ClientSize = New Size(210, 240)
        FormBorderStyle = FormBorderStyle.FixedSingle
        ' With no control box, Pf_Close is the only way to close this window, and it is also what
        ' clears cMaintenance.
        ControlBox = False
        ' The config names are loaded during construction, so the database is queried before the
        ' window is first shown.
        Config_Load()
    End Sub

    ''' <summary>設定マスタにある設定名を一覧にする</summary>
    Private Sub Config_Load()
        Dim cDB As New ClassDB
        Dim cnn As ADODB.Connection = Nothing
        Dim lobjConfig As New ADODB.Recordset
        cDB.DB_Connect(cnn, "", "")
        ' DISTINCT lists each config name once, in name order. The forward-only cursor is enough
        ' because the rows are read a single time.
        lobjConfig.Open("SELECT DISTINCT configname FROM M90_Config ORDER BY configname", cnn,
                        ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        Cmb_Config.Items.Clear()
        Do Until lobjConfig.EOF
            Cmb_Config.Items.Add(Type_Null(lobjConfig.Fields("configname").Value))
            lobjConfig.MoveNext()
        Loop
        ' The recordset is closed before its connection is released.
        lobjConfig.Close()
        cDB.DB_Disconnect(cnn)
        ' Selecting the first name keeps Cmb_Config.Text non-empty whenever any names exist. With
        ' no rows, Text stays "" and ConfigInput receives "".
        If Cmb_Config.Items.Count > 0 Then Cmb_Config.SelectedIndex = 0
    End Sub

    Private Sub Maintenance_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Activated fires each time this window regains focus, for example when another screen
        ' closes. The flag is reset before reloading, so one update causes one reload.
        If Update_sw = "On" Then
            Update_sw = "Off"
            ' Config_Load clears the list and selects index 0 again, so the name chosen before the
            ' reload is not kept.
            Config_Load()
        End If
    End Sub

    Private Sub Pf_ConfigInput_Click(sender As Object, e As EventArgs) Handles Pf_ConfigInput.Click
        ' The selected config name is passed as both the third and the fourth constructor
        ' argument.
        Open_Form(cConfigInput, Function() New ConfigInput("", cDevArrange.UserCode, Cmb_Config.Text, Cmb_Config.Text))
    End Sub

    Private Sub Pf_FormSize_Click(sender As Object, e As EventArgs) Handles Pf_FormSize.Click
        Open_Form(cFormSize, Function() New FormSize(cDevArrange.UserCode))
    End Sub

    Private Sub Pf_DetailListInput_Click(sender As Object, e As EventArgs) Handles Pf_DetailListInput.Click
        Open_Form(cDetailListInput, Function() New DetailListInput())
    End Sub

    Private Sub Pf_ColorDialog_Click(sender As Object, e As EventArgs) Handles Pf_ColorDialog.Click
        Open_Form(cColorDialog, Function() New ColorDialog("", "", Color.White, Color.Black))
    End Sub

    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        Close()
        cMaintenance = Nothing
    End Sub

End Class
