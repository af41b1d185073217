<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SKFrm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                icns.Dispose()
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
        Me.components = New System.ComponentModel.Container
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.clbl = New System.Windows.Forms.Label
        Me.sfCBx = New System.Windows.Forms.ComboBox
        Me.FindBtn = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Flbl = New System.Windows.Forms.Label
        Me.Mlbl = New System.Windows.Forms.Label
        Me.FltrTBx = New System.Windows.Forms.TextBox
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.TV = New System.Windows.Forms.TreeView
        Me.LV = New System.Windows.Forms.ListView
        Me.Fname = New System.Windows.Forms.ColumnHeader
        Me.SK = New System.Windows.Forms.ColumnHeader
        Me.LWdt = New System.Windows.Forms.ColumnHeader
        Me.sz = New System.Windows.Forms.ColumnHeader
        Me.LVMS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RnMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.RCMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.MvMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.DelMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.HlpPbx = New System.Windows.Forms.PictureBox
        Me.pbr = New System.Windows.Forms.ProgressBar
        Me.Button2 = New System.Windows.Forms.Button
        Me.tips = New System.Windows.Forms.ToolTip(Me.components)
        Me.Fbgw = New System.ComponentModel.BackgroundWorker
        Me.TVMS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSRCMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.TMvMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.TDlMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.LVMS.SuspendLayout()
        CType(Me.HlpPbx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TVMS.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.clbl)
        Me.SplitContainer1.Panel1.Controls.Add(Me.sfCBx)
        Me.SplitContainer1.Panel1.Controls.Add(Me.FindBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Flbl)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Mlbl)
        Me.SplitContainer1.Panel1.Controls.Add(Me.FltrTBx)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(621, 472)
        Me.SplitContainer1.SplitterDistance = 100
        Me.SplitContainer1.TabIndex = 0
        '
        'clbl
        '
        Me.clbl.Location = New System.Drawing.Point(66, 71)
        Me.clbl.Name = "clbl"
        Me.clbl.Size = New System.Drawing.Size(200, 23)
        Me.clbl.TabIndex = 6
        '
        'sfCBx
        '
        Me.sfCBx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.sfCBx.FormattingEnabled = True
        Me.sfCBx.Location = New System.Drawing.Point(69, 43)
        Me.sfCBx.Name = "sfCBx"
        Me.sfCBx.Size = New System.Drawing.Size(191, 26)
        Me.sfCBx.TabIndex = 5
        Me.tips.SetToolTip(Me.sfCBx, "選択を取り消す場合はマウスでクリックしてから「Delete」を押してください。")
        '
        'FindBtn
        '
        Me.FindBtn.Location = New System.Drawing.Point(551, 43)
        Me.FindBtn.Name = "FindBtn"
        Me.FindBtn.Size = New System.Drawing.Size(42, 26)
        Me.FindBtn.TabIndex = 4
        Me.FindBtn.Text = "検索"
        Me.tips.SetToolTip(Me.FindBtn, "検索を開始します。検索中は「中止」ボタンになります。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "検索結果の確認が終わったら「解除」をクリックしてください。")
        Me.FindBtn.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 18)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "保存対象"
        '
        'Flbl
        '
        Me.Flbl.AutoEllipsis = True
        Me.Flbl.Location = New System.Drawing.Point(319, 71)
        Me.Flbl.Name = "Flbl"
        Me.Flbl.Size = New System.Drawing.Size(232, 23)
        Me.Flbl.TabIndex = 2
        '
        'Mlbl
        '
        Me.Mlbl.Dock = System.Windows.Forms.DockStyle.Top
        Me.Mlbl.Location = New System.Drawing.Point(0, 0)
        Me.Mlbl.Name = "Mlbl"
        Me.Mlbl.Padding = New System.Windows.Forms.Padding(5, 3, 0, 0)
        Me.Mlbl.Size = New System.Drawing.Size(621, 40)
        Me.Mlbl.TabIndex = 1
        Me.Mlbl.Text = "Label1"
        '
        'FltrTBx
        '
        Me.FltrTBx.Location = New System.Drawing.Point(322, 43)
        Me.FltrTBx.Name = "FltrTBx"
        Me.FltrTBx.Size = New System.Drawing.Size(223, 25)
        Me.FltrTBx.TabIndex = 0
        Me.tips.SetToolTip(Me.FltrTBx, "ここに検索したい条件を入力し、右のクリックで検索を開始します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "（条件は＊を含む形で入力してください）")
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer3)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.HlpPbx)
        Me.SplitContainer2.Panel2.Controls.Add(Me.pbr)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Button2)
        Me.SplitContainer2.Size = New System.Drawing.Size(621, 368)
        Me.SplitContainer2.SplitterDistance = 316
        Me.SplitContainer2.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.TV)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.LV)
        Me.SplitContainer3.Size = New System.Drawing.Size(621, 316)
        Me.SplitContainer3.SplitterDistance = 177
        Me.SplitContainer3.TabIndex = 0
        '
        'TV
        '
        Me.TV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TV.HideSelection = False
        Me.TV.Location = New System.Drawing.Point(0, 0)
        Me.TV.Name = "TV"
        Me.TV.Size = New System.Drawing.Size(177, 316)
        Me.TV.TabIndex = 0
        Me.tips.SetToolTip(Me.TV, "保存対象で選択された対象が表示されます。")
        '
        'LV
        '
        Me.LV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Fname, Me.SK, Me.LWdt, Me.sz})
        Me.LV.ContextMenuStrip = Me.LVMS
        Me.LV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LV.FullRowSelect = True
        Me.LV.Location = New System.Drawing.Point(0, 0)
        Me.LV.Name = "LV"
        Me.LV.Size = New System.Drawing.Size(440, 316)
        Me.LV.TabIndex = 0
        Me.tips.SetToolTip(Me.LV, "リストを右クリックすると「起動・復元」が選択できます。")
        Me.LV.UseCompatibleStateImageBehavior = False
        Me.LV.View = System.Windows.Forms.View.Details
        '
        'Fname
        '
        Me.Fname.Text = "名前"
        Me.Fname.Width = 185
        '
        'SK
        '
        Me.SK.Text = "世代"
        Me.SK.Width = 40
        '
        'LWdt
        '
        Me.LWdt.Text = "更新日時"
        Me.LWdt.Width = 139
        '
        'sz
        '
        Me.sz.Text = "サイズ"
        '
        'LVMS
        '
        Me.LVMS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RnMenu, Me.RCMenu, Me.MvMenu, Me.ToolStripSeparator1, Me.DelMenu})
        Me.LVMS.Name = "LVMStrp"
        Me.LVMS.Size = New System.Drawing.Size(161, 120)
        '
        'RnMenu
        '
        Me.RnMenu.Name = "RnMenu"
        Me.RnMenu.Size = New System.Drawing.Size(160, 22)
        Me.RnMenu.Text = "起動"
        '
        'RCMenu
        '
        Me.RCMenu.Name = "RCMenu"
        Me.RCMenu.Size = New System.Drawing.Size(160, 22)
        Me.RCMenu.Text = "復元"
        '
        'MvMenu
        '
        Me.MvMenu.Name = "MvMenu"
        Me.MvMenu.Size = New System.Drawing.Size(160, 22)
        Me.MvMenu.Text = "この場所へ行く"
        Me.MvMenu.ToolTipText = "保存先に移動します。"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(157, 6)
        '
        'DelMenu
        '
        Me.DelMenu.Name = "DelMenu"
        Me.DelMenu.Size = New System.Drawing.Size(160, 22)
        Me.DelMenu.Text = "削除"
        '
        'HlpPbx
        '
        Me.HlpPbx.Cursor = System.Windows.Forms.Cursors.Hand
        Me.HlpPbx.Image = My.Resources.Resources.Hlp
        Me.HlpPbx.Location = New System.Drawing.Point(12, 10)
        Me.HlpPbx.Name = "HlpPbx"
        Me.HlpPbx.Size = New System.Drawing.Size(30, 30)
        Me.HlpPbx.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.HlpPbx.TabIndex = 2
        Me.HlpPbx.TabStop = False
        Me.tips.SetToolTip(Me.HlpPbx, "ヘルプを起動します。")
        '
        'pbr
        '
        Me.pbr.Location = New System.Drawing.Point(343, 10)
        Me.pbr.Name = "pbr"
        Me.pbr.Size = New System.Drawing.Size(181, 12)
        Me.pbr.TabIndex = 1
        Me.pbr.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(530, 10)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(56, 26)
        Me.Button2.TabIndex = 0
        Me.Button2.Text = "閉じる"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'tips
        '
        Me.tips.AutomaticDelay = 400
        Me.tips.AutoPopDelay = 8000
        Me.tips.InitialDelay = 400
        Me.tips.ReshowDelay = 80
        '
        'Fbgw
        '
        Me.Fbgw.WorkerReportsProgress = True
        Me.Fbgw.WorkerSupportsCancellation = True
        '
        'TVMS
        '
        Me.TVMS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSRCMenu, Me.TMvMenu, Me.ToolStripSeparator2, Me.TDlMenu})
        Me.TVMS.Name = "TVMS"
        Me.TVMS.Size = New System.Drawing.Size(161, 98)
        '
        'TSRCMenu
        '
        Me.TSRCMenu.Name = "TSRCMenu"
        Me.TSRCMenu.Size = New System.Drawing.Size(160, 22)
        Me.TSRCMenu.Text = "復元"
        '
        'TMvMenu
        '
        Me.TMvMenu.Name = "TMvMenu"
        Me.TMvMenu.Size = New System.Drawing.Size(160, 22)
        Me.TMvMenu.Text = "この場所に行く"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(157, 6)
        '
        'TDlMenu
        '
        Me.TDlMenu.Name = "TDlMenu"
        Me.TDlMenu.Size = New System.Drawing.Size(160, 22)
        Me.TDlMenu.Text = "削除"
        '
        'SKFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(621, 472)
        Me.Controls.Add(Me.SplitContainer1)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "SKFrm"
        Me.Text = "世代確認"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.ResumeLayout(False)
        Me.LVMS.ResumeLayout(False)
        CType(Me.HlpPbx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TVMS.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents sfCBx As System.Windows.Forms.ComboBox
    Friend WithEvents FindBtn As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Flbl As System.Windows.Forms.Label
    Friend WithEvents Mlbl As System.Windows.Forms.Label
    Friend WithEvents FltrTBx As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents TV As System.Windows.Forms.TreeView
    Friend WithEvents LV As System.Windows.Forms.ListView
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents tips As System.Windows.Forms.ToolTip
    Friend WithEvents Fname As System.Windows.Forms.ColumnHeader
    Friend WithEvents LWdt As System.Windows.Forms.ColumnHeader
    Friend WithEvents LVMS As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RnMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RCMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sz As System.Windows.Forms.ColumnHeader
    Private WithEvents Fbgw As System.ComponentModel.BackgroundWorker
    Friend WithEvents pbr As System.Windows.Forms.ProgressBar
    Friend WithEvents clbl As System.Windows.Forms.Label
    Friend WithEvents DelMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TVMS As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TDlMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HlpPbx As System.Windows.Forms.PictureBox
    Friend WithEvents SK As System.Windows.Forms.ColumnHeader
    Friend WithEvents TSRCMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MvMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TMvMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
End Class
