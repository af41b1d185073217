<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Trnk_O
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
        Me.components = New System.ComponentModel.Container()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pbrC = New BackTrunk.O_str()
        Me.pbr = New BackTrunk.O_prg()
        Me.FPrg = New BackTrunk.O_fpr()
        Me.m_Icn = New BackTrunk.O_bgi()
        Me.m_Title = New BackTrunk.O_str()
        Me.m1 = New BackTrunk.O_str()
        Me.m2 = New BackTrunk.O_str()
        Me.SuspendLayout()
        '
        'pbrC
        '
        Me.pbrC.BackColor = System.Drawing.Color.Transparent
        Me.pbrC.Location = New System.Drawing.Point(35, 95)
        Me.pbrC.Name = "pbrC"
        Me.pbrC.Size = New System.Drawing.Size(330, 19)
        Me.pbrC.TabIndex = 3
        '
        'pbr
        '
        Me.pbr.BackColor = System.Drawing.Color.Transparent
        Me.pbr.Location = New System.Drawing.Point(48, 251)
        Me.pbr.Name = "pbr"
        Me.pbr.Size = New System.Drawing.Size(300, 12)
        Me.pbr.TabIndex = 2
        '
        'FPrg
        '
        Me.FPrg.BackColor = System.Drawing.Color.Transparent
        Me.FPrg.Location = New System.Drawing.Point(85, 147)
        Me.FPrg.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.FPrg.Name = "FPrg"
        Me.FPrg.Size = New System.Drawing.Size(80, 100)
        Me.FPrg.TabIndex = 1
        '
        'm_Icn
        '
        Me.m_Icn.BackColor = System.Drawing.Color.Transparent
        Me.m_Icn.Location = New System.Drawing.Point(38, 222)
        Me.m_Icn.Name = "m_Icn"
        Me.m_Icn.Size = New System.Drawing.Size(23, 23)
        Me.m_Icn.TabIndex = 0
        '
        'm_Title
        '
        Me.m_Title.BackColor = System.Drawing.Color.Transparent
        Me.m_Title.Location = New System.Drawing.Point(35, 114)
        Me.m_Title.Name = "m_Title"
        Me.m_Title.Size = New System.Drawing.Size(330, 24)
        Me.m_Title.TabIndex = 4
        '
        'm1
        '
        Me.m1.BackColor = System.Drawing.Color.Transparent
        Me.m1.Location = New System.Drawing.Point(48, 264)
        Me.m1.Name = "m1"
        Me.m1.Size = New System.Drawing.Size(300, 18)
        Me.m1.TabIndex = 5
        '
        'm2
        '
        Me.m2.BackColor = System.Drawing.Color.Transparent
        Me.m2.Location = New System.Drawing.Point(48, 282)
        Me.m2.Name = "m2"
        Me.m2.Size = New System.Drawing.Size(300, 18)
        Me.m2.TabIndex = 6
        '
        'Trnk_O
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoValidate = System.Windows.Forms.AutoValidate.Disable
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = My.Resources.Resources.BTO
        Me.Controls.Add(Me.m2)
        Me.Controls.Add(Me.m1)
        Me.Controls.Add(Me.m_Title)
        Me.Controls.Add(Me.pbrC)
        Me.Controls.Add(Me.pbr)
        Me.Controls.Add(Me.FPrg)
        Me.Controls.Add(Me.m_Icn)
        Me.Name = "Trnk_O"
        Me.Size = New System.Drawing.Size(400, 400)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents m_Icn As O_bgi
    Friend WithEvents FPrg As O_fpr
    Friend WithEvents pbr As O_prg
    Friend WithEvents pbrC As O_str
    Friend WithEvents m_Title As O_str
    Friend WithEvents m1 As O_str
    Friend WithEvents m2 As O_str
End Class
