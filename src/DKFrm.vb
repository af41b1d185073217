' Browses what was saved under each "削除データ(BT)" folder, showing folders in the tree TV and the
' entries of the selected folder in the list LV, from which the user can open, restore, reveal in
' Explorer, move to the trash or drag entries out. sfLoad rebuilds the tree for the combo choice.
' Selecting a node refills the list through LV_Load, or, for nodes under a "検索：" root, from the
' List(Of LVItm) kept in the node's Tag. A search runs on the BackgroundWorker Fbgw, whose
' tree-building work is marshalled back onto TV's thread, and its result root joins TV when the
' worker completes. The nfy object's BWActve event pauses a running search while nfy.BWORKER is
' True and restarts it afterwards, with the Flbl text serving as the shared flag; Option Compare
' Text makes = and <> between strings in this file ignore case.
Option Compare Text
Imports System.ComponentModel
Imports System.Collections.Specialized
Imports System.Windows.Forms.ListView

Friend Class DKFrm
    ''' <summary>
    ''' Image list shared by TV and LV; indexing it with a path gives the image key for that path,
    ''' used for nodes and list items built from disk paths.
    ''' </summary>
    Private icns As IcnLst
    Private nfy As ntfyIcon
    ''' <summary>
    ''' Progress percentage accumulated by Find across all roots of one search; Fbgw_DoWork resets
    ''' it to 0 and each found file adds its share.
    ''' </summary>
    Private pg As Double
    ''' <summary>
    ''' Index of the column LV is sorted on; LV_ColumnClick compares it with the clicked column to
    ''' decide between cycling the order and starting ascending, and LV_Load resets it to 0.
    ''' </summary>
    Private cid As Integer
    '2011/12/09 不具合修正
    Private dpt As Point


    ''' <summary>
    ''' Combo items are laid out as index 0 for all sources, 1 for drag and drop, then one per
    ''' S.ALst entry, the layout sfLoad depends on.
    ''' </summary>
    Public Sub New(ByRef nfy As ntfyIcon)
        InitializeComponent()
        '2011/11/21 99.99.0 フォントの動的変更を追加
        If Me.Font.Name <> bt_fnt Then
            Me.Font = New Font(bt_fnt, Me.Font.Size)
        End If
        Me.nfy = nfy
        ' BWActive runs when nfy raises BWActve, possibly on another thread, and marshals itself
        ' back onto the form's thread through Invoke.
        AddHandler nfy.BWActve, AddressOf BWActive
        Me.Icon = My.Resources.de
        icns = New IcnLst
        Me.TV.ImageList = icns.Lst
        Me.LV.SmallImageList = icns.Lst
        Me.sfCBx.Items.Add("全件")
        Me.sfCBx.Items.Add("ドラッグ＆ドロップ")
        For Each sf In S.ALst
            Me.sfCBx.Items.Add(sf.Title)
        Next
        ' Choosing index 0 here raises SelectedIndexChanged, so sfLoad(0) fills the tree before
        ' the form is first shown.
        Me.sfCBx.SelectedIndex = 0
        AddHandler LV.MouseDown, AddressOf LV_MouseDown
    End Sub

    ''' <summary>
    ''' Rebuilds the tree for combo index id while keeping any search result roots; Case 0 loads
    ''' every combo entry from index 1 on, so it includes the drag-and-drop source.
    ''' </summary>
    Private Sub sfLoad(ByVal id As Integer)
        Me.clbl.Text = ""
        'Viewクリア
        For i As Integer = TV.Nodes.Count - 1 To 0 Step -1
            ' The loop runs backwards so removing a node does not shift the indexes still to be
            ' visited.
            If Not TV.Nodes(i).Text.StartsWith("検索：", System.StringComparison.CurrentCultureIgnoreCase) Then
                TV.Nodes(i).Remove()
            End If
        Next
        LV.Items.Clear()
        Select Case id
            Case 0
                For i As Integer = 1 To Me.sfCBx.Items.Count - 1
                    LDsk(Me.sfCBx.Items(i).ToString)
                Next
                Me.Mlbl.Text = "すべての削除分保存データを表示しています。"
            Case 1
                LDsk(Me.sfCBx.Items(id).ToString)
                Me.Mlbl.Text = "ドラッグ&ドロップにあるすべての削除分保存データを表示しています。"
            Case Else
                ' An id past the last item loads nothing and leaves the status text unchanged.
                If Me.sfCBx.Items.Count > id Then
                    LDsk(Me.sfCBx.Items(id).ToString)
                    Me.Mlbl.Text = Me.sfCBx.Items(id).ToString + "にあるすべての削除分保存データを表示しています。"
                End If
        End Select
        ' Any node counts here, including a kept search root, so the no-data message appears only
        ' when the tree is completely empty.
        If Me.TV.Nodes.Count = 0 Then
            Me.Mlbl.Text = "削除分保存機能で保存されたデータはありません。" + vbCrLf + _
            "設定画面「保存対象」オプションで、削除分保存期間をセットすると開始します。"
        End If
    End Sub

    ''' <summary>
    ''' Adds one root node for source ps when its "削除データ(BT)" folder exists; a missing folder adds
    ''' nothing, so that source simply does not appear. Node Name holds the full path, which the
    ''' LSIO calls, GetTn and the search all rely on.
    ''' </summary>
    Private Sub LDsk(ByVal ps As String)
        Dim p As String = Cmb(S.Btp.Pas, Cmb(ps, "削除データ(BT)"))
        If LSIO.Dexst(p) Then
            Dim nd As New TreeNode(ps)
            nd.Name = p
            nd.ImageKey = icns(p)
            nd.SelectedImageKey = nd.ImageKey
            For Each d In LSIO.GetDirs(p)
                Dim dnd As New TreeNode(nm(d))
                dnd.Name = d
                dnd.ContextMenuStrip = TVMS
                dnd.ImageKey = icns(d)
                dnd.SelectedImageKey = dnd.ImageKey
                ' Loading each child's own subfolders now gives it the expand mark before the user
                ' opens it.
                TV_Selct(dnd)
                nd.Nodes.Add(dnd)
            Next
            TV.Nodes.Add(nd)
        Else
            Exit Sub
        End If
    End Sub

    '選択されたノードを開く
    Private Sub TV_Selct(ByRef nd As TreeNode)
        ' Fills only one level, and only when the node has no children yet, so selecting it again
        ' does not duplicate nodes.
        If nd.Nodes.Count = 0 Then
            For Each d In LSIO.GetDirs(nd.Name)
                Dim dnd As New TreeNode(nm(d))
                dnd.Name = d
                dnd.ContextMenuStrip = TVMS
                dnd.ImageKey = icns(d)
                dnd.SelectedImageKey = dnd.ImageKey
                nd.Nodes.Add(dnd)
            Next
        End If
    End Sub

    '対象のリスト化
    Private Sub LV_Load(ByVal ps As String)
        ' Refills the list with the entries LSIO.GetBItems returns for folder path ps; cid goes
        ' back to 0 for the fresh list.
        LV.Items.Clear()
        LV.Sorting = SortOrder.None
        cid = 0
        For Each bi In LSIO.GetBItems(ps)
            Dim litm As New LVItm(bi, icns)
            LV.Items.Add(litm)
            ' SetID runs after Add because Index is only meaningful once the item is in LV; the
            ' stored position lets LCmpr's None mode restore load order.
            litm.SetID()
        Next
        LV.Sort()
    End Sub

    Private Sub sfCBx_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sfCBx.SelectedIndexChanged
        sfLoad(sfCBx.SelectedIndex)
    End Sub

    Private Sub TV_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterSelect
        ' FullPath starts with the root's text, so this test is true for a search root and for
        ' every node below it.
        If e.Node.FullPath.StartsWith("検索：", System.StringComparison.CurrentCultureIgnoreCase) Then
            LV.Items.Clear()
            Dim k As List(Of LVItm) = e.Node.Tag
            ' A search root has no Tag list, so the list just stays empty when it is selected.
            If Not k Is Nothing Then
                LV.Items.AddRange(k.ToArray)
                ' Items are renumbered from their new positions so None sorting follows this
                ' list's order.
                For Each i As LVItm In LV.Items
                    '2011/11/18 99.99.0 検索ノードのIDをNothingになってたから修正。
                    i.SetID()
                Next
            End If
        Else
            ' For non-search nodes the list comes from the node's folder; a top-level node then
            ' gets only one more level, while a deeper node gets its whole subtree.
            LV_Load(e.Node.Name)
            For Each nd As TreeNode In TV.Nodes
                If e.Node.Equals(nd) Then
                    TV_Selct(nd)
                    nd.Expand()
                    ' Exit Sub skips the ExpandAll below, keeping source roots collapsed past
                    ' their first level.
                    Exit Sub
                End If
            Next
            TV_SelectALL(e.Node)
        End If
        e.Node.ExpandAll()
    End Sub

    '対象すべてをノードに追加
    Private Sub TV_SelectALL(ByVal nd As TreeNode)
        ' Recursively loads every folder level under nd: a leaf node reads its subfolders and
        ' descends into each, while a node already filled descends into its existing children, so
        ' levels added earlier by TV_Selct are reused instead of duplicated.
        If nd.Nodes.Count = 0 Then
            For Each d In LSIO.GetDirs(nd.Name)
                Dim dnd As New TreeNode(nm(d))
                dnd.Name = d
                dnd.ContextMenuStrip = TVMS
                dnd.ImageKey = icns(d)
                dnd.SelectedImageKey = dnd.ImageKey
                TV_SelectALL(dnd)
                nd.Nodes.Add(dnd)
            Next
        Else
            For Each nnd As TreeNode In nd.Nodes
                TV_SelectALL(nnd)
            Next
        End If
    End Sub

    Private Sub LVMStrp_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LVMS.Opening
        ' The item menu opens only when at least one item is selected.
        e.Cancel = LV.SelectedItems.Count = 0
    End Sub

    Private Sub RnMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RnMenu.Click
        ' Only the first selected item is opened.
        For Each itm As LVItm In LV.SelectedItems
            LSIO.Shexec(itm.Name, "")
            Exit For
        Next
    End Sub

    Private Sub RCMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RCMenu.Click
        Dim i As Integer = 0
        ' Asks for a destination per selected item; Cancel or a copy failure leaves the whole
        ' handler, so copies already done stay in place but no completion count is shown.
        For Each itm As LVItm In LV.SelectedItems
            Using sfd As New SaveFileDialog
                sfd.FileName = nm(itm.Name)
                sfd.Title = sfd.FileName + " の保存先"
                sfd.CheckPathExists = True
                If sfd.ShowDialog() = DialogResult.Cancel Then Exit Sub
                Try
                    LSIO.SHFCopy(itm.Name, sfd.FileName)
                Catch ex As Exception
                    MbxErr("復元　失敗", "復元に失敗しました。(" + itm.Name + ")" + vbCrLf + ex.ToString)
                    Exit Sub
                End Try
                i += 1
            End Using
        Next
        ' # is replaced by the count, e.g. i = 3 gives "3件の復元処理が完了しました。"; with 0 the # would print
        ' nothing, which the i > 0 test avoids.
        If i > 0 Then MbxInfo("復元　完了", i.ToString("#件の復元処理が完了しました。"))
    End Sub

    Private Sub MvMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MvMenu.Click
        For Each itm As LVItm In LV.SelectedItems
            ' The /select, switch makes Explorer open the containing folder with the item
            ' highlighted; only the first selection is used.
            LSIO.Shexec("explorer.exe", "/select," + itm.Name)
            Exit For
        Next
    End Sub

    Private Sub TRCMenu_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles TRCMenu.Click
        ' Nothing happens when the selected node's folder no longer exists.
        If LSIO.Dexst(TV.SelectedNode.Name) Then
            Using sdlg As New FolderBrowserDialog
                With sdlg
                    .Description = "復元場所を指定してください。"
                    If .ShowDialog = DialogResult.OK Then
                        Try
                            ' The folder is copied into the chosen location under a folder named
                            ' after the node's text.
                            LSIO.SHDCopy(TV.SelectedNode.Name, Cmb(.SelectedPath, TV.SelectedNode.Text))
                        Catch ex As Exception
                            MbxErr("復元　失敗", "復元に失敗しました。(" + TV.SelectedNode.Name + ")" + vbCrLf + ex.ToString)
                            Exit Sub
                        End Try
                        MbxInfo("復元　成功", "復元処理が完了しました。")
                    End If
                End With
            End Using
        End If
    End Sub

    Private Sub TMvMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TMvMenu.Click
        If LSIO.Dexst(TV.SelectedNode.Name) Then
            LSIO.Shexec("explorer.exe", "/select," + TV.SelectedNode.Name)
        End If
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub LV_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV.DoubleClick
        ' A third column with empty text marks a folder entry; double-clicking it selects the
        ' matching direct child of the current tree node, which raises AfterSelect and reloads the
        ' list.
        If LV.SelectedItems.Count = 1 Then
            Dim litm As ListViewItem = LV.SelectedItems(0)
            If litm.SubItems(2).Text = "" Then
                For Each nd As TreeNode In TV.SelectedNode.Nodes
                    If nd.Name = litm.Name Then
                        TV.SelectedNode = nd
                        Exit Sub
                    End If
                Next
            End If
            litm = Nothing
        End If
    End Sub

    Private Sub TDlMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDlMenu.Click
        Dim tnd As TreeNode = TV.SelectedNode
        ' After the folder is trashed, DayDelDir may remove its enclosing node as well; tnd is
        ' removed on its own only when DayDelDir did not, since that removal already takes tnd out
        ' of the tree.
        If LSIO.Trash(tnd.Name, True) Then
            If Not DayDelDir(tnd.Name) Then tnd.Remove()
        End If
        tnd = Nothing
        ' An empty tree leaves no node for the list to belong to, so the list is cleared too.
        If TV.Nodes.Count = 0 Then LV.Items.Clear()
    End Sub

    Private Sub DelMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelMenu.Click
        If LV.SelectedItems.Count = 0 Then Exit Sub

        Try
            ' The tree and list change only when LSIO.Trash reports success; an exception anywhere
            ' below is shown in an error box.
            If LSIO.Trash(LV.SelectedItems) Then
                Dim tnd As TreeNode = TV.SelectedNode
                ' The path is kept before tnd can be removed, because DayDelDir still needs it
                ' afterwards.
                Dim np As String = tnd.Name
                If Not tnd.Tag Is Nothing Then
                    Dim ilst As List(Of LVItm) = tnd.Tag
                    ' The backward RemoveAt loop keeps the remaining indexes valid, GoTo NXI acts
                    ' as a continue once an entry matches a trashed item, and a search group left
                    ' empty is removed.
                    For i As Integer = ilst.Count - 1 To 0 Step -1
                        For Each it As LVItm In LV.SelectedItems
                            If it.Name = ilst(i).Name Then
                                ilst.RemoveAt(i)
                                GoTo NXI
                            End If
                        Next
NXI:
                    Next
                    If ilst.Count = 0 Then
                        tnd.Remove()
                    End If
                End If
                DayDelDir(np)
                tnd = Nothing
                ' Removing from the end keeps SelectedItems indexes valid as the collection
                ' shrinks.
                For i As Integer = LV.SelectedItems.Count - 1 To 0 Step -1
                    LV.SelectedItems(i).Remove()
                Next
            End If
        Catch ex As Exception
            MbxErr("削除　失敗", "削除に失敗しました。" + vbCrLf + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the node one level under the "削除データ(BT)" folder of path ps and, when LSIO.GetFexst
    ''' returns False for it, trashes that folder and removes its node. Returns True only when the
    ''' node was removed, which TDlMenu_Click uses to avoid a second Remove.
    ''' </summary>
    Private Function DayDelDir(ByVal ps As String) As Boolean
        Dim nd As TreeNode = GetTn(ps)
        If nd Is Nothing Then Return False
        If Not LSIO.GetFexst(nd.Name) Then
            If LSIO.Trash(nd.Name, True) Then
                nd.Remove()
                Return True
            End If
        End If
        Return False
    End Function

    Private Function GetTn(ByVal ps As String) As TreeNode
        ' Cuts ps after the segment that follows "削除データ(BT)", matched ignoring case. E.g.
        ' "A\削除データ(BT)\D\x" splits into 4 parts, bi = 1, and the key is "A\削除データ(BT)\D". With no
        ' such segment, or when it is the last one, bi exceeds Length - 2 and Nothing is returned.
        Dim s() As String = Split(ps, "\")
        Dim bi As Integer
        For bi = 0 To s.Length - 1
            If s(bi) = "削除データ(BT)" Then Exit For
        Next
        If bi > s.Length - 2 Then Return Nothing

        Dim dp As String = String.Join("\", s, 0, bi + 2)
        ' Find matches the key against node Name through all levels; the first match is used.
        Dim tns() As TreeNode = TV.Nodes.Find(dp, True)
        If tns.Length = 0 Then Return Nothing
        Return tns(0)
    End Function

    Private Sub FindBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindBtn.Click
        ' The button text carries the search state: "検索" starts a search, "中止" while Fbgw runs
        ' cancels it, and "解除" after a search removes the result roots. IsBusy is tested first, so
        ' a click during a run always cancels.
        If Fbgw.IsBusy Then
            Fbgw.CancelAsync()
        ElseIf FindBtn.Text = "解除" Then
            For i As Integer = TV.Nodes.Count - 1 To 0 Step -1
                If TV.Nodes(i).Text.StartsWith("検索：", System.StringComparison.CurrentCultureIgnoreCase) Then
                    TV.Nodes(i).Remove()
                End If
            Next
            FindBtn.Text = "検索"
            FltrTBx.Enabled = True
            FltrTBx.Text = ""
            Flbl.Text = ""
        ElseIf nfy.BWORKER Then
            MbxWar("検索できません。", "バックアップ処理中の為検索を開始できません。")
        ElseIf wchk() Then
            FindBtn.Text = "中止"
            ' Input controls are disabled for the run so the tree and filter cannot change while
            ' Fbgw walks them; RunWorkerCompleted turns them back on.
            FltrTBx.Enabled = False
            sfCBx.Enabled = False
            LV.Enabled = False
            LV.Items.Clear()
            TV.Enabled = False
            TV.CollapseAll()
            ' The new root is only built here and passed as the worker argument; it joins TV when
            ' the worker completes.
            Dim tn As New TreeNode("検索：" + FltrTBx.Text + " (" + sfCBx.Text + ")")
            tn.ImageKey = "fol"
            tn.SelectedImageKey = tn.ImageKey
            pbr.Show()
            Fbgw.RunWorkerAsync(tn)
        Else
            MbxWar("検索文字列　確認", "検索文字列を入力してください。" + vbCrLf + _
                   """*""を使用する場合は、拡張子かファイル名に検索対象を入力し、絞り込んで下さい。")
        End If
    End Sub

    Private Function wchk() As Boolean
        ' A filter is accepted unless it is empty or a lone "*".
        If FltrTBx.Text = "" Then Return False
        If FltrTBx.Text = "*" Then Return False
        If FltrTBx.Text = "*" Then Return False
        Return True
    End Function

    Private Sub Fbgw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles Fbgw.DoWork
        Dim i As Integer = 0
        ' Runs on the worker thread. pc is 100 divided by the number of top-level nodes, e.g. 4
        ' nodes give 25 each, and Find spreads that share over its files.
        If TV.Nodes.Count < 1 Then Exit Sub
        pg = 0
        Dim pc As Double = 100 / TV.Nodes.Count
        Dim snd As TreeNode = e.Argument
        For Each nd As TreeNode In TV.Nodes
            If nd.Text.StartsWith("検索：", System.StringComparison.CurrentCultureIgnoreCase) Then
            Else
                ' Cancellation is checked between top-level nodes here; Find also passes Fbgw on
                ' to LSIO.GetFiles.
                If Fbgw.CancellationPending Then
                    e.Cancel = True
                    Exit For
                Else
                    i += nFind(snd, nd, FltrTBx.Text, pc)
                End If
            End If
        Next
        ' The node and the total count are returned together; RunWorkerCompleted tells them apart
        ' by type.
        e.Result = New Object() {snd, i}
    End Sub
    Private Function nFind(ByRef nd As TreeNode, ByRef n As TreeNode, ByVal fltr As String, ByVal pc As Double) As Integer
        Dim tnd As TreeNode
        ' Called from the worker thread, it re-invokes itself through Fdlg on TV's thread and
        ' returns that call's count, so Find's tree work runs on the thread that owns TV. There it
        ' attaches a child-less clone of top-level node n under search root nd and fills it
        ' through Find.
        If TV.InvokeRequired Then
            Dim d As New Fdlg(AddressOf nFind)
            Return TV.Invoke(d, New Object() {nd, n, fltr, pc})
        Else
            tnd = n.Clone()
            tnd.Nodes.Clear()
            nd.Nodes.Add(tnd)
            Return Find(tnd, fltr, pc)
        End If
    End Function
    ''' <summary>
    ''' Has the same signature as nFind, so AddressOf nFind can be passed to TV.Invoke.
    ''' </summary>
    Public Delegate Function Fdlg(ByRef nd As TreeNode, ByRef n As TreeNode, ByVal fltr As String, ByVal pc As Double) As Integer
    Private Function Find(ByRef nd As TreeNode, ByVal fltr As String, ByVal pc As Double) As Integer
        ' Lists files matching fltr under nd.Name and groups them under child nodes of nd keyed by
        ' the local nm; files with the same key share one node, whose Tag list collects their
        ' LVItm items. A clone with no matches is removed, so only roots with hits remain. Returns
        ' the number of files found.
        Dim lst As List(Of String) = LSIO.GetFiles(nd.Name, fltr, True, Fbgw)
        If lst.Count > 0 Then
            ' Each file adds pc / count to pg, e.g. pc = 25 and 5 files add 5 each, so pg reaches
            ' the root's full share after its last file.
            Dim tpc As Double = pc / lst.Count
            For Each f As String In lst
                pg += tpc
                Fbgw.ReportProgress(CInt(pg))
                Dim nm As String = CD(dr(f), nd.Name + "\", Nothing)
                For ni As Integer = nd.Nodes.Count To 1 Step -1
                    Dim tn As TreeNode = nd.Nodes(ni - 1)
                    ' This = ignores case under Option Compare Text, so keys differing only in
                    ' case share a node.
                    If nm = tn.Text Then
                        DirectCast(tn.Tag, List(Of LVItm)).Add(New LVItm(f, icns))
                        ' GoTo NXF skips creating a new group once the file has joined an existing
                        ' one.
                        GoTo NXF
                    End If
                    tn = Nothing
                Next
                Dim ntn As New TreeNode(nm)
                ntn.Name = dr(f)
                ntn.ImageKey = "fol"
                ntn.SelectedImageKey = "fol"
                ntn.Tag = New List(Of LVItm)
                DirectCast(ntn.Tag, List(Of LVItm)).Add(New LVItm(f, icns))
                nd.Nodes.Add(ntn)
NXF:
            Next
            nd.Expand()
        Else
            nd.Remove()
        End If
        Return lst.Count
    End Function

    Private Sub Fbgw_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles Fbgw.ProgressChanged
        ' Values of 100 and above are not applied to the bar.
        If e.ProgressPercentage < 100 Then pbr.Value = e.ProgressPercentage
    End Sub

    Private Sub Fbgw_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Fbgw.RunWorkerCompleted
        If e.Cancelled Then
            ' A cancel caused by BWActive keeps its message and returns before re-enabling the
            ' controls, which stay off until BWActive restarts the search.
            If Flbl.Text = "バックアップ中につき中断しました。" Then Exit Sub
            Flbl.Text = "検索中止"
        Else
            If e.Result Is Nothing Then
                Flbl.Text = "検索結果が取得できませんでした。"
            Else
                For Each obj In DirectCast(e.Result, Object())
                    ' Result holds the root node and the Integer count from Fbgw_DoWork; the root
                    ' is added to TV here on the UI thread.
                    Select Case obj.GetType
                        Case GetType(TreeNode)
                            TV.Nodes.Add(DirectCast(obj, TreeNode))
                        Case GetType(Integer)
                            Dim i As Integer = CInt(obj)
                            Flbl.Text = If(i = 0, "対象なし", i & "件")
                    End Select
                Next
            End If
        End If
        ' The button switches to "解除" after a user cancel as well, so the next click runs the
        ' clearing branch.
        FindBtn.Text = "解除"
        TV.Enabled = True
        LV.Enabled = True
        sfCBx.Enabled = True
        pbr.Hide()
    End Sub

    Private Sub BWActive()
        If Me.InvokeRequired Then
            Dim d As New MethodInvoker(AddressOf BWActive)
            Me.Invoke(d)
        Else
            ' The filter box stays disabled while results are shown or nfy.BWORKER is True. When
            ' that flag turns on, a running search is cancelled and Flbl gets the pause message;
            ' when it turns off and Flbl still shows that message, old result roots are dropped
            ' and the same search restarts with the current filter and combo text.
            FltrTBx.Enabled = If(FindBtn.Text = "解除" OrElse nfy.BWORKER, False, True)
            FindBtn.Enabled = Not nfy.BWORKER
            If nfy.BWORKER Then
                If Fbgw.IsBusy Then
                    Fbgw.CancelAsync()
                    Flbl.Text = "バックアップ中につき中断しました。"
                End If
            Else
                If Flbl.Text = "バックアップ中につき中断しました。" Then
                    For i As Integer = TV.Nodes.Count - 1 To 0 Step -1
                        If TV.Nodes(i).Text.StartsWith("検索：", System.StringComparison.CurrentCultureIgnoreCase) Then
                            TV.Nodes(i).Remove()
                        End If
                    Next
                    Dim tn As New TreeNode("検索：" + FltrTBx.Text + " (" + sfCBx.Text + ")")
                    tn.ImageKey = "fol"
                    tn.SelectedImageKey = tn.ImageKey
                    pbr.Show()
                    Fbgw.RunWorkerAsync(tn)
                    Flbl.Text = "検索を再開しました。"
                End If
            End If
        End If
    End Sub

    Private Sub LV_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LV.ColumnClick
        Me.Cursor = Cursors.WaitCursor
        Me.LV.SuspendLayout()
        ' Clicking the same column cycles Ascending, Descending, None; another column starts at
        ' Ascending. Assigning a new LCmpr makes LV sort with it, and None falls back to the load
        ' order saved by SetID.
        Select Case LV.Sorting
            Case SortOrder.Ascending
                LV.Sorting = SortOrder.Descending
            Case SortOrder.Descending
                LV.Sorting = SortOrder.None
            Case SortOrder.None
                LV.Sorting = SortOrder.Ascending
        End Select
        If cid <> e.Column Then
            LV.Sorting = SortOrder.Ascending
            cid = e.Column
        End If
        LV.ListViewItemSorter = New LCmpr(cid, LV.Sorting)
        Me.LV.ResumeLayout()
        LV.ListViewItemSorter = Nothing
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub LV_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles LV.QueryContinueDrag
        ' Bit 2 of KeyState is the right mouse button, so pressing it during a drag cancels the
        ' drag.
        If (e.KeyState And 2) = 2 Then
            e.Action = DragAction.Cancel
        End If
    End Sub

    '2011/12/09 不具合修正
    <System.Security.Permissions.UIPermission(Security.Permissions.SecurityAction.Demand, _
        Clipboard:=System.Security.Permissions.UIPermissionClipboard.OwnClipboard)> _
    Private Sub LV_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LV.MouseMove
        '(移動距離が小さい場合は無視する)
        If Not dpt.IsEmpty Then
            ' The drag starts only once the pointer leaves a DragSize rectangle centred on the
            ' press point, e.g. a 4 by 4 size spans 2 pixels on each side.
            Dim r As New Rectangle( _
                dpt.X - CInt(SystemInformation.DragSize.Width / 2), _
                dpt.Y - CInt(SystemInformation.DragSize.Height / 2), _
                SystemInformation.DragSize.Width, _
                SystemInformation.DragSize.Height)
            If Not r.Contains(e.X, e.Y) Then

                'ドラッグ準備
                Dim f As New StringCollection()
                ' Item Names are full paths, so the drop target receives the entries as a file
                ' list to copy.
                For Each ls As LVItm In LV.SelectedItems
                    f.Add(ls.Name)
                Next

                If f.Count = 0 Then Exit Sub

                Dim d As New DataObject()
                d.SetFileDropList(f)

                'ドラッグ開始
                LV.DoDragDrop(d, DragDropEffects.Copy)
                ' DoDragDrop returns after the drop ends; clearing dpt keeps the next move from
                ' starting another drag.
                dpt = Point.Empty
            End If
        End If

    End Sub

    ''' <summary>
    ''' Joined in New. A left press marks where a drag may start; LV_MouseMove starts it once the
    ''' pointer moves away.
    ''' </summary>
    Private Sub LV_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then dpt = e.Location
    End Sub

    Private Sub LV_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LV.MouseUp
        ' Releasing the button cancels a pending drag start.
        dpt = Point.Empty
    End Sub

    Private Sub HlpPbx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HlpPbx.Click
        Dim k As String = "07_01_delf"
        HlpShow(k, "")
    End Sub

    Private Sub DKFrm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' F1 opens the same help topic as the help picture.
        If e.KeyData = Keys.F1 Then
            Dim k As String = "07_01_delf"
            HlpShow(k, "")
        End If
    End Sub

    Friend Overloads Sub Dispose()
        ' The image list is disposed before the base form.
        icns.Dispose()
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' List entry whose Name is the entry's full path, used by open, restore, trash and drag;
    ''' besides the name it shows the last write time and the size text, and keeps the raw values
    ''' for sorting.
    ''' </summary>
    Private Class LVItm
        Inherits ListViewItem
        ''' <summary>
        ''' Position recorded by SetID; LCmpr's None order uses it.
        ''' </summary>
        Private id As Integer
        Private sz As Long
        Private dt As DateTime
        Public Sub New(ByVal b As BItem, ByRef icns As IcnLst)
            MyBase.New(b.nm)
            Me.Name = b.Pas
            Me.ImageKey = icns(b.Pas)
            Me.ToolTipText = Name
            ' lwd is read as a Windows file time and converted to local time.
            dt = DateTime.FromFileTime(b.lwd)
            sz = b.sz
            Me.SubItems.Add(dt.ToString("yyyy/MM/dd HH:mm:ss"))
            Me.SubItems.Add(ToStrSz(sz))
        End Sub

        ''' <summary>
        ''' Used for search hits: builds the same columns from a path by fetching its details with
        ''' LSIO.Getbitem.
        ''' </summary>
        Public Sub New(ByVal fl As String, ByRef icns As IcnLst)
            MyBase.New(nm(fl))
            Me.Name = fl
            Me.ImageKey = icns(fl)
            Me.ToolTipText = fl
            Dim b As BItem = LSIO.Getbitem(fl)
            dt = DateTime.FromFileTime(b.lwd)
            sz = b.sz
            b = Nothing
            Me.SubItems.Add(dt.ToString("yyyy/MM/dd HH:mm:ss"))
            Me.SubItems.Add(ToStrSz(sz))
        End Sub

        Friend Sub SetID()
            id = Index
        End Sub

        Public ReadOnly Property Bid() As Integer
            Get
                Return id
            End Get
        End Property

        Public ReadOnly Property Fsz As Long
            Get
                Return sz
            End Get
        End Property

        Public ReadOnly Property Fdt As DateTime
            Get
                Return dt
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Compares two LVItm items on column c in order md: text ignoring case for column 0, time for
    ''' 1, byte size for 2, and Bid for None.
    ''' </summary>
    Private Class LCmpr
        Implements IComparer
        Private c As Integer
        Private md As SortOrder
        Public Sub New(ByVal clmid As Integer, ByVal so As SortOrder)
            c = clmid
            md = so
        End Sub

        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim xlvi As LVItm = DirectCast(x, LVItm)
            Dim ylvi As LVItm = DirectCast(y, LVItm)
            ' rt is Long and is reduced to -1, 0 or 1, so large size differences cannot overflow
            ' the Integer result, e.g. 5,000,000,000 minus 1 returns 1.
            Dim rt As Long = 0
            Select Case md
                Case SortOrder.Ascending
                    Select Case c
                        Case 0
                            Return String.Compare(xlvi.SubItems(c).Text, ylvi.SubItems(c).Text, True)
                        Case 1
                            ' DateDiff gives x minus y in seconds, so a later x sorts after y.
                            rt = DateDiff(DateInterval.Second, ylvi.Fdt, xlvi.Fdt)
                        Case 2
                            rt = xlvi.Fsz - ylvi.Fsz
                    End Select
                Case SortOrder.Descending
                    Select Case c
                        Case 0
                            Return String.Compare(ylvi.SubItems(c).Text, xlvi.SubItems(c).Text, True)
                        Case 1
                            rt = DateDiff(DateInterval.Second, xlvi.Fdt, ylvi.Fdt)
                        Case 2
                            rt = ylvi.Fsz - xlvi.Fsz
                    End Select
                Case SortOrder.None
                    ' The Bid difference restores the order items had when SetID ran.
                    Return xlvi.Bid - ylvi.Bid
            End Select
            If rt < 0 Then Return -1
            If rt > 0 Then Return 1
            Return 0
        End Function
    End Class
End Class
