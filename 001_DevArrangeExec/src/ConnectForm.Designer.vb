<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConnectForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.textBox_port = New System.Windows.Forms.TextBox()
        Me.textBox_IP = New System.Windows.Forms.TextBox()
        Me.label_port = New System.Windows.Forms.Label()
        Me.groupBox_module = New System.Windows.Forms.GroupBox()
        Me.radioButton_CBfamily = New System.Windows.Forms.RadioButton()
        Me.radioButton_ffamily = New System.Windows.Forms.RadioButton()
        Me.label_IP = New System.Windows.Forms.Label()
        Me.comboBox_speed = New System.Windows.Forms.ComboBox()
        Me.button_OK = New System.Windows.Forms.Button()
        Me.label_speed = New System.Windows.Forms.Label()
        Me.groupBox_interface = New System.Windows.Forms.GroupBox()
        Me.label_COM = New System.Windows.Forms.Label()
        Me.comboBox_COM = New System.Windows.Forms.ComboBox()
        Me.radioButton_lan = New System.Windows.Forms.RadioButton()
        Me.radioButton_bluetooth = New System.Windows.Forms.RadioButton()
        Me.radioButton_usb = New System.Windows.Forms.RadioButton()
        Me.radioButton_rs232c = New System.Windows.Forms.RadioButton()
        Me.button_cancel = New System.Windows.Forms.Button()
        Me.groupBox_module.SuspendLayout()
        Me.groupBox_interface.SuspendLayout()
        Me.SuspendLayout()
        '
        'textBox_port
        '
        Me.textBox_port.Location = New System.Drawing.Point(260, 105)
        Me.textBox_port.MaxLength = 5
        Me.textBox_port.Name = "textBox_port"
        Me.textBox_port.Size = New System.Drawing.Size(60, 20)
        Me.textBox_port.TabIndex = 11
        Me.textBox_port.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'textBox_IP
        '
        Me.textBox_IP.Location = New System.Drawing.Point(117, 105)
        Me.textBox_IP.MaxLength = 15
        Me.textBox_IP.Name = "textBox_IP"
        Me.textBox_IP.Size = New System.Drawing.Size(130, 20)
        Me.textBox_IP.TabIndex = 9
        Me.textBox_IP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'label_port
        '
        Me.label_port.AutoSize = True
        Me.label_port.Location = New System.Drawing.Point(257, 89)
        Me.label_port.Name = "label_port"
        Me.label_port.Size = New System.Drawing.Size(26, 13)
        Me.label_port.TabIndex = 10
        Me.label_port.Text = "Port"
        '
        'groupBox_module
        '
        Me.groupBox_module.Controls.Add(Me.radioButton_CBfamily)
        Me.groupBox_module.Controls.Add(Me.radioButton_ffamily)
        Me.groupBox_module.Location = New System.Drawing.Point(12, 15)
        Me.groupBox_module.Name = "groupBox_module"
        Me.groupBox_module.Size = New System.Drawing.Size(150, 85)
        Me.groupBox_module.TabIndex = 4
        Me.groupBox_module.TabStop = False
        Me.groupBox_module.Text = "Module"
        '
        'radioButton_CBfamily
        '
        Me.radioButton_CBfamily.AutoSize = True
        Me.radioButton_CBfamily.Location = New System.Drawing.Point(20, 48)
        Me.radioButton_CBfamily.Name = "radioButton_CBfamily"
        Me.radioButton_CBfamily.Size = New System.Drawing.Size(68, 17)
        Me.radioButton_CBfamily.TabIndex = 1
        Me.radioButton_CBfamily.TabStop = True
        Me.radioButton_CBfamily.Text = "CB family"
        Me.radioButton_CBfamily.UseVisualStyleBackColor = True
        '
        'radioButton_ffamily
        '
        Me.radioButton_ffamily.AutoSize = True
        Me.radioButton_ffamily.Location = New System.Drawing.Point(20, 25)
        Me.radioButton_ffamily.Name = "radioButton_ffamily"
        Me.radioButton_ffamily.Size = New System.Drawing.Size(111, 17)
        Me.radioButton_ffamily.TabIndex = 0
        Me.radioButton_ffamily.TabStop = True
        Me.radioButton_ffamily.Text = "f family (SP model)"
        Me.radioButton_ffamily.UseVisualStyleBackColor = True
        '
        'label_IP
        '
        Me.label_IP.AutoSize = True
        Me.label_IP.Location = New System.Drawing.Point(114, 89)
        Me.label_IP.Name = "label_IP"
        Me.label_IP.Size = New System.Drawing.Size(17, 13)
        Me.label_IP.TabIndex = 8
        Me.label_IP.Text = "IP"
        '
        'comboBox_speed
        '
        Me.comboBox_speed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBox_speed.FormattingEnabled = True
        Me.comboBox_speed.Items.AddRange(New Object() {"1200", "2400", "4800", "9600", "19200", "38400", "57600", "115200"})
        Me.comboBox_speed.Location = New System.Drawing.Point(180, 45)
        Me.comboBox_speed.Name = "comboBox_speed"
        Me.comboBox_speed.Size = New System.Drawing.Size(100, 21)
        Me.comboBox_speed.TabIndex = 7
        '
        'button_OK
        '
        Me.button_OK.Location = New System.Drawing.Point(277, 12)
        Me.button_OK.Name = "button_OK"
        Me.button_OK.Size = New System.Drawing.Size(75, 23)
        Me.button_OK.TabIndex = 6
        Me.button_OK.Text = "OK"
        Me.button_OK.UseVisualStyleBackColor = True
        '
        'label_speed
        '
        Me.label_speed.AutoSize = True
        Me.label_speed.Location = New System.Drawing.Point(177, 29)
        Me.label_speed.Name = "label_speed"
        Me.label_speed.Size = New System.Drawing.Size(38, 13)
        Me.label_speed.TabIndex = 6
        Me.label_speed.Text = "Speed"
        '
        'groupBox_interface
        '
        Me.groupBox_interface.Controls.Add(Me.label_port)
        Me.groupBox_interface.Controls.Add(Me.textBox_port)
        Me.groupBox_interface.Controls.Add(Me.textBox_IP)
        Me.groupBox_interface.Controls.Add(Me.label_IP)
        Me.groupBox_interface.Controls.Add(Me.comboBox_speed)
        Me.groupBox_interface.Controls.Add(Me.label_speed)
        Me.groupBox_interface.Controls.Add(Me.label_COM)
        Me.groupBox_interface.Controls.Add(Me.comboBox_COM)
        Me.groupBox_interface.Controls.Add(Me.radioButton_lan)
        Me.groupBox_interface.Controls.Add(Me.radioButton_bluetooth)
        Me.groupBox_interface.Controls.Add(Me.radioButton_usb)
        Me.groupBox_interface.Controls.Add(Me.radioButton_rs232c)
        Me.groupBox_interface.Location = New System.Drawing.Point(12, 115)
        Me.groupBox_interface.Name = "groupBox_interface"
        Me.groupBox_interface.Size = New System.Drawing.Size(340, 145)
        Me.groupBox_interface.TabIndex = 5
        Me.groupBox_interface.TabStop = False
        Me.groupBox_interface.Text = "Interface"
        '
        'label_COM
        '
        Me.label_COM.AutoSize = True
        Me.label_COM.Location = New System.Drawing.Point(114, 29)
        Me.label_COM.Name = "label_COM"
        Me.label_COM.Size = New System.Drawing.Size(31, 13)
        Me.label_COM.TabIndex = 4
        Me.label_COM.Text = "COM"
        '
        'comboBox_COM
        '
        Me.comboBox_COM.FormattingEnabled = True
        Me.comboBox_COM.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.comboBox_COM.Location = New System.Drawing.Point(117, 45)
        Me.comboBox_COM.Name = "comboBox_COM"
        Me.comboBox_COM.Size = New System.Drawing.Size(50, 21)
        Me.comboBox_COM.TabIndex = 5
        '
        'radioButton_lan
        '
        Me.radioButton_lan.AutoSize = True
        Me.radioButton_lan.Location = New System.Drawing.Point(20, 110)
        Me.radioButton_lan.Name = "radioButton_lan"
        Me.radioButton_lan.Size = New System.Drawing.Size(89, 17)
        Me.radioButton_lan.TabIndex = 3
        Me.radioButton_lan.TabStop = True
        Me.radioButton_lan.Text = "LAN / WLAN"
        Me.radioButton_lan.UseVisualStyleBackColor = True
        '
        'radioButton_bluetooth
        '
        Me.radioButton_bluetooth.AutoSize = True
        Me.radioButton_bluetooth.Location = New System.Drawing.Point(20, 85)
        Me.radioButton_bluetooth.Name = "radioButton_bluetooth"
        Me.radioButton_bluetooth.Size = New System.Drawing.Size(70, 17)
        Me.radioButton_bluetooth.TabIndex = 2
        Me.radioButton_bluetooth.TabStop = True
        Me.radioButton_bluetooth.Text = "Bluetooth"
        Me.radioButton_bluetooth.UseVisualStyleBackColor = True
        '
        'radioButton_usb
        '
        Me.radioButton_usb.AutoSize = True
        Me.radioButton_usb.Location = New System.Drawing.Point(20, 60)
        Me.radioButton_usb.Name = "radioButton_usb"
        Me.radioButton_usb.Size = New System.Drawing.Size(47, 17)
        Me.radioButton_usb.TabIndex = 1
        Me.radioButton_usb.TabStop = True
        Me.radioButton_usb.Text = "USB"
        Me.radioButton_usb.UseVisualStyleBackColor = True
        '
        'radioButton_rs232c
        '
        Me.radioButton_rs232c.AutoSize = True
        Me.radioButton_rs232c.Location = New System.Drawing.Point(20, 35)
        Me.radioButton_rs232c.Name = "radioButton_rs232c"
        Me.radioButton_rs232c.Size = New System.Drawing.Size(68, 17)
        Me.radioButton_rs232c.TabIndex = 0
        Me.radioButton_rs232c.TabStop = True
        Me.radioButton_rs232c.Text = "RS-232C"
        Me.radioButton_rs232c.UseVisualStyleBackColor = True
        '
        'button_cancel
        '
        Me.button_cancel.Location = New System.Drawing.Point(277, 41)
        Me.button_cancel.Name = "button_cancel"
        Me.button_cancel.Size = New System.Drawing.Size(75, 23)
        Me.button_cancel.TabIndex = 7
        Me.button_cancel.Text = "Cancel"
        Me.button_cancel.UseVisualStyleBackColor = True
        '
        'ConnectForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(364, 272)
        Me.Controls.Add(Me.groupBox_module)
        Me.Controls.Add(Me.button_OK)
        Me.Controls.Add(Me.groupBox_interface)
        Me.Controls.Add(Me.button_cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ConnectForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Connect"
        Me.groupBox_module.ResumeLayout(False)
        Me.groupBox_module.PerformLayout()
        Me.groupBox_interface.ResumeLayout(False)
        Me.groupBox_interface.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents textBox_port As TextBox
    Private WithEvents textBox_IP As TextBox
    Private WithEvents label_port As Label
    Private WithEvents groupBox_module As GroupBox
    Private WithEvents radioButton_CBfamily As RadioButton
    Private WithEvents radioButton_ffamily As RadioButton
    Private WithEvents label_IP As Label
    Private WithEvents comboBox_speed As ComboBox
    Private WithEvents button_OK As Button
    Private WithEvents label_speed As Label
    Private WithEvents groupBox_interface As GroupBox
    Private WithEvents label_COM As Label
    Private WithEvents comboBox_COM As ComboBox
    Private WithEvents radioButton_lan As RadioButton
    Private WithEvents radioButton_bluetooth As RadioButton
    Private WithEvents radioButton_usb As RadioButton
    Private WithEvents radioButton_rs232c As RadioButton
    Private WithEvents button_cancel As Button
End Class
