<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LogFrm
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.LV = New System.Windows.Forms.ListView()
        Me.DtCol = New System.Windows.Forms.ColumnHeader()
        Me.JobCol = New System.Windows.Forms.ColumnHeader()
        Me.ResCol = New System.Windows.Forms.ColumnHeader()
        Me.Img = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'LV
        '
        Me.LV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.DtCol, Me.JobCol, Me.ResCol})
        Me.LV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LV.FullRowSelect = True
        Me.LV.HideSelection = False
        Me.LV.Location = New System.Drawing.Point(0, 0)
        Me.LV.MultiSelect = False
        Me.LV.Name = "LV"
        Me.LV.Size = New System.Drawing.Size(584, 361)
        Me.LV.SmallImageList = Me.Img
        Me.LV.TabIndex = 0
        Me.LV.UseCompatibleStateImageBehavior = False
        Me.LV.View = System.Windows.Forms.View.Details
        '
        'DtCol
        '
        Me.DtCol.Text = "日時"
        Me.DtCol.Width = 160
        '
        'JobCol
        '
        Me.JobCol.Text = "作業"
        Me.JobCol.Width = 150
        '
        'ResCol
        '
        Me.ResCol.Text = "結果"
        Me.ResCol.Width = 250
        '
        'Img
        '
        Me.Img.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.Img.ImageSize = New System.Drawing.Size(16, 16)
        Me.Img.TransparentColor = System.Drawing.Color.Transparent
        '
        'LogFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(584, 361)
        Me.Controls.Add(Me.LV)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "LogFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BackTrunk ログ一覧"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LV As System.Windows.Forms.ListView
    Private WithEvents DtCol As System.Windows.Forms.ColumnHeader
    Private WithEvents JobCol As System.Windows.Forms.ColumnHeader
    Private WithEvents ResCol As System.Windows.Forms.ColumnHeader
    Private WithEvents Img As System.Windows.Forms.ImageList
End Class
