<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cnf5_TMenu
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
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.BQryCBx = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BLCBx = New System.Windows.Forms.CheckBox()
        Me.BRCBx = New System.Windows.Forms.CheckBox()
        Me.BSCBx = New System.Windows.Forms.CheckBox()
        Me.BZCBx = New System.Windows.Forms.CheckBox()
        Me.BMofCBx = New System.Windows.Forms.CheckBox()
        Me.MofCBx = New System.Windows.Forms.CheckBox()
        Me.BCBx = New System.Windows.Forms.CheckBox()
        Me.tips = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.BMofCBx)
        Me.GroupBox1.Controls.Add(Me.MofCBx)
        Me.GroupBox1.Controls.Add(Me.BCBx)
        Me.GroupBox1.Location = New System.Drawing.Point(40, 35)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(386, 318)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "追加表示するコマンド"
        Me.tips.SetToolTip(Me.GroupBox1, "通知領域のアイコンを右クリックした時に表示するメニューを制御します。")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.BQryCBx)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.BLCBx)
        Me.GroupBox2.Controls.Add(Me.BRCBx)
        Me.GroupBox2.Controls.Add(Me.BSCBx)
        Me.GroupBox2.Controls.Add(Me.BZCBx)
        Me.GroupBox2.Location = New System.Drawing.Point(44, 62)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(273, 172)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Windows の動作を伴うコマンド"
        '
        'BQryCBx
        '
        Me.BQryCBx.AutoSize = True
        Me.BQryCBx.Location = New System.Drawing.Point(23, 143)
        Me.BQryCBx.Name = "BQryCBx"
        Me.BQryCBx.Size = New System.Drawing.Size(231, 22)
        Me.BQryCBx.TabIndex = 15
        Me.BQryCBx.Text = "実行前に確認ウィンドウを表示する）"
        Me.tips.SetToolTip(Me.BQryCBx, "メニューからバックアップ開始を選択したときに" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "動作実行の確認ダイアログを表示します。")
        Me.BQryCBx.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 144)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(20, 18)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "（"
        '
        'BLCBx
        '
        Me.BLCBx.AutoSize = True
        Me.BLCBx.Location = New System.Drawing.Point(23, 80)
        Me.BLCBx.Name = "BLCBx"
        Me.BLCBx.Size = New System.Drawing.Size(159, 22)
        Me.BLCBx.TabIndex = 9
        Me.BLCBx.Text = "バックアップ後ログオフ"
        Me.tips.SetToolTip(Me.BLCBx, "手動バックアップの後にログオフするメニューを追加します。")
        Me.BLCBx.UseVisualStyleBackColor = True
        '
        'BRCBx
        '
        Me.BRCBx.AutoSize = True
        Me.BRCBx.Location = New System.Drawing.Point(23, 108)
        Me.BRCBx.Name = "BRCBx"
        Me.BRCBx.Size = New System.Drawing.Size(147, 22)
        Me.BRCBx.TabIndex = 8
        Me.BRCBx.Text = "バックアップ後再起動"
        Me.tips.SetToolTip(Me.BRCBx, "手動バックアップの後に再起動をするメニューを追加します。")
        Me.BRCBx.UseVisualStyleBackColor = True
        '
        'BSCBx
        '
        Me.BSCBx.AutoSize = True
        Me.BSCBx.Location = New System.Drawing.Point(23, 52)
        Me.BSCBx.Name = "BSCBx"
        Me.BSCBx.Size = New System.Drawing.Size(195, 22)
        Me.BSCBx.TabIndex = 7
        Me.BSCBx.Text = "バックアップ後シャットダウン"
        Me.tips.SetToolTip(Me.BSCBx, "手動バックアップの後にシャットダウンをするメニューを追加します。")
        Me.BSCBx.UseVisualStyleBackColor = True
        '
        'BZCBx
        '
        Me.BZCBx.AutoSize = True
        Me.BZCBx.Location = New System.Drawing.Point(23, 24)
        Me.BZCBx.Name = "BZCBx"
        Me.BZCBx.Size = New System.Drawing.Size(159, 22)
        Me.BZCBx.TabIndex = 6
        Me.BZCBx.Text = "バックアップ後スリープ"
        Me.tips.SetToolTip(Me.BZCBx, "手動バックアップの後にスリープをするメニューを追加します。")
        Me.BZCBx.UseVisualStyleBackColor = True
        '
        'BMofCBx
        '
        Me.BMofCBx.AutoSize = True
        Me.BMofCBx.Location = New System.Drawing.Point(44, 279)
        Me.BMofCBx.Name = "BMofCBx"
        Me.BMofCBx.Size = New System.Drawing.Size(133, 16)
        Me.BMofCBx.TabIndex = 11
        Me.BMofCBx.Text = "画面オフしてバックアップ"
        Me.tips.SetToolTip(Me.BMofCBx, "画面OFF　をした常態でバックアップを実行するメニューを追加します。")
        Me.BMofCBx.UseVisualStyleBackColor = True
        '
        'MofCBx
        '
        Me.MofCBx.AutoSize = True
        Me.MofCBx.Location = New System.Drawing.Point(44, 251)
        Me.MofCBx.Name = "MofCBx"
        Me.MofCBx.Size = New System.Drawing.Size(65, 16)
        Me.MofCBx.TabIndex = 10
        Me.MofCBx.Text = "画面オフ"
        Me.tips.SetToolTip(Me.MofCBx, "バックアップに関係なく、画面OFFするメニューを追加します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "即時に画面を省電力にできます。(退席時等に使用）")
        Me.MofCBx.UseVisualStyleBackColor = True
        '
        'BCBx
        '
        Me.BCBx.AutoSize = True
        Me.BCBx.Location = New System.Drawing.Point(44, 34)
        Me.BCBx.Name = "BCBx"
        Me.BCBx.Size = New System.Drawing.Size(98, 16)
        Me.BCBx.TabIndex = 5
        Me.BCBx.Text = "バックアップ開始"
        Me.tips.SetToolTip(Me.BCBx, "手動でバックアップを開始するメニューを追加します。")
        Me.BCBx.UseVisualStyleBackColor = True
        '
        'tips
        '
        Me.tips.AutomaticDelay = 400
        Me.tips.AutoPopDelay = 8000
        Me.tips.InitialDelay = 400
        Me.tips.ReshowDelay = 80
        '
        'Cnf5_TMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.GroupBox1)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "Cnf5_TMenu"
        Me.Size = New System.Drawing.Size(469, 369)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents tips As System.Windows.Forms.ToolTip
    Private WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BMofCBx As System.Windows.Forms.CheckBox
    Friend WithEvents MofCBx As System.Windows.Forms.CheckBox
    Friend WithEvents BLCBx As System.Windows.Forms.CheckBox
    Friend WithEvents BRCBx As System.Windows.Forms.CheckBox
    Friend WithEvents BSCBx As System.Windows.Forms.CheckBox
    Friend WithEvents BZCBx As System.Windows.Forms.CheckBox
    Friend WithEvents BCBx As System.Windows.Forms.CheckBox
    Friend WithEvents BQryCBx As System.Windows.Forms.CheckBox

End Class
