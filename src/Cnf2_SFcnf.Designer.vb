<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cnf2_SFcnf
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
        Me.LV = New System.Windows.Forms.ListView()
        Me.PasCol = New System.Windows.Forms.ColumnHeader()
        Me.BFCol = New System.Windows.Forms.ColumnHeader()
        Me.SubCol = New System.Windows.Forms.ColumnHeader()
        Me.SysCol = New System.Windows.Forms.ColumnHeader()
        Me.HidCol = New System.Windows.Forms.ColumnHeader()
        Me.FltCol = New System.Windows.Forms.ColumnHeader()
        Me.ExCol = New System.Windows.Forms.ColumnHeader()
        Me.SKCol = New System.Windows.Forms.ColumnHeader()
        Me.DECol = New System.Windows.Forms.ColumnHeader()
        Me.tips = New System.Windows.Forms.ToolTip(Me.components)
        Me.AddBtn = New System.Windows.Forms.Button()
        Me.RmvBtn = New System.Windows.Forms.Button()
        Me.ExBtn = New System.Windows.Forms.Button()
        Me.CndGbx = New System.Windows.Forms.GroupBox()
        Me.TtlLbl = New System.Windows.Forms.Label()
        Me.TtlTbx = New System.Windows.Forms.TextBox()
        Me.FltLbl = New System.Windows.Forms.Label()
        Me.FltrTbx = New System.Windows.Forms.TextBox()
        Me.SubFCbx = New System.Windows.Forms.CheckBox()
        Me.SysFCbx = New System.Windows.Forms.CheckBox()
        Me.HidFCbx = New System.Windows.Forms.CheckBox()
        Me.BFACbx = New System.Windows.Forms.CheckBox()
        Me.SKLbl = New System.Windows.Forms.Label()
        Me.SKNud = New System.Windows.Forms.NumericUpDown()
        Me.SKTrCbx = New System.Windows.Forms.CheckBox()
        Me.DELbl = New System.Windows.Forms.Label()
        Me.DENud = New System.Windows.Forms.NumericUpDown()
        Me.CndGbx.SuspendLayout()
        CType(Me.SKNud, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DENud, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LV
        '
        Me.LV.AllowDrop = True
        Me.LV.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.PasCol, Me.BFCol, Me.SubCol, Me.SysCol, Me.HidCol, Me.FltCol, Me.ExCol, Me.SKCol, Me.DECol})
        Me.LV.FullRowSelect = True
        Me.LV.HideSelection = False
        Me.LV.Location = New System.Drawing.Point(3, 3)
        Me.LV.MultiSelect = False
        Me.LV.Name = "LV"
        Me.LV.Size = New System.Drawing.Size(463, 188)
        Me.LV.TabIndex = 0
        Me.tips.SetToolTip(Me.LV, "バックアップするファイル・フォルダの一覧です。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ここへドラッグ＆ドロップして追加できます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "先頭行はドラッグ＆ドロップでバックアップした時の設定です。")
        Me.LV.UseCompatibleStateImageBehavior = False
        Me.LV.View = System.Windows.Forms.View.Details
        '
        'PasCol
        '
        Me.PasCol.Text = "保存対象"
        Me.PasCol.Width = 150
        '
        'BFCol
        '
        Me.BFCol.Text = "認証"
        Me.BFCol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.BFCol.Width = 36
        '
        'SubCol
        '
        Me.SubCol.Text = "サブ"
        Me.SubCol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.SubCol.Width = 36
        '
        'SysCol
        '
        Me.SysCol.Text = "シス"
        Me.SysCol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.SysCol.Width = 36
        '
        'HidCol
        '
        Me.HidCol.Text = "隠し"
        Me.HidCol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.HidCol.Width = 36
        '
        'FltCol
        '
        Me.FltCol.Text = "フィルタ"
        Me.FltCol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.FltCol.Width = 50
        '
        'ExCol
        '
        Me.ExCol.Text = "対象外"
        Me.ExCol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ExCol.Width = 44
        '
        'SKCol
        '
        Me.SKCol.Text = "世代"
        Me.SKCol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.SKCol.Width = 36
        '
        'DECol
        '
        Me.DECol.Text = "削除"
        Me.DECol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.DECol.Width = 36
        '
        'tips
        '
        Me.tips.AutomaticDelay = 400
        Me.tips.AutoPopDelay = 8000
        Me.tips.InitialDelay = 400
        Me.tips.ReshowDelay = 80
        '
        'AddBtn
        '
        Me.AddBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AddBtn.Location = New System.Drawing.Point(3, 196)
        Me.AddBtn.Name = "AddBtn"
        Me.AddBtn.Size = New System.Drawing.Size(75, 26)
        Me.AddBtn.TabIndex = 1
        Me.AddBtn.Text = "追加"
        Me.tips.SetToolTip(Me.AddBtn, "フォルダを選択して保存対象に追加します。")
        Me.AddBtn.UseVisualStyleBackColor = True
        '
        'RmvBtn
        '
        Me.RmvBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RmvBtn.Enabled = False
        Me.RmvBtn.Location = New System.Drawing.Point(84, 196)
        Me.RmvBtn.Name = "RmvBtn"
        Me.RmvBtn.Size = New System.Drawing.Size(75, 26)
        Me.RmvBtn.TabIndex = 2
        Me.RmvBtn.Text = "削除"
        Me.tips.SetToolTip(Me.RmvBtn, "選択した保存対象を一覧から外します。（保存済みのデータは削除しません）")
        Me.RmvBtn.UseVisualStyleBackColor = True
        '
        'ExBtn
        '
        Me.ExBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExBtn.Enabled = False
        Me.ExBtn.Location = New System.Drawing.Point(165, 196)
        Me.ExBtn.Name = "ExBtn"
        Me.ExBtn.Size = New System.Drawing.Size(110, 26)
        Me.ExBtn.TabIndex = 3
        Me.ExBtn.Text = "対象外の登録..."
        Me.tips.SetToolTip(Me.ExBtn, "選択したフォルダの中で、バックアップしないファイル・フォルダを指定します。")
        Me.ExBtn.UseVisualStyleBackColor = True
        '
        'CndGbx
        '
        Me.CndGbx.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CndGbx.Controls.Add(Me.TtlLbl)
        Me.CndGbx.Controls.Add(Me.TtlTbx)
        Me.CndGbx.Controls.Add(Me.FltLbl)
        Me.CndGbx.Controls.Add(Me.FltrTbx)
        Me.CndGbx.Controls.Add(Me.SubFCbx)
        Me.CndGbx.Controls.Add(Me.SysFCbx)
        Me.CndGbx.Controls.Add(Me.HidFCbx)
        Me.CndGbx.Controls.Add(Me.BFACbx)
        Me.CndGbx.Controls.Add(Me.SKLbl)
        Me.CndGbx.Controls.Add(Me.SKNud)
        Me.CndGbx.Controls.Add(Me.SKTrCbx)
        Me.CndGbx.Controls.Add(Me.DELbl)
        Me.CndGbx.Controls.Add(Me.DENud)
        Me.CndGbx.Enabled = False
        Me.CndGbx.Location = New System.Drawing.Point(3, 227)
        Me.CndGbx.Name = "CndGbx"
        Me.CndGbx.Size = New System.Drawing.Size(463, 139)
        Me.CndGbx.TabIndex = 4
        Me.CndGbx.TabStop = False
        Me.CndGbx.Text = "選択した保存対象の条件"
        '
        'TtlLbl
        '
        Me.TtlLbl.AutoSize = True
        Me.TtlLbl.Location = New System.Drawing.Point(8, 23)
        Me.TtlLbl.Name = "TtlLbl"
        Me.TtlLbl.Size = New System.Drawing.Size(48, 18)
        Me.TtlLbl.TabIndex = 0
        Me.TtlLbl.Text = "タイトル"
        '
        'TtlTbx
        '
        Me.TtlTbx.Location = New System.Drawing.Point(62, 20)
        Me.TtlTbx.Name = "TtlTbx"
        Me.TtlTbx.Size = New System.Drawing.Size(160, 25)
        Me.TtlTbx.TabIndex = 1
        Me.tips.SetToolTip(Me.TtlTbx, "保存先に作成するフォルダの名前です。")
        '
        'FltLbl
        '
        Me.FltLbl.AutoSize = True
        Me.FltLbl.Location = New System.Drawing.Point(236, 23)
        Me.FltLbl.Name = "FltLbl"
        Me.FltLbl.Size = New System.Drawing.Size(44, 18)
        Me.FltLbl.TabIndex = 2
        Me.FltLbl.Text = "フィルタ"
        '
        'FltrTbx
        '
        Me.FltrTbx.Location = New System.Drawing.Point(286, 20)
        Me.FltrTbx.Name = "FltrTbx"
        Me.FltrTbx.Size = New System.Drawing.Size(166, 25)
        Me.FltrTbx.TabIndex = 3
        Me.tips.SetToolTip(Me.FltrTbx, "対象にするファイル名を指定します。（例：*.doc　すべては *）")
        '
        'SubFCbx
        '
        Me.SubFCbx.AutoSize = True
        Me.SubFCbx.Location = New System.Drawing.Point(11, 54)
        Me.SubFCbx.Name = "SubFCbx"
        Me.SubFCbx.Size = New System.Drawing.Size(93, 22)
        Me.SubFCbx.TabIndex = 4
        Me.SubFCbx.Text = "サブフォルダ"
        Me.SubFCbx.UseVisualStyleBackColor = True
        '
        'SysFCbx
        '
        Me.SysFCbx.AutoSize = True
        Me.SysFCbx.Location = New System.Drawing.Point(115, 54)
        Me.SysFCbx.Name = "SysFCbx"
        Me.SysFCbx.Size = New System.Drawing.Size(111, 22)
        Me.SysFCbx.TabIndex = 5
        Me.SysFCbx.Text = "システムファイル"
        Me.SysFCbx.UseVisualStyleBackColor = True
        '
        'HidFCbx
        '
        Me.HidFCbx.AutoSize = True
        Me.HidFCbx.Location = New System.Drawing.Point(237, 54)
        Me.HidFCbx.Name = "HidFCbx"
        Me.HidFCbx.Size = New System.Drawing.Size(99, 22)
        Me.HidFCbx.TabIndex = 6
        Me.HidFCbx.Text = "隠しファイル"
        Me.HidFCbx.UseVisualStyleBackColor = True
        '
        'BFACbx
        '
        Me.BFACbx.AutoSize = True
        Me.BFACbx.Location = New System.Drawing.Point(349, 54)
        Me.BFACbx.Name = "BFACbx"
        Me.BFACbx.Size = New System.Drawing.Size(79, 22)
        Me.BFACbx.TabIndex = 7
        Me.BFACbx.Text = "認証実施"
        Me.tips.SetToolTip(Me.BFACbx, "対象フォルダに認証情報（BackTrunkFriend.ky）を作成し、接続先を確認します。")
        Me.BFACbx.UseVisualStyleBackColor = True
        '
        'SKLbl
        '
        Me.SKLbl.AutoSize = True
        Me.SKLbl.Location = New System.Drawing.Point(8, 87)
        Me.SKLbl.Name = "SKLbl"
        Me.SKLbl.Size = New System.Drawing.Size(80, 18)
        Me.SKLbl.TabIndex = 8
        Me.SKLbl.Text = "世代管理数"
        '
        'SKNud
        '
        Me.SKNud.Location = New System.Drawing.Point(94, 84)
        Me.SKNud.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.SKNud.Name = "SKNud"
        Me.SKNud.Size = New System.Drawing.Size(56, 25)
        Me.SKNud.TabIndex = 9
        Me.tips.SetToolTip(Me.SKNud, "更新前のファイルを残す世代数です。（0で世代管理なし）")
        '
        'SKTrCbx
        '
        Me.SKTrCbx.AutoSize = True
        Me.SKTrCbx.Location = New System.Drawing.Point(165, 86)
        Me.SKTrCbx.Name = "SKTrCbx"
        Me.SKTrCbx.Size = New System.Drawing.Size(243, 22)
        Me.SKTrCbx.TabIndex = 10
        Me.SKTrCbx.Text = "あふれた世代はゴミ箱に移動する"
        Me.tips.SetToolTip(Me.SKTrCbx, "保存先が固定ディスクの場合に指定できます。")
        Me.SKTrCbx.UseVisualStyleBackColor = True
        '
        'DELbl
        '
        Me.DELbl.AutoSize = True
        Me.DELbl.Location = New System.Drawing.Point(8, 114)
        Me.DELbl.Name = "DELbl"
        Me.DELbl.Size = New System.Drawing.Size(140, 18)
        Me.DELbl.TabIndex = 11
        Me.DELbl.Text = "削除データの保存日数"
        '
        'DENud
        '
        Me.DENud.Location = New System.Drawing.Point(154, 111)
        Me.DENud.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.DENud.Name = "DENud"
        Me.DENud.Size = New System.Drawing.Size(64, 25)
        Me.DENud.TabIndex = 12
        Me.tips.SetToolTip(Me.DENud, "元の場所から削除されたファイルを保存先に残す日数です。")
        '
        'Cnf2_SFcnf
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.CndGbx)
        Me.Controls.Add(Me.ExBtn)
        Me.Controls.Add(Me.RmvBtn)
        Me.Controls.Add(Me.AddBtn)
        Me.Controls.Add(Me.LV)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "Cnf2_SFcnf"
        Me.Size = New System.Drawing.Size(469, 369)
        Me.CndGbx.ResumeLayout(False)
        Me.CndGbx.PerformLayout()
        CType(Me.SKNud, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DENud, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LV As System.Windows.Forms.ListView
    Private WithEvents PasCol As System.Windows.Forms.ColumnHeader
    Private WithEvents BFCol As System.Windows.Forms.ColumnHeader
    Private WithEvents SubCol As System.Windows.Forms.ColumnHeader
    Private WithEvents SysCol As System.Windows.Forms.ColumnHeader
    Private WithEvents HidCol As System.Windows.Forms.ColumnHeader
    Private WithEvents FltCol As System.Windows.Forms.ColumnHeader
    Private WithEvents ExCol As System.Windows.Forms.ColumnHeader
    Private WithEvents SKCol As System.Windows.Forms.ColumnHeader
    Private WithEvents DECol As System.Windows.Forms.ColumnHeader
    Private WithEvents tips As System.Windows.Forms.ToolTip
    Friend WithEvents AddBtn As System.Windows.Forms.Button
    Friend WithEvents RmvBtn As System.Windows.Forms.Button
    Friend WithEvents ExBtn As System.Windows.Forms.Button
    Friend WithEvents CndGbx As System.Windows.Forms.GroupBox
    Private WithEvents TtlLbl As System.Windows.Forms.Label
    Friend WithEvents TtlTbx As System.Windows.Forms.TextBox
    Private WithEvents FltLbl As System.Windows.Forms.Label
    Friend WithEvents FltrTbx As System.Windows.Forms.TextBox
    Friend WithEvents SubFCbx As System.Windows.Forms.CheckBox
    Friend WithEvents SysFCbx As System.Windows.Forms.CheckBox
    Friend WithEvents HidFCbx As System.Windows.Forms.CheckBox
    Friend WithEvents BFACbx As System.Windows.Forms.CheckBox
    Private WithEvents SKLbl As System.Windows.Forms.Label
    Friend WithEvents SKNud As System.Windows.Forms.NumericUpDown
    Friend WithEvents SKTrCbx As System.Windows.Forms.CheckBox
    Private WithEvents DELbl As System.Windows.Forms.Label
    Friend WithEvents DENud As System.Windows.Forms.NumericUpDown

End Class
