Partial Class ntfyIcon
    Inherits System.ComponentModel.Component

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

    'コンポーネント デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャはコンポーネント デザイナに必要です。
    'コンポーネント デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ntfyIcon))
        Me.ntfy = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Mstrp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.BM = New System.Windows.Forms.ToolStripMenuItem()
        Me.BMSpltr = New System.Windows.Forms.ToolStripSeparator()
        Me.BZ = New System.Windows.Forms.ToolStripMenuItem()
        Me.BE = New System.Windows.Forms.ToolStripMenuItem()
        Me.BL = New System.Windows.Forms.ToolStripMenuItem()
        Me.BR = New System.Windows.Forms.ToolStripMenuItem()
        Me.BSpltr = New System.Windows.Forms.ToolStripSeparator()
        Me.Mof = New System.Windows.Forms.ToolStripMenuItem()
        Me.MofB = New System.Windows.Forms.ToolStripMenuItem()
        Me.MSpltr = New System.Windows.Forms.ToolStripSeparator()
        Me.Cnf = New System.Windows.Forms.ToolStripMenuItem()
        Me.Hlp = New System.Windows.Forms.ToolStripMenuItem()
        Me.Inf = New System.Windows.Forms.ToolStripMenuItem()
        Me.CSpltr = New System.Windows.Forms.ToolStripSeparator()
        Me.BD = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bex = New System.Windows.Forms.ToolStripMenuItem()
        Me.DF = New System.Windows.Forms.ToolStripMenuItem()
        Me.SK = New System.Windows.Forms.ToolStripMenuItem()
        Me.MF = New System.Windows.Forms.ToolStripMenuItem()
        Me.LG = New System.Windows.Forms.ToolStripMenuItem()
        Me.Espltr = New System.Windows.Forms.ToolStripSeparator()
        Me.AB = New System.Windows.Forms.ToolStripMenuItem()
        Me.Stp = New System.Windows.Forms.ToolStripMenuItem()
        Me.QSpltr = New System.Windows.Forms.ToolStripSeparator()
        Me.AE = New System.Windows.Forms.ToolStripMenuItem()
        Me.rogo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mstrp.SuspendLayout()
        '
        'ntfy
        '
        Me.ntfy.ContextMenuStrip = Me.Mstrp
        Me.ntfy.Text = "BackTrunk"
        '
        'Mstrp
        '
        Me.Mstrp.BackColor = System.Drawing.Color.White
        Me.Mstrp.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Mstrp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BM, Me.BMSpltr, Me.BZ, Me.BE, Me.BL, Me.BR, Me.BSpltr, Me.Mof, Me.MofB, Me.MSpltr, Me.Cnf, Me.Hlp, Me.Inf, Me.CSpltr, Me.BD, Me.MF, Me.LG, Me.Espltr, Me.AB, Me.Stp, Me.QSpltr, Me.AE, Me.rogo})
        Me.Mstrp.Name = "Mstrp"
        Me.Mstrp.Size = New System.Drawing.Size(249, 450)
        '
        'BM
        '
        Me.BM.BackColor = System.Drawing.Color.Transparent
        Me.BM.Image = My.Resources.Resources.TM_Bstart
        Me.BM.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BM.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.BM.Name = "BM"
        Me.BM.Padding = New System.Windows.Forms.Padding(0)
        Me.BM.Size = New System.Drawing.Size(196, 24)
        Me.BM.Text = "バックアップ開始"
        Me.BM.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BM.ToolTipText = "バックアップを開始します。"
        '
        'BMSpltr
        '
        Me.BMSpltr.BackColor = System.Drawing.Color.Transparent
        Me.BMSpltr.ForeColor = System.Drawing.SystemColors.Control
        Me.BMSpltr.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.BMSpltr.Name = "BMSpltr"
        Me.BMSpltr.Size = New System.Drawing.Size(193, 6)
        '
        'BZ
        '
        Me.BZ.BackColor = System.Drawing.Color.Transparent
        Me.BZ.Image = My.Resources.Resources.TM_Bslp
        Me.BZ.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BZ.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.BZ.Name = "BZ"
        Me.BZ.Padding = New System.Windows.Forms.Padding(0)
        Me.BZ.Size = New System.Drawing.Size(196, 24)
        Me.BZ.Text = "バックアップ後スリープ"
        Me.BZ.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BZ.ToolTipText = "バックアップ終了後スリープします。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "開始後でも指定できます。"
        '
        'BE
        '
        Me.BE.BackColor = System.Drawing.Color.Transparent
        Me.BE.Image = My.Resources.Resources.TM_Bsht
        Me.BE.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BE.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.BE.Name = "BE"
        Me.BE.Padding = New System.Windows.Forms.Padding(0)
        Me.BE.Size = New System.Drawing.Size(196, 24)
        Me.BE.Text = "バックアップ後シャットダウン"
        Me.BE.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BE.ToolTipText = "バックアップ終了後シャットダウンします。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "バックアップ中で" & _
    "も指定できます。"
        '
        'BL
        '
        Me.BL.BackColor = System.Drawing.Color.Transparent
        Me.BL.Image = My.Resources.Resources.TM_Blof
        Me.BL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BL.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.BL.Name = "BL"
        Me.BL.Padding = New System.Windows.Forms.Padding(0)
        Me.BL.Size = New System.Drawing.Size(196, 24)
        Me.BL.Text = "バックアップ後ログオフ"
        Me.BL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BL.ToolTipText = "バックアップ終了後ログオフします。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "開始後でも指定できます。"
        '
        'BR
        '
        Me.BR.BackColor = System.Drawing.Color.Transparent
        Me.BR.Image = My.Resources.Resources.TM_Brbt
        Me.BR.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BR.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.BR.Name = "BR"
        Me.BR.Padding = New System.Windows.Forms.Padding(0)
        Me.BR.Size = New System.Drawing.Size(196, 24)
        Me.BR.Text = "バックアップ後再起動"
        Me.BR.ToolTipText = "バックアップ終了後再起動します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "開始後でも指定できます。"
        '
        'BSpltr
        '
        Me.BSpltr.BackColor = System.Drawing.Color.Transparent
        Me.BSpltr.ForeColor = System.Drawing.SystemColors.Control
        Me.BSpltr.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.BSpltr.Name = "BSpltr"
        Me.BSpltr.Size = New System.Drawing.Size(193, 6)
        '
        'Mof
        '
        Me.Mof.BackColor = System.Drawing.Color.Transparent
        Me.Mof.Image = My.Resources.Resources.TM_Mof_A
        Me.Mof.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Mof.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.Mof.Name = "Mof"
        Me.Mof.Padding = New System.Windows.Forms.Padding(0)
        Me.Mof.Size = New System.Drawing.Size(196, 24)
        Me.Mof.Text = "画面オフ"
        Me.Mof.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Mof.ToolTipText = "モニターを省電力状態にします。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "バックアップに関係なく利用できます。"
        '
        'MofB
        '
        Me.MofB.BackColor = System.Drawing.Color.Transparent
        Me.MofB.Image = My.Resources.Resources.TM_BMof
        Me.MofB.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MofB.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MofB.Name = "MofB"
        Me.MofB.Padding = New System.Windows.Forms.Padding(0)
        Me.MofB.Size = New System.Drawing.Size(196, 24)
        Me.MofB.Text = "画面オフしてバックアップ"
        Me.MofB.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MofB.ToolTipText = "モニターを省電力にしバックアップを開始します。"
        '
        'MSpltr
        '
        Me.MSpltr.BackColor = System.Drawing.Color.Transparent
        Me.MSpltr.ForeColor = System.Drawing.SystemColors.Control
        Me.MSpltr.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MSpltr.Name = "MSpltr"
        Me.MSpltr.Size = New System.Drawing.Size(193, 6)
        '
        'Cnf
        '
        Me.Cnf.BackColor = System.Drawing.Color.Transparent
        Me.Cnf.Image = My.Resources.Resources.TM_cnf
        Me.Cnf.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Cnf.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.Cnf.Name = "Cnf"
        Me.Cnf.Padding = New System.Windows.Forms.Padding(0)
        Me.Cnf.Size = New System.Drawing.Size(248, 24)
        Me.Cnf.Text = "設定"
        Me.Cnf.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Hlp
        '
        Me.Hlp.BackColor = System.Drawing.Color.Transparent
        Me.Hlp.Image = My.Resources.Resources.TM_hlp
        Me.Hlp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Hlp.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.Hlp.Name = "Hlp"
        Me.Hlp.Padding = New System.Windows.Forms.Padding(0)
        Me.Hlp.Size = New System.Drawing.Size(248, 24)
        Me.Hlp.Text = "ヘルプ"
        Me.Hlp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Inf
        '
        Me.Inf.BackColor = System.Drawing.Color.Transparent
        Me.Inf.Image = My.Resources.Resources.TM_info
        Me.Inf.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Inf.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.Inf.Name = "Inf"
        Me.Inf.Padding = New System.Windows.Forms.Padding(0)
        Me.Inf.Size = New System.Drawing.Size(248, 24)
        Me.Inf.Text = "情報"
        '
        'CSpltr
        '
        Me.CSpltr.BackColor = System.Drawing.Color.Transparent
        Me.CSpltr.ForeColor = System.Drawing.SystemColors.Control
        Me.CSpltr.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.CSpltr.Name = "CSpltr"
        Me.CSpltr.Size = New System.Drawing.Size(193, 6)
        '
        'BD
        '
        Me.BD.BackColor = System.Drawing.Color.Transparent
        Me.BD.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Bex, Me.DF, Me.SK})
        Me.BD.Image = My.Resources.Resources.TM_tool
        Me.BD.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BD.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.BD.Name = "BD"
        Me.BD.Padding = New System.Windows.Forms.Padding(0)
        Me.BD.Size = New System.Drawing.Size(196, 24)
        Me.BD.Text = "バックアップデータ"
        Me.BD.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BD.ToolTipText = "バックアップされたデータの状況が確認できます。"
        '
        'Bex
        '
        Me.Bex.BackColor = System.Drawing.Color.Transparent
        Me.Bex.Image = My.Resources.Resources.TM_fo
        Me.Bex.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Bex.Margin = New System.Windows.Forms.Padding(0, 0, -10, 0)
        Me.Bex.Name = "Bex"
        Me.Bex.Size = New System.Drawing.Size(184, 22)
        Me.Bex.Text = "フォルダを開く"
        Me.Bex.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Bex.ToolTipText = "バックアップフォルダをエクスプローラーで開きます。"
        '
        'DF
        '
        Me.DF.BackColor = System.Drawing.Color.Transparent
        Me.DF.Image = My.Resources.Resources.TM_de
        Me.DF.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DF.Margin = New System.Windows.Forms.Padding(0, 0, -10, 0)
        Me.DF.Name = "DF"
        Me.DF.Size = New System.Drawing.Size(184, 22)
        Me.DF.Text = "削除ファイルの整理"
        Me.DF.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DF.ToolTipText = "削除したファイルで保管されている内容を確認できます。"
        '
        'SK
        '
        Me.SK.BackColor = System.Drawing.Color.Transparent
        Me.SK.Image = My.Resources.Resources.TM_sk
        Me.SK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SK.Margin = New System.Windows.Forms.Padding(0, 0, -10, 0)
        Me.SK.Name = "SK"
        Me.SK.Size = New System.Drawing.Size(184, 22)
        Me.SK.Text = "世代確認"
        Me.SK.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SK.ToolTipText = "世代管理の状況を確認します。"
        '
        'MF
        '
        Me.MF.BackColor = System.Drawing.Color.Transparent
        Me.MF.Image = My.Resources.Resources.TM_Mi
        Me.MF.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MF.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MF.Name = "MF"
        Me.MF.Padding = New System.Windows.Forms.Padding(0)
        Me.MF.Size = New System.Drawing.Size(196, 24)
        Me.MF.Text = "未処理データの再処理"
        Me.MF.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MF.ToolTipText = "未処理データが発生しています。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "状況を確認する場合はここからフ" & _
    "ァイル名が確認できます。"
        Me.MF.Visible = False
        '
        'LG
        '
        Me.LG.BackColor = System.Drawing.Color.Transparent
        Me.LG.Image = My.Resources.Resources.TM_Lg
        Me.LG.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LG.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.LG.Name = "LG"
        Me.LG.Padding = New System.Windows.Forms.Padding(0)
        Me.LG.Size = New System.Drawing.Size(196, 24)
        Me.LG.Text = "ログを確認する"
        Me.LG.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Espltr
        '
        Me.Espltr.BackColor = System.Drawing.Color.Transparent
        Me.Espltr.ForeColor = System.Drawing.SystemColors.Control
        Me.Espltr.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.Espltr.Name = "Espltr"
        Me.Espltr.Size = New System.Drawing.Size(193, 6)
        '
        'AB
        '
        Me.AB.BackColor = System.Drawing.Color.Transparent
        Me.AB.Enabled = False
        Me.AB.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AB.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.AB.Name = "AB"
        Me.AB.Padding = New System.Windows.Forms.Padding(0)
        Me.AB.Size = New System.Drawing.Size(196, 24)
        Me.AB.Text = "自動バックアップ"
        '
        'Stp
        '
        Me.Stp.BackColor = System.Drawing.Color.Transparent
        Me.Stp.Image = My.Resources.Resources.TM_bstp
        Me.Stp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Stp.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.Stp.Name = "Stp"
        Me.Stp.Padding = New System.Windows.Forms.Padding(0)
        Me.Stp.Size = New System.Drawing.Size(196, 24)
        Me.Stp.Text = "中止する"
        Me.Stp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Stp.Visible = False
        '
        'QSpltr
        '
        Me.QSpltr.BackColor = System.Drawing.Color.Transparent
        Me.QSpltr.ForeColor = System.Drawing.SystemColors.Control
        Me.QSpltr.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.QSpltr.Name = "QSpltr"
        Me.QSpltr.Size = New System.Drawing.Size(193, 6)
        '
        'AE
        '
        Me.AE.BackColor = System.Drawing.Color.Transparent
        Me.AE.Image = My.Resources.Resources.TM_close
        Me.AE.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AE.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.AE.Name = "AE"
        Me.AE.Padding = New System.Windows.Forms.Padding(0)
        Me.AE.Size = New System.Drawing.Size(196, 24)
        Me.AE.Text = "終了"
        Me.AE.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rogo
        '
        Me.rogo.BackColor = System.Drawing.Color.Transparent
        Me.rogo.BackgroundImage = CType(resources.GetObject("rogo.BackgroundImage"), System.Drawing.Image)
        Me.rogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rogo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.None
        Me.rogo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.rogo.Name = "rogo"
        Me.rogo.Padding = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.rogo.Size = New System.Drawing.Size(248, 26)
        Me.rogo.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.Mstrp.ResumeLayout(False)

    End Sub
    Private WithEvents ntfy As System.Windows.Forms.NotifyIcon
    Private WithEvents Mstrp As System.Windows.Forms.ContextMenuStrip
    Private WithEvents BM As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents BMSpltr As System.Windows.Forms.ToolStripSeparator
    Private WithEvents BE As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents BZ As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents BL As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents BR As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents BSpltr As System.Windows.Forms.ToolStripSeparator
    Private WithEvents Mof As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MofB As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MSpltr As System.Windows.Forms.ToolStripSeparator
    Private WithEvents Cnf As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Hlp As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Inf As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents CSpltr As System.Windows.Forms.ToolStripSeparator
    Private WithEvents BD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Bex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DF As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents LG As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MF As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Espltr As System.Windows.Forms.ToolStripSeparator
    Private WithEvents AB As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Stp As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents AE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SK As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents QSpltr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents rogo As System.Windows.Forms.ToolStripMenuItem

End Class
