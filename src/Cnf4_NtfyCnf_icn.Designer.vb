Option Strict On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cnf4_NtfyCnf_icn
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cLbl = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PStpBtn = New System.Windows.Forms.Button()
        Me.PrePnl = New System.Windows.Forms.Panel()
        Me.PreBtn = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.VlBr = New System.Windows.Forms.TrackBar()
        Me.DanceRbtn = New System.Windows.Forms.RadioButton()
        Me.CstmTbx = New System.Windows.Forms.TextBox()
        Me.CstmBtn = New System.Windows.Forms.Button()
        Me.ColorRbtn = New System.Windows.Forms.RadioButton()
        Me.CustumRBtn = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        CType(Me.VlBr,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cLbl)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.PStpBtn)
        Me.GroupBox1.Controls.Add(Me.PrePnl)
        Me.GroupBox1.Controls.Add(Me.PreBtn)
        Me.GroupBox1.Location = New System.Drawing.Point(134,76)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(205,83)
        Me.GroupBox1.TabIndex = 29
        Me.GroupBox1.TabStop = false
        '
        'cLbl
        '
        Me.cLbl.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cLbl.Location = New System.Drawing.Point(72,17)
        Me.cLbl.Name = "cLbl"
        Me.cLbl.Size = New System.Drawing.Size(61,18)
        Me.cLbl.TabIndex = 21
        Me.cLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(8,17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49,12)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "プレビュー"
        '
        'PStpBtn
        '
        Me.PStpBtn.Location = New System.Drawing.Point(72,48)
        Me.PStpBtn.Name = "PStpBtn"
        Me.PStpBtn.Size = New System.Drawing.Size(56,26)
        Me.PStpBtn.TabIndex = 19
        Me.PStpBtn.Text = "停止"
        Me.PStpBtn.UseVisualStyleBackColor = true
        '
        'PrePnl
        '
        Me.PrePnl.Location = New System.Drawing.Point(139,14)
        Me.PrePnl.Name = "PrePnl"
        Me.PrePnl.Size = New System.Drawing.Size(60,60)
        Me.PrePnl.TabIndex = 17
        '
        'PreBtn
        '
        Me.PreBtn.Location = New System.Drawing.Point(11,48)
        Me.PreBtn.Name = "PreBtn"
        Me.PreBtn.Size = New System.Drawing.Size(55,26)
        Me.PreBtn.TabIndex = 15
        Me.PreBtn.Text = "開始"
        Me.PreBtn.UseVisualStyleBackColor = true
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(20,88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83,12)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "速度　（速い→）"
        '
        'VlBr
        '
        Me.VlBr.BackColor = System.Drawing.Color.White
        Me.VlBr.LargeChange = 40
        Me.VlBr.Location = New System.Drawing.Point(12,109)
        Me.VlBr.Maximum = 200
        Me.VlBr.Name = "VlBr"
        Me.VlBr.Size = New System.Drawing.Size(116,45)
        Me.VlBr.SmallChange = 10
        Me.VlBr.TabIndex = 27
        Me.VlBr.TickFrequency = 20
        Me.VlBr.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.VlBr.Value = 150
        '
        'DanceRbtn
        '
        Me.DanceRbtn.AutoSize = true
        Me.DanceRbtn.Checked = true
        Me.DanceRbtn.Location = New System.Drawing.Point(9,5)
        Me.DanceRbtn.Name = "DanceRbtn"
        Me.DanceRbtn.Size = New System.Drawing.Size(79,16)
        Me.DanceRbtn.TabIndex = 24
        Me.DanceRbtn.TabStop = true
        Me.DanceRbtn.Text = "踊るアイコン"
        Me.DanceRbtn.UseVisualStyleBackColor = true
        '
        'CstmTbx
        '
        Me.CstmTbx.Enabled = false
        Me.CstmTbx.Location = New System.Drawing.Point(12,49)
        Me.CstmTbx.Name = "CstmTbx"
        Me.CstmTbx.Size = New System.Drawing.Size(278,19)
        Me.CstmTbx.TabIndex = 22
        '
        'CstmBtn
        '
        Me.CstmBtn.Enabled = false
        Me.CstmBtn.Location = New System.Drawing.Point(296,49)
        Me.CstmBtn.Name = "CstmBtn"
        Me.CstmBtn.Size = New System.Drawing.Size(43,25)
        Me.CstmBtn.TabIndex = 23
        Me.CstmBtn.Text = "参照"
        Me.CstmBtn.UseVisualStyleBackColor = true
        '
        'ColorRbtn
        '
        Me.ColorRbtn.AutoSize = true
        Me.ColorRbtn.Location = New System.Drawing.Point(157,5)
        Me.ColorRbtn.Name = "ColorRbtn"
        Me.ColorRbtn.Size = New System.Drawing.Size(69,16)
        Me.ColorRbtn.TabIndex = 25
        Me.ColorRbtn.Text = "レインボウ"
        Me.ColorRbtn.UseVisualStyleBackColor = true
        '
        'CustumRBtn
        '
        Me.CustumRBtn.AutoSize = true
        Me.CustumRBtn.Location = New System.Drawing.Point(9,26)
        Me.CustumRBtn.Name = "CustumRBtn"
        Me.CustumRBtn.Size = New System.Drawing.Size(258,16)
        Me.CustumRBtn.TabIndex = 26
        Me.CustumRBtn.Text = "オリジナル（アイコンライブラリ形式のファイルを指定）"
        Me.CustumRBtn.UseVisualStyleBackColor = true
        '
        'Cnf4_NtfyCnf_icn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96!,96!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.VlBr)
        Me.Controls.Add(Me.DanceRbtn)
        Me.Controls.Add(Me.CstmTbx)
        Me.Controls.Add(Me.CstmBtn)
        Me.Controls.Add(Me.ColorRbtn)
        Me.Controls.Add(Me.CustumRBtn)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "Cnf4_NtfyCnf_icn"
        Me.Size = New System.Drawing.Size(356,165)
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        CType(Me.VlBr,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PStpBtn As System.Windows.Forms.Button
    Friend WithEvents PrePnl As System.Windows.Forms.Panel
    Friend WithEvents PreBtn As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents VlBr As System.Windows.Forms.TrackBar
    Friend WithEvents DanceRbtn As System.Windows.Forms.RadioButton
    Friend WithEvents CstmTbx As System.Windows.Forms.TextBox
    Friend WithEvents CstmBtn As System.Windows.Forms.Button
    Friend WithEvents ColorRbtn As System.Windows.Forms.RadioButton
    Friend WithEvents CustumRBtn As System.Windows.Forms.RadioButton
    Friend WithEvents cLbl As System.Windows.Forms.Label
End Class
