<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HlpFrm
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
        Me.TStrp = New System.Windows.Forms.ToolStrip()
        Me.NvGB = New System.Windows.Forms.ToolStripButton()
        Me.NvGF = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.zmiBtn = New System.Windows.Forms.ToolStripButton()
        Me.zmoBtn = New System.Windows.Forms.ToolStripButton()
        Me.zlbl = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.NvCls = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Mlbl = New System.Windows.Forms.ToolStripLabel()
        Me.brwsr = New System.Windows.Forms.WebBrowser()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.TStrp.SuspendLayout()
        Me.SuspendLayout()
        '
        'TStrp
        '
        Me.TStrp.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TStrp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NvGB, Me.NvGF, Me.ToolStripSeparator1, Me.zmiBtn, Me.zmoBtn, Me.zlbl, Me.ToolStripSeparator3, Me.NvCls, Me.ToolStripSeparator2, Me.Mlbl})
        Me.TStrp.Location = New System.Drawing.Point(0, 0)
        Me.TStrp.Name = "TStrp"
        Me.TStrp.Size = New System.Drawing.Size(724, 34)
        Me.TStrp.TabIndex = 1
        Me.TStrp.Text = "ToolStrip1"
        '
        'NvGB
        '
        Me.NvGB.AutoSize = False
        Me.NvGB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NvGB.Enabled = False
        Me.NvGB.Image = My.Resources.Resources.Lg_Bak
        Me.NvGB.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.NvGB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NvGB.Margin = New System.Windows.Forms.Padding(10, 3, 10, 3)
        Me.NvGB.Name = "NvGB"
        Me.NvGB.Size = New System.Drawing.Size(28, 28)
        Me.NvGB.Text = "戻る"
        '
        'NvGF
        '
        Me.NvGF.AutoSize = False
        Me.NvGF.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NvGF.Enabled = False
        Me.NvGF.Image = My.Resources.Resources.Lg_nxt
        Me.NvGF.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.NvGF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NvGF.Margin = New System.Windows.Forms.Padding(0, 3, 10, 3)
        Me.NvGF.Name = "NvGF"
        Me.NvGF.Size = New System.Drawing.Size(28, 28)
        Me.NvGF.Text = "進む"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 34)
        '
        'zmiBtn
        '
        Me.zmiBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.zmiBtn.Image = My.Resources.Resources.zmi
        Me.zmiBtn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.zmiBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.zmiBtn.Margin = New System.Windows.Forms.Padding(10, 3, 10, 3)
        Me.zmiBtn.Name = "zmiBtn"
        Me.zmiBtn.Size = New System.Drawing.Size(28, 28)
        Me.zmiBtn.Text = "拡大"
        '
        'zmoBtn
        '
        Me.zmoBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.zmoBtn.Image = My.Resources.Resources.zmo
        Me.zmoBtn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.zmoBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.zmoBtn.Margin = New System.Windows.Forms.Padding(0, 3, 10, 3)
        Me.zmoBtn.Name = "zmoBtn"
        Me.zmoBtn.Size = New System.Drawing.Size(28, 28)
        Me.zmoBtn.Text = "縮小"
        '
        'zlbl
        '
        Me.zlbl.Margin = New System.Windows.Forms.Padding(0, 3, 10, 3)
        Me.zlbl.Name = "zlbl"
        Me.zlbl.Size = New System.Drawing.Size(34, 28)
        Me.zlbl.Text = "75%"
        Me.zlbl.ToolTipText = "表示サイズ"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 34)
        '
        'NvCls
        '
        Me.NvCls.AutoSize = False
        Me.NvCls.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NvCls.Image = My.Resources.Resources.TM_close
        Me.NvCls.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.NvCls.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NvCls.Margin = New System.Windows.Forms.Padding(10, 3, 10, 3)
        Me.NvCls.Name = "NvCls"
        Me.NvCls.Size = New System.Drawing.Size(28, 28)
        Me.NvCls.Text = "閉じる"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Margin = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 34)
        '
        'Mlbl
        '
        Me.Mlbl.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.Mlbl.Name = "Mlbl"
        Me.Mlbl.Size = New System.Drawing.Size(0, 28)
        '
        'brwsr
        '
        Me.brwsr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.brwsr.Location = New System.Drawing.Point(0, 34)
        Me.brwsr.MinimumSize = New System.Drawing.Size(20, 20)
        Me.brwsr.Name = "brwsr"
        Me.brwsr.ScriptErrorsSuppressed = True
        Me.brwsr.Size = New System.Drawing.Size(724, 471)
        Me.brwsr.TabIndex = 2
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 23)
        '
        'HlpFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(724, 505)
        Me.Controls.Add(Me.brwsr)
        Me.Controls.Add(Me.TStrp)
        Me.Name = "HlpFrm"
        Me.Text = "BackTrunk ガイド＆ヘルプ"
        Me.TStrp.ResumeLayout(False)
        Me.TStrp.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TStrp As System.Windows.Forms.ToolStrip
    Friend WithEvents NvGB As System.Windows.Forms.ToolStripButton
    Friend WithEvents NvGF As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NvCls As System.Windows.Forms.ToolStripButton
    Private WithEvents brwsr As System.Windows.Forms.WebBrowser
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Mlbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents zmiBtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents zmoBtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents zlbl As System.Windows.Forms.ToolStripLabel
End Class
