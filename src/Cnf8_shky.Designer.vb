<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cnf8_shky
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.tips = New System.Windows.Forms.ToolTip(Me.components)
        Me.SHEndLnk = New System.Windows.Forms.LinkLabel()
        Me.SHBuyLnk = New System.Windows.Forms.LinkLabel()
        Me.KyTBx = New System.Windows.Forms.TextBox()
        Me.SHVctrLnk = New System.Windows.Forms.LinkLabel()
        Me.LicGBx = New System.Windows.Forms.GroupBox()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.KyBtn = New System.Windows.Forms.Button()
        Me.LSBuyp = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TLbl = New System.Windows.Forms.Label()
        Me.shPnl = New System.Windows.Forms.Panel()
        Me.BuyGBx = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LicGBx.SuspendLayout()
        CType(Me.LSBuyp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.shPnl.SuspendLayout()
        Me.BuyGBx.SuspendLayout()
        Me.SuspendLayout()
        '
        'tips
        '
        Me.tips.AutomaticDelay = 400
        Me.tips.AutoPopDelay = 8000
        Me.tips.InitialDelay = 400
        Me.tips.ReshowDelay = 80
        '
        'SHEndLnk
        '
        Me.SHEndLnk.AutoSize = True
        Me.SHEndLnk.LinkColor = System.Drawing.Color.Black
        Me.SHEndLnk.Location = New System.Drawing.Point(46, 76)
        Me.SHEndLnk.Name = "SHEndLnk"
        Me.SHEndLnk.Size = New System.Drawing.Size(92, 18)
        Me.SHEndLnk.TabIndex = 17
        Me.SHEndLnk.TabStop = True
        Me.SHEndLnk.Text = "試用を中止する"
        Me.tips.SetToolTip(Me.SHEndLnk, "設定状況を確認後プログラムを終了します。")
        '
        'SHBuyLnk
        '
        Me.SHBuyLnk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SHBuyLnk.Location = New System.Drawing.Point(71, 30)
        Me.SHBuyLnk.Name = "SHBuyLnk"
        Me.SHBuyLnk.Size = New System.Drawing.Size(155, 42)
        Me.SHBuyLnk.TabIndex = 13
        Me.SHBuyLnk.TabStop = True
        Me.SHBuyLnk.Text = "サンプルショップで" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "購入する(カードのみ)"
        Me.tips.SetToolTip(Me.SHBuyLnk, "カード決済でライセンス購入ができます。")
        '
        'KyTBx
        '
        Me.KyTBx.Location = New System.Drawing.Point(30, 29)
        Me.KyTBx.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.KyTBx.Name = "KyTBx"
        Me.KyTBx.Size = New System.Drawing.Size(281, 25)
        Me.KyTBx.TabIndex = 12
        Me.tips.SetToolTip(Me.KyTBx, "取得したライセンスファイルを指定してください。")
        '
        'SHVctrLnk
        '
        Me.SHVctrLnk.AutoSize = True
        Me.SHVctrLnk.Location = New System.Drawing.Point(252, 30)
        Me.SHVctrLnk.Name = "SHVctrLnk"
        Me.SHVctrLnk.Size = New System.Drawing.Size(116, 18)
        Me.SHVctrLnk.TabIndex = 18
        Me.SHVctrLnk.TabStop = True
        Me.SHVctrLnk.Text = "ベクターで購入する"
        Me.tips.SetToolTip(Me.SHVctrLnk, "ベクターシェアレジをご利用の方はこちらから購入できます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "（カード以外の決済が可" & _
                "能です）")
        Me.SHVctrLnk.Visible = False
        '
        'LicGBx
        '
        Me.LicGBx.Controls.Add(Me.OKBtn)
        Me.LicGBx.Controls.Add(Me.KyBtn)
        Me.LicGBx.Controls.Add(Me.SHEndLnk)
        Me.LicGBx.Controls.Add(Me.KyTBx)
        Me.LicGBx.Location = New System.Drawing.Point(0, 130)
        Me.LicGBx.Name = "LicGBx"
        Me.LicGBx.Size = New System.Drawing.Size(398, 115)
        Me.LicGBx.TabIndex = 19
        Me.LicGBx.TabStop = False
        Me.LicGBx.Text = "2. ライセンスの登録（*.ky ファイル）"
        Me.tips.SetToolTip(Me.LicGBx, "ご購入頂いたキーファイルを登録します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ドラッグ＆ドロップでも登録できます。")
        '
        'OKBtn
        '
        Me.OKBtn.Location = New System.Drawing.Point(317, 72)
        Me.OKBtn.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(51, 26)
        Me.OKBtn.TabIndex = 15
        Me.OKBtn.Text = "反映"
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'KyBtn
        '
        Me.KyBtn.Location = New System.Drawing.Point(317, 28)
        Me.KyBtn.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.KyBtn.Name = "KyBtn"
        Me.KyBtn.Size = New System.Drawing.Size(51, 26)
        Me.KyBtn.TabIndex = 10
        Me.KyBtn.Text = "参照"
        Me.KyBtn.UseVisualStyleBackColor = True
        '
        'LSBuyp
        '
        Me.LSBuyp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LSBuyp.Image = My.Resources.Resources.Favicon
        Me.LSBuyp.Location = New System.Drawing.Point(399, 304)
        Me.LSBuyp.Name = "LSBuyp"
        Me.LSBuyp.Size = New System.Drawing.Size(42, 42)
        Me.LSBuyp.TabIndex = 18
        Me.LSBuyp.TabStop = False
        Me.tips.SetToolTip(Me.LSBuyp, "追加購入はこちらから")
        '
        'PictureBox1
        '
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox1.Image = My.Resources.Resources.Favicon
        Me.PictureBox1.Location = New System.Drawing.Point(27, 28)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(42, 42)
        Me.PictureBox1.TabIndex = 20
        Me.PictureBox1.TabStop = False
        Me.tips.SetToolTip(Me.PictureBox1, "カード決済でライセンス購入ができます。")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TLbl)
        Me.GroupBox1.Location = New System.Drawing.Point(121, 20)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(310, 80)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "登録状況"
        '
        'TLbl
        '
        Me.TLbl.Location = New System.Drawing.Point(21, 27)
        Me.TLbl.Name = "TLbl"
        Me.TLbl.Size = New System.Drawing.Size(265, 39)
        Me.TLbl.TabIndex = 0
        '
        'shPnl
        '
        Me.shPnl.Controls.Add(Me.BuyGBx)
        Me.shPnl.Controls.Add(Me.LicGBx)
        Me.shPnl.Location = New System.Drawing.Point(33, 107)
        Me.shPnl.Name = "shPnl"
        Me.shPnl.Size = New System.Drawing.Size(400, 248)
        Me.shPnl.TabIndex = 19
        '
        'BuyGBx
        '
        Me.BuyGBx.Controls.Add(Me.PictureBox1)
        Me.BuyGBx.Controls.Add(Me.Label1)
        Me.BuyGBx.Controls.Add(Me.SHVctrLnk)
        Me.BuyGBx.Controls.Add(Me.SHBuyLnk)
        Me.BuyGBx.Location = New System.Drawing.Point(0, 6)
        Me.BuyGBx.Name = "BuyGBx"
        Me.BuyGBx.Size = New System.Drawing.Size(398, 113)
        Me.BuyGBx.TabIndex = 20
        Me.BuyGBx.TabStop = False
        Me.BuyGBx.Text = "1. ライセンスの購入"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.DarkRed
        Me.Label1.Location = New System.Drawing.Point(27, 83)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(284, 18)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "＊キーファイル購入後、登録すると利用できます。"
        '
        'Cnf8_shky
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.LSBuyp)
        Me.Controls.Add(Me.shPnl)
        Me.Controls.Add(Me.GroupBox1)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "Cnf8_shky"
        Me.Size = New System.Drawing.Size(469, 369)
        Me.LicGBx.ResumeLayout(False)
        Me.LicGBx.PerformLayout()
        CType(Me.LSBuyp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.shPnl.ResumeLayout(False)
        Me.BuyGBx.ResumeLayout(False)
        Me.BuyGBx.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents tips As System.Windows.Forms.ToolTip
    Friend WithEvents SHEndLnk As System.Windows.Forms.LinkLabel
    Friend WithEvents OKBtn As System.Windows.Forms.Button
    Friend WithEvents SHBuyLnk As System.Windows.Forms.LinkLabel
    Friend WithEvents KyTBx As System.Windows.Forms.TextBox
    Friend WithEvents KyBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TLbl As System.Windows.Forms.Label
    Friend WithEvents SHVctrLnk As System.Windows.Forms.LinkLabel
    Friend WithEvents shPnl As System.Windows.Forms.Panel
    Friend WithEvents LicGBx As System.Windows.Forms.GroupBox
    Friend WithEvents BuyGBx As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LSBuyp As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

End Class
