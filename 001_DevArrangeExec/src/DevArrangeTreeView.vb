Imports DevClassLib

''' <summary>
''' アイコン絞込：資産番号と端末種別（設定マスタ DevIcon）を選ぶ小窓。開いた画面（Owner）の右に並び、
''' 「絞込」「解除」で Owner の Icon_Filtering("Search" / "Cancel") を呼ぶ。
''' </summary>
Public Class DevArrangeTreeView
    Inherits System.Windows.Forms.Form

    Protected R_Proc As String                  '"Search|FloorCircle" など
    ''' <summary>
    ''' Holds the icon-switch number as text, counted from 1. The constructor gets a zero-based
    ''' choice and adds 1, so 0 becomes "1". Me_Load compares it with the trimmed M90_devicechange
    ''' of each DevIcon entry.
    ''' </summary>
    Protected R_DeviceChange As String          'アイコン切替（1～4）
    Friend WithEvents TxtAssetNo As New TextBox With {.Dock = DockStyle.Top}
    Friend WithEvents DevTreeView As New TreeView With {.Dock = DockStyle.Fill, .CheckBoxes = True}
    Friend WithEvents Pf_Search As New Button With {.Text = "絞込", .Width = 60}
    Friend WithEvents Pf_Cancel As New Button With {.Text = "解除", .Width = 60}
    Friend WithEvents Pf_Close As New Button With {.Text = "×", .Width = 40}

    Public Sub New(ByVal ParaProc As String, ByVal ParaTop As Integer, ByVal ParaLeft As Integer, ByVal ParaHeight As Integer, ByVal ParaDeviceChange As Integer)
        R_Proc = ParaProc
        R_DeviceChange = CStr(ParaDeviceChange + 1)
        Dim Panel_button As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34}
        Panel_button.Controls.AddRange({Pf_Search, Pf_Cancel, Pf_Close})
        Controls.AddRange({DevTreeView, TxtAssetNo, New Label With {.Text = "資産番号", .Dock = DockStyle.Top}, Panel_button})
        Text = "アイコン絞込"
        ' Manual positioning is needed so that the Bounds set next are used instead of a position
        ' the system picks.
        StartPosition = FormStartPosition.Manual
        ' 開いた画面が画面の幅いっぱいなら、その右は画面の外：画面の右端の内側に出す
        Bounds = New Rectangle(Math.Min(ParaLeft, Screen.PrimaryScreen.WorkingArea.Right - 240), ParaTop, 240, ParaHeight)
    End Sub

    ''' <summary>端末種別の一覧（アイコン切替が同じもの）。最初は全部選んである</summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim cConf As New ClassConfig
        cConf.KeyD_Config.M90_configname = "DevIcon"
        If cConf.ConfigSelect(16, cConf.KeyD_Config, "") = "OK" Then
            ' The loop runs up to GetConfig_Cnt inclusive, so that value is used as the last index
            ' rather than as a count.
            For i As Integer = 0 To cConf.GetConfig_Cnt
                Dim wIcon As ClassConfig.TYPE_Config = cConf.Get_Back_Config(i)
                ' An entry is listed only when yobi1 is "1" or "2" and its device-change field is
                ' either blank or equal to R_DeviceChange. A blank field lists the entry for every
                ' switch. The node's Tag carries yobi3, which Get_Devicetype returns.
                If (wIcon.M90_yobi1 = "1" OrElse wIcon.M90_yobi1 = "2") AndAlso (Trim(wIcon.M90_devicechange) = "" OrElse Trim(wIcon.M90_devicechange) = R_DeviceChange) Then
                    DevTreeView.Nodes.Add(New TreeNode(wIcon.M90_remarks) With {.Tag = wIcon.M90_yobi3, .Checked = True})
                End If
            Next
        End If
    End Sub

    Public Function GetAssetno() As String
        Return TxtAssetNo.Text
    End Function

    ''' <summary>選んだ端末種別の最後の番号（無ければ -1）</summary>
    Public Function GetDevicetype_Cnt() As Short
        ' Returns a last index so callers can loop 0 To this value. Three checked nodes give 2;
        ' none gives -1, and such a loop then runs zero times.
        Return CShort(DevTreeView.Nodes.Cast(Of TreeNode).Count(Function(n) n.Checked) - 1)
    End Function

    Public Function Get_Devicetype(ByVal index As Short) As String
        ' The index counts only checked nodes, in tree order, so it must lie from 0 to
        ' GetDevicetype_Cnt. ElementAt throws outside that range.
        Return DevTreeView.Nodes.Cast(Of TreeNode).Where(Function(n) n.Checked).ElementAt(index).Tag.ToString
    End Function

    Public Sub Local_Unload()
        Dim cCom As New ClassCommon
        cCom.All_UNload(Me)
    End Sub

    Private Sub Pf_Search_Click(sender As Object, e As EventArgs) Handles Pf_Search.Click
        ' Owner is held as Object, so Icon_Filtering is bound late, at run time. The owner then
        ' reads the choices back through GetDevicetype_Cnt, Get_Devicetype and GetAssetno.
        Dim wOwner As Object = Owner
        If wOwner IsNot Nothing Then wOwner.Icon_Filtering("Search")
    End Sub

    Private Sub Pf_Cancel_Click(sender As Object, e As EventArgs) Handles Pf_Cancel.Click
        Dim wOwner As Object = Owner
        If wOwner IsNot Nothing Then wOwner.Icon_Filtering("Cancel")
    End Sub

    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        ' Local_Unload runs before Close, while the form and its controls still exist.
        Local_Unload()
        Close()
    End Sub

End Class
