Imports DevClassLib

''' <summary>
''' 詳細入力：配置コード（TargetDevice）の端末を端末配置マスタから読み、項目を直して保存する。
''' 保存すると ResultMode = "Update" で閉じ、開いた画面は閉じたとき（FormClosed）にツールチップ等を読み直す。
''' </summary>
Public Class DetailInput
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The opener sets TargetDevice before showing the form. It is the arrangecode key for both the
    ''' read in Load and the UPDATE in Save. ResultMode stays "" unless Save finishes its UPDATE.
    ''' </summary>
    Public TargetDevice As String = ""
    Public ResultMode As String = ""

    ''' <summary>入力する端末配置マスタの項目と見出し</summary>
    Private ReadOnly Items(,) As String = {{"devicename", "端末名称"}, {"assetno", "資産番号"}, {"macaddress", "MACアドレス"},
        {"yobi6", "IPアドレス"}, {"yobi7", "デフォルトゲートウェイ"}, {"yobi9", "設置場所1"}, {"yobi14", "設置場所2"},
        {"yobi15", "機器区分"}, {"yobi16", "メーカー"}, {"yobi17", "機器モデル"}, {"mountingdate", "設置日"},
        {"supplement", "補足"}, {"remarks", "備考"}}
    ''' <summary>
    ''' Entry i of TextBoxes belongs to row i of Items. Load and Save both rely on that pairing to
    ''' map each box to its column.
    ''' </summary>
    Private ReadOnly TextBoxes As New List(Of TextBox)
    ''' <summary>
    ''' The connection is opened and closed around each database step in Load and Save. It is not
    ''' held open while the form is shown.
    ''' </summary>
    Private cnn As ADODB.Connection
    Friend WithEvents Pf_Save As New Button With {.Text = "保存"}
    Friend WithEvents Pf_Close As New Button With {.Text = "×"}

    ''' <summary>
    ''' The panel has two columns, so adding a label and then a text box for each row puts them side
    ''' by side. The two buttons are added last and share a final row.
    ''' </summary>
    Public Sub New()
        Dim Panel_Items As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoScroll = True}
        For i As Integer = 0 To Items.GetLength(0) - 1
            Panel_Items.Controls.Add(New Label With {.Text = Items(i, 1), .AutoSize = True})
            TextBoxes.Add(New TextBox With {.Width = 300})
            Panel_Items.Controls.Add(TextBoxes(i))
        Next
        Panel_Items.Controls.AddRange({Pf_Save, Pf_Close})
        Controls.Add(Panel_Items)
        Text = "詳細入力"
        ClientSize = New Size(460, 420)
    End Sub

    ''' <summary>? に値を位置順で入れたコマンド</summary>
    Private Function Sql_Command(ByVal w_Sql As String, ByVal w_Values As List(Of Object)) As ADODB.Command
        ' Each value becomes a 255-long wide-character input parameter, appended in list order.
        ' The list order must therefore match the order of the ? marks, and DB_Connect must
        ' already have set cnn.
        Sql_Command = New ADODB.Command With {.ActiveConnection = cnn, .CommandText = w_Sql}
        For Each wValue As Object In w_Values
            Sql_Command.Parameters.Append(Sql_Command.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, wValue))
        Next
    End Function

    Private Sub DetailInput_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim lobjDevice As New ADODB.Recordset
        Text = "詳細入力（配置コード：" & TargetDevice & "）"
        Call (New ClassDB).DB_Connect(cnn, "", "")
        lobjDevice.Open(Sql_Command("SELECT * FROM M01_DevArrange WHERE delflg = '0' AND arrangecode = ?", New List(Of Object) From {TargetDevice}),
                        , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
        ' When no live (delflg '0') row exists, saving is disabled, so Save can never run an
        ' UPDATE against a missing code.
        If lobjDevice.EOF Then
            MsgBox("端末配置マスタに該当レコードがありません。配置コード：" & TargetDevice)
            Pf_Save.Enabled = False
        Else
            For i As Integer = 0 To TextBoxes.Count - 1
                TextBoxes(i).Text = Type_Null(lobjDevice.Fields(Items(i, 0)).Value)
            Next
        End If
        ' The recordset is closed before the connection it was opened on is disconnected.
        lobjDevice.Close()
        Call (New ClassDB).DB_Disconnect(cnn)
    End Sub

    Private Sub Pf_Save_Click(sender As Object, e As EventArgs) Handles Pf_Save.Click
        Dim w_Sql As String = "UPDATE M01_DevArrange SET "
        Dim w_Values As New List(Of Object)
        ' Each item adds "column = ?, " plus its text. The trailing comma is completed by the
        ' audit columns added below. With the 13 items, the command carries 13 + 3 audit values +
        ' 1 key = 17 parameters.
        For i As Integer = 0 To TextBoxes.Count - 1
            w_Sql &= Items(i, 0) & " = ?, "
            w_Values.Add(TextBoxes(i).Text)
        Next
        ' These values follow the text values in placeholder order: update time, user code (""
        ' when cDevArrange is Nothing), host name, and finally TargetDevice for the WHERE.
        w_Values.AddRange({Format(Now, "yyyy/MM/dd HH:mm:ss"), If(cDevArrange Is Nothing, "", cDevArrange.UserCode), System.Net.Dns.GetHostName(), TargetDevice})
        Call (New ClassDB).DB_Connect(cnn, "", "")
        Sql_Command(w_Sql & "updatedate = ?, updateid = ?, updateterminal = ? WHERE delflg = '0' AND arrangecode = ?", w_Values).Execute()
        Call (New ClassDB).DB_Disconnect(cnn)
        ' ResultMode is set only after Execute returns. If the UPDATE throws, this line and Close
        ' are skipped.
        ResultMode = "Update"
        Close()
    End Sub

    Private Sub Pf_Close_Click(sender As Object, e As EventArgs) Handles Pf_Close.Click
        Close()
    End Sub

End Class
