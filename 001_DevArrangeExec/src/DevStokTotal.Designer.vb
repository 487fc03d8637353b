<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DevStokTotal
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Pf_Close = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.DepGridView = New System.Windows.Forms.DataGridView()
        Me.Pf_Cnt = New System.Windows.Forms.Button()
        Me.Lbl_利用者 = New System.Windows.Forms.Label()
        Me.Cmb_DispScaling = New System.Windows.Forms.ComboBox()
        Me.Cmb_DeviceChange = New System.Windows.Forms.ComboBox()
        Me.Label_Title = New System.Windows.Forms.Label()
        CType(Me.DepGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Pf_Close
        '
        Me.Pf_Close.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Close.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Close.ForeColor = System.Drawing.Color.Black
        Me.Pf_Close.Location = New System.Drawing.Point(925, 9)
        Me.Pf_Close.Name = "Pf_Close"
        Me.Pf_Close.Size = New System.Drawing.Size(38, 35)
        Me.Pf_Close.TabIndex = 794
        Me.Pf_Close.Text = "×"
        Me.Pf_Close.UseVisualStyleBackColor = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(680, 13)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(45, 19)
        Me.TextBox1.TabIndex = 1000
        Me.TextBox1.Visible = False
        '
        'DepGridView
        '
        Me.DepGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DepGridView.Location = New System.Drawing.Point(13, 76)
        Me.DepGridView.Margin = New System.Windows.Forms.Padding(4)
        Me.DepGridView.Name = "DepGridView"
        Me.DepGridView.ReadOnly = True
        Me.DepGridView.RowTemplate.Height = 21
        Me.DepGridView.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.DepGridView.Size = New System.Drawing.Size(1131, 264)
        Me.DepGridView.TabIndex = 1014
        Me.DepGridView.TabStop = False
        '
        'Pf_Cnt
        '
        Me.Pf_Cnt.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Cnt.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Cnt.ForeColor = System.Drawing.Color.Black
        Me.Pf_Cnt.Location = New System.Drawing.Point(865, 6)
        Me.Pf_Cnt.Name = "Pf_Cnt"
        Me.Pf_Cnt.Size = New System.Drawing.Size(55, 38)
        Me.Pf_Cnt.TabIndex = 1016
        Me.Pf_Cnt.Text = "　集計　出力"
        Me.Pf_Cnt.UseVisualStyleBackColor = False
        '
        'Lbl_利用者
        '
        Me.Lbl_利用者.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Lbl_利用者.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_利用者.Location = New System.Drawing.Point(516, 6)
        Me.Lbl_利用者.Name = "Lbl_利用者"
        Me.Lbl_利用者.Size = New System.Drawing.Size(123, 21)
        Me.Lbl_利用者.TabIndex = 1017
        Me.Lbl_利用者.Text = "外来　利用者"
        Me.Lbl_利用者.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lbl_利用者.Visible = False
        '
        'Cmb_DispScaling
        '
        Me.Cmb_DispScaling.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_DispScaling.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_DispScaling.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_DispScaling.FormattingEnabled = True
        Me.Cmb_DispScaling.Location = New System.Drawing.Point(250, 22)
        Me.Cmb_DispScaling.Name = "Cmb_DispScaling"
        Me.Cmb_DispScaling.Size = New System.Drawing.Size(80, 25)
        Me.Cmb_DispScaling.TabIndex = 1018
        Me.Cmb_DispScaling.Text = "100%"
        '
        'Cmb_DeviceChange
        '
        Me.Cmb_DeviceChange.BackColor = System.Drawing.Color.LightGray
        Me.Cmb_DeviceChange.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmb_DeviceChange.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cmb_DeviceChange.FormattingEnabled = True
        Me.Cmb_DeviceChange.Location = New System.Drawing.Point(489, 34)
        Me.Cmb_DeviceChange.Name = "Cmb_DeviceChange"
        Me.Cmb_DeviceChange.Size = New System.Drawing.Size(94, 25)
        Me.Cmb_DeviceChange.TabIndex = 1038
        Me.Cmb_DeviceChange.Text = "ｱｲｺﾝ切替1"
        '
        'Label_Title
        '
        Me.Label_Title.AutoSize = True
        Me.Label_Title.BackColor = System.Drawing.Color.Aquamarine
        Me.Label_Title.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_Title.Font = New System.Drawing.Font("游ゴシック", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label_Title.ForeColor = System.Drawing.Color.Black
        Me.Label_Title.Location = New System.Drawing.Point(350, 27)
        Me.Label_Title.Name = "Label_Title"
        Me.Label_Title.Size = New System.Drawing.Size(146, 33)
        Me.Label_Title.TabIndex = 1039
        Me.Label_Title.Text = "Label_Title"
        Me.Label_Title.Visible = False
        '
        'DevStokTotal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1201, 504)
        Me.Controls.Add(Me.Label_Title)
        Me.Controls.Add(Me.DepGridView)
        Me.Controls.Add(Me.Cmb_DeviceChange)
        Me.Controls.Add(Me.Cmb_DispScaling)
        Me.Controls.Add(Me.Lbl_利用者)
        Me.Controls.Add(Me.Pf_Cnt)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Pf_Close)
        Me.Name = "DevStokTotal"
        Me.Text = "Form1"
        CType(Me.DepGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Pf_Close As Button
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents DepGridView As DataGridView
    Friend WithEvents Pf_Cnt As Button
    Friend WithEvents Lbl_利用者 As Label
    Friend WithEvents Cmb_DispScaling As ComboBox
    Friend WithEvents Cmb_DeviceChange As ComboBox
    Friend WithEvents Label_Title As Label
End Class
