''' <summary>
''' Lets the user pick a temporary save folder by dropping items on the form or its folder controls,
''' or through a folder dialog, and enables a panel from a checkbox. The drag-enter handler sets
''' Copy only for file-drop data, and the drop handler acts only when that Copy effect is set.
''' </summary>
Friend Class Cnf1_Bup

    'チェック操作（再処理分）　
    Private Sub RAutoCBx_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RAutoCBx.CheckedChanged
        ' The panel follows each change of the checkbox.
        RPnl.Enabled = RAutoCBx.Checked
    End Sub
    'Drag&Drop (一時保存フォルダ)
    Private Sub BfBtn_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop, BfBtn.DragDrop, BfGbx.DragDrop, BfTbx.DragDrop
        If e.Effect = DragDropEffects.Copy Then
            Dim STR() As String = e.Data.GetData(DataFormats.FileDrop)        'ドラッグされたファイル一式を取得
            ' Paths are tried in drop order.
            For Each _B As String In STR
                If LSIO.Dexst(_B) Then
                    BfTbx.Text = _B
                    ' Only the first path LSIO.Dexst accepts is kept, and the effect stays Copy.
                    Exit Sub
                End If
            Next
        End If
        ' Reached when nothing was accepted.
        e.Effect = DragDropEffects.None
    End Sub
    Private Sub BfBtn_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter, BfBtn.DragEnter, BfGbx.DragEnter, BfTbx.DragEnter
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    'クリック操作（一時保存フォルダ）
    Private Sub BfBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BfBtn.Click
        Using Fd1 As New FolderBrowserDialog
            'フォルダの選択
            Fd1.Description = "一時保存先を指定します"
            Fd1.ShowNewFolderButton = True
            '元の値を指定する
            Fd1.SelectedPath = BfTbx.Text
            'ダイアログを表示する
            If Fd1.ShowDialog() = DialogResult.OK Then
                BfTbx.Text = Fd1.SelectedPath
            End If
        End Using
    End Sub

End Class
