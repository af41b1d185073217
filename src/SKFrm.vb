' Shows the generation-managed backup data for each save target as a tree, with the saved items
' listed beside it. For every entry in the target combo box, the code looks for a "世代管理(BT)"
' folder under the backup root and adds a top node for it. Folder nodes load their children only
' when needed, and ＜BT###＞ folders are not shown as nodes: their items are merged into the parent
' and grouped by name, with each group's node Tag holding a List(Of BItem). Selecting a node fills
' the list view from those Tags, and context menus open, restore, reveal or trash the entries.
' Search runs on a BackgroundWorker whose tree building is marshalled back to the UI thread, and
' its results go under a "検索：" root that survives reloads. Option Compare Text makes every = and
' Like string comparison here case-insensitive.
Option Compare Text

Imports System.Collections.Specialized
Imports System.Drawing
Imports System.ComponentModel

''' <summary>
''' 世代管理 世代確認
''' </summary>
Friend Class SKFrm

    ''' <summary>
    ''' Notify-icon object: its BWORKER flag tells whether a backup is running, and its BWActve
    ''' event calls BWActive whenever that state changes.
    ''' </summary>
    Private nfy As ntfyIcon

    ''' <summary>
    ''' One image list is shared by the tree and the list view; icns.Item(path) returns the image
    ''' key used for that path.
    ''' </summary>
    Private icns As IcnLst

#Region "コンストラクタ"
    Public Sub New(ByRef nfy As ntfyIcon)
        InitializeComponent()

        ' The form font is swapped for BaseM.bt_fnt only when the name differs, and the designer's
        ' size is kept.
        If Me.Font.Name <> BaseM.bt_fnt Then Me.Font = New Font(BaseM.bt_fnt, Me.Font.Size)

        Me.nfy = nfy
        AddHandler nfy.BWActve, AddressOf BWActive
        Me.Icon = My.Resources.sk

        icns = New IcnLst()

        TV.ImageList = icns.Lst

        LV.SmallImageList = icns.Lst

        ' Index 0 means every target and index 1 the drag-and-drop target; from index 2 on, the
        ' entries follow the order of BaseM.S.ALst, and sfLoad relies on this mapping.
        sfCBx.Items.Add("全件")
        sfCBx.Items.Add("ドラッグ＆ドロップ")

        For Each sfi As SFinfo In BaseM.S.ALst
            sfCBx.Items.Add(sfi.Title)
        Next
        ' Changing SelectedIndex from -1 to 0 raises SelectedIndexChanged, so sfLoad(0) fills the
        ' tree while the form is being built.
        sfCBx.SelectedIndex = 0

    End Sub
#End Region
#Region "世代管理ビュー"

    ''' <summary>
    ''' 世代管理データをロードする
    ''' </summary>
    ''' <param name="id">
    ''' 保存対象コンボボックスで選択されたインデックス
    ''' </param>
    Private Sub sfLoad(ByVal id As Integer)

        clbl.Text = ""

        '初期化
        For i As Integer = TV.Nodes.Count - 1 To 0 Step -1
            ' Search result roots are recognised by their "検索：" prefix and are kept. The loop runs
            ' backwards so that a removal does not shift nodes the loop has not yet visited.
            If Not TV.Nodes(i).Text.StartsWith("検索：", StringComparison.CurrentCultureIgnoreCase) Then
                TV.Nodes(i).Remove()
            End If
        Next
        LV.Items.Clear()
        Select Case id
            Case 0
                ' Item 0 is skipped, so "all" loads the drag-and-drop entry plus every title; with
                ' three titles, items 1 to 4 are loaded.
                For i As Integer = 1 To sfCBx.Items.Count - 1
                    LDsk(sfCBx.Items(i).ToString())
                Next
                Mlbl.Text = "すべての世代管理保存データを表示しています。"
            Case 1
                LDsk(sfCBx.Items(id).ToString())
                Mlbl.Text = "ドラッグ&ドロップにあるすべての世代管理保存データを表示しています。"
            Case Else
                ' An index past the end of the list loads nothing and leaves the label unchanged.
                If sfCBx.Items.Count > id Then
                    LDsk(sfCBx.Items(id).ToString())
                    Mlbl.Text = sfCBx.Items(id).ToString() & "にあるすべての世代管理保存データを表示しています。"
                End If
        End Select
        ' Search roots also count here, so the "no data" message appears only when the tree is
        ' completely empty.
        If TV.Nodes.Count = 0 Then
            Mlbl.Text = "世代管理機能で保存されたデータはありません。" & vbCrLf & "設定画面「世代管理」オプションで、世代管理数をセットすると開始します。"
        End If
    End Sub
    ''' <summary>
    ''' The folder path is built as backup root + target + "世代管理(BT)"; a target without that folder
    ''' gets no node. The node's Name holds the full path, and the loaders, the trash command and
    ''' Explorer all read it from there.
    ''' </summary>
    Private Sub LDsk(ByVal ps As String)

        '世代管理フォルダが存在するかチェック
        Dim Fol As String = BaseM.Cmb(BaseM.S.Btp.Pas, BaseM.Cmb(ps, "世代管理(BT)"))

        If Not LSIO.Dexst(Fol) Then
            Exit Sub
        End If

        Dim nd As New TreeNode(ps)
        nd.Name = Fol
        nd.ImageKey = icns.Item(Fol)
        nd.SelectedImageKey = nd.ImageKey
        nd.ContextMenuStrip = TVMS

        ' The first level of children is read before the node is added, so a top node shows an
        ' expander at once.
        TV_Selct(nd)

        TV.Nodes.Add(nd)

    End Sub

    ''' <summary>
    ''' 世代管理フォルダのサブフォルダを表示する
    ''' </summary>
    ''' <param name="nd">読み込み対象のノード</param>
    ''' <remarks>
    ''' 子ノードが未読込の場合のみ読み込む。
    ''' ＜BT###＞フォルダの場合は、帰属するBItemオブジェクトのノードを表示する。
    ''' </remarks>
    Private Sub TV_Selct(ByRef nd As TreeNode)

        ' Children are read only when the node has none. A folder with no subfolders or items is
        ' read again on every selection, while a node that is already filled is never refreshed.
        If nd.Nodes.Count = 0 Then
            For Each f As String In LSIO.GetDirs(nd.Name)
                Dim n As String = BaseM.nm(f)

                '＜BT＞フォルダの場合はSK追加メソッド
                If n Like "＜BT###＞" Then
                    ' The BT folder itself gets no node; its items become children of nd directly.
                    SK_ndAdd(nd, f)
                Else
                    Dim ne As New TreeNode(BaseM.nm(f))
                    ne.Name = f
                    ne.ContextMenuStrip = TVMS
                    ne.ImageKey = icns.Item(f)
                    ne.SelectedImageKey = ne.ImageKey
                    nd.Nodes.Add(ne)
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Groups a BT folder's items under nd by name. If a child with the same text already exists,
    ''' the item is appended to that child's Tag list, so items of the same name from several BT
    ''' folders share one node. For example, two BT folders that each hold "a.txt" give one node
    ''' whose list holds [backup copy if present, first item, second item].
    ''' </summary>
    Private Sub SK_ndAdd(ByRef nd As TreeNode, ByVal ps As String)

        Dim eF As Boolean

        For Each B As BItem In LSIO.GetBItems(ps)
            eF = False

            Dim tn As TreeNode
            ' There is no Exit For, so every child with a matching text receives the item.
            For Each tn In nd.Nodes
                If tn.Text = B.nm Then
                    ' A child without a list, such as a folder node with the same text, gets a new
                    ' list here, and LV_Load then treats it as an item node.
                    If tn.Tag Is Nothing Then tn.Tag = New List(Of BItem)

                    DirectCast(tn.Tag, List(Of BItem)).Add(B)
                    eF = True
                End If
            Next
            If eF Then Continue For

            Dim ne As New TreeNode(B.nm)
            ne.Name = B.Pas
            ne.ContextMenuStrip = TVMS
            ne.ImageKey = icns.Item(B.Pas)
            ne.SelectedImageKey = ne.ImageKey
            ' Only the first occurrence seeds the list through oriMK, so the backup copy, if
            ' found, stays at the front.
            ne.Tag = oriMK(B)

            nd.Nodes.Add(ne)
        Next

    End Sub

    ''' <summary>
    ''' Looks for the same name in the path BaseM.CD derives from the item's folder and the two
    ''' folder names. When that BItem reports ext, it goes first, so the list reads [that copy, b]
    ''' or just [b].
    ''' </summary>
    Private Shared Function oriMK(ByVal b As BItem) As List(Of BItem)
        Dim lst As New List(Of BItem)()
        Dim nb As BItem

        Dim BkpPs As String = BaseM.CD(BaseM.dr(b.ps), "世代管理(BT)", "バックアップ(BT)")
        nb = LSIO.Getbitem(BaseM.Cmb(BkpPs, b.nm))
        If nb.ext Then
            lst.Add(nb)
        End If

        lst.Add(b)

        Return lst

    End Function

    ''' <summary>
    ''' リストビューへの対象オブジェクトの追加
    ''' </summary>
    ''' <param name="n">選択されたノードを元に、必要なオブジェクト（ファイル）を取得する</param>
    Private Sub LV_Load(ByVal n As TreeNode)
        LV.Items.Clear()
        ' Sorting is set to None before the items are added, so they appear in Tag order and SetID
        ' records that order for LCmpr's None mode.
        LV.Sorting = Windows.Forms.SortOrder.None
        '親ノードが選択された場合Tagはnull
        If n.Tag Is Nothing Then
            ' A folder node shows only the items of its direct children. Child folder nodes have
            ' no Tag and TagRstr skips them, so deeper levels are not listed.
            For Each cn As TreeNode In n.Nodes
                '子ノードのTagの情報をリストに追加
                TagRstr(cn.Tag)
            Next
        Else
            TagRstr(n.Tag)
        End If

        LV.Sort()
    End Sub
    Private Sub TagRstr(ByVal o As Object)
        If o Is Nothing Then Exit Sub

        Dim B As List(Of BItem) = DirectCast(o, List(Of BItem))

        For Each bi As BItem In B
            '子ノードで保持されたTagのサイズ分リストビューアイテムを挿入
            Dim si As Integer = NativeMethods.GetSKC(BaseM.nm(bi.ps))

            ' SetID must run after Add, because Index is only meaningful once the item belongs to
            ' the list.
            DirectCast(LV.Items.Add(New LVItm(bi, icns, si)), LVItm).SetID()
        Next
    End Sub
    Private Sub sfCBx_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sfCBx.SelectedIndexChanged
        sfLoad(sfCBx.SelectedIndex)
    End Sub
    Private Sub TV_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterSelect
        TV_Selct(e.Node)
        LV_Load(e.Node)
        e.Node.Expand()
    End Sub
    Private Sub LVMStrp_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LVMS.Opening
        ' The item menu is cancelled when nothing is selected, so its handlers can assume a
        ' selection.
        e.Cancel = (LV.SelectedItems.Count = 0)
    End Sub

    ''' <summary>
    ''' 起動処理
    ''' </summary>
    ''' <remarks>
    ''' LVで保持されたNameプロパティより、対象のファイル起動処理を行う
    ''' </remarks>
    Private Sub RnMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RnMenu.Click
        For Each L As LVItm In LV.SelectedItems
            If Not LSIO.Shexec(L.Name, "") Then
                BaseM.MbxErr("起動　失敗", L.Name & " の起動に失敗しました。")
            End If

            ' Exit For means only the first selected item is launched.
            Exit For
        Next
    End Sub

    ''' <summary>
    ''' 復元処理
    ''' </summary>
    ''' <remarks>
    ''' リストビューの選択状況に応じて複数の復元元資源を復元する。
    ''' 選択されたアイテムごとに保存先を指定する。
    ''' </remarks>
    Private Sub RCMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RCMenu.Click
        Dim Cnt As Integer = 0

        For Each L As LVItm In LV.SelectedItems
            ' Each selected item gets its own save dialog. Cancelling, or a copy failure, leaves
            ' the method at once, so the success message is not shown even if earlier items were
            ' already copied.
            Using Fd As New SaveFileDialog()

                Fd.FileName = BaseM.nm(L.Name)

                Fd.Title = Fd.FileName & " の保存先"

                Fd.CheckPathExists = True

                If Fd.ShowDialog() = DialogResult.Cancel Then
                    Exit Sub
                End If
                Try
                    LSIO.SHFCopy(L.Name, Fd.FileName)

                    Cnt += 1
                Catch ex As Exception
                    BaseM.MbxErr("復元　失敗", "復元に失敗しました。(" & L.Name & ")" & vbCrLf & ex.ToString)
                    Exit Sub
                End Try
            End Using
        Next

        If Cnt > 0 Then
            ' In this custom numeric format "#" becomes the digits, so Cnt = 3 gives
            ' "3件の復元処理が完了しました。"; the Cnt > 0 guard avoids formatting a 0, which "#" would print as
            ' nothing.
            BaseM.MbxInfo("復元　成功", Cnt.ToString("#件の復元処理が完了しました。"))
        End If
    End Sub
    Private Sub MvMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MvMenu.Click
        For Each L As LVItm In LV.SelectedItems
            ' "/select," makes Explorer open the containing folder with the file highlighted; only
            ' the first selected item is used.
            LSIO.Shexec("explorer.exe", "/select," & L.Name)

            Exit Sub
        Next
    End Sub
    Private Sub TSRCMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSRCMenu.Click
        If TV.SelectedNode Is Nothing Then Exit Sub

        ' The tree is loaded lazily, so the whole subtree is read before the node is handed to
        ' TSRCFrm.
        TV_SlctALL(TV.SelectedNode)

        Using frmsr As New TSRCFrm(TV.SelectedNode)
            frmsr.ShowDialog()
        End Using
    End Sub
    Private Sub TMvMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TMvMenu.Click
        LSIO.Shexec("explorer.exe", "/select," & TV.SelectedNode.Name)
    End Sub
    ''' <summary>
    ''' Recurses only into nodes without a Tag (folder nodes); item nodes have no folder children to
    ''' load.
    ''' </summary>
    Private Sub TV_SlctALL(ByRef n As TreeNode)
        TV_Selct(n)
        For Each sn As TreeNode In n.Nodes
            If sn.Tag Is Nothing Then TV_SlctALL(sn)
        Next
    End Sub
#End Region
#Region "削除関連"
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
    Private Sub TDlMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TDlMenu.Click
        Dim n As TreeNode = TV.SelectedNode
        ' The node is removed only when moving its path to the trash succeeds.
        If LSIO.Trash(n.Name, True) Then
            n.Remove()
        End If
        n = Nothing

        If TV.Nodes.Count = 0 Then
            LV.Items.Clear()
        End If

    End Sub

    Private Sub DelMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelMenu.Click

        If LV.SelectedItems.Count = 0 Then Exit Sub

        Try
            If LSIO.Trash(LV.SelectedItems) Then

                With TV.SelectedNode
                    ' For a folder node, the folder itself is also trashed and its node removed
                    ' when LSIO.GetFexst returns False for its path.
                    If .Tag Is Nothing Then
                        If Not LSIO.GetFexst(.Name) Then
                            If LSIO.Trash(.Name, True) Then
                                .Remove()
                            End If
                        End If
                    Else
                        ' For an item node, the deleted paths are taken out of its Tag list,
                        ' backwards so that RemoveAt does not skip entries, and the node goes once
                        ' the list is empty.
                        Dim bl As List(Of BItem) = DirectCast(.Tag, List(Of BItem))
                        For Each L As LVItm In LV.SelectedItems
                            For i As Integer = bl.Count - 1 To 0 Step -1
                                If L.Name = bl(i).Pas Then
                                    bl.RemoveAt(i)
                                End If
                            Next
                        Next
                        If bl.Count = 0 Then
                            .Remove()
                        End If
                    End If
                End With

                ' Runs backwards because removing an item from the list view also shrinks
                ' SelectedItems. Child nodes whose Name equals the item's path are removed along
                ' with it.
                For i As Integer = LV.SelectedItems.Count - 1 To 0 Step -1

                    For Each n As TreeNode In TV.SelectedNode.Nodes
                        If n.Name = LV.SelectedItems(i).Name Then
                            n.Remove()
                        End If
                    Next

                    LV.SelectedItems(i).Remove()
                Next

            End If
        Catch ex As Exception
            BaseM.MbxErr("削除　失敗", "削除に失敗しました。" & vbCrLf & ex.ToString)
        End Try

    End Sub

#End Region
#Region "検索関連"
    Private Sub FindBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindBtn.Click
        ' While the worker runs, the button reads "中止" and a click only requests cancellation.
        If Fbgw.IsBusy Then
            Fbgw.CancelAsync()

            Exit Sub
        End If

        ' "解除" means results are shown; a click then deletes every search root and returns the
        ' controls to their pre-search state.
        If FindBtn.Text = "解除" Then
            For i As Integer = TV.Nodes.Count - 1 To 0 Step -1
                If TV.Nodes(i).Text.StartsWith("検索：", StringComparison.CurrentCultureIgnoreCase) Then
                    TV.Nodes(i).Remove()
                End If
            Next
            FindBtn.Text = "検索"
            FltrTBx.Enabled = True
            FltrTBx.Text = ""
            Flbl.Text = ""

            Exit Sub
        End If

        If nfy.BWORKER Then
            BaseM.MbxWar("検索できません。", "バックアップ処理中の為検索を開始できません。")

            Exit Sub
        End If

        ' The list view and tree stay disabled during the search because the worker reads and
        ' builds tree nodes.
        If wchk() Then
            FindBtn.Text = "中止"
            FltrTBx.Enabled = False
            sfCBx.Enabled = False
            LV.Enabled = False
            LV.Items.Clear()
            TV.Enabled = False
            TV.CollapseAll()

            ' The root text is, for example, "検索：*.txt (全件)"; the "検索：" prefix is how the rest of
            ' the form tells search roots apart.
            Dim prnd As New TreeNode(String.Concat("検索：", FltrTBx.Text, " (", sfCBx.Text, ")"))
            prnd.ImageKey = "fol"
            prnd.SelectedImageKey = prnd.ImageKey

            pbr.Show()

            Fbgw.RunWorkerAsync(prnd)
        Else
            BaseM.MbxWar("検索文字列　確認", "検索文字列を入力してください。" & vbCrLf & """*""を使用する場合は、拡張子かファイル名に検索対象を入力し、絞り込んで下さい。")
        End If

    End Sub
    ''' <summary>
    ''' Rejects an empty filter and a lone "*", which would match every item.
    ''' </summary>
    Private Function wchk() As Boolean
        If FltrTBx.Text = "" Then Return False
        If FltrTBx.Text = "*" Then Return False

        Return True
    End Function
    Private Sub Fbgw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles Fbgw.DoWork
        Dim fcnt As Integer = 0
        ' pg accumulates across the whole run, so it must start at 0 for each search.
        pg = 0

        If TV.Nodes.Count < 1 Then
            Exit Sub
        End If

        ' Each top node gets an equal share of 100%; with 4 nodes, each gets 25, which Find then
        ' splits further among that node's entries.
        Dim pc As Double = 100 / TV.Nodes.Count

        Dim prTV As TreeNode = DirectCast(e.Argument, TreeNode)

        For Each n As TreeNode In TV.Nodes
            If n.Text.StartsWith("検索：", StringComparison.CurrentCultureIgnoreCase) Then
                Continue For
            End If
            '処理中止時の処理
            If Fbgw.CancellationPending Then
                e.Cancel = True

                Exit For
            End If

            fcnt += nFind(prTV, n, FltrTBx.Text, pc)

        Next

        ' The result carries the root node and the match count; RunWorkerCompleted handles each by
        ' its type.
        e.Result = New Object() {prTV, fcnt}

    End Sub
    ''' <summary>
    ''' Delegate with nFind's signature, so nFind can call itself through Invoke.
    ''' </summary>
    Public Delegate Function Fdlg(ByRef nd As TreeNode, ByRef n As TreeNode, ByVal fltr As String, ByVal pc As Double) As Integer
    Private Function nFind(ByRef nd As TreeNode, ByRef n As TreeNode, ByVal fltr As String, ByVal pc As Double) As Integer
        ' Called from the worker thread, nFind re-invokes itself on the UI thread and returns the
        ' count; from that point on the node and file work runs on the UI thread.
        If TV.InvokeRequired Then
            Dim tmp As New Fdlg(AddressOf nFind)
            Return CInt(TV.Invoke(tmp, New Object() {nd, n, fltr, pc}))
        End If

        ' A clone keeps the Name path and image, and its children are cleared so that Find adds
        ' back only the branches that match.
        Dim ln As TreeNode = DirectCast(n.Clone(), TreeNode)
        ln.Nodes.Clear()

        Dim ret As Integer = Find(ln, fltr, pc)

        ' Only top nodes with at least one match are attached to the search root.
        If ret > 0 Then
            nd.Nodes.Add(ln)
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Running progress percentage, shared by Find and the search overload of SK_ndAdd.
    ''' </summary>
    Private pg As Double

    ''' <summary>
    ''' Recursively rebuilds n from LSIO.GetBObjs, keeping only matches. Folders recurse, ＜BT###＞
    ''' folders are merged into n, and items are tested with Like. The share pc is split evenly: pc
    ''' = 25 with 5 entries gives each entry 5, and a subfolder passes its 5 on to its own children.
    ''' It returns the number of distinct matching names.
    ''' </summary>
    Private Function Find(ByRef n As TreeNode, ByVal fltr As String, ByVal pc As Double) As Integer
        Dim FindCnt As Integer = 0

        Dim fltL As List(Of wItem) = LSIO.GetBObjs(n.Name)

        If fltL.Count > 0 Then
            Dim lp As Double = pc / fltL.Count

            For Each f As wItem In fltL
                If Fbgw.CancellationPending Then
                    ' Cancellation returns 0, so the caller drops this branch.
                    Return 0
                End If

                If f.GetType Is GetType(BdItem) Then

                    If f.nm Like "＜BT###＞" Then
                        FindCnt += SK_ndAdd(n, f.Pas, fltr, lp)
                    Else
                        Dim c As TreeNode = New TreeNode(f.nm)
                        c.Name = f.Pas
                        c.ContextMenuStrip = TVMS
                        c.ImageKey = icns.Item(f.Pas)
                        c.SelectedImageKey = c.ImageKey

                        Dim cnt As Integer = Find(c, fltr, lp)
                        If cnt > 0 Then
                            n.Nodes.Add(c)
                        End If
                        FindCnt += cnt
                    End If
                Else

                    ' Progress advances only for items; a folder's share is spent by the recursive
                    ' call.
                    pg += lp
                    Fbgw.ReportProgress(CInt(pg))

                    Dim B As BItem = DirectCast(f, BItem)

                    ' Like uses the VB wildcards (* ? # [..]), case-insensitive here, so "*.TXT"
                    ' matches "a.txt".
                    If B.nm Like fltr Then

                        Dim eF As Boolean = False


                        ' As in the browsing path, an item whose name is already present joins
                        ' that node's list, and FindCnt counts only new names.
                        For Each tn As TreeNode In n.Nodes
                            If tn.Text = B.nm Then
                                DirectCast(tn.Tag, List(Of BItem)).Add(B)
                                eF = True
                            End If
                        Next
                        If eF Then Continue For


                        FindCnt += 1
                        Dim x As New TreeNode(B.nm)
                        x.Name = f.Pas
                        x.ContextMenuStrip = TVMS
                        x.ImageKey = icns.Item(B.Pas)
                        x.SelectedImageKey = x.ImageKey
                        x.Tag = oriMK(B)
                        n.Nodes.Add(x)
                    End If
                End If
            Next

            n.Expand()

        Else
            ' With no entries at all, n is removed and 0 is returned; callers attach a node only
            ' when its count is above 0.
            n.Remove()

        End If

        Return FindCnt

    End Function
    ''' <summary>
    ''' Search version of the BT merge: only names that match fltr become nodes or join a list, each
    ''' item advances progress, and the number of new names is returned.
    ''' </summary>
    Private Function SK_ndAdd(ByRef nd As TreeNode, ByVal ps As String, ByVal fltr As String, ByVal pc As Double) As Integer

        Dim BL As List(Of BItem) = LSIO.GetBItems(ps)
        Dim FindCnt As Integer = 0

        If BL.Count > 0 Then
            Dim lp As Double = pc / BL.Count

            For Each B As BItem In BL
                If Fbgw.CancellationPending Then
                    Return 0
                End If

                pg += lp

                Fbgw.ReportProgress(CInt(pg))

                If B.nm Like fltr Then
                    Dim eF As Boolean = False

                    For Each tn As TreeNode In nd.Nodes
                        If tn.Text = B.nm Then
                            DirectCast(tn.Tag, List(Of BItem)).Add(B)
                            eF = True
                        End If
                    Next
                    If eF Then Continue For

                    FindCnt += 1
                    Dim x As New TreeNode(B.nm)
                    x.Name = B.Pas
                    x.ContextMenuStrip = TVMS
                    x.ImageKey = icns.Item(B.Pas)
                    x.SelectedImageKey = x.ImageKey
                    x.Tag = oriMK(B)
                    nd.Nodes.Add(x)
                End If
            Next
        End If

        Return FindCnt

    End Function

    Private Sub Fbgw_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles Fbgw.ProgressChanged
        ' Only values below 100 reach the bar.
        If e.ProgressPercentage < 100 Then
            pbr.Value = e.ProgressPercentage
        End If
    End Sub
    Private Sub Fbgw_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Fbgw.RunWorkerCompleted

        If e.Cancelled Then
            ' When the cancel came from BWActive, the label is kept and the method exits early,
            ' skipping the control reset below, so the form stays in search mode until BWActive
            ' restarts the search.
            If Flbl.Text = "バックアップ中につき中断しました。" Then Exit Sub
            Flbl.Text = "検索中止"
        ElseIf e.Result Is Nothing Then
            Flbl.Text = "検索結果が取得できませんでした。"
        Else
            Dim oa As Object
            For Each oa In DirectCast(e.Result, Object())
                If oa.[GetType]() Is GetType(TreeNode) Then
                    TV.Nodes.Add(DirectCast(oa, TreeNode))
                ElseIf oa.[GetType]() Is GetType(Integer) Then
                    Dim i As Integer = DirectCast(oa, Integer)
                    ' A count of 12 shows "12件", and 0 shows "対象なし".
                    Flbl.Text = If(i = 0, "対象なし", i.ToString() & "件")
                End If
            Next
        End If
        ' The button becomes "解除", so its next click clears the results.
        FindBtn.Text = "解除"
        TV.Enabled = True
        LV.Enabled = True
        sfCBx.Enabled = True
        pbr.Hide()

    End Sub
#End Region
#Region "BWACTIVE"
    ''' <summary>
    ''' BWActve can arrive off the UI thread, so the call is marshalled with Invoke before any
    ''' control is touched.
    ''' </summary>
    Private Sub BWActive()
        If InvokeRequired Then
            Dim d As New MethodInvoker(AddressOf BWActive)
            Invoke(d)
            Exit Sub
        End If

        ' The filter box is editable only when no results are shown and no backup is running.
        FltrTBx.Enabled = If(FindBtn.Text = "解除" OrElse nfy.BWORKER, False, True)

        FindBtn.Enabled = Not nfy.BWORKER
        If nfy.BWORKER Then
            If Fbgw.IsBusy Then
                Fbgw.CancelAsync()
                ' This label text marks the search as paused by a backup; RunWorkerCompleted and
                ' the branch below both test it.
                Flbl.Text = "バックアップ中につき中断しました。"
            End If
        Else

            ' When the backup ends, a paused search is restarted from scratch with a new root,
            ' using the current filter and target text.
            If Flbl.Text = "バックアップ中につき中断しました。" Then
                '初期化

                For i As Integer = TV.Nodes.Count - 1 To 0 Step -1
                    If TV.Nodes(i).Text.StartsWith("検索：", StringComparison.CurrentCultureIgnoreCase) Then
                        TV.Nodes(i).Remove()
                    End If
                Next

                Dim prnd As New TreeNode(String.Concat("検索：", FltrTBx.Text, " (", sfCBx.Text, ")"))
                prnd.ImageKey = "fol"
                prnd.SelectedImageKey = prnd.ImageKey
                pbr.Show()
                Fbgw.RunWorkerAsync(prnd)
                Flbl.Text = "検索を再開しました。"

            End If
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Column last sorted; starts at 0.
    ''' </summary>
    Private cid As Integer

    ''' <summary>
    ''' Clicking the same column cycles Ascending, Descending, None; a different column always
    ''' starts at Ascending. For example, clicking column 2 while column 0 is Ascending first sets
    ''' Descending, then resets it to Ascending and sets cid to 2.
    ''' </summary>
    Private Sub LV_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LV.ColumnClick
        Me.Cursor = Cursors.WaitCursor
        LV.SuspendLayout()

        '既にソートされている場合は順序を切り替える
        Select Case LV.Sorting
            Case System.Windows.Forms.SortOrder.Ascending
                LV.Sorting = System.Windows.Forms.SortOrder.Descending
                Exit Select
            Case System.Windows.Forms.SortOrder.Descending
                LV.Sorting = System.Windows.Forms.SortOrder.None
                Exit Select
            Case SortOrder.None
                LV.Sorting = System.Windows.Forms.SortOrder.Ascending
                Exit Select
        End Select

        '列が初めてクリックされた時、昇順にする
        If Me.cid <> e.Column Then
            LV.Sorting = System.Windows.Forms.SortOrder.Ascending
            cid = e.Column
        End If

        ' Assigning the sorter sorts at once; it is cleared afterwards so that items added later
        ' are not re-sorted by it.
        LV.ListViewItemSorter = New LCmpr(cid, LV.Sorting)

        LV.ResumeLayout()
        LV.ListViewItemSorter = Nothing
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Column 0 compares text, column 1 the number from GetSKC, column 2 the date to the second,
    ''' column 3 the size, and None the insertion order. Descending swaps the operands.
    ''' </summary>
    Private Class LCmpr
        Implements System.Collections.IComparer
        Private c As Integer
        Private md As System.Windows.Forms.SortOrder
        Public Sub New(ByVal clmid As Integer, ByVal so As System.Windows.Forms.SortOrder)
            c = clmid
            md = so
        End Sub
        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim i As Long
            Dim Lx As LVItm = DirectCast(x, LVItm)
            Dim Ly As LVItm = DirectCast(y, LVItm)

            i = 0
            Select Case md
                Case System.Windows.Forms.SortOrder.Ascending
                    Select Case c
                        Case 0
                            Return String.Compare(Lx.SubItems(c).Text, Ly.SubItems(c).Text, StringComparison.CurrentCultureIgnoreCase)
                        Case 1
                            Return (Lx.Fsk - Ly.Fsk)
                        Case 2
                            ' Positive when Lx is later; times less than a second apart compare as
                            ' equal.
                            i = DateDiff(DateInterval.Second, Ly.Fdt, Lx.Fdt)
                        Case 3
                            ' The Long size difference is folded to -1, 0 or 1 below, because
                            ' Compare returns an Integer.
                            i = Lx.Fsz - Ly.Fsz
                    End Select
                Case System.Windows.Forms.SortOrder.Descending
                    Select Case c
                        Case 0
                            Return String.Compare(Ly.SubItems(c).Text, Lx.SubItems(c).Text, StringComparison.CurrentCultureIgnoreCase)
                        Case 1
                            Return (Ly.Fsk - Lx.Fsk)
                        Case 2
                            i = DateDiff(DateInterval.Second, Lx.Fdt, Ly.Fdt)
                        Case 3
                            i = Ly.Fsz - Lx.Fsz
                    End Select
                Case SortOrder.None
                    ' Bid is the index recorded by SetID, so None restores the load order.
                    Return (Lx.Bid - Ly.Bid)
            End Select

            If i < 0 Then
                Return -1
            ElseIf i > 0 Then
                Return 1
            End If

            Return 0
        End Function
    End Class

    ''' <summary>
    ''' List view row for one BItem: Name and the tooltip hold the full path, and the raw number,
    ''' time and size are kept for LCmpr.
    ''' </summary>
    Private Class LVItm
        Inherits ListViewItem
        Private id As Integer
        Private sz As Long
        Private dt As DateTime
        Private sd As Integer
        Public Sub New(ByVal b As BItem, ByRef icns As IcnLst, ByVal si As Integer)
            MyBase.New(b.nm)
            Me.Name = b.Pas
            Me.ImageKey = icns.Item(b.Pas)
            Me.ToolTipText = b.Pas
            sd = si

            ' lwd is read as a Windows file time.
            dt = DateTime.FromFileTime(b.lwd)
            sz = b.sz
            SubItems.Add(If((sd = 0), "", sd.ToString()))
            SubItems.Add(dt.ToString("yyyy/MM/dd HH:mm:ss"))
            SubItems.Add(BaseM.ToStrSz(sz))
        End Sub
        Friend Sub SetID()
            id = Me.Index
        End Sub
        Public ReadOnly Property Bid() As Integer
            Get
                Return id
            End Get
        End Property
        Public ReadOnly Property Fsz() As Long
            Get
                Return sz
            End Get
        End Property
        Public ReadOnly Property Fdt() As DateTime
            Get
                Return dt
            End Get
        End Property
        Public ReadOnly Property Fsk() As Integer
            Get
                Return sd
            End Get
        End Property
    End Class

#Region "ドラッグ関係"
    ''' <summary>
    ''' Bit 2 of KeyState is the right mouse button; pressing it during a drag cancels the drag.
    ''' </summary>
    Private Sub LV_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles LV.QueryContinueDrag
        '右クリック操作での中断
        If (e.KeyState And 2) = 2 Then
            e.Action = DragAction.Cancel
        End If
    End Sub
    <Security.Permissions.UIPermission(Security.Permissions.SecurityAction.Demand, Clipboard:=Security.Permissions.UIPermissionClipboard.OwnClipboard)> _
    Private Sub LV_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LV.MouseMove
        If dpt.IsEmpty Then Exit Sub

        ' The drag starts only once the pointer leaves a DragSize box centred on the press point.
        ' With a 4×4 DragSize and a press at (100,50), the box covers x 98 to 101 and y 48 to 51.
        Dim rct As System.Drawing.Rectangle = New Rectangle((dpt.X - CInt((SystemInformation.DragSize.Width / 2))), (dpt.Y - CInt((SystemInformation.DragSize.Height / 2))), SystemInformation.DragSize.Width, SystemInformation.DragSize.Height)
        If (Not rct.Contains(e.X, e.Y)) Then
            ' The full paths go into a file-drop list, so a drop target such as Explorer can copy
            ' the files.
            Dim lst As New StringCollection()
            For Each itm As LVItm In LV.SelectedItems
                lst.Add(itm.Name)
            Next

            If lst.Count = 0 Then Exit Sub

            Dim dta As New DataObject()
            dta.SetFileDropList(lst)

            ' DoDragDrop returns when the drag ends; dpt is then cleared, so the next drag needs a
            ' new press.
            LV.DoDragDrop(dta, DragDropEffects.Copy)

            dpt = Point.Empty
        End If

    End Sub
    ''' <summary>
    ''' Where the left button was pressed; Point.Empty means no drag is pending.
    ''' </summary>
    Private dpt As Point

    ''' <summary>
    ''' A left press marks where a drag may start; LV_MouseMove starts it once the pointer moves away.
    ''' </summary>
    Private Sub LV_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LV.MouseDown
        If e.Button = MouseButtons.Left Then dpt = e.Location
    End Sub

    Private Sub LV_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LV.MouseUp
        ' Releasing the button cancels a pending drag.
        dpt = Point.Empty
    End Sub
#End Region

#Region "HELP"
    Private Sub HlpPbx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HlpPbx.Click
        ' Both the help icon and F1 open the "07_02_sk" topic.
        BaseM.HlpShow("07_02_sk", "")
    End Sub
    Private Sub SKFrm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyData = Keys.F1 Then
            BaseM.HlpShow("07_02_sk", "")
        End If
    End Sub
#End Region
End Class
