' Restores backed-up files listed under one tree node to a folder the user picks, either by a
' chosen generation or by a range of last-write times. The constructor walks the node and its
' descendants, whose Tag values hold BItem lists, to fill the generation list and widen the date
' pickers to the earliest and latest write times. OK then runs SRE or DRE, which walk the same
' tree with an overloaded GetSK, pair each source path with a destination and hand both lists to
' LSIO.SHFCopy. Option Compare Text makes the string equality tests below case-insensitive.
Option Compare Text
Friend Class TSRCFrm
    Private Tn As TreeNode
    ''' <summary>
    ''' Set when a restore finds no matching items, so OKBtn_Click leaves the form open for another
    ''' choice; it is reset at the start of each click.
    ''' </summary>
    Private rtry As Boolean = False
    Public Sub New(ByVal nd As TreeNode)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        If Font.Name <> BaseM.bt_fnt Then
            Font = New Font(BaseM.bt_fnt, Font.Size)
        End If
        Label1.Font = New Font(BaseM.bt_fnt, 8.0!)

        Tn = nd
        MLbl.Text = "[ " & nd.Text & " ]の復元" & vbCrLf & "世代指定か日時指定を選択してください。"
        ' The pickers start at the current time and a far past value, so GetSK can only pull DP1
        ' earlier and DP2 later while it scans items.
        DP1.Value = Now
        DP2.Value = #1/1/1900#
        ' When nothing is found, the time pickers are never synced and OK stays disabled, so the
        ' form can only be closed.
        If GetSK(nd) = False Then
            MLbl.Text = "[ " & nd.Text & " ]に復元対象は存在しません。右上のクローズボックスで終了してください。"
            DRBtn.Checked = False
            OKBtn.Enabled = False
            Exit Sub
        End If
        ' Copying the dates into the time pickers makes the default range run exactly from the
        ' earliest to the latest write time, because DRE joins the date and the time from separate
        ' pickers.
        TP1.Value = DP1.Value
        TP2.Value = DP2.Value

    End Sub
    '世代チェックと日時範囲設定
    Private Function GetSK(ByRef nd As TreeNode) As Boolean
        Dim ok As Boolean = False
        If nd.Tag IsNot Nothing Then
            For Each Bi As BItem In CType(nd.Tag, List(Of BItem))
                Dim sk As String = NativeMethods.GetSKC(BaseM.nm(Bi.ps)).ToString
                If SCbx.Items.IndexOf(sk) < 0 Then
                    SCbx.Items.Add(sk)
                End If
                ' FromFileTime converts the stored Windows file time to local time, which matches
                ' the local values shown in the pickers.
                Dim wt As DateTime = DateTime.FromFileTime(Bi.lwd)
                If DateTime.Compare(wt, DP1.Value) < 0 Then
                    DP1.Value = wt
                End If
                If DateTime.Compare(wt, DP2.Value) > 0 Then
                    DP2.Value = wt
                End If
                ok = True
            Next
        End If
        For Each ndc As TreeNode In nd.Nodes
            If GetSK(ndc) = True Then
                ok = True
            End If
        Next
        Return ok
    End Function

    Private Sub SRBtn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SRBtn.CheckedChanged
        SCbx.Enabled = SRBtn.Checked
    End Sub

    Private Sub DRBtn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DRBtn.CheckedChanged
        DPnl.Enabled = DRBtn.Checked
    End Sub

    Private Sub OKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBtn.Click
        rtry = False
        Using Fbd As New FolderBrowserDialog
            Fbd.Description = "保存先を指定してください。"
            If Fbd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If SRBtn.Checked Then
                    '世代指定復元
                    SRE(Fbd.SelectedPath)
                Else
                    '日時範囲指定復元
                    DRE(Fbd.SelectedPath)
                End If
            End If
        End Using
        ' The form closes even when the folder dialog is cancelled.
        If Not rtry Then
            Me.Close()
        End If
    End Sub

    Private Sub SRE(ByVal ps As String)
        ' The chosen entry goes back through NativeMethods.SetSKC into the form that GetSK
        ' compares against BaseM.nm for each item.
        Dim cs As String = NativeMethods.SetSKC(CInt(SCbx.SelectedItem))
        Dim Bind As New List(Of BItem)
        Me.GetSK(Tn, cs, Bind)
        If Bind.Count = 0 Then
            rtry = True
            BaseM.MbxWar("世代指定　失敗", "対象ファイルの取得に失敗しました。指定し直してください。")
            Exit Sub
        End If
        Dim btnm As String
        ' The name used to build destinations is the node's own name at top level, otherwise its
        ' parent's name.
        If Tn.Parent Is Nothing Then
            btnm = Tn.Name
        Else
            btnm = Tn.Parent.Name
        End If
        Dim SLst As New List(Of String)
        Dim DLst As New List(Of String)
        For Each Bi As BItem In Bind
            SLst.Add(Bi.Pas)
            ' When a path lacks that name, the name is first passed through BaseM.CD with the two
            ' folder labels, and that result is used with the item path and the chosen folder.
            If Bi.Pas.IndexOf(btnm) < 0 Then
                Dim cpp As String = BaseM.CD(btnm, "世代管理(BT)", "バックアップ(BT)")
                DLst.Add(BaseM.CD(Bi.Pas, cpp, ps))
            Else
                DLst.Add(BaseM.CD(Bi.Pas, btnm, ps))
            End If
        Next
        ' SLst and DLst are paired by index, with one destination for each source.
        LSIO.SHFCopy(SLst, DLst)
    End Sub

    Private Sub GetSK(ByRef n As TreeNode, ByVal cs As String, ByRef lst As List(Of BItem))
        If n.Tag IsNot Nothing Then
            ' The ＜BT000＞ choice selects by path instead of by generation, taking every item whose
            ' path contains the バックアップ(BT) label.
            If cs = "＜BT000＞" Then
                For Each Bi As BItem In CType(n.Tag, List(Of BItem))
                    If Bi.Pas.IndexOf("バックアップ(BT)", StringComparison.CurrentCulture) >= 0 Then
                        lst.Add(Bi)
                    End If
                Next
            Else
                For Each Bi As BItem In CType(n.Tag, List(Of BItem))
                    ' Under Option Compare Text, this equality ignores case.
                    If BaseM.nm(Bi.ps) = cs Then
                        lst.Add(Bi)
                    End If
                Next
            End If
        End If
        For Each nc As TreeNode In n.Nodes
            Me.GetSK(nc, cs, lst)
        Next
    End Sub

    Private Sub DRE(ByVal ps As String)
        ' Each bound takes its date part from the date picker and its time of day from the time
        ' picker.
        Dim dstrt As DateTime = DP1.Value.Date + TP1.Value.TimeOfDay
        Dim dend As DateTime = DP2.Value.Date + TP2.Value.TimeOfDay
        Dim Bind As New List(Of BItem)
        Me.GetSK(Tn, dstrt, dend, Bind)
        If Bind.Count = 0 Then
            rtry = True
            BaseM.MbxWar("指定期間　取得失敗", "対象ファイルの取得に失敗しました。指定し直してください。")
            Exit Sub
        End If
        Dim btnm As String
        If Tn.Parent Is Nothing Then
            btnm = Tn.Name
        Else
            btnm = Tn.Parent.Name
        End If
        Dim SLst As New List(Of String)
        Dim DLst As New List(Of String)
        For Each Bi As BItem In Bind
            SLst.Add(Bi.Pas)
            If Bi.Pas.IndexOf(btnm) < 0 Then
                Dim cpp As String = BaseM.CD(btnm, "世代管理(BT)", "バックアップ(BT)")
                DLst.Add(BaseM.CD(Bi.Pas, cpp, ps))
            Else
                DLst.Add(BaseM.CD(Bi.Pas, btnm, ps))
            End If
        Next
        LSIO.SHFCopy(SLst, DLst)
    End Sub

    Private Sub GetSK(ByVal n As TreeNode, ByVal dstrt As DateTime, ByVal dend As DateTime, ByRef lst As List(Of BItem))
        If n.Tag IsNot Nothing Then
            For Each Bi As BItem In CType(n.Tag, List(Of BItem))
                Dim wt As DateTime = DateTime.FromFileTime(Bi.lwd)
                ' Both bounds are inclusive; if the start is later than the end, no item matches,
                ' and DRE warns and keeps the form open.
                If DateTime.Compare(dstrt, wt) <= 0 AndAlso DateTime.Compare(wt, dend) <= 0 Then
                    lst.Add(Bi)
                End If
            Next
        End If
        For Each nc As TreeNode In n.Nodes
            Me.GetSK(nc, dstrt, dend, lst)
        Next
    End Sub
End Class
