Public Class ConnectForm
    ''' <summary>
    ''' A value below 1 means no connection. After a failed attempt it holds whatever the setup call
    ''' returned.
    ''' </summary>
    Private m_iCommNo As Integer = -1
    Public ReadOnly Property iCommNo As Integer
        Get
            Return m_iCommNo
        End Get
    End Property

    Private Sub ConnectForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The choices must be set before the click below, because button_OK_Click reads them.
        ' Checking USB fires radioButton_If_CheckedChanged, which disables the COM, speed, IP and
        ' port fields.
        radioButton_ffamily.Checked = True
        radioButton_usb.Checked = True
        comboBox_COM.SelectedIndex = 0
        ' Index 7 is "115200", the last of the eight speeds.
        comboBox_speed.SelectedIndex = 7
        textBox_IP.Text = "0.0.0.0"
        textBox_port.Text = "10001"
        ' This runs before the form is shown, so the dialog first tries USB with the defaults above.
        ' A connection closes it with DialogResult OK; after a failure it stays open for the user's
        ' own choice. The caller has to check iCommNo or DialogResult.
        button_OK.PerformClick()
    End Sub

    Private Sub button_OK_Click(sender As Object, e As EventArgs) Handles button_OK.Click
        Try
            If radioButton_ffamily.Checked Then
                If radioButton_rs232c.Checked Then
                    ' Call the communication setup function of f-series
                    ' so_CommSetup(argument1, argument2, argument3)
                    ' argument1: Refer to the spapi reference
                    ' argument2: COM number
                    ' argument3: Communication speed
                    m_iCommNo = spapi.URWSPAPI.so_CommSetup(255, Convert.ToInt32(comboBox_COM.Text), Convert.ToInt32(comboBox_speed.Text))
                ElseIf radioButton_usb.Checked Then
                    m_iCommNo = spapi.URWSPAPI.so_CommSetup(254, 0, 0)
                ElseIf radioButton_bluetooth.Checked Then
                    ' Call the communication setup function of f-series
                    ' so_CommSetup(argument1, argument2, argument3)
                    ' argument1: Refer to the spapi reference
                    ' argument2: COM number
                    ' argument3: Communication speed
                    m_iCommNo = spapi.URWSPAPI.so_CommSetup(255, Convert.ToInt32(comboBox_COM.Text), 115200)
                ElseIf radioButton_lan.Checked Then
                    ' Call the communication setup (IP) function of f-series
                    ' so_CommSetupIP(argument1, argument2, argument3)
                    ' argument1: Refer to the spapi reference
                    ' argument2: IP address
                    ' argument3: Port number
                    m_iCommNo = spapi.URWSPAPI.so_CommSetupIP(255, textBox_IP.Text, Convert.ToInt32(textBox_port.Text))
                End If
            ElseIf radioButton_CBfamily.Checked Then
                If radioButton_rs232c.Checked Then
                    ' Call the communication setup function of CB series
                    ' so_CommSetup(argument1, argument2, argument3)
                    ' argument1: Refer to the spapi reference
                    ' argument2: COM number
                    ' argument3: Communication speed
                    m_iCommNo = spapi.URWSPAPI.so_CommSetup(1, Convert.ToInt32(comboBox_COM.Text), Convert.ToInt32(comboBox_speed.Text))
                ElseIf radioButton_usb.Checked Then
                    m_iCommNo = spapi.URWSPAPI.so_CommSetup(0, 1, 0)
                ElseIf radioButton_bluetooth.Checked Then
                    ' Call the communication setup function of CB series
                    ' so_CommSetup(argument1, argument2, argument3)
                    ' argument1: Refer to the spapi reference
                    ' argument2: COM number
                    ' argument3: Communication speed
                    m_iCommNo = spapi.URWSPAPI.so_CommSetup(5, Convert.ToInt32(comboBox_COM.Text), 115200)
                ElseIf radioButton_lan.Checked Then
                    ' Call the communication setup (IP) function of CB series
                    ' so_CommSetupIP(argument1, argument2, argument3)
                    ' argument1: Refer to the spapi reference
                    ' argument2: IP address
                    ' argument3: Port number
                    m_iCommNo = spapi.URWSPAPI.so_CommSetupIP(0, textBox_IP.Text, Convert.ToInt32(textBox_port.Text))
                End If
            End If

            ' Display a warning message if connect failed
            If 1 > m_iCommNo Then
                MessageBox.Show("Failed in connecting.")
                ' Returning here keeps the dialog open so the user can change the settings and try
                ' again.
                Return
            End If

            DialogResult = DialogResult.OK
            Me.Close()

        Catch ex As Exception
            ' Convert.ToInt32 throws on non-numeric COM or port text. comboBox_COM accepts typed
            ' input. The error is shown and the dialog stays open.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub button_cancel_Click(sender As Object, e As EventArgs) Handles button_cancel.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub radioButton_If_CheckedChanged(sender As Object, e As EventArgs) Handles radioButton_rs232c.CheckedChanged, radioButton_usb.CheckedChanged, radioButton_bluetooth.CheckedChanged, radioButton_lan.CheckedChanged
        With CType(sender, RadioButton)
            ' Switching buttons raises the event for the one unchecked and the one checked. This
            ' test makes the update run once per switch.
            If .Checked Then
                If radioButton_rs232c.Checked Then
                    comboBox_COM.Enabled = True
                    comboBox_speed.Enabled = True
                    textBox_IP.Enabled = False
                    textBox_port.Enabled = False
                ElseIf radioButton_usb.Checked Then
                    comboBox_COM.Enabled = False
                    comboBox_speed.Enabled = False
                    textBox_IP.Enabled = False
                    textBox_port.Enabled = False
                ElseIf radioButton_bluetooth.Checked Then
                    comboBox_COM.Enabled = True
                    ' Bluetooth always passes 115200 in the setup call, so the chosen speed is not
                    ' used.
                    comboBox_speed.Enabled = False
                    textBox_IP.Enabled = False
                    textBox_port.Enabled = False
                ElseIf radioButton_lan.Checked Then
                    comboBox_COM.Enabled = False
                    comboBox_speed.Enabled = False
                    textBox_IP.Enabled = True
                    textBox_port.Enabled = True
                End If
            End If
        End With
    End Sub
End Class
