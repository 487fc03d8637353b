<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DevArrangeFilter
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
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.flpTreeView = New System.Windows.Forms.FlowLayoutPanel()
        Me.Pf_ProcStart = New System.Windows.Forms.Button()
        Me.Pf_ReleaseA = New System.Windows.Forms.Button()
        Me.Pf_ChoiceA = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Pf_Close
        '
        Me.Pf_Close.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pf_Close.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_Close.ForeColor = System.Drawing.Color.Black
        Me.Pf_Close.Location = New System.Drawing.Point(739, 12)
        Me.Pf_Close.Name = "Pf_Close"
        Me.Pf_Close.Size = New System.Drawing.Size(34, 34)
        Me.Pf_Close.TabIndex = 794
        Me.Pf_Close.Text = "×"
        Me.Pf_Close.UseVisualStyleBackColor = False
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(12, 28)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowTemplate.Height = 21
        Me.DataGridView1.Size = New System.Drawing.Size(611, 116)
        Me.DataGridView1.TabIndex = 795
        Me.DataGridView1.Visible = False
        '
        'flpTreeView
        '
        Me.flpTreeView.AutoScroll = True
        Me.flpTreeView.BackColor = System.Drawing.SystemColors.Control
        Me.flpTreeView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.flpTreeView.Location = New System.Drawing.Point(57, 102)
        Me.flpTreeView.Name = "flpTreeView"
        Me.flpTreeView.Size = New System.Drawing.Size(628, 345)
        Me.flpTreeView.TabIndex = 1049
        '
        'Pf_ProcStart
        '
        Me.Pf_ProcStart.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_ProcStart.Location = New System.Drawing.Point(691, 12)
        Me.Pf_ProcStart.Name = "Pf_ProcStart"
        Me.Pf_ProcStart.Size = New System.Drawing.Size(42, 34)
        Me.Pf_ProcStart.TabIndex = 1050
        Me.Pf_ProcStart.Text = "表示実行"
        Me.Pf_ProcStart.UseVisualStyleBackColor = True
        '
        'Pf_ReleaseA
        '
        Me.Pf_ReleaseA.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_ReleaseA.Location = New System.Drawing.Point(711, 52)
        Me.Pf_ReleaseA.Name = "Pf_ReleaseA"
        Me.Pf_ReleaseA.Size = New System.Drawing.Size(76, 30)
        Me.Pf_ReleaseA.TabIndex = 1052
        Me.Pf_ReleaseA.Text = "一括解除"
        Me.Pf_ReleaseA.UseVisualStyleBackColor = True
        '
        'Pf_ChoiceA
        '
        Me.Pf_ChoiceA.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Pf_ChoiceA.Location = New System.Drawing.Point(629, 52)
        Me.Pf_ChoiceA.Name = "Pf_ChoiceA"
        Me.Pf_ChoiceA.Size = New System.Drawing.Size(76, 30)
        Me.Pf_ChoiceA.TabIndex = 1051
        Me.Pf_ChoiceA.Text = "一括選択"
        Me.Pf_ChoiceA.UseVisualStyleBackColor = True
        '
        'DevArrangeFilter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(775, 581)
        Me.Controls.Add(Me.Pf_ReleaseA)
        Me.Controls.Add(Me.Pf_ChoiceA)
        Me.Controls.Add(Me.Pf_ProcStart)
        Me.Controls.Add(Me.flpTreeView)
        Me.Controls.Add(Me.Pf_Close)
        Me.Controls.Add(Me.DataGridView1)
        Me.Name = "DevArrangeFilter"
        Me.Text = "Form1"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Pf_Close As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents flpTreeView As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Pf_ProcStart As System.Windows.Forms.Button
    Friend WithEvents Pf_ReleaseA As System.Windows.Forms.Button
    Friend WithEvents Pf_ChoiceA As System.Windows.Forms.Button
End Class
