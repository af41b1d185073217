<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cnf6_DCMenu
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rb_SK = New System.Windows.Forms.RadioButton()
        Me.rb_FIN = New System.Windows.Forms.RadioButton()
        Me.rb_MOFF_BU = New System.Windows.Forms.RadioButton()
        Me.rb_MOFF = New System.Windows.Forms.RadioButton()
        Me.rb_AB = New System.Windows.Forms.RadioButton()
        Me.rb_ELOG = New System.Windows.Forms.RadioButton()
        Me.rb_HELP = New System.Windows.Forms.RadioButton()
        Me.rb_INFO = New System.Windows.Forms.RadioButton()
        Me.rb_BExp = New System.Windows.Forms.RadioButton()
        Me.rb_DLFr = New System.Windows.Forms.RadioButton()
        Me.rb_CONF = New System.Windows.Forms.RadioButton()
        Me.rb_Back_LO = New System.Windows.Forms.RadioButton()
        Me.rb_Back_RB = New System.Windows.Forms.RadioButton()
        Me.rb_Back_SD = New System.Windows.Forms.RadioButton()
        Me.rb_Back_SL = New System.Windows.Forms.RadioButton()
        Me.rb_Buck = New System.Windows.Forms.RadioButton()
        Me.tips = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rb_SK)
        Me.GroupBox1.Controls.Add(Me.rb_FIN)
        Me.GroupBox1.Controls.Add(Me.rb_MOFF_BU)
        Me.GroupBox1.Controls.Add(Me.rb_MOFF)
        Me.GroupBox1.Controls.Add(Me.rb_AB)
        Me.GroupBox1.Controls.Add(Me.rb_ELOG)
        Me.GroupBox1.Controls.Add(Me.rb_HELP)
        Me.GroupBox1.Controls.Add(Me.rb_INFO)
        Me.GroupBox1.Controls.Add(Me.rb_BExp)
        Me.GroupBox1.Controls.Add(Me.rb_DLFr)
        Me.GroupBox1.Controls.Add(Me.rb_CONF)
        Me.GroupBox1.Controls.Add(Me.rb_Back_LO)
        Me.GroupBox1.Controls.Add(Me.rb_Back_RB)
        Me.GroupBox1.Controls.Add(Me.rb_Back_SD)
        Me.GroupBox1.Controls.Add(Me.rb_Back_SL)
        Me.GroupBox1.Controls.Add(Me.rb_Buck)
        Me.GroupBox1.Location = New System.Drawing.Point(23, 38)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(423, 288)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "ダブルクリックで起動するコマンド"
        Me.tips.SetToolTip(Me.GroupBox1, "通知領域のアイコンをダブルクリックした時に実行する動作を選択します。")
        '
        'rb_SK
        '
        Me.rb_SK.AutoSize = True
        Me.rb_SK.Location = New System.Drawing.Point(226, 90)
        Me.rb_SK.Name = "rb_SK"
        Me.rb_SK.Size = New System.Drawing.Size(98, 22)
        Me.rb_SK.TabIndex = 15
        Me.rb_SK.TabStop = True
        Me.rb_SK.Text = "世代管理確認"
        Me.tips.SetToolTip(Me.rb_SK, "ダブルクリックで世代管理確認画面を開きます")
        Me.rb_SK.UseVisualStyleBackColor = True
        '
        'rb_FIN
        '
        Me.rb_FIN.AutoSize = True
        Me.rb_FIN.Location = New System.Drawing.Point(226, 247)
        Me.rb_FIN.Name = "rb_FIN"
        Me.rb_FIN.Size = New System.Drawing.Size(50, 22)
        Me.rb_FIN.TabIndex = 14
        Me.rb_FIN.TabStop = True
        Me.rb_FIN.Text = "終了"
        Me.tips.SetToolTip(Me.rb_FIN, "ダブルクリックでBackTrunkを終了します")
        Me.rb_FIN.UseVisualStyleBackColor = True
        '
        'rb_MOFF_BU
        '
        Me.rb_MOFF_BU.AutoSize = True
        Me.rb_MOFF_BU.Location = New System.Drawing.Point(16, 219)
        Me.rb_MOFF_BU.Name = "rb_MOFF_BU"
        Me.rb_MOFF_BU.Size = New System.Drawing.Size(170, 22)
        Me.rb_MOFF_BU.TabIndex = 6
        Me.rb_MOFF_BU.TabStop = True
        Me.rb_MOFF_BU.Text = "画面オフしてバックアップ"
        Me.tips.SetToolTip(Me.rb_MOFF_BU, "ダブルクリックで画面オフしてバックアップを実行します")
        Me.rb_MOFF_BU.UseVisualStyleBackColor = True
        '
        'rb_MOFF
        '
        Me.rb_MOFF.AutoSize = True
        Me.rb_MOFF.Location = New System.Drawing.Point(17, 191)
        Me.rb_MOFF.Name = "rb_MOFF"
        Me.rb_MOFF.Size = New System.Drawing.Size(74, 22)
        Me.rb_MOFF.TabIndex = 5
        Me.rb_MOFF.TabStop = True
        Me.rb_MOFF.Text = "画面オフ"
        Me.tips.SetToolTip(Me.rb_MOFF, "ダブルクリックで画面オフを実行します")
        Me.rb_MOFF.UseVisualStyleBackColor = True
        '
        'rb_AB
        '
        Me.rb_AB.AutoSize = True
        Me.rb_AB.Location = New System.Drawing.Point(226, 118)
        Me.rb_AB.Name = "rb_AB"
        Me.rb_AB.Size = New System.Drawing.Size(146, 22)
        Me.rb_AB.TabIndex = 10
        Me.rb_AB.TabStop = True
        Me.rb_AB.Text = "自動バックアップ制御"
        Me.tips.SetToolTip(Me.rb_AB, "ダブルクリックで自動バックアップの開始・停止をします。")
        Me.rb_AB.UseVisualStyleBackColor = True
        '
        'rb_ELOG
        '
        Me.rb_ELOG.AutoSize = True
        Me.rb_ELOG.Location = New System.Drawing.Point(18, 247)
        Me.rb_ELOG.Name = "rb_ELOG"
        Me.rb_ELOG.Size = New System.Drawing.Size(110, 22)
        Me.rb_ELOG.TabIndex = 8
        Me.rb_ELOG.TabStop = True
        Me.rb_ELOG.Text = "ログを確認する"
        Me.tips.SetToolTip(Me.rb_ELOG, "ダブルクリックでエラーログ確認画面を開きます")
        Me.rb_ELOG.UseVisualStyleBackColor = True
        '
        'rb_HELP
        '
        Me.rb_HELP.AutoSize = True
        Me.rb_HELP.Location = New System.Drawing.Point(226, 219)
        Me.rb_HELP.Name = "rb_HELP"
        Me.rb_HELP.Size = New System.Drawing.Size(62, 22)
        Me.rb_HELP.TabIndex = 13
        Me.rb_HELP.TabStop = True
        Me.rb_HELP.Text = "ヘルプ"
        Me.tips.SetToolTip(Me.rb_HELP, "ダブルクリックでヘルプを表示します")
        Me.rb_HELP.UseVisualStyleBackColor = True
        '
        'rb_INFO
        '
        Me.rb_INFO.AutoSize = True
        Me.rb_INFO.Location = New System.Drawing.Point(226, 163)
        Me.rb_INFO.Name = "rb_INFO"
        Me.rb_INFO.Size = New System.Drawing.Size(74, 22)
        Me.rb_INFO.TabIndex = 11
        Me.rb_INFO.TabStop = True
        Me.rb_INFO.Text = "処理状況"
        Me.tips.SetToolTip(Me.rb_INFO, "ダブルクリックで処理状況を表示します")
        Me.rb_INFO.UseVisualStyleBackColor = True
        '
        'rb_BExp
        '
        Me.rb_BExp.AutoSize = True
        Me.rb_BExp.Location = New System.Drawing.Point(226, 34)
        Me.rb_BExp.Name = "rb_BExp"
        Me.rb_BExp.Size = New System.Drawing.Size(182, 22)
        Me.rb_BExp.TabIndex = 7
        Me.rb_BExp.TabStop = True
        Me.rb_BExp.Text = "バックアップフォルダを開く"
        Me.tips.SetToolTip(Me.rb_BExp, "ダブルクリックでバックアップフォルダを開きます")
        Me.rb_BExp.UseVisualStyleBackColor = True
        '
        'rb_DLFr
        '
        Me.rb_DLFr.AutoSize = True
        Me.rb_DLFr.Location = New System.Drawing.Point(226, 62)
        Me.rb_DLFr.Name = "rb_DLFr"
        Me.rb_DLFr.Size = New System.Drawing.Size(122, 22)
        Me.rb_DLFr.TabIndex = 9
        Me.rb_DLFr.TabStop = True
        Me.rb_DLFr.Text = "削除ファイル確認"
        Me.tips.SetToolTip(Me.rb_DLFr, "ダブルクリックで削除ファイル確認画面を開きます")
        Me.rb_DLFr.UseVisualStyleBackColor = True
        '
        'rb_CONF
        '
        Me.rb_CONF.AutoSize = True
        Me.rb_CONF.Location = New System.Drawing.Point(226, 191)
        Me.rb_CONF.Name = "rb_CONF"
        Me.rb_CONF.Size = New System.Drawing.Size(50, 22)
        Me.rb_CONF.TabIndex = 12
        Me.rb_CONF.TabStop = True
        Me.rb_CONF.Text = "設定"
        Me.tips.SetToolTip(Me.rb_CONF, "ダブルクリックで設定画面を開きます")
        Me.rb_CONF.UseVisualStyleBackColor = True
        '
        'rb_Back_LO
        '
        Me.rb_Back_LO.AutoSize = True
        Me.rb_Back_LO.Location = New System.Drawing.Point(18, 118)
        Me.rb_Back_LO.Name = "rb_Back_LO"
        Me.rb_Back_LO.Size = New System.Drawing.Size(158, 22)
        Me.rb_Back_LO.TabIndex = 4
        Me.rb_Back_LO.TabStop = True
        Me.rb_Back_LO.Text = "バックアップ後ログオフ"
        Me.tips.SetToolTip(Me.rb_Back_LO, "ダブルクリックでバックアップ後ログオフを実行します")
        Me.rb_Back_LO.UseVisualStyleBackColor = True
        '
        'rb_Back_RB
        '
        Me.rb_Back_RB.AutoSize = True
        Me.rb_Back_RB.Location = New System.Drawing.Point(16, 146)
        Me.rb_Back_RB.Name = "rb_Back_RB"
        Me.rb_Back_RB.Size = New System.Drawing.Size(146, 22)
        Me.rb_Back_RB.TabIndex = 3
        Me.rb_Back_RB.TabStop = True
        Me.rb_Back_RB.Text = "バックアップ後再起動"
        Me.tips.SetToolTip(Me.rb_Back_RB, "ダブルクリックでバックアップ後再起動を実行します")
        Me.rb_Back_RB.UseVisualStyleBackColor = True
        '
        'rb_Back_SD
        '
        Me.rb_Back_SD.AutoSize = True
        Me.rb_Back_SD.Location = New System.Drawing.Point(18, 90)
        Me.rb_Back_SD.Name = "rb_Back_SD"
        Me.rb_Back_SD.Size = New System.Drawing.Size(194, 22)
        Me.rb_Back_SD.TabIndex = 2
        Me.rb_Back_SD.TabStop = True
        Me.rb_Back_SD.Text = "バックアップ後シャットダウン"
        Me.tips.SetToolTip(Me.rb_Back_SD, "ダブルクリックでバックアップ後シャットダウンを実行します")
        Me.rb_Back_SD.UseVisualStyleBackColor = True
        '
        'rb_Back_SL
        '
        Me.rb_Back_SL.AutoSize = True
        Me.rb_Back_SL.Location = New System.Drawing.Point(18, 62)
        Me.rb_Back_SL.Name = "rb_Back_SL"
        Me.rb_Back_SL.Size = New System.Drawing.Size(158, 22)
        Me.rb_Back_SL.TabIndex = 1
        Me.rb_Back_SL.TabStop = True
        Me.rb_Back_SL.Text = "バックアップ後スリープ"
        Me.tips.SetToolTip(Me.rb_Back_SL, "ダブルクリックでバックアップ後スリープを実行します。")
        Me.rb_Back_SL.UseVisualStyleBackColor = True
        '
        'rb_Buck
        '
        Me.rb_Buck.AutoSize = True
        Me.rb_Buck.Location = New System.Drawing.Point(18, 34)
        Me.rb_Buck.Name = "rb_Buck"
        Me.rb_Buck.Size = New System.Drawing.Size(122, 22)
        Me.rb_Buck.TabIndex = 0
        Me.rb_Buck.TabStop = True
        Me.rb_Buck.Text = "バックアップ開始"
        Me.tips.SetToolTip(Me.rb_Buck, "ダブルクリックでバックアップを開始します。")
        Me.rb_Buck.UseVisualStyleBackColor = True
        '
        'tips
        '
        Me.tips.AutomaticDelay = 400
        Me.tips.AutoPopDelay = 8000
        Me.tips.InitialDelay = 400
        Me.tips.ReshowDelay = 80
        '
        'Cnf6_DCMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.GroupBox1)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "Cnf6_DCMenu"
        Me.Size = New System.Drawing.Size(469, 369)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rb_ELOG As System.Windows.Forms.RadioButton
    Friend WithEvents rb_HELP As System.Windows.Forms.RadioButton
    Friend WithEvents rb_INFO As System.Windows.Forms.RadioButton
    Friend WithEvents rb_BExp As System.Windows.Forms.RadioButton
    Friend WithEvents rb_DLFr As System.Windows.Forms.RadioButton
    Friend WithEvents rb_CONF As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Back_LO As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Back_RB As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Back_SD As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Back_SL As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Buck As System.Windows.Forms.RadioButton
    Friend WithEvents rb_FIN As System.Windows.Forms.RadioButton
    Friend WithEvents rb_MOFF_BU As System.Windows.Forms.RadioButton
    Friend WithEvents rb_MOFF As System.Windows.Forms.RadioButton
    Friend WithEvents rb_AB As System.Windows.Forms.RadioButton
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents tips As System.Windows.Forms.ToolTip
    Friend WithEvents rb_SK As System.Windows.Forms.RadioButton

End Class
