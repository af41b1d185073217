Option Compare Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cnf4_Ntfy
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Cnf4_Ntfy))
        Me.IcnMVCBx = New System.Windows.Forms.CheckBox()
        Me.BaloonCBx = New System.Windows.Forms.CheckBox()
        Me.ErrCBx = New System.Windows.Forms.CheckBox()
        Me.tips = New System.Windows.Forms.ToolTip(Me.components)
        Me.icn7Rbtn = New System.Windows.Forms.RadioButton()
        Me.oldRBtn = New System.Windows.Forms.RadioButton()
        Me.BlonWCbx = New System.Windows.Forms.CheckBox()
        Me.ITabs = New System.Windows.Forms.TabControl()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Aicn = New BackTrunk.Cnf4_NtfyCnf_icn()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Micn = New BackTrunk.Cnf4_NtfyCnf_icn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BlonWCCbx = New System.Windows.Forms.CheckBox()
        Me.ITabs.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'IcnMVCBx
        '
        Me.IcnMVCBx.AutoSize = True
        Me.IcnMVCBx.BackColor = System.Drawing.Color.White
        Me.IcnMVCBx.Location = New System.Drawing.Point(40, 125)
        Me.IcnMVCBx.Name = "IcnMVCBx"
        Me.IcnMVCBx.Size = New System.Drawing.Size(291, 22)
        Me.IcnMVCBx.TabIndex = 5
        Me.IcnMVCBx.Text = "バックアップ中のアイコンをアニメーションする"
        Me.tips.SetToolTip(Me.IcnMVCBx, "バックアップを実行していることがわかるように" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "通知領域のアイコンをアニメーションします。")
        Me.IcnMVCBx.UseVisualStyleBackColor = False
        '
        'BaloonCBx
        '
        Me.BaloonCBx.AutoSize = True
        Me.BaloonCBx.Location = New System.Drawing.Point(40, 50)
        Me.BaloonCBx.Name = "BaloonCBx"
        Me.BaloonCBx.Size = New System.Drawing.Size(219, 22)
        Me.BaloonCBx.TabIndex = 7
        Me.BaloonCBx.Text = "通知領域のバルーン表示をしない。"
        Me.tips.SetToolTip(Me.BaloonCBx, "バックアップの完了や、メッセージがあるときにバルーンのポップアップを抑制します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "エラー以外のメッセージは表示されません。（クリックで確認できます。）")
        Me.BaloonCBx.UseVisualStyleBackColor = True
        '
        'ErrCBx
        '
        Me.ErrCBx.AutoSize = True
        Me.ErrCBx.Location = New System.Drawing.Point(40, 100)
        Me.ErrCBx.Name = "ErrCBx"
        Me.ErrCBx.Size = New System.Drawing.Size(291, 22)
        Me.ErrCBx.TabIndex = 8
        Me.ErrCBx.Text = "エラー発生時にメッセージをバルーン表示にする"
        Me.tips.SetToolTip(Me.ErrCBx, "エラー発生時にメッセージボックスを表示（デフォルト）しないで" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "バルーン表示を行う場合はチェックします。")
        Me.ErrCBx.UseVisualStyleBackColor = True
        '
        'tips
        '
        Me.tips.AutomaticDelay = 400
        Me.tips.AutoPopDelay = 8000
        Me.tips.InitialDelay = 400
        Me.tips.ReshowDelay = 80
        '
        'icn7Rbtn
        '
        Me.icn7Rbtn.Checked = True
        Me.icn7Rbtn.Image = CType(resources.GetObject("icn7Rbtn.Image"), System.Drawing.Image)
        Me.icn7Rbtn.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.icn7Rbtn.Location = New System.Drawing.Point(146, 14)
        Me.icn7Rbtn.Name = "icn7Rbtn"
        Me.icn7Rbtn.Size = New System.Drawing.Size(94, 28)
        Me.icn7Rbtn.TabIndex = 17
        Me.icn7Rbtn.TabStop = True
        Me.icn7Rbtn.Text = " Win7風"
        Me.icn7Rbtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.tips.SetToolTip(Me.icn7Rbtn, "Windows７風")
        Me.icn7Rbtn.UseVisualStyleBackColor = True
        '
        'oldRBtn
        '
        Me.oldRBtn.Image = CType(resources.GetObject("oldRBtn.Image"), System.Drawing.Image)
        Me.oldRBtn.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.oldRBtn.Location = New System.Drawing.Point(246, 14)
        Me.oldRBtn.Name = "oldRBtn"
        Me.oldRBtn.Size = New System.Drawing.Size(102, 28)
        Me.oldRBtn.TabIndex = 18
        Me.oldRBtn.Text = " 旧タイプ"
        Me.oldRBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.tips.SetToolTip(Me.oldRBtn, "旧タイプ")
        Me.oldRBtn.UseVisualStyleBackColor = True
        '
        'BlonWCbx
        '
        Me.BlonWCbx.AutoSize = True
        Me.BlonWCbx.Enabled = False
        Me.BlonWCbx.Location = New System.Drawing.Point(253, 50)
        Me.BlonWCbx.Name = "BlonWCbx"
        Me.BlonWCbx.Size = New System.Drawing.Size(111, 22)
        Me.BlonWCbx.TabIndex = 20
        Me.BlonWCbx.Text = "警告は表示する"
        Me.tips.SetToolTip(Me.BlonWCbx, "バルーン非表示の時に警告は表示するようにします。")
        Me.BlonWCbx.UseVisualStyleBackColor = True
        '
        'ITabs
        '
        Me.ITabs.Controls.Add(Me.TabPage2)
        Me.ITabs.Controls.Add(Me.TabPage1)
        Me.ITabs.HotTrack = True
        Me.ITabs.Location = New System.Drawing.Point(40, 150)
        Me.ITabs.Name = "ITabs"
        Me.ITabs.Padding = New System.Drawing.Point(0, 0)
        Me.ITabs.SelectedIndex = 0
        Me.ITabs.Size = New System.Drawing.Size(370, 200)
        Me.ITabs.TabIndex = 15
        Me.ITabs.Visible = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Aicn)
        Me.TabPage2.Location = New System.Drawing.Point(4, 27)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(362, 169)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "自動（自動監視中）"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Aicn
        '
        Me.Aicn.Auto = True
        Me.Aicn.BackColor = System.Drawing.Color.White
        Me.Aicn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Aicn.Inval = 178
        Me.Aicn.Location = New System.Drawing.Point(3, 3)
        Me.Aicn.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Aicn.Mode = BackTrunk.IcnMv.Dance
        Me.Aicn.Name = "Aicn"
        Me.Aicn.Size = New System.Drawing.Size(356, 163)
        Me.Aicn.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Micn)
        Me.TabPage1.Location = New System.Drawing.Point(4, 27)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(362, 169)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "手動（自動監視停止中）"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Micn
        '
        Me.Micn.Auto = False
        Me.Micn.BackColor = System.Drawing.Color.White
        Me.Micn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Micn.Inval = 178
        Me.Micn.Location = New System.Drawing.Point(3, 3)
        Me.Micn.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Micn.Mode = BackTrunk.IcnMv.Dance
        Me.Micn.Name = "Micn"
        Me.Micn.Size = New System.Drawing.Size(356, 168)
        Me.Micn.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(37, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 18)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "アイコンの種類"
        '
        'BlonWCCbx
        '
        Me.BlonWCCbx.AutoSize = True
        Me.BlonWCCbx.Location = New System.Drawing.Point(40, 75)
        Me.BlonWCCbx.Name = "BlonWC"
        Me.BlonWCCbx.Size = New System.Drawing.Size(219, 22)
        Me.BlonWCCbx.TabIndex = 21
        Me.BlonWCCbx.Text = "警告バルーンクリックを有効にする"
        Me.tips.SetToolTip(Me.BlonWCCbx, "警告発生時のバルーンをクリックするとログ画面や設定画面に移動する機能があります。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "この機能を停止する場合はチェックを外します。")
        Me.BlonWCCbx.UseVisualStyleBackColor = True
        '
        'Cnf4_Ntfy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.BlonWCCbx)
        Me.Controls.Add(Me.BlonWCbx)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.oldRBtn)
        Me.Controls.Add(Me.icn7Rbtn)
        Me.Controls.Add(Me.ITabs)
        Me.Controls.Add(Me.IcnMVCBx)
        Me.Controls.Add(Me.ErrCBx)
        Me.Controls.Add(Me.BaloonCBx)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "Cnf4_Ntfy"
        Me.Size = New System.Drawing.Size(469, 369)
        Me.ITabs.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents IcnMVCBx As System.Windows.Forms.CheckBox
    Friend WithEvents BaloonCBx As System.Windows.Forms.CheckBox
    Friend WithEvents ErrCBx As System.Windows.Forms.CheckBox
    Private WithEvents tips As System.Windows.Forms.ToolTip
    Friend WithEvents ITabs As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Micn As Cnf4_NtfyCnf_icn
    Friend WithEvents Aicn As Cnf4_NtfyCnf_icn
    Friend WithEvents icn7Rbtn As System.Windows.Forms.RadioButton
    Friend WithEvents oldRBtn As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BlonWCbx As System.Windows.Forms.CheckBox
    Friend WithEvents BlonWCCbx As System.Windows.Forms.CheckBox

End Class
