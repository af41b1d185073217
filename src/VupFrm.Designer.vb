<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VupFrm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VupFrm))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.tLbl = New System.Windows.Forms.Label
        Me.RpLbl = New System.Windows.Forms.Label
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.LV = New System.Windows.Forms.ListView
        Me.job = New System.Windows.Forms.ColumnHeader
        Me.st = New System.Windows.Forms.ColumnHeader
        Me.dt = New System.Windows.Forms.ColumnHeader
        Me.No = New System.Windows.Forms.ColumnHeader
        Me.Btn_Rst = New System.Windows.Forms.Button
        Me.LgLnk = New System.Windows.Forms.LinkLabel
        Me.Plbl = New System.Windows.Forms.Label
        Me.HlpPbx = New System.Windows.Forms.PictureBox
        Me.Pbr = New System.Windows.Forms.ProgressBar
        Me.ClsBtn = New System.Windows.Forms.Button
        Me.JobBtn = New System.Windows.Forms.Button
        Me.BW = New System.ComponentModel.BackgroundWorker
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.HlpPbx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.AutoScroll = True
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer3)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(584, 442)
        Me.SplitContainer1.SplitterDistance = 206
        Me.SplitContainer1.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer3.IsSplitterFixed = True
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.tLbl)
        Me.SplitContainer3.Panel1MinSize = 28
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.AutoScroll = True
        Me.SplitContainer3.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainer3.Panel2.Controls.Add(Me.RpLbl)
        Me.SplitContainer3.Size = New System.Drawing.Size(584, 206)
        Me.SplitContainer3.SplitterDistance = 30
        Me.SplitContainer3.TabIndex = 0
        Me.SplitContainer3.TabStop = False
        '
        'tLbl
        '
        Me.tLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tLbl.Location = New System.Drawing.Point(0, 0)
        Me.tLbl.Name = "tLbl"
        Me.tLbl.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.tLbl.Size = New System.Drawing.Size(584, 30)
        Me.tLbl.TabIndex = 0
        Me.tLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RpLbl
        '
        Me.RpLbl.AutoSize = True
        Me.RpLbl.Location = New System.Drawing.Point(0, 0)
        Me.RpLbl.MaximumSize = New System.Drawing.Size(560, 0)
        Me.RpLbl.Name = "RpLbl"
        Me.RpLbl.Padding = New System.Windows.Forms.Padding(15, 5, 5, 5)
        Me.RpLbl.Size = New System.Drawing.Size(20, 22)
        Me.RpLbl.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.LV)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.Btn_Rst)
        Me.SplitContainer2.Panel2.Controls.Add(Me.LgLnk)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Plbl)
        Me.SplitContainer2.Panel2.Controls.Add(Me.HlpPbx)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Pbr)
        Me.SplitContainer2.Panel2.Controls.Add(Me.ClsBtn)
        Me.SplitContainer2.Panel2.Controls.Add(Me.JobBtn)
        Me.SplitContainer2.Size = New System.Drawing.Size(584, 232)
        Me.SplitContainer2.SplitterDistance = 174
        Me.SplitContainer2.TabIndex = 0
        '
        'LV
        '
        Me.LV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.job, Me.st, Me.dt, Me.No})
        Me.LV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LV.Location = New System.Drawing.Point(0, 0)
        Me.LV.MultiSelect = False
        Me.LV.Name = "LV"
        Me.LV.ShowItemToolTips = True
        Me.LV.Size = New System.Drawing.Size(584, 174)
        Me.LV.TabIndex = 0
        Me.LV.UseCompatibleStateImageBehavior = False
        Me.LV.View = System.Windows.Forms.View.Details
        '
        'job
        '
        Me.job.DisplayIndex = 1
        Me.job.Text = "作業"
        Me.job.Width = 350
        '
        'st
        '
        Me.st.DisplayIndex = 2
        Me.st.Text = "結果"
        Me.st.Width = 40
        '
        'dt
        '
        Me.dt.DisplayIndex = 3
        Me.dt.Text = "日時"
        Me.dt.Width = 140
        '
        'No
        '
        Me.No.DisplayIndex = 0
        Me.No.Text = "No"
        Me.No.Width = 30
        '
        'Btn_Rst
        '
        Me.Btn_Rst.Enabled = False
        Me.Btn_Rst.Location = New System.Drawing.Point(57, 15)
        Me.Btn_Rst.Name = "Btn_Rst"
        Me.Btn_Rst.Size = New System.Drawing.Size(70, 30)
        Me.Btn_Rst.TabIndex = 10
        Me.Btn_Rst.Text = "初期化"
        Me.Btn_Rst.UseVisualStyleBackColor = True
        '
        'LgLnk
        '
        Me.LgLnk.AutoSize = True
        Me.LgLnk.Location = New System.Drawing.Point(149, 10)
        Me.LgLnk.Name = "LgLnk"
        Me.LgLnk.Size = New System.Drawing.Size(179, 12)
        Me.LgLnk.TabIndex = 9
        Me.LgLnk.TabStop = True
        Me.LgLnk.Text = "バージョンアップログファイルを確認する"
        Me.LgLnk.Visible = False
        '
        'Plbl
        '
        Me.Plbl.AutoEllipsis = True
        Me.Plbl.Location = New System.Drawing.Point(146, 12)
        Me.Plbl.Name = "Plbl"
        Me.Plbl.Size = New System.Drawing.Size(264, 17)
        Me.Plbl.TabIndex = 0
        '
        'HlpPbx
        '
        Me.HlpPbx.Cursor = System.Windows.Forms.Cursors.Hand
        Me.HlpPbx.Image = My.Resources.Resources.Hlp
        Me.HlpPbx.Location = New System.Drawing.Point(12, 15)
        Me.HlpPbx.Name = "HlpPbx"
        Me.HlpPbx.Size = New System.Drawing.Size(30, 30)
        Me.HlpPbx.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.HlpPbx.TabIndex = 8
        Me.HlpPbx.TabStop = False
        '
        'Pbr
        '
        Me.Pbr.Location = New System.Drawing.Point(145, 32)
        Me.Pbr.Name = "Pbr"
        Me.Pbr.Size = New System.Drawing.Size(266, 13)
        Me.Pbr.TabIndex = 1
        '
        'ClsBtn
        '
        Me.ClsBtn.Location = New System.Drawing.Point(502, 15)
        Me.ClsBtn.Name = "ClsBtn"
        Me.ClsBtn.Size = New System.Drawing.Size(70, 30)
        Me.ClsBtn.TabIndex = 1
        Me.ClsBtn.Text = "終了"
        Me.ClsBtn.UseVisualStyleBackColor = True
        '
        'JobBtn
        '
        Me.JobBtn.Location = New System.Drawing.Point(425, 15)
        Me.JobBtn.Name = "JobBtn"
        Me.JobBtn.Size = New System.Drawing.Size(70, 30)
        Me.JobBtn.TabIndex = 0
        Me.JobBtn.Text = "開始"
        Me.JobBtn.UseVisualStyleBackColor = True
        '
        'BW
        '
        Me.BW.WorkerReportsProgress = True
        Me.BW.WorkerSupportsCancellation = True
        '
        'VupFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(584, 442)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "VupFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "バージョンアップ処理"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.Panel2.PerformLayout()
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.HlpPbx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Private WithEvents LV As System.Windows.Forms.ListView
    Private WithEvents ClsBtn As System.Windows.Forms.Button
    Private WithEvents JobBtn As System.Windows.Forms.Button
    Private WithEvents Pbr As System.Windows.Forms.ProgressBar
    Private WithEvents Plbl As System.Windows.Forms.Label
    Private WithEvents HlpPbx As System.Windows.Forms.PictureBox
    Private WithEvents No As System.Windows.Forms.ColumnHeader
    Private WithEvents job As System.Windows.Forms.ColumnHeader
    Private WithEvents st As System.Windows.Forms.ColumnHeader
    Private WithEvents dt As System.Windows.Forms.ColumnHeader
    Private WithEvents BW As System.ComponentModel.BackgroundWorker
    Private WithEvents RpLbl As System.Windows.Forms.Label
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents tLbl As System.Windows.Forms.Label
    Friend WithEvents LgLnk As System.Windows.Forms.LinkLabel
    Private WithEvents Btn_Rst As System.Windows.Forms.Button
End Class
