Imports DevClassLib

''' <summary>
''' 接続機器：資産管理の行の端末（ParaArrangeCode）の接続先（IPアドレス＝yobi6、デフォルトゲートウェイ＝yobi7）を見て直す。
''' </summary>
Public Class MeDevSetting
    Inherits System.Windows.Forms.Form

    Private R_ProcName As String
    Private R_ArrangeCode As String
    Friend LblDevice As New Label With {.AutoSize = True, .Location = New Point(10, 10)}
    Friend TxtIPAddress As New TextBox With {.Location = New Point(120, 50), .Width = 160}
    Friend TxtDefaultGateway As New TextBox With {.Location = New Point(120, 80), .Width = 160}
    Friend WithEvents Pf_OK As New Button With {.Text = "保存", .Location = New Point(120, 115)}
    Friend WithEvents Pf_Close As New Button With {.Text = "×", .Location = New Point(205, 115)}

    Public Sub New(ByVal procName As String, ByVal arrangeCode As String, ByVal optMode As String, ByVal optData As String)
        R_ProcName = procName
        R_ArrangeCode = arrangeCode
        Controls.AddRange({LblDevice, New Label With {.Text = "IPアドレス", .Location = New Point(10, 53)}, TxtIPAddress,
                           New Label With {.Text = "ゲートウェイ", .Location = New Point(10, 83)}, TxtDefaultGateway, Pf_OK, Pf_Close})
        Text = "接続機器"
        Size = New Size(320, 190)
    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Location = New Point(2, cMenu.Top + cMenu.Height - 40)
        Dim cDev As New ClassDevArrange
        cDev.KeyD_DevArrange.M01_ArrangeCode = R_ArrangeCode
        ' Selector 13 takes the key in KeyD_DevArrange, here only the arrange code. Only the first
        ' returned row, Back_DevArrange(0), is shown and later saved against.
        If cDev.DeviceSelect(13, cDev.KeyD_DevArrange, "") = "OK" Then
            With cDev.Back_DevArrange(0)
                LblDevice.Text = .M01_DepartCode & " " & .M01_DeviceCode & " " & .M01_DeviceName & "（" & .M01_Assetno & "）"
                ' Reading yobi(6) and yobi(7) matches the "yobi6" and "yobi7" columns that Pf_OK
                ' writes, so whatever is loaded here is what gets saved back.
                TxtIPAddress.Text = .M01_yobi(6)
                TxtDefaultGateway.Text = .M01_yobi(7)
            End With
        Else
            LblDevice.Text = "端末「" & R_ArrangeCode & "」がありません。"
            ' Saving is disabled when the code is not found, so no values are written for a device
            ' that did not load.
            Pf_OK.Enabled = False
        End If
    End Sub

    Private Sub Pf_OK_Click(sender As Object, e As EventArgs) Handles Pf_OK.Click
        ' Both values are trimmed before saving. The window closes only when Update_Device returns
        ' True, otherwise it stays open with the input kept.
        If Update_Device(R_ArrangeCode, "yobi6", TxtIPAddress.Text.Trim, "yobi7", TxtDefaultGateway.Text.Trim) Then Close()
    End Sub

    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        Close()
    End Sub

End Class
