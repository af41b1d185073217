<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CheckMbx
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MLbl = New System.Windows.Forms.Label()
        Me.NxtCbx = New System.Windows.Forms.CheckBox()
        Me.YesBtn = New System.Windows.Forms.Button()
        Me.NoBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'MLbl
        '
        Me.MLbl.Location = New System.Drawing.Point(12, 12)
        Me.MLbl.Name = "MLbl"
        Me.MLbl.Size = New System.Drawing.Size(446, 240)
        Me.MLbl.TabIndex = 0
        '
        'NxtCbx
        '
        Me.NxtCbx.AutoSize = True
        Me.NxtCbx.Location = New System.Drawing.Point(15, 262)
        Me.NxtCbx.Name = "NxtCbx"
        Me.NxtCbx.Size = New System.Drawing.Size(200, 22)
        Me.NxtCbx.TabIndex = 1
        Me.NxtCbx.Text = "以降も同じ処理を行う"
        Me.NxtCbx.UseVisualStyleBackColor = True
        '
        'YesBtn
        '
        Me.YesBtn.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.YesBtn.Location = New System.Drawing.Point(290, 288)
        Me.YesBtn.Name = "YesBtn"
        Me.YesBtn.Size = New System.Drawing.Size(80, 28)
        Me.YesBtn.TabIndex = 2
        Me.YesBtn.Text = "はい"
        Me.YesBtn.UseVisualStyleBackColor = True
        '
        'NoBtn
        '
        Me.NoBtn.DialogResult = System.Windows.Forms.DialogResult.No
        Me.NoBtn.Location = New System.Drawing.Point(378, 288)
        Me.NoBtn.Name = "NoBtn"
        Me.NoBtn.Size = New System.Drawing.Size(80, 28)
        Me.NoBtn.TabIndex = 3
        Me.NoBtn.Text = "いいえ"
        Me.NoBtn.UseVisualStyleBackColor = True
        '
        'CheckMbx
        '
        Me.AcceptButton = Me.YesBtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.NoBtn
        Me.ClientSize = New System.Drawing.Size(470, 328)
        Me.Controls.Add(Me.MLbl)
        Me.Controls.Add(Me.NxtCbx)
        Me.Controls.Add(Me.YesBtn)
        Me.Controls.Add(Me.NoBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CheckMbx"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents MLbl As System.Windows.Forms.Label
    Private WithEvents NxtCbx As System.Windows.Forms.CheckBox
    Private WithEvents YesBtn As System.Windows.Forms.Button
    Private WithEvents NoBtn As System.Windows.Forms.Button
End Class
