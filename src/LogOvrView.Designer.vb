<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LogOvrView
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
        Me.RTbx = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CpyMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RTbx
        '
        Me.RTbx.AutoWordSelection = True
        Me.RTbx.BackColor = System.Drawing.SystemColors.Window
        Me.RTbx.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RTbx.ContextMenuStrip = Me.ContextMenuStrip1
        Me.RTbx.DetectUrls = False
        Me.RTbx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RTbx.Location = New System.Drawing.Point(0, 0)
        Me.RTbx.Name = "RTbx"
        Me.RTbx.ReadOnly = True
        Me.RTbx.Size = New System.Drawing.Size(621, 472)
        Me.RTbx.TabIndex = 0
        Me.RTbx.Text = ""
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CpyMenu})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(102, 26)
        '
        'CpyMenu
        '
        Me.CpyMenu.Name = "CpyMenu"
        Me.CpyMenu.Size = New System.Drawing.Size(101, 22)
        Me.CpyMenu.Text = "コピー"
        '
        'LogOvrView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(621, 472)
        Me.Controls.Add(Me.RTbx)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "LogOvrView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LogOvrView"
        Me.TopMost = True
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents RTbx As System.Windows.Forms.RichTextBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CpyMenu As System.Windows.Forms.ToolStripMenuItem
End Class
