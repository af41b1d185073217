<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cnf1_Bup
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.DDCBx = New System.Windows.Forms.CheckBox
        Me.EFCCBx = New System.Windows.Forms.CheckBox
        Me.tips = New System.Windows.Forms.ToolTip(Me.components)
        Me.RAutoCBx = New System.Windows.Forms.CheckBox
        Me.RPnl = New System.Windows.Forms.Panel
        Me.RMinTBx = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.FLCbx = New System.Windows.Forms.CheckBox
        Me.BfGbx = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.EmpTbx = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.BfTbx = New System.Windows.Forms.TextBox
        Me.BfBtn = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.SKCTbx = New System.Windows.Forms.TextBox
        Me.RPnl.SuspendLayout()
        Me.BfGbx.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DDCBx
        '
        Me.DDCBx.AutoSize = True
        Me.DDCBx.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.DDCBx.Location = New System.Drawing.Point(40, 61)
        Me.DDCBx.Name = "DDCBx"
        Me.DDCBx.Size = New System.Drawing.Size(363, 22)
        Me.DDCBx.TabIndex = 3
        Me.DDCBx.Text = "ドラッグ＆ドロップでバックアップした時は設定に追加しない"
        Me.tips.SetToolTip(Me.DDCBx, "（BackTrunk のアイコンにファイルやフォルダをドロップした場合" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "バックアップを行います。）" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "バックアップ後に対象登録へ追加する場合はチェックします。")
        Me.DDCBx.UseVisualStyleBackColor = True
        '
        'EFCCBx
        '
        Me.EFCCBx.AutoSize = True
        Me.EFCCBx.Location = New System.Drawing.Point(40, 26)
        Me.EFCCBx.Name = "EFCCBx"
        Me.EFCCBx.Size = New System.Drawing.Size(363, 22)
        Me.EFCCBx.TabIndex = 20
        Me.EFCCBx.Text = "ファイルの入っていないフォルダもバックアップの対象にする"
        Me.tips.SetToolTip(Me.EFCCBx, "空のフォルダもバックアップする場合はチェックします。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "*フィルタ指定時にわかりにくい時チェックをはずします。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "*チェックをは" & _
        "ずすと「フォルダなし」の警告が出るケースがあります。")
        Me.EFCCBx.UseVisualStyleBackColor = True
        '
        'tips
        '
        Me.tips.AutomaticDelay = 400
        Me.tips.AutoPopDelay = 8000
        Me.tips.InitialDelay = 400
        Me.tips.ReshowDelay = 80
        '
        'RAutoCBx
        '
        Me.RAutoCBx.AutoSize = True
        Me.RAutoCBx.Location = New System.Drawing.Point(40, 99)
        Me.RAutoCBx.Name = "RAutoCBx"
        Me.RAutoCBx.Size = New System.Drawing.Size(279, 22)
        Me.RAutoCBx.TabIndex = 21
        Me.RAutoCBx.Text = "バックアップ失敗ファイルは自動で再処理する"
        Me.tips.SetToolTip(Me.RAutoCBx, "ファイル書き込み中などでバックアップに失敗した場合" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "指定時間後（初期 5分）に再処理を行います。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "チェックを外した場合はメニューから手動で" & _
                "行ってください。")
        Me.RAutoCBx.UseVisualStyleBackColor = True
        '
        'RPnl
        '
        Me.RPnl.Controls.Add(Me.RMinTBx)
        Me.RPnl.Controls.Add(Me.Label2)
        Me.RPnl.Enabled = False
        Me.RPnl.Location = New System.Drawing.Point(325, 95)
        Me.RPnl.Name = "RPnl"
        Me.RPnl.Size = New System.Drawing.Size(64, 31)
        Me.RPnl.TabIndex = 25
        Me.tips.SetToolTip(Me.RPnl, "再処理分のバックアップを自動で行うまでの時間を指定します。")
        '
        'RMinTBx
        '
        Me.RMinTBx.Location = New System.Drawing.Point(3, 2)
        Me.RMinTBx.MaxLength = 5
        Me.RMinTBx.Name = "RMinTBx"
        Me.RMinTBx.Size = New System.Drawing.Size(26, 25)
        Me.RMinTBx.TabIndex = 23
        Me.RMinTBx.Text = "5"
        Me.RMinTBx.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(29, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 18)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "分後"
        '
        'FLCbx
        '
        Me.FLCbx.AutoSize = True
        Me.FLCbx.Location = New System.Drawing.Point(40, 141)
        Me.FLCbx.Name = "FLCbx"
        Me.FLCbx.Size = New System.Drawing.Size(303, 22)
        Me.FLCbx.TabIndex = 34
        Me.FLCbx.Text = "手動バックアップ時は完全バックアップを実行する"
        Me.tips.SetToolTip(Me.FLCbx, "メニューからバックアップを行う場合、すべてのファイルをコピーし直します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "これは、更新日が変わらないファイルが存在する場合に有効です。")
        Me.FLCbx.UseVisualStyleBackColor = True
        '
        'BfGbx
        '
        Me.BfGbx.Controls.Add(Me.Label4)
        Me.BfGbx.Controls.Add(Me.EmpTbx)
        Me.BfGbx.Controls.Add(Me.Label3)
        Me.BfGbx.Controls.Add(Me.BfTbx)
        Me.BfGbx.Controls.Add(Me.BfBtn)
        Me.BfGbx.Location = New System.Drawing.Point(32, 261)
        Me.BfGbx.Name = "BfGbx"
        Me.BfGbx.Size = New System.Drawing.Size(402, 89)
        Me.BfGbx.TabIndex = 38
        Me.BfGbx.TabStop = False
        Me.BfGbx.Text = "バックアップ先の空容量が少ない時に一時退避する場所"
        Me.tips.SetToolTip(Me.BfGbx, "バックアップの保存先の空容量が減り、コピーに失敗する場合" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "指定された一時フォルダに古い対象データを退避してから" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "コピーを開始します。(通常時より遅くなります)")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(133, 59)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(171, 18)
        Me.Label4.TabIndex = 40
        Me.Label4.Text = "％で警告する（0で警告なし）"
        Me.tips.SetToolTip(Me.Label4, "警告するパーセントで指定してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "0で警告表示は行いません。")
        '
        'EmpTbx
        '
        Me.EmpTbx.Location = New System.Drawing.Point(100, 56)
        Me.EmpTbx.Name = "EmpTbx"
        Me.EmpTbx.Size = New System.Drawing.Size(27, 25)
        Me.EmpTbx.TabIndex = 39
        Me.EmpTbx.Text = "5"
        Me.EmpTbx.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tips.SetToolTip(Me.EmpTbx, "警告するパーセントで指定してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "0で警告表示は行いません。")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 18)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = "空容量の残りが"
        Me.tips.SetToolTip(Me.Label3, "警告するパーセントで指定してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "0で警告表示は行いません。")
        '
        'BfTbx
        '
        Me.BfTbx.AllowDrop = True
        Me.BfTbx.Location = New System.Drawing.Point(10, 26)
        Me.BfTbx.Name = "BfTbx"
        Me.BfTbx.Size = New System.Drawing.Size(317, 25)
        Me.BfTbx.TabIndex = 36
        Me.tips.SetToolTip(Me.BfTbx, "一時保存に使用するパス")
        '
        'BfBtn
        '
        Me.BfBtn.AllowDrop = True
        Me.BfBtn.Location = New System.Drawing.Point(336, 25)
        Me.BfBtn.Name = "BfBtn"
        Me.BfBtn.Size = New System.Drawing.Size(53, 26)
        Me.BfBtn.TabIndex = 37
        Me.BfBtn.Text = "参照"
        Me.tips.SetToolTip(Me.BfBtn, "フォルダを参照します")
        Me.BfBtn.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.SKCTbx)
        Me.GroupBox1.Location = New System.Drawing.Point(32, 180)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(401, 62)
        Me.GroupBox1.TabIndex = 39
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "世代管理　対象外のファイル"
        Me.tips.SetToolTip(Me.GroupBox1, "世代管理実行時に対象外にしたいファイルを指定します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "指定方法：アスタリスク（" & Global.Microsoft.VisualBasic.ChrW(34) & "*" & Global.Microsoft.VisualBasic.ChrW(34) & "）を使って対象を絞り込めます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "　　　　　（例：拡張子が" & _
                Global.Microsoft.VisualBasic.ChrW(34) & "tmp" & Global.Microsoft.VisualBasic.ChrW(34) & "を除きたいときは" & Global.Microsoft.VisualBasic.ChrW(34) & "*.tmp" & Global.Microsoft.VisualBasic.ChrW(34) & "）" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " 複数登録の場合パイプ（" & Global.Microsoft.VisualBasic.ChrW(34) & "|" & Global.Microsoft.VisualBasic.ChrW(34) & "）区切りで入力してください。")
        '
        'SKCTbx
        '
        Me.SKCTbx.AllowDrop = True
        Me.SKCTbx.Location = New System.Drawing.Point(10, 24)
        Me.SKCTbx.Name = "SKCTbx"
        Me.SKCTbx.Size = New System.Drawing.Size(379, 25)
        Me.SKCTbx.TabIndex = 37
        '
        'Cnf1_Bup
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BfGbx)
        Me.Controls.Add(Me.FLCbx)
        Me.Controls.Add(Me.RPnl)
        Me.Controls.Add(Me.RAutoCBx)
        Me.Controls.Add(Me.EFCCBx)
        Me.Controls.Add(Me.DDCBx)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "Cnf1_Bup"
        Me.Size = New System.Drawing.Size(469, 369)
        Me.RPnl.ResumeLayout(False)
        Me.RPnl.PerformLayout()
        Me.BfGbx.ResumeLayout(False)
        Me.BfGbx.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DDCBx As System.Windows.Forms.CheckBox
    Friend WithEvents EFCCBx As System.Windows.Forms.CheckBox
    Friend WithEvents RAutoCBx As System.Windows.Forms.CheckBox
    Friend WithEvents RMinTBx As System.Windows.Forms.TextBox
    Friend WithEvents FLCbx As System.Windows.Forms.CheckBox
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents RPnl As System.Windows.Forms.Panel
    Private WithEvents tips As System.Windows.Forms.ToolTip
    Friend WithEvents BfTbx As System.Windows.Forms.TextBox
    Friend WithEvents BfBtn As System.Windows.Forms.Button
    Friend WithEvents BfGbx As System.Windows.Forms.GroupBox
    Friend WithEvents EmpTbx As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SKCTbx As System.Windows.Forms.TextBox

End Class
