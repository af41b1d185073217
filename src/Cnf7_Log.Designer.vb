<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cnf7_Log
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
        Me.components = New System.ComponentModel.Container
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.BlogSnCbx = New System.Windows.Forms.CheckBox
        Me.BlogDayTbx = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.BlogFnCbx = New System.Windows.Forms.CheckBox
        Me.BlogCbx = New System.Windows.Forms.CheckBox
        Me.tips = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ElogSndCbx = New System.Windows.Forms.CheckBox
        Me.ElogDayCbx = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.WTErCbx = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BlogSnCbx)
        Me.GroupBox1.Controls.Add(Me.BlogDayTbx)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.BlogFnCbx)
        Me.GroupBox1.Controls.Add(Me.BlogCbx)
        Me.GroupBox1.Location = New System.Drawing.Point(23, 38)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(423, 143)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "ログ取得"
        Me.tips.SetToolTip(Me.GroupBox1, "通常ログの取得について設定します。")
        '
        'BlogSnCbx
        '
        Me.BlogSnCbx.AutoSize = True
        Me.BlogSnCbx.Enabled = False
        Me.BlogSnCbx.Location = New System.Drawing.Point(18, 99)
        Me.BlogSnCbx.Name = "BlogSnCbx"
        Me.BlogSnCbx.Size = New System.Drawing.Size(255, 22)
        Me.BlogSnCbx.TabIndex = 18
        Me.BlogSnCbx.Text = "正常終了（警告なし）のログは保存しない"
        Me.tips.SetToolTip(Me.BlogSnCbx, "正常終了は保存しないようにします。")
        Me.BlogSnCbx.UseVisualStyleBackColor = True
        '
        'BlogDayTbx
        '
        Me.BlogDayTbx.Enabled = False
        Me.BlogDayTbx.Location = New System.Drawing.Point(324, 27)
        Me.BlogDayTbx.Name = "BlogDayTbx"
        Me.BlogDayTbx.Size = New System.Drawing.Size(39, 25)
        Me.BlogDayTbx.TabIndex = 15
        Me.tips.SetToolTip(Me.BlogDayTbx, "保存期間を入力します。")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(262, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 18)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "保存期間"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(364, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(20, 18)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "日"
        '
        'BlogFnCbx
        '
        Me.BlogFnCbx.AutoSize = True
        Me.BlogFnCbx.Enabled = False
        Me.BlogFnCbx.Location = New System.Drawing.Point(18, 71)
        Me.BlogFnCbx.Name = "BlogFnCbx"
        Me.BlogFnCbx.Size = New System.Drawing.Size(207, 22)
        Me.BlogFnCbx.TabIndex = 9
        Me.BlogFnCbx.Text = "実施したファイル名をログに残す"
        Me.tips.SetToolTip(Me.BlogFnCbx, "作業で実際にコピーや削除を行ったファイル名をフルパスで保存します。")
        Me.BlogFnCbx.UseVisualStyleBackColor = True
        '
        'BlogCbx
        '
        Me.BlogCbx.AutoSize = True
        Me.BlogCbx.Location = New System.Drawing.Point(18, 29)
        Me.BlogCbx.Name = "BlogCbx"
        Me.BlogCbx.Size = New System.Drawing.Size(159, 22)
        Me.BlogCbx.TabIndex = 8
        Me.BlogCbx.Text = "作業実施ログを取得する"
        Me.tips.SetToolTip(Me.BlogCbx, "作業ログを保存するか指定します。")
        Me.BlogCbx.UseVisualStyleBackColor = True
        '
        'tips
        '
        Me.tips.AutomaticDelay = 400
        Me.tips.AutoPopDelay = 8000
        Me.tips.InitialDelay = 400
        Me.tips.ReshowDelay = 80
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.WTErCbx)
        Me.GroupBox2.Controls.Add(Me.ElogSndCbx)
        Me.GroupBox2.Controls.Add(Me.ElogDayCbx)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(23, 201)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(423, 154)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "エラーログ"
        Me.tips.SetToolTip(Me.GroupBox2, "エラー発生のログ保存について設定します。")
        '
        'ElogSndCbx
        '
        Me.ElogSndCbx.AutoSize = True
        Me.ElogSndCbx.Location = New System.Drawing.Point(18, 78)
        Me.ElogSndCbx.Name = "ElogSndCbx"
        Me.ElogSndCbx.Size = New System.Drawing.Size(291, 22)
        Me.ElogSndCbx.TabIndex = 18
        Me.ElogSndCbx.Text = "エラー情報をサンプル工房に報告する"
        Me.ElogSndCbx.UseVisualStyleBackColor = True
        Me.ElogSndCbx.Visible = False
        '
        'ElogDayCbx
        '
        Me.ElogDayCbx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ElogDayCbx.FormattingEnabled = True
        Me.ElogDayCbx.Items.AddRange(New Object() {"削除しない", "10日経過した分は削除", "40日経過した分は削除"})
        Me.ElogDayCbx.Location = New System.Drawing.Point(77, 35)
        Me.ElogDayCbx.Name = "ElogDayCbx"
        Me.ElogDayCbx.Size = New System.Drawing.Size(148, 26)
        Me.ElogDayCbx.TabIndex = 17
        Me.tips.SetToolTip(Me.ElogDayCbx, "エラーログの保存期間を選択します。")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 18)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "保存期間"
        '
        'WTErCbx
        '
        Me.WTErCbx.AutoSize = True
        Me.WTErCbx.Location = New System.Drawing.Point(18, 106)
        Me.WTErCbx.Name = "WTErCbx"
        Me.WTErCbx.Size = New System.Drawing.Size(307, 22)
        Me.WTErCbx.TabIndex = 19
        Me.WTErCbx.Text = "自動バックアップ 更新情報の解析エラーを取得する"
        Me.tips.SetToolTip(Me.WTErCbx, "自動バックアップで、ファイル更新が反映されない場合に" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ログを取得し原因を確認します。")
        Me.WTErCbx.UseVisualStyleBackColor = True
        '
        'Cnf7_Log
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "Cnf7_Log"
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
    Friend WithEvents BlogFnCbx As System.Windows.Forms.CheckBox
    Friend WithEvents BlogCbx As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BlogDayTbx As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ElogSndCbx As System.Windows.Forms.CheckBox
    Friend WithEvents BlogSnCbx As System.Windows.Forms.CheckBox
    Private WithEvents ElogDayCbx As System.Windows.Forms.ComboBox
    Friend WithEvents WTErCbx As System.Windows.Forms.CheckBox

End Class
