' Form for choosing the backup destination. The folder dialog, a file drop, pressing Enter in the
' text box and either link label all lead to fLnk_Sync. fLnk_Sync checks the path and may offer to
' create it. When Btp does not match the path, it replaces Btp and raises DVBFChk, then shows
' GetFree and Btp.Info in the links. Any text edit enables the links and each sync disables them,
' so an enabled link marks a change not yet synced. Option Compare Text makes string comparisons
' here case-insensitive.
Option Compare Text

Friend Class Cnf0_all
    Friend Btp As BtPath '設定の保存先指定

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Custom-Event"

    Friend Event DVBFChk()

#End Region

#Region "Button Events"

    Private Sub FolBtn_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles FolBtn.Click
        Using fbd As New FolderBrowserDialog
            fbd.Description = "バックアップの保存先を指定します。"
            fbd.ShowNewFolderButton = True
            fbd.RootFolder = Environment.SpecialFolder.Desktop
            ' Only a non-empty text preselects the dialog's folder.
            If bTbx.Text <> Nothing Then fbd.SelectedPath = bTbx.Text
            If fbd.ShowDialog() = DialogResult.Cancel Then Exit Sub
            bTbx.Text = fbd.SelectedPath : fLnk_Sync()
        End Using
    End Sub

#End Region

#Region "Drag & Drop Events"

    Private Sub MainPg_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter, bTbx.DragEnter, FolBtn.DragEnter, Label1.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy Else e.Effect = DragDropEffects.None
    End Sub

    Private Sub MainPg_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop, bTbx.DragDrop, FolBtn.DragDrop, Label1.DragDrop
        If e.Effect = DragDropEffects.Copy Then
            For Each Filename As String In CType(e.Data.GetData(DataFormats.FileDrop), String())
                ' The first dropped item that Dexst accepts is taken, and the rest are ignored.
                If Dexst(Filename) Then bTbx.Text = Filename : fLnk_Sync() : Exit Sub
            Next
        End If
        e.Effect = DragDropEffects.None
    End Sub

#End Region
#Region "link label"
    Private Sub bTBx_TextChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles bTbx.TextChanged
        fLnk.Enabled = True : sLnk.Enabled = True
    End Sub
    Private Sub bTbx_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles bTbx.KeyPress
        ' Enter syncs only while the link is enabled, which means after an edit that has not been
        ' synced yet.
        If Me.fLnk.Enabled AndAlso e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Then Me.fLnk_Sync()
    End Sub

    Private Sub fLnk_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles fLnk.LinkClicked, sLnk.LinkClicked
        Me.fLnk_Sync()
    End Sub

#End Region

    Friend Function fLnk_Sync() As Boolean
        ' The links stay disabled even when a check below fails, until the text changes again.
        fLnk.Enabled = False : sLnk.Enabled = False
        If IsNull(bTbx.Text) Then Return False

        If Dexst(bTbx.Text) = False Then
            ' Creation is offered only when Dexst accepts dr of the text, and declining returns
            ' False.
            If Dexst(dr(bTbx.Text)) Then
                If MbxIyn("保存先のディレクトリがありません。", "保存先ディレクトリ「" & nm(bTbx.Text) & "」は存在しません。作成しますか？") Then BMD(bTbx.Text) Else Return False
            Else : Return False
            End If
        End If

        If Not Btp.Match(bTbx.Text) Then
            Try
                Btp = New BtPath(bTbx.Text) : RaiseEvent DVBFChk()
            Catch ex As Exception
                ' On failure Btp keeps its previous value and DVBFChk is not raised.
                Dim ai As New LogItm(ex, "保存先の接続テスト", "保存先の接続テストに失敗しました。", bTbx.Text, "設定＿保存先情報の取得") : LogADD(ai)
                MbxErr("接続テスト　失敗", bTbx.Text & "の接続テストに失敗しました。" & vbCrLf & vbCrLf & ex.Message & "(エラー情報はログに保存しました)")
                Return False
            End Try
        End If

        fLnk.Text = GetFree(bTbx.Text) : sLnk.Text = Btp.Info : Return True
    End Function

End Class
