Option Compare Text
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CFrom
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Private WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Private WithEvents SPCtnr As System.Windows.Forms.SplitContainer
    Private WithEvents VLbl As System.Windows.Forms.Label
    Private WithEvents OKBtn As System.Windows.Forms.Button
    Private WithEvents CANBtn As System.Windows.Forms.Button
    Private WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Private WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents TLbl As System.Windows.Forms.Label
    Private WithEvents CFtips As System.Windows.Forms.ToolTip
    Private WithEvents mlbl As System.Windows.Forms.Label
    Private WithEvents mpnl As System.Windows.Forms.Panel
    Private WithEvents mexLbl As System.Windows.Forms.Label
    Friend WithEvents HlpPbx As System.Windows.Forms.PictureBox
    Private WithEvents pbtn As System.Windows.Forms.PictureBox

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
    'メモ：以下のプロシージャは、Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.pbtn = New System.Windows.Forms.PictureBox()
        Me.mlbl = New System.Windows.Forms.Label()
        Me.TLbl = New System.Windows.Forms.Label()
        Me.SPCtnr = New System.Windows.Forms.SplitContainer()
        Me.mpnl = New System.Windows.Forms.Panel()
        Me.mexLbl = New System.Windows.Forms.Label()
        Me.HlpPbx = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.CANBtn = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.VLbl = New System.Windows.Forms.Label()
        Me.CFtips = New System.Windows.Forms.ToolTip(Me.components)
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.pbtn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SPCtnr.Panel1.SuspendLayout()
        Me.SPCtnr.Panel2.SuspendLayout()
        Me.SPCtnr.SuspendLayout()
        Me.mpnl.SuspendLayout()
        CType(Me.HlpPbx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.pbtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.mlbl)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TLbl)
        Me.SplitContainer1.Panel1.Padding = New System.Windows.Forms.Padding(5)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SPCtnr)
        Me.SplitContainer1.Size = New System.Drawing.Size(621, 472)
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 1
        Me.SplitContainer1.TabStop = False
        '
        'pbtn
        '
        Me.pbtn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbtn.Image = My.Resources.Resources.cls
        Me.pbtn.Location = New System.Drawing.Point(588, 12)
        Me.pbtn.Name = "pbtn"
        Me.pbtn.Size = New System.Drawing.Size(25, 25)
        Me.pbtn.TabIndex = 3
        Me.pbtn.TabStop = False
        Me.CFtips.SetToolTip(Me.pbtn, "メッセージ全文表示用ボタンです")
        Me.pbtn.Visible = False
        '
        'mlbl
        '
        Me.mlbl.Location = New System.Drawing.Point(145, 5)
        Me.mlbl.Name = "mlbl"
        Me.mlbl.Size = New System.Drawing.Size(435, 40)
        Me.mlbl.TabIndex = 2
        '
        'TLbl
        '
        Me.TLbl.AutoEllipsis = True
        Me.TLbl.BackColor = System.Drawing.Color.Transparent
        Me.TLbl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TLbl.ForeColor = System.Drawing.Color.White
        Me.TLbl.Image = My.Resources.Resources.CnfTitle_sh
        Me.TLbl.Location = New System.Drawing.Point(0, 0)
        Me.TLbl.Margin = New System.Windows.Forms.Padding(0)
        Me.TLbl.Name = "TLbl"
        Me.TLbl.Size = New System.Drawing.Size(142, 49)
        Me.TLbl.TabIndex = 1
        Me.TLbl.Text = "タスクトレイ"
        Me.TLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CFtips.SetToolTip(Me.TLbl, "現在開かれている設定の項目名が表示されます。")
        '
        'SPCtnr
        '
        Me.SPCtnr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SPCtnr.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SPCtnr.IsSplitterFixed = True
        Me.SPCtnr.Location = New System.Drawing.Point(0, 0)
        Me.SPCtnr.Margin = New System.Windows.Forms.Padding(0)
        Me.SPCtnr.Name = "SPCtnr"
        Me.SPCtnr.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SPCtnr.Panel1
        '
        Me.SPCtnr.Panel1.Controls.Add(Me.mpnl)
        '
        'SPCtnr.Panel2
        '
        Me.SPCtnr.Panel2.Controls.Add(Me.HlpPbx)
        Me.SPCtnr.Panel2.Controls.Add(Me.TableLayoutPanel1)
        Me.SPCtnr.Panel2.Controls.Add(Me.PictureBox1)
        Me.SPCtnr.Panel2.Controls.Add(Me.VLbl)
        Me.SPCtnr.Size = New System.Drawing.Size(621, 421)
        Me.SPCtnr.SplitterDistance = 371
        Me.SPCtnr.SplitterWidth = 3
        Me.SPCtnr.TabIndex = 1
        '
        'mpnl
        '
        Me.mpnl.AutoScroll = True
        Me.mpnl.Controls.Add(Me.mexLbl)
        Me.mpnl.Location = New System.Drawing.Point(144, 0)
        Me.mpnl.Name = "mpnl"
        Me.mpnl.Size = New System.Drawing.Size(477, 369)
        Me.mpnl.TabIndex = 0
        Me.CFtips.SetToolTip(Me.mpnl, "閉じる場合は右上の緑色の矢印をクリックしてください。")
        Me.mpnl.Visible = False
        '
        'mexLbl
        '
        Me.mexLbl.AutoSize = True
        Me.mexLbl.Location = New System.Drawing.Point(0, 0)
        Me.mexLbl.Margin = New System.Windows.Forms.Padding(0)
        Me.mexLbl.MaximumSize = New System.Drawing.Size(470, 900)
        Me.mexLbl.Name = "mexLbl"
        Me.mexLbl.Padding = New System.Windows.Forms.Padding(5)
        Me.mexLbl.Size = New System.Drawing.Size(48, 22)
        Me.mexLbl.TabIndex = 0
        Me.mexLbl.Text = "Label1"
        '
        'HlpPbx
        '
        Me.HlpPbx.Cursor = System.Windows.Forms.Cursors.Hand
        Me.HlpPbx.Image = My.Resources.Resources.Hlp
        Me.HlpPbx.Location = New System.Drawing.Point(6, 5)
        Me.HlpPbx.Name = "HlpPbx"
        Me.HlpPbx.Size = New System.Drawing.Size(30, 30)
        Me.HlpPbx.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.HlpPbx.TabIndex = 18
        Me.HlpPbx.TabStop = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OKBtn, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.CANBtn, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(422, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(187, 38)
        Me.TableLayoutPanel1.TabIndex = 17
        '
        'OKBtn
        '
        Me.OKBtn.Location = New System.Drawing.Point(3, 3)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(87, 32)
        Me.OKBtn.TabIndex = 2
        Me.OKBtn.Text = "OK"
        Me.CFtips.SetToolTip(Me.OKBtn, "設定を保存して終了します。")
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'CANBtn
        '
        Me.CANBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CANBtn.Location = New System.Drawing.Point(96, 3)
        Me.CANBtn.Name = "CANBtn"
        Me.CANBtn.Size = New System.Drawing.Size(87, 32)
        Me.CANBtn.TabIndex = 0
        Me.CANBtn.Text = "キャンセル"
        Me.CFtips.SetToolTip(Me.CANBtn, "設定の変更は反映されません。")
        Me.CANBtn.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.logo
        Me.PictureBox1.Location = New System.Drawing.Point(42, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 41)
        Me.PictureBox1.TabIndex = 16
        Me.PictureBox1.TabStop = False
        '
        'VLbl
        '
        Me.VLbl.AutoSize = True
        Me.VLbl.Location = New System.Drawing.Point(157, 17)
        Me.VLbl.Name = "VLbl"
        Me.VLbl.Size = New System.Drawing.Size(27, 12)
        Me.VLbl.TabIndex = 15
        Me.VLbl.Text = "ver. "
        Me.CFtips.SetToolTip(Me.VLbl, "BackTrunkのバージョン")
        '
        'CFrom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(621, 472)
        Me.Controls.Add(Me.SplitContainer1)
        Me.HelpButton = True
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "CFrom"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BackTrunk 設定"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.pbtn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SPCtnr.Panel1.ResumeLayout(False)
        Me.SPCtnr.Panel2.ResumeLayout(False)
        Me.SPCtnr.Panel2.PerformLayout()
        Me.SPCtnr.ResumeLayout(False)
        Me.mpnl.ResumeLayout(False)
        Me.mpnl.PerformLayout()
        CType(Me.HlpPbx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
