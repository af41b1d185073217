<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LogItmView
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
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.DV = New System.Windows.Forms.DataGridView
        Me.Title = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Value = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CMStrp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.CopySMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.CMspltr = New System.Windows.Forms.ToolStripSeparator
        Me.TVwMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.BVwMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.XMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.XMStrp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.XAdMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.XFAdMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.XDAdmenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.MLbl = New System.Windows.Forms.ToolStripLabel
        Me.NextBtn = New System.Windows.Forms.ToolStripButton
        Me.BackBtn = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.LpsLnk = New System.Windows.Forms.LinkLabel
        Me.LgSndLnk = New System.Windows.Forms.LinkLabel
        Me.HlpPbx = New System.Windows.Forms.PictureBox
        CType(Me.DV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CMStrp.SuspendLayout()
        Me.XMStrp.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.HlpPbx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DV
        '
        Me.DV.AllowUserToAddRows = False
        Me.DV.AllowUserToDeleteRows = False
        Me.DV.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.DV.BackgroundColor = System.Drawing.Color.White
        Me.DV.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DV.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DV.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Title, Me.Value})
        Me.DV.ContextMenuStrip = Me.CMStrp
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DV.DefaultCellStyle = DataGridViewCellStyle1
        Me.DV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DV.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DV.Location = New System.Drawing.Point(0, 0)
        Me.DV.Name = "DV"
        Me.DV.RowTemplate.Height = 21
        Me.DV.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DV.ShowEditingIcon = False
        Me.DV.Size = New System.Drawing.Size(621, 397)
        Me.DV.TabIndex = 0
        '
        'Title
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Title.DefaultCellStyle = DataGridViewCellStyle2
        Me.Title.HeaderText = "名前"
        Me.Title.Name = "Title"
        '
        'Value
        '
        Me.Value.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Value.DefaultCellStyle = DataGridViewCellStyle3
        Me.Value.HeaderText = "値"
        Me.Value.Name = "Value"
        '
        'CMStrp
        '
        Me.CMStrp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyMenu, Me.CopySMenu, Me.CMspltr, Me.TVwMenu, Me.BVwMenu, Me.XMenu})
        Me.CMStrp.Name = "CMStrp"
        Me.CMStrp.ShowImageMargin = False
        Me.CMStrp.Size = New System.Drawing.Size(136, 120)
        '
        'CopyMenu
        '
        Me.CopyMenu.Name = "CopyMenu"
        Me.CopyMenu.Size = New System.Drawing.Size(135, 22)
        Me.CopyMenu.Text = "コピー"
        '
        'CopySMenu
        '
        Me.CopySMenu.Name = "CopySMenu"
        Me.CopySMenu.Size = New System.Drawing.Size(135, 22)
        Me.CopySMenu.Text = "部分コピー"
        '
        'CMspltr
        '
        Me.CMspltr.Name = "CMspltr"
        Me.CMspltr.Size = New System.Drawing.Size(132, 6)
        Me.CMspltr.Visible = False
        '
        'TVwMenu
        '
        Me.TVwMenu.Name = "TVwMenu"
        Me.TVwMenu.Size = New System.Drawing.Size(135, 22)
        Me.TVwMenu.Text = "元の場所へ行く"
        Me.TVwMenu.Visible = False
        '
        'BVwMenu
        '
        Me.BVwMenu.Name = "BVwMenu"
        Me.BVwMenu.Size = New System.Drawing.Size(135, 22)
        Me.BVwMenu.Text = "先の場所へ行く"
        Me.BVwMenu.Visible = False
        '
        'XMenu
        '
        Me.XMenu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.XMenu.DropDown = Me.XMStrp
        Me.XMenu.Name = "XMenu"
        Me.XMenu.Size = New System.Drawing.Size(135, 22)
        Me.XMenu.Text = "対象外"
        Me.XMenu.ToolTipText = "設定に追加します"
        Me.XMenu.Visible = False
        '
        'XMStrp
        '
        Me.XMStrp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.XAdMenu, Me.XFAdMenu, Me.XDAdmenu})
        Me.XMStrp.Name = "XMStrp"
        Me.XMStrp.OwnerItem = Me.XMenu
        Me.XMStrp.ShowImageMargin = False
        Me.XMStrp.Size = New System.Drawing.Size(136, 70)
        '
        'XAdMenu
        '
        Me.XAdMenu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.XAdMenu.Name = "XAdMenu"
        Me.XAdMenu.Size = New System.Drawing.Size(135, 22)
        Me.XAdMenu.Text = "追加"
        Me.XAdMenu.ToolTipText = "対象外に追加します"
        '
        'XFAdMenu
        '
        Me.XFAdMenu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.XFAdMenu.Name = "XFAdMenu"
        Me.XFAdMenu.Size = New System.Drawing.Size(135, 22)
        Me.XFAdMenu.Text = "拡張子を追加"
        Me.XFAdMenu.ToolTipText = "拡張子全体を設定内で対象外にします。"
        '
        'XDAdmenu
        '
        Me.XDAdmenu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.XDAdmenu.Name = "XDAdmenu"
        Me.XDAdmenu.Size = New System.Drawing.Size(135, 22)
        Me.XDAdmenu.Text = "フォルダを追加"
        Me.XDAdmenu.ToolTipText = "上位フォルダを対象外に登録します。"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MLbl, Me.NextBtn, Me.BackBtn, Me.ToolStripSeparator1})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(621, 31)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'MLbl
        '
        Me.MLbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.MLbl.Margin = New System.Windows.Forms.Padding(50, 1, 0, 2)
        Me.MLbl.Name = "MLbl"
        Me.MLbl.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.MLbl.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.MLbl.Size = New System.Drawing.Size(20, 28)
        Me.MLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NextBtn
        '
        Me.NextBtn.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.NextBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NextBtn.Enabled = False
        Me.NextBtn.Image = My.Resources.Resources.Lg_nxt
        Me.NextBtn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.NextBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NextBtn.Margin = New System.Windows.Forms.Padding(0, 1, 10, 2)
        Me.NextBtn.Name = "NextBtn"
        Me.NextBtn.Size = New System.Drawing.Size(28, 28)
        Me.NextBtn.Text = "進む"
        Me.NextBtn.ToolTipText = "古いログへ"
        '
        'BackBtn
        '
        Me.BackBtn.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.BackBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BackBtn.Enabled = False
        Me.BackBtn.Image = My.Resources.Resources.Lg_Bak
        Me.BackBtn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BackBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BackBtn.Margin = New System.Windows.Forms.Padding(10, 1, 0, 2)
        Me.BackBtn.Name = "BackBtn"
        Me.BackBtn.Size = New System.Drawing.Size(28, 28)
        Me.BackBtn.Text = "戻る"
        Me.BackBtn.ToolTipText = "新しいログへ"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 31)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.DV)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.LpsLnk)
        Me.SplitContainer1.Panel2.Controls.Add(Me.LgSndLnk)
        Me.SplitContainer1.Panel2.Controls.Add(Me.HlpPbx)
        Me.SplitContainer1.Size = New System.Drawing.Size(621, 441)
        Me.SplitContainer1.SplitterDistance = 397
        Me.SplitContainer1.TabIndex = 1
        '
        'LpsLnk
        '
        Me.LpsLnk.AutoSize = True
        Me.LpsLnk.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LpsLnk.Location = New System.Drawing.Point(299, 13)
        Me.LpsLnk.Name = "LpsLnk"
        Me.LpsLnk.Size = New System.Drawing.Size(284, 18)
        Me.LpsLnk.TabIndex = 5
        Me.LpsLnk.TabStop = True
        Me.LpsLnk.Text = "（添付する設定やログファイルの保存場所を開く）"
        '
        'LgSndLnk
        '
        Me.LgSndLnk.AutoSize = True
        Me.LgSndLnk.LinkArea = New System.Windows.Forms.LinkArea(0, 26)
        Me.LgSndLnk.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LgSndLnk.Location = New System.Drawing.Point(74, 13)
        Me.LgSndLnk.Name = "LgSndLnk"
        Me.LgSndLnk.Size = New System.Drawing.Size(219, 18)
        Me.LgSndLnk.TabIndex = 4
        Me.LgSndLnk.TabStop = True
        Me.LgSndLnk.Text = "このログをEvlaRenに報告する"
        '
        'HlpPbx
        '
        Me.HlpPbx.Cursor = System.Windows.Forms.Cursors.Hand
        Me.HlpPbx.Image = My.Resources.Resources.Hlp
        Me.HlpPbx.Location = New System.Drawing.Point(12, 7)
        Me.HlpPbx.Name = "HlpPbx"
        Me.HlpPbx.Size = New System.Drawing.Size(30, 30)
        Me.HlpPbx.TabIndex = 3
        Me.HlpPbx.TabStop = False
        '
        'LogItmView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(621, 472)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "LogItmView"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "エラー詳細"
        CType(Me.DV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMStrp.ResumeLayout(False)
        Me.XMStrp.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.HlpPbx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents DV As System.Windows.Forms.DataGridView
    Private WithEvents CMStrp As System.Windows.Forms.ContextMenuStrip
    Private WithEvents CopyMenu As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Private WithEvents MLbl As System.Windows.Forms.ToolStripLabel
    Private WithEvents BackBtn As System.Windows.Forms.ToolStripButton
    Private WithEvents NextBtn As System.Windows.Forms.ToolStripButton
    Private WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents HlpPbx As System.Windows.Forms.PictureBox
    Friend WithEvents Title As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Value As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LgSndLnk As System.Windows.Forms.LinkLabel
    Friend WithEvents CMspltr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents XMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TVwMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BVwMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopySMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XMStrp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents XAdMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XFAdMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XDAdmenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LpsLnk As System.Windows.Forms.LinkLabel
End Class
