<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TSRCFrm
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
        Me.components = New System.ComponentModel.Container()
        Me.MLbl = New System.Windows.Forms.Label()
        Me.SCbx = New System.Windows.Forms.ComboBox()
        Me.DP1 = New System.Windows.Forms.DateTimePicker()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SRBtn = New System.Windows.Forms.RadioButton()
        Me.DRBtn = New System.Windows.Forms.RadioButton()
        Me.DP2 = New System.Windows.Forms.DateTimePicker()
        Me.TP1 = New System.Windows.Forms.DateTimePicker()
        Me.TP2 = New System.Windows.Forms.DateTimePicker()
        Me.DPnl = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.DPnl.SuspendLayout()
        Me.SuspendLayout()
        '
        'MLbl
        '
        Me.MLbl.Location = New System.Drawing.Point(34, 24)
        Me.MLbl.Name = "MLbl"
        Me.MLbl.Size = New System.Drawing.Size(302, 57)
        Me.MLbl.TabIndex = 6
        Me.MLbl.Text = "Label1"
        '
        'SCbx
        '
        Me.SCbx.Enabled = False
        Me.SCbx.FormattingEnabled = True
        Me.SCbx.Location = New System.Drawing.Point(74, 195)
        Me.SCbx.Name = "SCbx"
        Me.SCbx.Size = New System.Drawing.Size(62, 20)
        Me.SCbx.TabIndex = 3
        Me.Tip.SetToolTip(Me.SCbx, "復元する世代を選択してください。")
        '
        'DP1
        '
        Me.DP1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DP1.Location = New System.Drawing.Point(19, 5)
        Me.DP1.Name = "DP1"
        Me.DP1.Size = New System.Drawing.Size(105, 19)
        Me.DP1.TabIndex = 0
        '
        'OKBtn
        '
        Me.OKBtn.Location = New System.Drawing.Point(269, 234)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(75, 31)
        Me.OKBtn.TabIndex = 4
        Me.OKBtn.Text = "実行"
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(130, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 12)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "～"
        '
        'SRBtn
        '
        Me.SRBtn.AutoSize = True
        Me.SRBtn.Location = New System.Drawing.Point(37, 196)
        Me.SRBtn.Name = "SRBtn"
        Me.SRBtn.Size = New System.Drawing.Size(159, 16)
        Me.SRBtn.TabIndex = 2
        Me.SRBtn.Text = "第　　　　　　世代を復元する"
        Me.Tip.SetToolTip(Me.SRBtn, "フォルダ内にある世代を選択復元します。")
        Me.SRBtn.UseVisualStyleBackColor = True
        '
        'DRBtn
        '
        Me.DRBtn.AutoSize = True
        Me.DRBtn.Checked = True
        Me.DRBtn.Location = New System.Drawing.Point(37, 84)
        Me.DRBtn.Name = "DRBtn"
        Me.DRBtn.Size = New System.Drawing.Size(199, 16)
        Me.DRBtn.TabIndex = 0
        Me.DRBtn.TabStop = True
        Me.DRBtn.Text = "更新日時の範囲を指定して復元する"
        Me.DRBtn.UseVisualStyleBackColor = True
        '
        'DP2
        '
        Me.DP2.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DP2.Location = New System.Drawing.Point(156, 5)
        Me.DP2.Name = "DP2"
        Me.DP2.Size = New System.Drawing.Size(105, 19)
        Me.DP2.TabIndex = 2
        '
        'TP1
        '
        Me.TP1.CustomFormat = "HH:mm:ss"
        Me.TP1.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.TP1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TP1.Location = New System.Drawing.Point(44, 36)
        Me.TP1.Name = "TP1"
        Me.TP1.ShowUpDown = True
        Me.TP1.Size = New System.Drawing.Size(80, 19)
        Me.TP1.TabIndex = 1
        '
        'TP2
        '
        Me.TP2.CustomFormat = "HH:mm:ss"
        Me.TP2.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.TP2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TP2.Location = New System.Drawing.Point(181, 36)
        Me.TP2.Name = "TP2"
        Me.TP2.ShowUpDown = True
        Me.TP2.Size = New System.Drawing.Size(80, 19)
        Me.TP2.TabIndex = 3
        '
        'DPnl
        '
        Me.DPnl.Controls.Add(Me.TP2)
        Me.DPnl.Controls.Add(Me.TP1)
        Me.DPnl.Controls.Add(Me.DP2)
        Me.DPnl.Controls.Add(Me.Label3)
        Me.DPnl.Controls.Add(Me.DP1)
        Me.DPnl.Location = New System.Drawing.Point(37, 109)
        Me.DPnl.Name = "DPnl"
        Me.DPnl.Size = New System.Drawing.Size(276, 74)
        Me.DPnl.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(42, 234)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(190, 34)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "注意：この画面で最新バックアップ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(0世代)を復元することは出来ません"
        Me.Label1.Visible = False
        '
        'TSRCFrm
        '
        Me.AcceptButton = Me.OKBtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(370, 290)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DPnl)
        Me.Controls.Add(Me.DRBtn)
        Me.Controls.Add(Me.SCbx)
        Me.Controls.Add(Me.OKBtn)
        Me.Controls.Add(Me.MLbl)
        Me.Controls.Add(Me.SRBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "TSRCFrm"
        Me.Text = "指定復元"
        Me.DPnl.ResumeLayout(False)
        Me.DPnl.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MLbl As System.Windows.Forms.Label
    Friend WithEvents SCbx As System.Windows.Forms.ComboBox
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents OKBtn As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents SRBtn As System.Windows.Forms.RadioButton
    Friend WithEvents DRBtn As System.Windows.Forms.RadioButton
    Friend WithEvents DP2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TP1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TP2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DPnl As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Tip As System.Windows.Forms.ToolTip
End Class
