<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class INForm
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
        Me.LSLnk = New System.Windows.Forms.LinkLabel()
        Me.HlpPbx = New System.Windows.Forms.PictureBox()
        Me.CanBtn = New System.Windows.Forms.PictureBox()
        CType(Me.HlpPbx, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CanBtn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LSLnk
        '
        Me.LSLnk.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LSLnk.Image = My.Resources.Resources.LS_logo
        Me.LSLnk.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.LSLnk.Location = New System.Drawing.Point(70, 8)
        Me.LSLnk.Name = "LSLnk"
        Me.LSLnk.Size = New System.Drawing.Size(290, 65)
        Me.LSLnk.TabIndex = 7
        '
        'HlpPbx
        '
        Me.HlpPbx.Cursor = System.Windows.Forms.Cursors.Hand
        Me.HlpPbx.Image = My.Resources.Resources.Hlp
        Me.HlpPbx.Location = New System.Drawing.Point(23, 39)
        Me.HlpPbx.Name = "HlpPbx"
        Me.HlpPbx.Size = New System.Drawing.Size(30, 30)
        Me.HlpPbx.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.HlpPbx.TabIndex = 9
        Me.HlpPbx.TabStop = False
        '
        'CanBtn
        '
        Me.CanBtn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CanBtn.Image = My.Resources.Resources.CanBtn
        Me.CanBtn.Location = New System.Drawing.Point(368, 21)
        Me.CanBtn.Name = "CanBtn"
        Me.CanBtn.Size = New System.Drawing.Size(48, 48)
        Me.CanBtn.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.CanBtn.TabIndex = 10
        Me.CanBtn.TabStop = False
        '
        'INForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(442, 438)
        Me.Controls.Add(Me.CanBtn)
        Me.Controls.Add(Me.HlpPbx)
        Me.Controls.Add(Me.LSLnk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "INForm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BackTrunk"
        CType(Me.HlpPbx, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CanBtn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents LSLnk As System.Windows.Forms.LinkLabel
    Friend WithEvents HlpPbx As System.Windows.Forms.PictureBox
    Friend WithEvents CanBtn As System.Windows.Forms.PictureBox

End Class
