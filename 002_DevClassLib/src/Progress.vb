Imports System.Windows.Forms

''' <summary>
''' Excel出力中の進捗画面。呼び出し側が Lbl_Progress1（メッセージ）、Lbl_Progress2（処理件数）、
''' ProgressBar1 を更新する。Proc_cnt1 は開始件数、Proc_cnt2 は全件数、Proc_Max はバーの最大値。
''' </summary>
Public Class Progress
    Inherits Form

    Public Proc_cnt1 As Integer
    Public Proc_cnt2 As Integer
    Public Proc_Max As Integer

    ''' <summary>
    ''' The labels and bar sit at fixed pixel positions: the message on top, then the "count /
    ''' total" line, then the bar, all inside the 384x102 client area set in New.
    ''' </summary>
    Public Lbl_Progress1 As New Label With {.Text = "ＥＸＣＥＬに出力しています。･･･", .Location = New Point(12, 12), .Size = New Size(360, 24)}
    Public Lbl_Progress2 As New Label With {.Location = New Point(12, 44), .Size = New Size(80, 20), .TextAlign = ContentAlignment.MiddleRight}
    Public Lbl_Progress3 As New Label With {.Text = "/", .Location = New Point(96, 44), .Size = New Size(16, 20)}
    Public Lbl_Progress4 As New Label With {.Location = New Point(112, 44), .Size = New Size(80, 20)}
    Public ProgressBar1 As New ProgressBar With {.Location = New Point(12, 70), .Size = New Size(360, 20)}

    Public Sub New()
        Text = "処理中"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(384, 102)
        ControlBox = False
        Controls.AddRange({Lbl_Progress1, Lbl_Progress2, Lbl_Progress3, Lbl_Progress4, ProgressBar1})
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        ' The fields are copied into the controls only here, so set Proc_Max, Proc_cnt1 and
        ' Proc_cnt2 before Show. Maximum is set before Value, yet a Proc_cnt1 above Proc_Max still
        ' makes the ProgressBar throw.
        ProgressBar1.Maximum = Proc_Max
        ProgressBar1.Value = Proc_cnt1
        Lbl_Progress2.Text = Proc_cnt1
        Lbl_Progress4.Text = Proc_cnt2
        MyBase.OnLoad(e)
    End Sub
End Class
