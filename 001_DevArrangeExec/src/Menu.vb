''' <summary>
''' メニュー：画面上端に置き、各画面はこの下に開く（Top = cMenu.Top + cMenu.Height - 40）。
''' </summary>
Public Class Menu
    Inherits System.Windows.Forms.Form

    Friend WithEvents Pf_DevArrange As New Button With {.Text = "端末配置"}
    Friend WithEvents Pf_FacilityAssets As New Button With {.Text = "資産管理"}
    Friend WithEvents Pf_DevStokDialogPreview As New Button With {.Text = "棚卸管理"}
    Friend WithEvents Pf_DiagramDialogPreview As New Button With {.Text = "フロア図面"}
    Friend WithEvents Pf_DevStokTotal As New Button With {.Text = "棚卸集計表"}
    Friend WithEvents Pf_DevHelp As New Button With {.Text = "HELP"}
    Friend WithEvents Pf_MeVerify As New Button With {.Text = "点検登録"}
    Friend WithEvents Pf_MeRentReturn As New Button With {.Text = "貸出・返却"}
    Friend cMeVerify As MeVerify
    Friend cMeRentReturn As MeRentReturn
    Friend WithEvents Pf_Maintenance As New Button With {.Text = "保守"}
    Friend WithEvents Pf_End As New Button With {.Text = "終了"}

    Public Sub New()
        Dim Panel_Menu As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
        ' The order of this array is the order of the buttons on screen.
        Panel_Menu.Controls.AddRange({Pf_DevArrange, Pf_FacilityAssets, Pf_DevStokDialogPreview, Pf_DiagramDialogPreview,
                                      Pf_DevStokTotal, Pf_DevHelp, Pf_MeVerify, Pf_MeRentReturn, Pf_Maintenance, Pf_End})
        For Each wButton As Button In Panel_Menu.Controls
            ' With each button's default margin of 3 on every side, a 100-wide button takes 106
            ' pixels.
            wButton.Size = New Size(100, 40)
        Next
        Controls.Add(Panel_Menu)
        Text = "メニュー"
        StartPosition = FormStartPosition.Manual
        Location = New Point(0, 0)
        ' 各画面は Height - 40 に開くので、ボタンの下に 40 を空けておく（画面がボタンを隠さない）
        ClientSize = New Size(10 * 106 + 6, 50 + 40)
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
    End Sub

    Private Sub Pf_DevArrange_Click(sender As Object, e As EventArgs) Handles Pf_DevArrange.Click
        ' cDevArrange is an existing instance, so it is shown and activated rather than created.
        cDevArrange.Show()
        cDevArrange.Activate()
        cDevArrange.BringToFront()      '起動時に読み込んで隠した画面は、出し直してもメニューの下にいる（Mono）
    End Sub

    Private Sub Pf_MeVerify_Click(sender As Object, e As EventArgs) Handles Pf_MeVerify.Click
        ' The lambda builds a new form only when Open_Form invokes it; the field names the
        ' instance that Open_Form is given.
        Open_Form(cMeVerify, Function() New MeVerify())
    End Sub

    Private Sub Pf_MeRentReturn_Click(sender As Object, e As EventArgs) Handles Pf_MeRentReturn.Click
        Open_Form(cMeRentReturn, Function() New MeRentReturn())
    End Sub

    Private Sub Pf_FacilityAssets_Click(sender As Object, e As EventArgs) Handles Pf_FacilityAssets.Click
        Open_Form(cFacilityAsset, Function() New FacilityAssets())
    End Sub

    Private Sub Pf_DevStokDialogPreview_Click(sender As Object, e As EventArgs) Handles Pf_DevStokDialogPreview.Click
        ' The current user's code is passed to the new inventory screen.
        Open_Form(cDevStokDialogPreview, Function() New DevStokDialogPreview("", cDevArrange.UserCode))
    End Sub

    Private Sub Pf_DiagramDialogPreview_Click(sender As Object, e As EventArgs) Handles Pf_DiagramDialogPreview.Click
        Open_Form(cDiagramDialogPreview, Function() New DiagramDialogPreview(""))
    End Sub

    Private Sub Pf_DevStokTotal_Click(sender As Object, e As EventArgs) Handles Pf_DevStokTotal.Click
        Open_Form(cDevStokTotal, Function() New DevStokTotal(""))
    End Sub

    Private Sub Pf_DevHelp_Click(sender As Object, e As EventArgs) Handles Pf_DevHelp.Click
        Open_Form(cDevHelp, Function() New DevHelp())
    End Sub

    Private Sub Pf_Maintenance_Click(sender As Object, e As EventArgs) Handles Pf_Maintenance.Click
        Open_Form(cMaintenance, Function() New Maintenance())
    End Sub

    Private Sub Pf_End_Click(sender As Object, e As EventArgs) Handles Pf_End.Click
        cDevArrange.NotifyIcon1.Visible = False     'タスクトレイの「終了」と同じく、アイコンを消してから終わる
        Close()
    End Sub

End Class
