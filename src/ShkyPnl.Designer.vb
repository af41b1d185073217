<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class shkyPnl
    Inherits System.Windows.Forms.UserControl

    'UserControlがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'ウィンドウ フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャはウィンドウ フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SCLbl = New System.Windows.Forms.Label()
        Me.SLbl = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'SCLbl
        '
        Me.SCLbl.Location = New System.Drawing.Point(-1, 30)
        Me.SCLbl.Margin = New System.Windows.Forms.Padding(0)
        Me.SCLbl.Name = "SCLbl"
        Me.SCLbl.Size = New System.Drawing.Size(70, 21)
        Me.SCLbl.TabIndex = 9
        Me.SCLbl.Text = "あと40日"
        Me.SCLbl.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.SCLbl.Visible = False
        '
        'SLbl
        '
        Me.SLbl.BackColor = System.Drawing.Color.OrangeRed
        Me.SLbl.ForeColor = System.Drawing.Color.White
        Me.SLbl.Location = New System.Drawing.Point(-1, 0)
        Me.SLbl.Margin = New System.Windows.Forms.Padding(0)
        Me.SLbl.Name = "SLbl"
        Me.SLbl.Size = New System.Drawing.Size(70, 28)
        Me.SLbl.TabIndex = 8
        Me.SLbl.Text = "試用版"
        Me.SLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.SLbl.Visible = False
        '
        'shkyPnl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Controls.Add(Me.SCLbl)
        Me.Controls.Add(Me.SLbl)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "shkyPnl"
        Me.Size = New System.Drawing.Size(65, 50)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents SCLbl As System.Windows.Forms.Label
    Private WithEvents SLbl As System.Windows.Forms.Label

End Class
