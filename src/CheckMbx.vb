Option Compare Text

''' <summary>
''' はい／いいえの確認に「以降も同じ処理を行う」のチェックを付けたもの。結果は ShowDialog（Yes/No）と Nxt。
''' </summary>
Friend Class CheckMbx

    ''' <summary>
    ''' Sets the message and title once at construction; the dialog's Yes/No result and Nxt are read
    ''' after ShowDialog returns.
    ''' </summary>
    Public Sub New(ByVal msg As String, ByVal title As String)
        InitializeComponent()
        ' Replaces the font only when its family differs from bt_fnt, and keeps the designer's
        ' size.
        If Me.Font.Name <> bt_fnt Then Me.Font = New Font(bt_fnt, Me.Font.Size)
        MLbl.Text = msg
        Me.Text = title
    End Sub

    ''' <summary>
    ''' チェックされていれば、以降は同じ答えを使い確認しない
    ''' </summary>
    Public ReadOnly Property Nxt As Boolean
        Get
            Return NxtCbx.Checked
        End Get
    End Property

End Class
