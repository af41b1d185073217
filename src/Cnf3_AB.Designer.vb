<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cnf3_AB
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
        Me.components = New System.ComponentModel.Container()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.AEXTbx = New System.Windows.Forms.TextBox()
        Me.AHCbx = New System.Windows.Forms.CheckBox()
        Me.tips = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.AFCTbx = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ALPTbx = New System.Windows.Forms.TextBox()
        Me.RbtnWqry = New System.Windows.Forms.RadioButton()
        Me.RbtnWlog = New System.Windows.Forms.RadioButton()
        Me.RbtnWbup = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.wpnl = New System.Windows.Forms.Panel()
        Me.GroupBox1.SuspendLayout()
        Me.wpnl.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(21, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 18)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "(1) 対象外"
        Me.tips.SetToolTip(Me.Label3, "ファイルの更新を追跡する際に、条件に一致するファイルを対象外にします。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "これは、アプリケー" & _
        "ションが一時的に作成するファイルのコピーを抑制します。")
        '
        'AEXTbx
        '
        Me.AEXTbx.Location = New System.Drawing.Point(24, 100)
        Me.AEXTbx.Name = "AEXTbx"
        Me.AEXTbx.Size = New System.Drawing.Size(353, 25)
        Me.AEXTbx.TabIndex = 24
        Me.tips.SetToolTip(Me.AEXTbx, "自動保存でファイルの更新を追跡する際に、条件に一致するファイルを対象外にします。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "これは、アプリケーショ" & _
        "ンが一時的作成するファイルのコピーを抑制します。(""|""区切り)")
        '
        'AHCbx
        '
        Me.AHCbx.AutoSize = True
        Me.AHCbx.Location = New System.Drawing.Point(40, 11)
        Me.AHCbx.Name = "AHCbx"
        Me.AHCbx.Size = New System.Drawing.Size(315, 22)
        Me.AHCbx.TabIndex = 22
        Me.AHCbx.Text = "自動バックアップで、隠しファイルは対象外にする。"
        Me.tips.SetToolTip(Me.AHCbx, "自動バックアップでファイルの更新を追跡する際に、隠しファイルを対象外にします。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "これは、アプリケーショ" & _
        "ンが一時的作成するファイルのコピーを抑制します。")
        Me.AHCbx.UseVisualStyleBackColor = True
        '
        'tips
        '
        Me.tips.AutomaticDelay = 400
        Me.tips.AutoPopDelay = 8000
        Me.tips.InitialDelay = 400
        Me.tips.ReshowDelay = 80
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 135)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(221, 18)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "(2) 更新時に強制的にコピーを実施する"
        Me.tips.SetToolTip(Me.Label2, "ファイルの更新を追跡する際に、アプリケーションによってアクセスが制限されます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "その場合に強制的に" & _
        "コピーを試みます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "（ワードが対象です。その他はここで追加してください。）")
        '
        'AFCTbx
        '
        Me.AFCTbx.Location = New System.Drawing.Point(24, 156)
        Me.AFCTbx.Name = "AFCTbx"
        Me.AFCTbx.Size = New System.Drawing.Size(353, 25)
        Me.AFCTbx.TabIndex = 27
        Me.AFCTbx.Text = "*.docx"
        Me.tips.SetToolTip(Me.AFCTbx, "指定方法は対象外と同じです。（*.docx 区切りは""|""）")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(21, 193)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(197, 18)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "(3) 更新時に作業終了まで待機する"
        Me.tips.SetToolTip(Me.Label4, "ファイルの更新を追跡する際に、録画などの長時間に渡り保存が続くファイルを" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "終了まで待機します。（通常" & _
        "は5分で一度バックアップを試みます）")
        '
        'ALPTbx
        '
        Me.ALPTbx.Location = New System.Drawing.Point(24, 214)
        Me.ALPTbx.Name = "ALPTbx"
        Me.ALPTbx.Size = New System.Drawing.Size(353, 25)
        Me.ALPTbx.TabIndex = 29
        Me.ALPTbx.Text = "*.ts"
        Me.tips.SetToolTip(Me.ALPTbx, "指定方法は対象外と同じです。（*.ts 区切りは""|""）")
        '
        'RbtnWqry
        '
        Me.RbtnWqry.AutoSize = True
        Me.RbtnWqry.Checked = True
        Me.RbtnWqry.Location = New System.Drawing.Point(11, 3)
        Me.RbtnWqry.Name = "RbtnWqry"
        Me.RbtnWqry.Size = New System.Drawing.Size(74, 22)
        Me.RbtnWqry.TabIndex = 31
        Me.RbtnWqry.TabStop = True
        Me.RbtnWqry.Text = "確認する"
        Me.tips.SetToolTip(Me.RbtnWqry, "待機ファイルがあった場合は確認をします")
        Me.RbtnWqry.UseVisualStyleBackColor = True
        '
        'RbtnWlog
        '
        Me.RbtnWlog.AutoSize = True
        Me.RbtnWlog.Location = New System.Drawing.Point(103, 3)
        Me.RbtnWlog.Name = "RbtnWlog"
        Me.RbtnWlog.Size = New System.Drawing.Size(74, 22)
        Me.RbtnWlog.TabIndex = 32
        Me.RbtnWlog.Text = "終了する"
        Me.tips.SetToolTip(Me.RbtnWlog, "バックアップせずに終了します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(ログにファイル名を記録します)")
        Me.RbtnWlog.UseVisualStyleBackColor = True
        '
        'RbtnWbup
        '
        Me.RbtnWbup.AutoSize = True
        Me.RbtnWbup.Location = New System.Drawing.Point(191, 3)
        Me.RbtnWbup.Name = "RbtnWbup"
        Me.RbtnWbup.Size = New System.Drawing.Size(122, 22)
        Me.RbtnWbup.TabIndex = 33
        Me.RbtnWbup.Text = "バックアップする"
        Me.tips.SetToolTip(Me.RbtnWbup, "バックアップを実施後終了します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(ファイルによって時間がかかる場合があります)")
        Me.RbtnWbup.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.ALPTbx)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.AFCTbx)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.AEXTbx)
        Me.GroupBox1.Location = New System.Drawing.Point(40, 42)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(402, 253)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "自動バックアップ　特別指定"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(350, 51)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "指定方法：アスタリスク（""*""）を使って対象を絞り込めます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "パイプ（""|""）で区切ると複数登録できます。" & _
        Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "例：拡張子が ""tmp"" と ""docx"" を除きたいときは  ""*.tmp|*.docx"""
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(49, 308)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(359, 18)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = "BackTrunk 終了時に""待機中で未送信のファイル""が残っていた時"
        '
        'wpnl
        '
        Me.wpnl.Controls.Add(Me.RbtnWbup)
        Me.wpnl.Controls.Add(Me.RbtnWqry)
        Me.wpnl.Controls.Add(Me.RbtnWlog)
        Me.wpnl.Location = New System.Drawing.Point(56, 329)
        Me.wpnl.Name = "wpnl"
        Me.wpnl.Size = New System.Drawing.Size(329, 30)
        Me.wpnl.TabIndex = 34
        '
        'Cnf3_AB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.wpnl)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.AHCbx)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "Cnf3_AB"
        Me.Size = New System.Drawing.Size(469, 369)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.wpnl.ResumeLayout(False)
        Me.wpnl.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents AEXTbx As System.Windows.Forms.TextBox
    Friend WithEvents AHCbx As System.Windows.Forms.CheckBox
    Private WithEvents tips As System.Windows.Forms.ToolTip
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AFCTbx As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ALPTbx As System.Windows.Forms.TextBox
    Friend WithEvents wpnl As System.Windows.Forms.Panel
    Friend WithEvents RbtnWbup As System.Windows.Forms.RadioButton
    Friend WithEvents RbtnWqry As System.Windows.Forms.RadioButton
    Friend WithEvents RbtnWlog As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents Label1 As System.Windows.Forms.Label

End Class
