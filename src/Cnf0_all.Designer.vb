<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cnf0_all
#Region " コンポーネント デザイナーで生成されたコード "

    Inherits System.Windows.Forms.UserControl

    'ユーザー コントロールは、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tips = New System.Windows.Forms.ToolTip(Me.components)
        Me.AutoCBx = New System.Windows.Forms.CheckBox()
        Me.ABootCBx = New System.Windows.Forms.CheckBox()
        Me.bTbx = New System.Windows.Forms.TextBox()
        Me.FolBtn = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MBCBx = New System.Windows.Forms.CheckBox()
        Me.DVLnk = New System.Windows.Forms.LinkLabel()
        Me.fLnk = New System.Windows.Forms.LinkLabel()
        Me.BFACbx = New System.Windows.Forms.CheckBox()
        Me.BFLnk = New System.Windows.Forms.LinkLabel()
        Me.dbgCbx = New System.Windows.Forms.CheckBox()
        Me.ETCLnk = New System.Windows.Forms.LinkLabel()
        Me.sLnk = New System.Windows.Forms.LinkLabel()
        Me.DVOCbx = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'tips
        '
        Me.tips.AutomaticDelay = 400
        Me.tips.AutoPopDelay = 8000
        Me.tips.InitialDelay = 400
        Me.tips.ReshowDelay = 80
        '
        'AutoCBx
        '
        Me.AutoCBx.AutoSize = True
        Me.AutoCBx.Location = New System.Drawing.Point(33, 250)
        Me.AutoCBx.Name = "AutoCBx"
        Me.AutoCBx.Size = New System.Drawing.Size(195, 22)
        Me.AutoCBx.TabIndex = 18
        Me.AutoCBx.Text = "自動バックアップを有効にする"
        Me.tips.SetToolTip(Me.AutoCBx, "BackTrunk 起動中は、バックアップ対象に登録した" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ファイルの更新を追跡しバックアップを行います。")
        Me.AutoCBx.UseVisualStyleBackColor = True
        '
        'ABootCBx
        '
        Me.ABootCBx.AutoSize = True
        Me.ABootCBx.Location = New System.Drawing.Point(33, 210)
        Me.ABootCBx.Name = "ABootCBx"
        Me.ABootCBx.Size = New System.Drawing.Size(268, 22)
        Me.ABootCBx.TabIndex = 20
        Me.ABootCBx.Text = "コンピュータ起動時にBackTrunkも起動する"
        Me.tips.SetToolTip(Me.ABootCBx, "コンピュータの起動時に BackTrunk を自動起動する場合チェックします。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "（レジストリのユーザー領域に登録されます。)")
        Me.ABootCBx.UseVisualStyleBackColor = True
        '
        'bTbx
        '
        Me.bTbx.AcceptsReturn = True
        Me.bTbx.AllowDrop = True
        Me.bTbx.Location = New System.Drawing.Point(33, 56)
        Me.bTbx.Name = "bTbx"
        Me.bTbx.Size = New System.Drawing.Size(341, 25)
        Me.bTbx.TabIndex = 17
        Me.tips.SetToolTip(Me.bTbx, "バックアップの保存先を指定します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ここにドラッグ＆ドロップで登録できます。")
        '
        'FolBtn
        '
        Me.FolBtn.AllowDrop = True
        Me.FolBtn.Location = New System.Drawing.Point(380, 55)
        Me.FolBtn.Name = "FolBtn"
        Me.FolBtn.Size = New System.Drawing.Size(53, 26)
        Me.FolBtn.TabIndex = 16
        Me.FolBtn.Text = "参照"
        Me.tips.SetToolTip(Me.FolBtn, "バックアップの保存先を指定します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ここにドラッグ＆ドロップで登録できます。")
        Me.FolBtn.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AllowDrop = True
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(30, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 18)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "バックアップの保存先"
        Me.tips.SetToolTip(Me.Label1, "バックアップの保存先を指定します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ここにドラッグ＆ドロップで登録できます。")
        '
        'MBCBx
        '
        Me.MBCBx.AutoSize = True
        Me.MBCBx.Location = New System.Drawing.Point(33, 290)
        Me.MBCBx.Name = "MBCBx"
        Me.MBCBx.Size = New System.Drawing.Size(327, 22)
        Me.MBCBx.TabIndex = 23
        Me.MBCBx.Text = "対象メディアの接続を検知してバックアップを開始する"
        Me.tips.SetToolTip(Me.MBCBx, "保存先もしくは保存対象がUSB機器の場合に接続を検知して同期を自動的に行います。")
        Me.MBCBx.UseVisualStyleBackColor = True
        '
        'DVLnk
        '
        Me.DVLnk.AutoSize = True
        Me.DVLnk.LinkColor = System.Drawing.Color.Maroon
        Me.DVLnk.Location = New System.Drawing.Point(164, 144)
        Me.DVLnk.Name = "DVLnk"
        Me.DVLnk.Size = New System.Drawing.Size(138, 18)
        Me.DVLnk.TabIndex = 24
        Me.DVLnk.TabStop = True
        Me.DVLnk.Text = "デバイス更新(保存対象)"
        Me.tips.SetToolTip(Me.DVLnk, "デバイス情報が不一致の場合に表示されます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "この表示が出ている場合はクリックするまでバックアップは実行されません。")
        Me.DVLnk.Visible = False
        '
        'fLnk
        '
        Me.fLnk.DisabledLinkColor = System.Drawing.Color.Black
        Me.fLnk.Enabled = False
        Me.fLnk.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.fLnk.LinkColor = System.Drawing.Color.Blue
        Me.fLnk.Location = New System.Drawing.Point(166, 32)
        Me.fLnk.Name = "fLnk"
        Me.fLnk.Size = New System.Drawing.Size(267, 24)
        Me.fLnk.TabIndex = 25
        Me.fLnk.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tips.SetToolTip(Me.fLnk, "クリックで容量情報を更新します。")
        '
        'BFACbx
        '
        Me.BFACbx.AutoSize = True
        Me.BFACbx.Location = New System.Drawing.Point(358, 86)
        Me.BFACbx.Name = "BFACbx"
        Me.BFACbx.Size = New System.Drawing.Size(75, 22)
        Me.BFACbx.TabIndex = 26
        Me.BFACbx.Text = "認証実施"
        Me.tips.SetToolTip(Me.BFACbx, "他のユーザーが使用しているフォルダに間違ってアクセス" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "しないようにします。不要な場合はチェックを外します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "（外した場合、BackTr" & _
                "unkFriend.kyを確認しません。）")
        Me.BFACbx.UseVisualStyleBackColor = True
        '
        'BFLnk
        '
        Me.BFLnk.AutoSize = True
        Me.BFLnk.LinkColor = System.Drawing.Color.Maroon
        Me.BFLnk.Location = New System.Drawing.Point(318, 144)
        Me.BFLnk.Name = "BFLnk"
        Me.BFLnk.Size = New System.Drawing.Size(114, 18)
        Me.BFLnk.TabIndex = 27
        Me.BFLnk.TabStop = True
        Me.BFLnk.Text = "認証更新(保存対象)"
        Me.tips.SetToolTip(Me.BFLnk, "認証情報が不一致の場合に表示されます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "この表示が出ている場合はクリックするまでバックアップは実行されません。")
        Me.BFLnk.Visible = False
        '
        'dbgCbx
        '
        Me.dbgCbx.AutoSize = True
        Me.dbgCbx.ForeColor = System.Drawing.SystemColors.GrayText
        Me.dbgCbx.Location = New System.Drawing.Point(33, 329)
        Me.dbgCbx.Name = "dbgCbx"
        Me.dbgCbx.Size = New System.Drawing.Size(147, 22)
        Me.dbgCbx.TabIndex = 29
        Me.dbgCbx.Text = "記録モードを使用する"
        Me.tips.SetToolTip(Me.dbgCbx, "異常終了する場合に、作業工程を記録するモードです。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "対象ファイルを特定したい時に使用します。")
        Me.dbgCbx.UseVisualStyleBackColor = True
        Me.dbgCbx.Visible = False
        '
        'ETCLnk
        '
        Me.ETCLnk.AutoSize = True
        Me.ETCLnk.Location = New System.Drawing.Point(33, 175)
        Me.ETCLnk.Name = "ETCLnk"
        Me.ETCLnk.Size = New System.Drawing.Size(200, 18)
        Me.ETCLnk.TabIndex = 21
        Me.ETCLnk.TabStop = True
        Me.ETCLnk.Text = "バックアップ対象の登録へ移動する"
        Me.tips.SetToolTip(Me.ETCLnk, "バックアップしたいファイルを登録するにはここをクリックします。")
        Me.ETCLnk.Visible = False
        '
        'sLnk
        '
        Me.sLnk.DisabledLinkColor = System.Drawing.Color.Black
        Me.sLnk.Enabled = False
        Me.sLnk.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.sLnk.LinkColor = System.Drawing.Color.Blue
        Me.sLnk.Location = New System.Drawing.Point(33, 84)
        Me.sLnk.Margin = New System.Windows.Forms.Padding(0)
        Me.sLnk.Name = "sLnk"
        Me.sLnk.Size = New System.Drawing.Size(341, 24)
        Me.sLnk.TabIndex = 31
        Me.sLnk.TabStop = True
        Me.sLnk.Text = "保存先を指定してください。"
        Me.sLnk.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tips.SetToolTip(Me.sLnk, "クリックで保存先が対応しているか確認できます")
        '
        'DVOCbx
        '
        Me.DVOCbx.AutoSize = True
        Me.DVOCbx.Enabled = False
        Me.DVOCbx.Location = New System.Drawing.Point(33, 143)
        Me.DVOCbx.Name = "DVOCbx"
        Me.DVOCbx.Size = New System.Drawing.Size(126, 22)
        Me.DVOCbx.TabIndex = 28
        Me.DVOCbx.Text = "デバイス認証 OFF"
        Me.tips.SetToolTip(Me.DVOCbx, "リムーバブルメディアへのバックアップで、シリアルをチェックしない場合" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "（複数のメディアに同じ内容をコピーする場合など）はチェックして下さい。")
        Me.DVOCbx.UseVisualStyleBackColor = True
        Me.DVOCbx.Visible = False
        '
        'Cnf0_all
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.BFACbx)
        Me.Controls.Add(Me.sLnk)
        Me.Controls.Add(Me.dbgCbx)
        Me.Controls.Add(Me.DVOCbx)
        Me.Controls.Add(Me.BFLnk)
        Me.Controls.Add(Me.fLnk)
        Me.Controls.Add(Me.DVLnk)
        Me.Controls.Add(Me.MBCBx)
        Me.Controls.Add(Me.ETCLnk)
        Me.Controls.Add(Me.AutoCBx)
        Me.Controls.Add(Me.ABootCBx)
        Me.Controls.Add(Me.bTbx)
        Me.Controls.Add(Me.FolBtn)
        Me.Controls.Add(Me.Label1)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "Cnf0_all"
        Me.Size = New System.Drawing.Size(469, 369)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AutoCBx As System.Windows.Forms.CheckBox
    Friend WithEvents ABootCBx As System.Windows.Forms.CheckBox
    Friend WithEvents bTbx As System.Windows.Forms.TextBox
    Friend WithEvents MBCBx As System.Windows.Forms.CheckBox
    Friend WithEvents DVLnk As System.Windows.Forms.LinkLabel
    Private WithEvents FolBtn As System.Windows.Forms.Button
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents tips As System.Windows.Forms.ToolTip
    Friend WithEvents fLnk As System.Windows.Forms.LinkLabel
    Friend WithEvents BFACbx As System.Windows.Forms.CheckBox
    Friend WithEvents BFLnk As System.Windows.Forms.LinkLabel
    Friend WithEvents dbgCbx As System.Windows.Forms.CheckBox
    Friend WithEvents ETCLnk As System.Windows.Forms.LinkLabel
    Friend WithEvents sLnk As System.Windows.Forms.LinkLabel
    Friend WithEvents DVOCbx As System.Windows.Forms.CheckBox
#End Region
End Class
