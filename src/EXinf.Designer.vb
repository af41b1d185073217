<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EXinf
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim SplitContainer1 As System.Windows.Forms.SplitContainer
        Dim SplitContainer2 As System.Windows.Forms.SplitContainer
        Dim SplitContainer3 As System.Windows.Forms.SplitContainer
        Dim SplitContainer4 As System.Windows.Forms.SplitContainer
        Dim Label1 As System.Windows.Forms.Label
        Dim SplitContainer5 As System.Windows.Forms.SplitContainer
        Dim Label2 As System.Windows.Forms.Label
        Dim SplitContainer6 As System.Windows.Forms.SplitContainer
        Dim TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
        Dim CLsBtn As System.Windows.Forms.Button
        Dim ToolTip1 As System.Windows.Forms.ToolTip
        Me.MLbl = New System.Windows.Forms.Label()
        Me.exFltrGBx = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.exFltrCBx = New System.Windows.Forms.ComboBox()
        Me.EFLbl = New System.Windows.Forms.Label()
        Me.ExDelBtn = New System.Windows.Forms.Button()
        Me.EXAddBtn = New System.Windows.Forms.Button()
        Me.TV = New System.Windows.Forms.TreeView()
        Me.EXadBtn = New System.Windows.Forms.Button()
        Me.ExRmvBtn = New System.Windows.Forms.Button()
        Me.ExClrBtn = New System.Windows.Forms.Button()
        Me.EXTV = New System.Windows.Forms.TreeView()
        Me.HlpPbx = New System.Windows.Forms.PictureBox()
        Me.ssLnk = New System.Windows.Forms.LinkLabel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.AexFltrCBx = New System.Windows.Forms.ComboBox()
        Me.AEFLbl = New System.Windows.Forms.Label()
        Me.AEXDelBtn = New System.Windows.Forms.Button()
        Me.AEXAddBtn = New System.Windows.Forms.Button()
        Me.SLbl = New System.Windows.Forms.Label()
        Me.Tcms = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TMvMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Xcms = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.XMvMenu = New System.Windows.Forms.ToolStripMenuItem()
        SplitContainer1 = New System.Windows.Forms.SplitContainer()
        SplitContainer2 = New System.Windows.Forms.SplitContainer()
        SplitContainer3 = New System.Windows.Forms.SplitContainer()
        SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Label1 = New System.Windows.Forms.Label()
        SplitContainer5 = New System.Windows.Forms.SplitContainer()
        Label2 = New System.Windows.Forms.Label()
        SplitContainer6 = New System.Windows.Forms.SplitContainer()
        TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        CLsBtn = New System.Windows.Forms.Button()
        ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        SplitContainer1.Panel1.SuspendLayout()
        SplitContainer1.Panel2.SuspendLayout()
        SplitContainer1.SuspendLayout()
        Me.exFltrGBx.SuspendLayout()
        SplitContainer2.Panel1.SuspendLayout()
        SplitContainer2.Panel2.SuspendLayout()
        SplitContainer2.SuspendLayout()
        SplitContainer3.Panel1.SuspendLayout()
        SplitContainer3.Panel2.SuspendLayout()
        SplitContainer3.SuspendLayout()
        SplitContainer4.Panel1.SuspendLayout()
        SplitContainer4.Panel2.SuspendLayout()
        SplitContainer4.SuspendLayout()
        SplitContainer5.Panel1.SuspendLayout()
        SplitContainer5.Panel2.SuspendLayout()
        SplitContainer5.SuspendLayout()
        SplitContainer6.Panel1.SuspendLayout()
        SplitContainer6.Panel2.SuspendLayout()
        SplitContainer6.SuspendLayout()
        CType(Me.HlpPbx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        TableLayoutPanel1.SuspendLayout()
        Me.Tcms.SuspendLayout()
        Me.Xcms.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        SplitContainer1.IsSplitterFixed = True
        SplitContainer1.Location = New System.Drawing.Point(0, 0)
        SplitContainer1.Name = "SplitContainer1"
        SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        SplitContainer1.Panel1.Controls.Add(Me.MLbl)
        SplitContainer1.Panel1.Controls.Add(Me.exFltrGBx)
        '
        'SplitContainer1.Panel2
        '
        SplitContainer1.Panel2.Controls.Add(SplitContainer2)
        SplitContainer1.Size = New System.Drawing.Size(614, 473)
        SplitContainer1.SplitterDistance = 104
        SplitContainer1.TabIndex = 0
        SplitContainer1.TabStop = False
        '
        'MLbl
        '
        Me.MLbl.Dock = System.Windows.Forms.DockStyle.Top
        Me.MLbl.Location = New System.Drawing.Point(0, 0)
        Me.MLbl.Name = "MLbl"
        Me.MLbl.Padding = New System.Windows.Forms.Padding(10, 7, 10, 0)
        Me.MLbl.Size = New System.Drawing.Size(614, 65)
        Me.MLbl.TabIndex = 0
        Me.MLbl.Text = "～フォルダのバックアップ対象を表示しています。対象外にしたいファイル／フォルダがある場合は一" & _
            "番上の対象外ノードのドラッグしてください。"
        ToolTip1.SetToolTip(Me.MLbl, "画面起動直後、ファイル総数の計算をしています。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ファイル数が多い場合、下部に総数が表示される" & _
                "まで時間がかかります。")
        '
        'exFltrGBx
        '
        Me.exFltrGBx.Controls.Add(Me.Label4)
        Me.exFltrGBx.Controls.Add(Me.exFltrCBx)
        Me.exFltrGBx.Controls.Add(Me.EFLbl)
        Me.exFltrGBx.Controls.Add(Me.ExDelBtn)
        Me.exFltrGBx.Controls.Add(Me.EXAddBtn)
        Me.exFltrGBx.Location = New System.Drawing.Point(11, 60)
        Me.exFltrGBx.Name = "exFltrGBx"
        Me.exFltrGBx.Size = New System.Drawing.Size(592, 44)
        Me.exFltrGBx.TabIndex = 1
        Me.exFltrGBx.TabStop = False
        ToolTip1.SetToolTip(Me.exFltrGBx, "フィルタ形式で対象外ファイルを指定できます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "（* を使用可能）")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(188, 18)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "対象外をフィルタで指定します。"
        '
        'exFltrCBx
        '
        Me.exFltrCBx.FormattingEnabled = True
        Me.exFltrCBx.Location = New System.Drawing.Point(346, 13)
        Me.exFltrCBx.Name = "exFltrCBx"
        Me.exFltrCBx.Size = New System.Drawing.Size(146, 26)
        Me.exFltrCBx.TabIndex = 2
        ToolTip1.SetToolTip(Me.exFltrCBx, "追加する場合はここに入力し「追加」を押してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "確認するときは右の下矢印をクリックしてください。")
        '
        'EFLbl
        '
        Me.EFLbl.Location = New System.Drawing.Point(271, 17)
        Me.EFLbl.Name = "EFLbl"
        Me.EFLbl.Size = New System.Drawing.Size(69, 22)
        Me.EFLbl.TabIndex = 3
        Me.EFLbl.Text = "（なし）"
        Me.EFLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ExDelBtn
        '
        Me.ExDelBtn.Location = New System.Drawing.Point(544, 13)
        Me.ExDelBtn.Name = "ExDelBtn"
        Me.ExDelBtn.Size = New System.Drawing.Size(40, 26)
        Me.ExDelBtn.TabIndex = 1
        Me.ExDelBtn.Text = "削除"
        ToolTip1.SetToolTip(Me.ExDelBtn, "選択したフィルタを削除します。")
        Me.ExDelBtn.UseVisualStyleBackColor = True
        '
        'EXAddBtn
        '
        Me.EXAddBtn.Location = New System.Drawing.Point(498, 13)
        Me.EXAddBtn.Name = "EXAddBtn"
        Me.EXAddBtn.Size = New System.Drawing.Size(40, 26)
        Me.EXAddBtn.TabIndex = 0
        Me.EXAddBtn.Text = "追加"
        ToolTip1.SetToolTip(Me.EXAddBtn, "入力したフィルタを追加します。")
        Me.EXAddBtn.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        SplitContainer2.IsSplitterFixed = True
        SplitContainer2.Location = New System.Drawing.Point(0, 0)
        SplitContainer2.Name = "SplitContainer2"
        SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        SplitContainer2.Panel1.Controls.Add(SplitContainer3)
        '
        'SplitContainer2.Panel2
        '
        SplitContainer2.Panel2.Controls.Add(Me.HlpPbx)
        SplitContainer2.Panel2.Controls.Add(Me.ssLnk)
        SplitContainer2.Panel2.Controls.Add(Me.GroupBox1)
        SplitContainer2.Panel2.Controls.Add(Me.SLbl)
        SplitContainer2.Panel2.Controls.Add(TableLayoutPanel1)
        SplitContainer2.Size = New System.Drawing.Size(614, 365)
        SplitContainer2.SplitterDistance = 268
        SplitContainer2.TabIndex = 0
        '
        'SplitContainer3
        '
        SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        SplitContainer3.Location = New System.Drawing.Point(0, 0)
        SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        SplitContainer3.Panel1.Controls.Add(SplitContainer4)
        SplitContainer3.Panel1.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        '
        'SplitContainer3.Panel2
        '
        SplitContainer3.Panel2.Controls.Add(SplitContainer5)
        SplitContainer3.Panel2.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        SplitContainer3.Size = New System.Drawing.Size(614, 268)
        SplitContainer3.SplitterDistance = 280
        SplitContainer3.SplitterWidth = 5
        SplitContainer3.TabIndex = 0
        SplitContainer3.TabStop = False
        '
        'SplitContainer4
        '
        SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        SplitContainer4.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        SplitContainer4.IsSplitterFixed = True
        SplitContainer4.Location = New System.Drawing.Point(10, 0)
        SplitContainer4.Name = "SplitContainer4"
        SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        SplitContainer4.Panel1.Controls.Add(Label1)
        '
        'SplitContainer4.Panel2
        '
        SplitContainer4.Panel2.Controls.Add(Me.TV)
        SplitContainer4.Size = New System.Drawing.Size(270, 268)
        SplitContainer4.SplitterDistance = 25
        SplitContainer4.SplitterWidth = 1
        SplitContainer4.TabIndex = 0
        SplitContainer4.TabStop = False
        '
        'Label1
        '
        Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Label1.Location = New System.Drawing.Point(0, 0)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(270, 25)
        Label1.TabIndex = 0
        Label1.Text = "バックアップ対象"
        Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TV
        '
        Me.TV.AllowDrop = True
        Me.TV.ContextMenuStrip = Me.Tcms
        Me.TV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TV.HideSelection = False
        Me.TV.Location = New System.Drawing.Point(0, 0)
        Me.TV.Name = "TV"
        Me.TV.Size = New System.Drawing.Size(270, 242)
        Me.TV.TabIndex = 0
        ToolTip1.SetToolTip(Me.TV, "選択するとサイズやファイル数などの情報を下部に表示します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'SplitContainer5
        '
        SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        SplitContainer5.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        SplitContainer5.IsSplitterFixed = True
        SplitContainer5.Location = New System.Drawing.Point(0, 0)
        SplitContainer5.Name = "SplitContainer5"
        SplitContainer5.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer5.Panel1
        '
        SplitContainer5.Panel1.Controls.Add(Label2)
        '
        'SplitContainer5.Panel2
        '
        SplitContainer5.Panel2.Controls.Add(SplitContainer6)
        SplitContainer5.Size = New System.Drawing.Size(319, 268)
        SplitContainer5.SplitterDistance = 25
        SplitContainer5.SplitterWidth = 1
        SplitContainer5.TabIndex = 1
        SplitContainer5.TabStop = False
        '
        'Label2
        '
        Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Label2.Location = New System.Drawing.Point(0, 0)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(319, 25)
        Label2.TabIndex = 1
        Label2.Text = "　　　　 対象外にするファイル／フォルダ"
        Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SplitContainer6
        '
        SplitContainer6.Dock = System.Windows.Forms.DockStyle.Fill
        SplitContainer6.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        SplitContainer6.IsSplitterFixed = True
        SplitContainer6.Location = New System.Drawing.Point(0, 0)
        SplitContainer6.Name = "SplitContainer6"
        '
        'SplitContainer6.Panel1
        '
        SplitContainer6.Panel1.Controls.Add(Me.EXadBtn)
        SplitContainer6.Panel1.Controls.Add(Me.ExRmvBtn)
        SplitContainer6.Panel1.Controls.Add(Me.ExClrBtn)
        '
        'SplitContainer6.Panel2
        '
        SplitContainer6.Panel2.Controls.Add(Me.EXTV)
        SplitContainer6.Size = New System.Drawing.Size(319, 242)
        SplitContainer6.SplitterWidth = 2
        SplitContainer6.TabIndex = 0
        SplitContainer6.TabStop = False
        '
        'EXadBtn
        '
        Me.EXadBtn.Enabled = False
        Me.EXadBtn.Location = New System.Drawing.Point(7, 36)
        Me.EXadBtn.Name = "EXadBtn"
        Me.EXadBtn.Size = New System.Drawing.Size(32, 30)
        Me.EXadBtn.TabIndex = 2
        Me.EXadBtn.Text = "≥"
        ToolTip1.SetToolTip(Me.EXadBtn, "バックアップ対象の選択行を" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "対象外にします。")
        Me.EXadBtn.UseVisualStyleBackColor = True
        '
        'ExRmvBtn
        '
        Me.ExRmvBtn.Enabled = False
        Me.ExRmvBtn.Location = New System.Drawing.Point(7, 93)
        Me.ExRmvBtn.Name = "ExRmvBtn"
        Me.ExRmvBtn.Size = New System.Drawing.Size(32, 30)
        Me.ExRmvBtn.TabIndex = 1
        Me.ExRmvBtn.Text = "≤"
        ToolTip1.SetToolTip(Me.ExRmvBtn, "対象外にする～ の選択行を" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "対象外解除します。")
        Me.ExRmvBtn.UseVisualStyleBackColor = True
        '
        'ExClrBtn
        '
        Me.ExClrBtn.Enabled = False
        Me.ExClrBtn.Location = New System.Drawing.Point(7, 187)
        Me.ExClrBtn.Name = "ExClrBtn"
        Me.ExClrBtn.Size = New System.Drawing.Size(32, 30)
        Me.ExClrBtn.TabIndex = 0
        Me.ExClrBtn.Text = "✘"
        ToolTip1.SetToolTip(Me.ExClrBtn, "全解除" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "対象外解除します")
        Me.ExClrBtn.UseVisualStyleBackColor = True
        '
        'EXTV
        '
        Me.EXTV.AllowDrop = True
        Me.EXTV.ContextMenuStrip = Me.Xcms
        Me.EXTV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EXTV.HideSelection = False
        Me.EXTV.Location = New System.Drawing.Point(0, 0)
        Me.EXTV.Name = "EXTV"
        Me.EXTV.Size = New System.Drawing.Size(267, 242)
        Me.EXTV.TabIndex = 1
        ToolTip1.SetToolTip(Me.EXTV, "対象外にしたいファイルを追加するには、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ここにドラッグします。")
        '
        'HlpPbx
        '
        Me.HlpPbx.Cursor = System.Windows.Forms.Cursors.Hand
        Me.HlpPbx.Image = My.Resources.Resources.Hlp
        Me.HlpPbx.Location = New System.Drawing.Point(10, 49)
        Me.HlpPbx.Name = "HlpPbx"
        Me.HlpPbx.Size = New System.Drawing.Size(30, 30)
        Me.HlpPbx.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.HlpPbx.TabIndex = 3
        Me.HlpPbx.TabStop = False
        ToolTip1.SetToolTip(Me.HlpPbx, "ヘルプを起動します。")
        '
        'ssLnk
        '
        Me.ssLnk.AutoSize = True
        Me.ssLnk.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.ssLnk.Location = New System.Drawing.Point(42, 66)
        Me.ssLnk.Name = "ssLnk"
        Me.ssLnk.Size = New System.Drawing.Size(0, 18)
        Me.ssLnk.TabIndex = 2
        ToolTip1.SetToolTip(Me.ssLnk, "全ファイルの合計を表示します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "計算中 表示が出ている場合は計算終了後に表示します。")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.AexFltrCBx)
        Me.GroupBox1.Controls.Add(Me.AEFLbl)
        Me.GroupBox1.Controls.Add(Me.AEXDelBtn)
        Me.GroupBox1.Controls.Add(Me.AEXAddBtn)
        Me.GroupBox1.Location = New System.Drawing.Point(11, -2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(592, 44)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        ToolTip1.SetToolTip(Me.GroupBox1, "フィルタ形式で自動実行時の対象外ファイルを指定できます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "（* を使用可能）")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(274, 18)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "[自動実行時] の対象外をフィルタで指定します。"
        '
        'AexFltrCBx
        '
        Me.AexFltrCBx.FormattingEnabled = True
        Me.AexFltrCBx.Location = New System.Drawing.Point(346, 13)
        Me.AexFltrCBx.Name = "AexFltrCBx"
        Me.AexFltrCBx.Size = New System.Drawing.Size(146, 26)
        Me.AexFltrCBx.TabIndex = 2
        ToolTip1.SetToolTip(Me.AexFltrCBx, "追加する場合はここに入力し「追加」を押してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "確認するときは右の下矢印をクリックしてください。")
        '
        'AEFLbl
        '
        Me.AEFLbl.Location = New System.Drawing.Point(271, 17)
        Me.AEFLbl.Name = "AEFLbl"
        Me.AEFLbl.Size = New System.Drawing.Size(69, 22)
        Me.AEFLbl.TabIndex = 3
        Me.AEFLbl.Text = "（なし）"
        Me.AEFLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'AEXDelBtn
        '
        Me.AEXDelBtn.Location = New System.Drawing.Point(544, 13)
        Me.AEXDelBtn.Name = "AEXDelBtn"
        Me.AEXDelBtn.Size = New System.Drawing.Size(40, 26)
        Me.AEXDelBtn.TabIndex = 1
        Me.AEXDelBtn.Text = "削除"
        ToolTip1.SetToolTip(Me.AEXDelBtn, "選択したフィルタを削除します。")
        Me.AEXDelBtn.UseVisualStyleBackColor = True
        '
        'AEXAddBtn
        '
        Me.AEXAddBtn.Location = New System.Drawing.Point(498, 13)
        Me.AEXAddBtn.Name = "AEXAddBtn"
        Me.AEXAddBtn.Size = New System.Drawing.Size(40, 26)
        Me.AEXAddBtn.TabIndex = 0
        Me.AEXAddBtn.Text = "追加"
        ToolTip1.SetToolTip(Me.AEXAddBtn, "入力したフィルタを追加します。")
        Me.AEXAddBtn.UseVisualStyleBackColor = True
        '
        'SLbl
        '
        Me.SLbl.AutoSize = True
        Me.SLbl.Location = New System.Drawing.Point(42, 46)
        Me.SLbl.Name = "SLbl"
        Me.SLbl.Size = New System.Drawing.Size(0, 18)
        Me.SLbl.TabIndex = 1
        ToolTip1.SetToolTip(Me.SLbl, "現在選択しているファイル・フォルダの情報を表示します。")
        '
        'TableLayoutPanel1
        '
        TableLayoutPanel1.ColumnCount = 1
        TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        TableLayoutPanel1.Controls.Add(CLsBtn, 0, 0)
        TableLayoutPanel1.Location = New System.Drawing.Point(501, 49)
        TableLayoutPanel1.Name = "TableLayoutPanel1"
        TableLayoutPanel1.RowCount = 1
        TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        TableLayoutPanel1.Size = New System.Drawing.Size(91, 34)
        TableLayoutPanel1.TabIndex = 0
        '
        'CLsBtn
        '
        CLsBtn.Dock = System.Windows.Forms.DockStyle.Fill
        CLsBtn.Location = New System.Drawing.Point(3, 3)
        CLsBtn.Name = "CLsBtn"
        CLsBtn.Size = New System.Drawing.Size(85, 28)
        CLsBtn.TabIndex = 0
        CLsBtn.Text = "閉じる"
        CLsBtn.UseVisualStyleBackColor = True
        AddHandler CLsBtn.Click, AddressOf Me.CLsBtn_Click
        '
        'ToolTip1
        '
        ToolTip1.AutoPopDelay = 8000
        ToolTip1.InitialDelay = 400
        ToolTip1.ReshowDelay = 100
        '
        'Tcms
        '
        Me.Tcms.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TMvMenu})
        Me.Tcms.Name = "Tcms"
        Me.Tcms.Size = New System.Drawing.Size(161, 26)
        '
        'TMvMenu
        '
        Me.TMvMenu.Name = "TMvMenu"
        Me.TMvMenu.Size = New System.Drawing.Size(160, 22)
        Me.TMvMenu.Text = "この場所に行く"
        '
        'Xcms
        '
        Me.Xcms.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.XMvMenu})
        Me.Xcms.Name = "Tcms"
        Me.Xcms.Size = New System.Drawing.Size(161, 26)
        '
        'XMvMenu
        '
        Me.XMvMenu.Name = "XMvMenu"
        Me.XMvMenu.Size = New System.Drawing.Size(160, 22)
        Me.XMvMenu.Text = "この場所に行く"
        '
        'EXinf
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(614, 473)
        Me.Controls.Add(SplitContainer1)
        Me.HelpButton = True
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "EXinf"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "対象外登録とバックアップファイルの表示"
        SplitContainer1.Panel1.ResumeLayout(False)
        SplitContainer1.Panel2.ResumeLayout(False)
        SplitContainer1.ResumeLayout(False)
        Me.exFltrGBx.ResumeLayout(False)
        Me.exFltrGBx.PerformLayout()
        SplitContainer2.Panel1.ResumeLayout(False)
        SplitContainer2.Panel2.ResumeLayout(False)
        SplitContainer2.Panel2.PerformLayout()
        SplitContainer2.ResumeLayout(False)
        SplitContainer3.Panel1.ResumeLayout(False)
        SplitContainer3.Panel2.ResumeLayout(False)
        SplitContainer3.ResumeLayout(False)
        SplitContainer4.Panel1.ResumeLayout(False)
        SplitContainer4.Panel2.ResumeLayout(False)
        SplitContainer4.ResumeLayout(False)
        SplitContainer5.Panel1.ResumeLayout(False)
        SplitContainer5.Panel2.ResumeLayout(False)
        SplitContainer5.ResumeLayout(False)
        SplitContainer6.Panel1.ResumeLayout(False)
        SplitContainer6.Panel2.ResumeLayout(False)
        SplitContainer6.ResumeLayout(False)
        CType(Me.HlpPbx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        TableLayoutPanel1.ResumeLayout(False)
        Me.Tcms.ResumeLayout(False)
        Me.Xcms.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents TV As System.Windows.Forms.TreeView
    Private WithEvents MLbl As System.Windows.Forms.Label
    Private WithEvents EXadBtn As System.Windows.Forms.Button
    Private WithEvents ExRmvBtn As System.Windows.Forms.Button
    Private WithEvents ExClrBtn As System.Windows.Forms.Button
    Private WithEvents EXTV As System.Windows.Forms.TreeView
    Private WithEvents ssLnk As System.Windows.Forms.LinkLabel
    Private WithEvents SLbl As System.Windows.Forms.Label
    Private WithEvents exFltrGBx As System.Windows.Forms.GroupBox
    Private WithEvents EFLbl As System.Windows.Forms.Label
    Private WithEvents exFltrCBx As System.Windows.Forms.ComboBox
    Private WithEvents ExDelBtn As System.Windows.Forms.Button
    Private WithEvents EXAddBtn As System.Windows.Forms.Button
    Private WithEvents HlpPbx As System.Windows.Forms.PictureBox
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents AexFltrCBx As System.Windows.Forms.ComboBox
    Private WithEvents AEFLbl As System.Windows.Forms.Label
    Private WithEvents AEXDelBtn As System.Windows.Forms.Button
    Private WithEvents AEXAddBtn As System.Windows.Forms.Button
    Friend WithEvents Tcms As ContextMenuStrip
    Friend WithEvents TMvMenu As ToolStripMenuItem
    Friend WithEvents Xcms As ContextMenuStrip
    Friend WithEvents XMvMenu As ToolStripMenuItem
End Class
