''' <summary>
''' Hidden on creation, with Label1 set to the bt_fnt font. EndMode reads the three radio buttons as
''' a WendMode: bup, log, or qry when neither is checked. Setting it checks the matching button, and
''' any other value selects RbtnWqry.
''' </summary>
Friend Class Cnf3_AB

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        Label1.Font = New Font(bt_fnt, 8)
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Visible = False
    End Sub

    Public Property EndMode() As WendMode

        Get
            If RbtnWbup.Checked Then Return WendMode.bup
            If RbtnWlog.Checked Then Return WendMode.log
            Return WendMode.qry
        End Get
        Set(ByVal rdioVal As WendMode)
            Select Case rdioVal

                Case WendMode.bup : RbtnWbup.Checked = True

                Case WendMode.log : RbtnWlog.Checked = True

                Case Else : RbtnWqry.Checked = True

            End Select
        End Set

    End Property

End Class
