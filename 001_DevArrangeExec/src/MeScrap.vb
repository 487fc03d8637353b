Imports DevClassLib

''' <summary>
''' 廃棄処理：資産管理で選んだ端末（ParaArrangeCode、複数は "|" 区切り）を廃棄（delflg '9'、元に戻せる削除）にする。
''' </summary>
Public Class MeScrap
    Inherits System.Windows.Forms.Form

    Private R_ProcName As String
    Private R_ArrangeCode() As String
    Friend LstDevice As New ListBox With {.Dock = DockStyle.Fill}
    Friend WithEvents Pf_OK As New Button With {.Text = "廃棄", .Width = 80}
    Friend WithEvents Pf_Close As New Button With {.Text = "×", .Width = 40}

    Public Sub New(ByVal procName As String, ByVal arrangeCode As String, ByVal optMode As String, ByVal optData As String)
        R_ProcName = procName
        ' Blank parts are dropped, so "A1||B2|" gives the two codes A1 and B2.
        R_ArrangeCode = Split(arrangeCode, "|").Where(Function(s) s.Trim <> "").ToArray
        Dim Panel_button As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34}
        Panel_button.Controls.AddRange({Pf_OK, Pf_Close})
        Controls.AddRange({LstDevice, Panel_button})
        Text = "廃棄処理"
        Size = New Size(420, 260)
    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim cDev As New ClassDevArrange
        For Each wCode As String In R_ArrangeCode
            cDev.KeyD_DevArrange.M01_ArrangeCode = wCode
            ' Each code is looked up on its own with DeviceSelect(13), and only lookups that
            ' return "OK" are listed.
            If cDev.DeviceSelect(13, cDev.KeyD_DevArrange, "") = "OK" Then
                With cDev.Back_DevArrange(0)
                    LstDevice.Items.Add(.M01_ArrangeCode & " " & .M01_DepartCode & " " & .M01_DeviceCode & " " & .M01_DeviceName & " " & .M01_Assetno)
                End With
            End If
        Next
        ' With nothing listed, the scrap button stays off.
        Pf_OK.Enabled = LstDevice.Items.Count > 0
    End Sub

    Private Sub Pf_OK_Click(sender As Object, e As EventArgs) Handles Pf_OK.Click
        ' The count shown is the number of listed devices, while the loop below updates every code
        ' in R_ArrangeCode.
        If MessageBox.Show(LstDevice.Items.Count & " 件の端末を廃棄します。", "廃棄処理", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then Return
        For Each wCode As String In R_ArrangeCode
            Update_Device(wCode, "delflg", "9")
        Next
        ' When the asset screen is open, its reload button is clicked so that it shows the new
        ' state.
        If cFacilityAsset IsNot Nothing AndAlso Not cFacilityAsset.IsDisposed Then cFacilityAsset.Pf_ReDisp.PerformClick()
        Close()
    End Sub

    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        Close()
    End Sub

End Class
