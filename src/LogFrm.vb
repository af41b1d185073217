Option Compare Text

''' <summary>
''' ログ一覧。LgLst を新しい順のまま ELVItm で並べ、選んだ行を LogItmView で表示する。
''' </summary>
Friend Class LogFrm

    Private LIV As LogItmView

    Public Sub New()
        InitializeComponent()
        If Me.Font.Name <> bt_fnt Then Me.Font = New Font(bt_fnt, Me.Font.Size)
        Me.Icon = My.Resources.lg
        ' ELVItm の ImageIndex は CInt(Jstatus)（旧ログの Err2, End1 は Err, Info の画像）なので、この順に並べる。
        Img.Images.AddRange(New Image() {My.Resources.Lg_suc, My.Resources.Lg_err, My.Resources.Lg_wrr, My.Resources.Lg_info, My.Resources.Lg_can})
        For i = 0 To LgLst.Count - 1
            LV.Items.Add(New ELVItm(LgLst(i), i))
        Next
    End Sub

    ''' <summary>
    ''' ダブルクリックか Enter で選択行を表示する。表示中の LogItmView は使い回し、この画面と一緒に閉じる。
    ''' </summary>
    Private Sub LV_ItemActivate(ByVal sender As Object, ByVal e As EventArgs) Handles LV.ItemActivate
        If LIV Is Nothing OrElse LIV.IsDisposed Then LIV = New LogItmView(LV)
        LIV.Show()
    End Sub

    Private Sub LogFrm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If LIV IsNot Nothing AndAlso Not LIV.IsDisposed Then LIV.Close()
    End Sub

End Class
