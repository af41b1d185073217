' Shows which files and folders one backup source will include and which it excludes, and lets the
' user change the exclusions. ShowDialog stores the list item, and every later handler reads it.
' TVLoad then rebuilds the target tree (TV), the excluded tree (EXTV) and both filter combo boxes
' from that item's settings. Adding or removing an exclusion, by button, by dragging between the
' trees or by editing a filter, updates the list item and then calls TVLoad again. Subfolders load
' lazily when a node is first selected. A BackgroundWorker totals the whole backup set and writes
' its progress into a link label. Option Compare Text makes the "Noic" key checks below
' case-insensitive.
Option Compare Text

Imports System.ComponentModel

Friend Class EXinf
    '************************************************** Init
#Region "フォーム初期化"
    ''' <summary>
    ''' Set by ShowDialog before anything else runs; every handler reads the source settings from
    ''' L.sf and sends exclusion changes through L.
    ''' </summary>
    Private L As LVitm               ''Listのlvitm(form起動時にもらう）
    ''' <summary>
    ''' Maps a path to an image key; the key "Noic" is what the menus treat as a path that does not
    ''' currently exist.
    ''' </summary>
    Private icns As IcnLst

    ''' <summary>
    ''' The worker is created here, so the dialog can cancel or restart it as soon as ShowDialog
    ''' calls TVLoad.
    ''' </summary>
    Sub New(ByRef ic As IcnLst)
        Me.InitializeComponent()

        ' Replaces the form font only when its family differs from bt_fnt, keeping the designer
        ' size.
        If Not Me.Font.Name = bt_fnt Then
            Me.Font = New System.Drawing.Font(bt_fnt, Me.Font.Size)
        End If
        ' The three exclusion buttons share one 12-point Font instance.
        EXadBtn.Font = New System.Drawing.Font(bt_fnt, 12)
        ExRmvBtn.Font = EXadBtn.Font
        ExClrBtn.Font = EXadBtn.Font

        Me.icns = ic

        Me.Icon = My.Resources.cnf1

        ' Both trees use the same image list, so a key returned by icns is valid in either tree.
        Me.TV.ImageList = Me.icns.Lst
        Me.EXTV.ImageList = Me.icns.Lst

        ' ssBGW is a Shared field, so constructing another EXinf replaces the worker that all
        ' instances refer to.
        ssBGW = New BackgroundWorker
        ssBGW.WorkerSupportsCancellation = True
        AddHandler ssBGW.DoWork, AddressOf ssBGW_DoWork
        AddHandler ssBGW.RunWorkerCompleted, AddressOf ssBGW_RunWorkerCompleted
    End Sub

    ''' <summary>
    ''' Hides the base ShowDialog so callers must supply the list item; if TVLoad reports failure,
    ''' the dialog is not shown and Cancel is returned.
    ''' </summary>
    Friend Overloads Function ShowDialog(ByRef Li As LVitm) As DialogResult
        Me.L = Li

        With Me.L.sf
            Me.MLbl.Text = "[ " & .Btp.Pas & " ]フォルダのバックアップ対象を表示しています。" &
                               "対象外にしたいファイル／フォルダがある場合は右側の対象外にドラッグしてください。" & vbCrLf &
                               String.Format(
                                    Globalization.CultureInfo.CurrentCulture,
                                    "条件：フィルタ「{0}」サブフォルダ「{1}」システムフォルダ「{2}」隠し属性「{3}」",
                                    .Filtr,
                                    If(.SubF, "含む", "含まない"),
                                    If(.SysF, "含む", "含まない"),
                                    If(.HidF, "含む", "含まない")
                                    )
        End With
        ' The label text is built before loading, so it already names the folder and conditions
        ' while the trees fill.
        If Me.TVLoad Then
            Return MyBase.ShowDialog()
        End If

        Return Windows.Forms.DialogResult.Cancel
    End Function
    ''' <summary>
    ''' Rebuilds both trees and filter lists from scratch; exclusion edits call it again rather than
    ''' moving nodes, and it restarts the size worker at the end.
    ''' </summary>
    Private Function TVLoad() As Boolean
        Me.Cursor = Cursors.WaitCursor
        With Me.L.sf
            ' Clearing both trees first lets repeated calls avoid duplicates.
            Me.TV.Nodes.Clear()
            Me.EXTV.Nodes.Clear()


            Me.exFltrCBx.Items.Clear()
            Me.exFltrCBx.Text = ""
            Me.AexFltrCBx.Items.Clear()
            Me.AexFltrCBx.Text = ""

            ' AddRange runs only for non-empty lists; the count labels still show 0 when a list is
            ' empty.
            If .exFltrs.Count > 0 Then Me.exFltrCBx.Items.AddRange(.exFltrs.ToArray)
            Me.EFLbl.Text = "( " & CStr(Me.exFltrCBx.Items.Count) & " 件)"
            If .AexFltrs.Count > 0 Then Me.AexFltrCBx.Items.AddRange(.AexFltrs.ToArray)
            Me.AEFLbl.Text = "( " & CStr(Me.AexFltrCBx.Items.Count) & " 件)"

            Dim sztot As New sset

            ''' フィルタされたオブジェクト
            For Each bt As BTFobj In .Exlst
                ' Each excluded entry gets its own sset, stored in its Tag and then added into the
                ' EXTV total.
                Dim sumsz As New sset
                Dim nds As New TreeNode(bt.Pas)
                nds.Name = bt.Pas
                If bt.Dir Then
                    sztot.cfo += 1
                    nds.ImageKey = Me.icns(nds.Name)
                    ' Entries whose path maps to "Noic" get no children and no size, but they are
                    ' still counted and listed.
                    If nds.ImageKey <> "Noic" Then Me.ExNadd(nds.Nodes, bt.Pas, sumsz)
                Else
                    sztot.cfl += 1
                    nds.ImageKey = Me.icns(nds.Name)
                    If nds.ImageKey <> "Noic" Then sumsz.sz = LSIO.Getsz(nds.Name)
                End If
                nds.SelectedImageKey = nds.ImageKey
                nds.Tag = sumsz

                Me.EXTV.Nodes.Add(nds)
                sztot.add(sumsz)
            Next

            ''' 現在有効であるフィルタ
            Me.ExClrBtn.Enabled = (Me.EXTV.Nodes.Count > 0)
            ' Example: one excluded folder with files of 100 and 50 bytes plus one excluded
            ' 30-byte file gives cfo 1, cfl 3 and sz 180.
            Me.EXTV.Tag = sztot
            Dim sstop As New sset
            ' The root node is the backup source itself; it cannot be excluded or dragged, as the
            ' add button and TV_ItemDrag check Parent.
            Dim ndtop As New TreeNode(.Btp.Pas)
            ndtop.Name = .Btp.Pas
            ndtop.ImageKey = Me.icns(.Btp.Pas)
            ndtop.SelectedImageKey = ndtop.ImageKey

            ' For a folder source, only the first level is listed here; deeper levels come from
            ' TV_AfterSelect.
            If .Dir Then
                Dim flst As New List(Of String)
                Dim lst As List(Of TItem) = LSIO.GetTItems(Me.L.sf, .Btp.Pas, flst)

                ' Folder nodes get no Tag, which is the marker TV_AfterSelect uses to load their
                ' contents on first selection.
                For Each tp As String In flst
                    sstop.cfo += 1
                    Dim nd As New TreeNode(nm(tp))
                    nd.Name = tp
                    nd.ImageKey = Me.icns(tp)
                    nd.SelectedImageKey = nd.ImageKey
                    ndtop.Nodes.Add(nd)
                Next
                ' File nodes get a Tag holding their size, so selecting them later needs no disk
                ' access.
                For Each t As TItem In lst
                    sstop.cfl += 1
                    Dim s As New sset
                    Dim nd As New TreeNode(t.nm)
                    nd.Name = t.Pas
                    nd.ImageKey = Me.icns(t.Pas)
                    s.sz = t.sz
                    nd.SelectedImageKey = nd.ImageKey
                    nd.Tag = s
                    ndtop.Nodes.Add(nd)
                    sstop.add(s)
                Next
                flst.Clear() : flst = Nothing
                lst.Clear() : lst = Nothing
            Else
                ' A single-file source has no child nodes; only its size goes into the root sset.
                sstop.sz = LSIO.Getsz(.Btp.Pas)
            End If
            ndtop.Tag = sstop
            Me.TV.Nodes.Add(ndtop)

            Me.TV.ExpandAll()

            ' Shows immediate-child totals, e.g. 3 folders and 2 files of 10 and 20 bytes give
            ' "フォルダ 3 個 ファイル 2 個 [ ToStrSz(30) ]".
            Me.SLbl.Text = sstop.Msg

        End With

        ' Starts the full-set size count unless a previous run is still busy.
        If Not ssBGW.IsBusy Then ssBGW.RunWorkerAsync()

        Me.Cursor = Cursors.Default
        Return True


    End Function
    ''' <summary>
    ''' Lists one folder's backup targets under Pn, folders first and then files, and adds the
    ''' counts and file sizes into pi.
    ''' </summary>
    Private Sub Nadd(ByRef Pn As TreeNodeCollection, ByVal Fol As String, ByRef pi As sset)
        Try
            Dim fs As New List(Of String)
            Dim ls As List(Of TItem) = LSIO.GetTItems(Me.L.sf, Fol, fs)

            For Each f As String In fs                                                      '' すべてのフォルダ
                pi.cfo += 1
                Dim nd As New TreeNode
                nd.Name = f
                nd.Text = nm(f)
                nd.ImageKey = Me.icns(f)
                nd.SelectedImageKey = nd.ImageKey
                Pn.Add(nd)
            Next
            For Each t As TItem In ls
                pi.cfl += 1
                Dim s As New sset
                Dim nd As New TreeNode(t.nm)
                nd.Name = t.Pas
                nd.ImageKey = Me.icns(t.Pas)
                s.sz = t.sz
                nd.SelectedImageKey = nd.ImageKey
                nd.Tag = s
                Pn.Add(nd)
                pi.add(s)
            Next
            fs.Clear() : fs = Nothing
            ls.Clear() : ls = Nothing
        Catch ex As Exception
            ' On failure the error is reported, and any nodes added before the failure remain.
            MbxErr("対象ファイル　取得", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same as Nadd but lists excluded contents through GetExTItems and greys the nodes.
    ''' </summary>
    Private Sub ExNadd(ByRef Pn As TreeNodeCollection, ByVal Fol As String, ByRef pi As sset)
        Try
            Dim fs As New List(Of String)
            Dim ls As List(Of TItem) = LSIO.GetExTItems(Me.L.sf, Fol, fs)

            For Each f As String In fs
                pi.cfo += 1
                Dim nd As New TreeNode
                ' Grey text marks nodes inside an excluded folder.
                nd.ForeColor = Color.Gray
                nd.Name = f
                nd.Text = nm(f)
                nd.ImageKey = Me.icns(f)
                nd.SelectedImageKey = nd.ImageKey
                Pn.Add(nd)
            Next
            For Each t As TItem In ls
                pi.cfl += 1
                Dim s As New sset
                Dim nd As New TreeNode(t.nm)
                nd.ForeColor = Color.Gray
                nd.Name = t.Pas
                nd.ImageKey = Me.icns(t.Pas)
                ' A file whose key is "Noic" keeps size 0 but is still counted in cfl.
                If nd.ImageKey <> "Noic" Then s.sz = t.sz
                nd.SelectedImageKey = nd.ImageKey
                nd.Tag = s
                Pn.Add(nd)
                pi.add(s)
            Next
            fs.Clear() : fs = Nothing
            ls.Clear() : ls = Nothing
        Catch ex As Exception
            MbxErr("対象外ファイル　取得", ex.Message)
        End Try
    End Sub
#End Region
    '************************************************** Top Form Cntl
    Private Sub CLsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Cancels the running size count before closing, and pumps messages once so the cancel
        ' request can be handled.
        If ssBGW.IsBusy Then
            ssBGW.CancelAsync()
            Windows.Forms.Application.DoEvents()
        End If
        Me.Close()
    End Sub

#Region "Form操作 対象外解除"
    '************************************************** Form控 Cntls
    Private Sub ExClrBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExClrBtn.Click
#Region "全解除（処理）"
        ' Stops the size worker before the trees are changed.
        If ssBGW.IsBusy Then
            ssBGW.CancelAsync()
            Windows.Forms.Application.DoEvents()
        End If
        ' Runs backwards so RemoveAt(i) never shifts an index still to be visited.
        For i As Integer = EXTV.Nodes.Count - 1 To 0 Step -1
            With EXTV.Nodes(i)
                Dim cnm As String = dr(.Name)
                Dim cn As TreeNode = Nothing
                ' Searches all TV levels and takes only the first node whose Name equals dr of the
                ' excluded path.
                For Each ct As TreeNode In TV.Nodes.Find(cnm, True)
                    cn = ct : Exit For
                Next
                If Not cn Is Nothing Then
                    ' A clone is inserted, because the original node is removed from EXTV just
                    ' after; its Text changes from the full path to nm of it.
                    Dim nd As TreeNode = .Clone()
                    nd.Text = nm(nd.Name)
                    cn.Nodes.Insert(0, nd)
                End If
            End With
            EXTV.Nodes.RemoveAt(i)
        Next
        ' The list item's exclusions are cleared once, after all nodes are moved; TVLoad is not
        ' called, so TV keeps the re-inserted clones.
        L.ExClear()

        Me.ExClrBtn.Enabled = False
#End Region
    End Sub
    Private Sub ExRmvBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExRmvBtn.Click
#Region "対象外ファイル 選択解除（処理）"
        ' Removing needs a selection; EXRMV reloads both trees.
        If Me.EXTV.SelectedNode Is Nothing Then Exit Sub

        Me.EXRMV(Me.EXTV.SelectedNode)
#End Region
    End Sub
    Private Sub ExadBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EXadBtn.Click
#Region "対象外登録 作成（処理）"
        If Me.TV.SelectedNode Is Nothing Then Exit Sub
        ' The root is the source folder itself and cannot be excluded.
        If Me.TV.SelectedNode.Parent Is Nothing Then Exit Sub

        Me.EXAdd(Me.TV.SelectedNode)
#End Region
    End Sub
    ''' <summary>
    ''' Registers the node's full path as excluded, then rebuilds everything through TVLoad.
    ''' </summary>
    Private Sub EXAdd(ByRef nd As TreeNode)
#Region "対象外登録 新規登録 内部"
            If ssBGW.IsBusy Then
                ssBGW.CancelAsync()
                Windows.Forms.Application.DoEvents()
            End If
            Me.L.ExAdd(nd.Name)
            TVLoad()
#End Region
    End Sub
    ''' <summary>
    ''' Removes the node's path from the exclusions, then rebuilds through TVLoad.
    ''' </summary>
    Private Sub EXRMV(ByRef nd As TreeNode)
#Region "対象外登録 新規登録 内部"
            If ssBGW.IsBusy Then
                ssBGW.CancelAsync()
                Windows.Forms.Application.DoEvents()
            End If
            Me.L.ExRMV(nd.Name)
            Call TVLoad()
#End Region
    End Sub

    ''' <summary>
    ''' Only non-root target nodes can be dragged.
    ''' </summary>
    Private Sub TV_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TV.ItemDrag
#Region "ファイル名からのドラッグ処理（処理）"
        Dim n As TreeNode = DirectCast(e.Item, System.Windows.Forms.TreeNode)
        If n.Parent Is Nothing Then Exit Sub

        ' Move marks a drag from TV to EXTV; EXTV accepts only Move, which keeps the two drag
        ' directions apart.
        Me.TV.DoDragDrop(e.Item, DragDropEffects.Move)
#End Region
    End Sub
    Private Sub EXTV_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles EXTV.DragEnter
#Region "対象外ファイル登録 ドラッグ中（処理）"
        ' Any TreeNode payload is accepted, shown as a Move.
        If (e.Data.GetDataPresent(GetType(System.Windows.Forms.TreeNode))) Then
            e.Effect = System.Windows.Forms.DragDropEffects.Move
        Else
            e.Effect = System.Windows.Forms.DragDropEffects.None
        End If
#End Region
    End Sub
    Private Sub EXTV_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles EXTV.DragDrop
#Region "対象外ファイル登録 ドロップ時（処理）"
        ' The drop adds an exclusion only when the effect is Move.
        If (e.Effect = System.Windows.Forms.DragDropEffects.Move) Then
            Dim n As TreeNode = DirectCast(e.Data.GetData(GetType(System.Windows.Forms.TreeNode)), System.Windows.Forms.TreeNode)
            Me.EXAdd(n)
            Me.ExClrBtn.Enabled = True
        End If
#End Region
    End Sub
    Private Sub EXTV_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles EXTV.ItemDrag
#Region "対象外ファイル登録 ドラッグ開始時（処理）"
        Dim n As TreeNode = DirectCast(e.Item, System.Windows.Forms.TreeNode)
        ' Only top-level excluded entries can be dragged back, matching the entries EXRMV can
        ' remove.
        If Not n.Parent Is Nothing Then Exit Sub

        ' Copy marks the direction from EXTV back to TV.
        Me.EXTV.DoDragDrop(e.Item, DragDropEffects.Copy)
#End Region
    End Sub
    Private Sub TV_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TV.DragEnter
#Region "対象外ファイル登録 ドラッグ中（処理）"
        If (e.Data.GetDataPresent(GetType(System.Windows.Forms.TreeNode))) Then
            e.Effect = System.Windows.Forms.DragDropEffects.Copy
        Else
            e.Effect = System.Windows.Forms.DragDropEffects.None
        End If
#End Region
    End Sub
    Private Sub TV_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TV.DragDrop
#Region "対象外ファイル登録 ドロップ時（処理）"
        ' Only a Copy drop, from EXTV, removes an exclusion.
        If (e.Effect = System.Windows.Forms.DragDropEffects.Copy) Then
            Dim n As TreeNode = DirectCast(e.Data.GetData(GetType(System.Windows.Forms.TreeNode)), System.Windows.Forms.TreeNode)
            Me.EXRMV(n)
        End If
#End Region
    End Sub
    ''' <summary>
    ''' Shows the selected target node's totals, loading its children on first visit, and sets the
    ''' buttons for the target side.
    ''' </summary>
    Private Sub TV_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterSelect
#Region "対象 ファイル情報の表示（処理）"
        If Me.TV.SelectedNode Is Nothing Then Exit Sub
        ' Only one tree has a selection at a time, so SLbl and the buttons describe a single node.
        Me.EXTV.SelectedNode = Nothing
        If ssBGW.IsBusy Then
            ssBGW.CancelAsync()
            Windows.Forms.Application.DoEvents()
        End If
        SyncLock Me.SLO

            With Me.TV.SelectedNode
                ' A Nothing Tag means the node has not been loaded yet; existing children are
                ' cleared to avoid duplicates.
                If .Tag Is Nothing Then
                    Me.Cursor = Cursors.WaitCursor
                    .Nodes.Clear()
                    Try
                        Dim s As New sset
                        ' Dexst decides between listing a folder's contents and reading a single
                        ' file's size.
                        If LSIO.Dexst(.Name) Then
                            Me.Nadd(.Nodes, .Name, s)
                        Else
                            s.sz = LSIO.Getsz(.Name)
                        End If
                        ' The Tag is set only on success, so a failed load is retried on the next
                        ' selection and the label stays empty.
                        .Tag = s
                    Catch ex As Exception
                        MbxErr("対象　取得", ex.Message)
                    End Try
                    Me.Cursor = Cursors.Default
                End If
                Me.SLbl.Text = If(.Tag Is Nothing, "", DirectCast(.Tag, sset).Msg)

                ' Only non-root nodes can be excluded; the remove and clear buttons are disabled
                ' while the target side is selected.
                Me.EXadBtn.Enabled = (Not .Parent Is Nothing)
                Me.ExRmvBtn.Enabled = False
                Me.ExClrBtn.Enabled = Me.ExRmvBtn.Enabled
            End With
        End SyncLock
#End Region
    End Sub
    ''' <summary>
    ''' Same lazy loading as TV_AfterSelect, but for the excluded tree.
    ''' </summary>
    Private Sub EXTV_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles EXTV.AfterSelect
#Region "対象外 ファイル情報の表示（処理）"
        If Me.EXTV.SelectedNode Is Nothing Then Exit Sub
        Me.TV.SelectedNode = Nothing
        If ssBGW.IsBusy Then
            ssBGW.CancelAsync()
            Windows.Forms.Application.DoEvents()
        End If
        SyncLock SLO
            With Me.EXTV.SelectedNode
                If .Tag Is Nothing Then
                    Me.Cursor = Cursors.WaitCursor
                    Try
                        .Nodes.Clear()
                        Dim s As New sset
                        ' A "Noic" entry is not loaded; its empty sset makes Msg show the "none"
                        ' text.
                        If .ImageKey = "Noic" Then
                        Else
                            If LSIO.Dexst(.Name) Then
                                Me.ExNadd(.Nodes, .Name, s)
                            Else
                                s.sz = LSIO.Getsz(.Name)
                            End If
                        End If
                        .Tag = s
                    Catch ex As Exception
                        MbxErr("対象外　取得", ex.Message)
                    End Try
                    Me.Cursor = Cursors.Default
                End If
                Me.SLbl.Text = If(.Tag Is Nothing, "", DirectCast(.Tag, sset).Msg)

                Me.EXadBtn.Enabled = False
                ' Remove is allowed only for top-level entries, which are the registered
                ' exclusions.
                Me.ExRmvBtn.Enabled = (.Parent Is Nothing)
                Me.ExClrBtn.Enabled = True
            End With
        End SyncLock
#End Region
    End Sub
    ''' <summary>
    ''' Lock object held around the lazy loading in both AfterSelect handlers.
    ''' </summary>
    Private SLO As New Object
    ''' <summary>
    ''' Totals for the whole backup set; the worker fills them and RunWorkerCompleted reads them.
    ''' </summary>
    Private sz As New sset
    ''' <summary>
    ''' Holds a size and folder and file counts for a node or a total, and turns them into a status
    ''' message.
    ''' </summary>
    Private Class sset
        Friend sz As Long
        Friend cfo As Integer
        Friend cfl As Integer
        ReadOnly Property Msg() As String
            Get
                ' Picks the first match: size only, for a single file; "none" when both counts are
                ' 0, including a 0-byte file; files only; or folders and files.
                Select Case True
                    Case (Me.sz > 0) And (Me.cfo = 0) And (Me.cfl = 0) : Return "[ " & ToStrSz(Me.sz) & " ]"
                    Case (Me.cfo = 0) And (Me.cfl = 0) : Return "ファイル・フォルダとも無し"
                    Case Me.cfo = 0 : Return "ファイル " & Me.cfl & " 個　[ " & ToStrSz(Me.sz) & " ]"
                End Select
                Return "フォルダ " & Me.cfo & " 個　ファイル " & Me.cfl & " 個　[ " & ToStrSz(Me.sz) & " ]"
            End Get
        End Property
        ''' <summary>
        ''' Adds another sset's size and counts into this one.
        ''' </summary>
        Public Sub add(ByVal ss As sset)
            Me.sz += ss.sz
            Me.cfo += ss.cfo
            Me.cfl += ss.cfl
        End Sub
        Public Sub Rset()
            Me.sz = 0
            Me.cfo = 0
            Me.cfl = 0
        End Sub
    End Class
    Private Shared ssBGW As BackgroundWorker
    ''' <summary>
    ''' Counts and sizes the whole backup set on the worker thread, and writes the label only
    ''' through ssLblUD.
    ''' </summary>
    Private Sub ssBGW_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
#Region "Sigma Size（処理）"
        ' Totals are reset on every run, so a restart never adds to stale counts.
        Me.sz.Rset()
        Me.ssLblUD("計算中...(中止はクリック)", True)
        Try
            Me.sz.sz = LSIO.GetsfSize(Me.L.sf, Me.L.sf.Btp.Pas, Me.sz.cfo, Me.sz.cfl, DirectCast(sender, BackgroundWorker))
        Catch ex As Exception
            ' Rethrowing lets the BackgroundWorker pass the exception to RunWorkerCompleted as
            ' e.Error.
            Throw
        End Try
        ' Marks the run as cancelled so the completion handler shows the restart text instead of
        ' totals.
        If DirectCast(sender, BackgroundWorker).CancellationPending Then
            e.Cancel = True
        Else
            ' The file count is written back to the settings only when it is still 0.
            If Me.L.sf.Cnt = 0 Then Me.L.sf.Cnt = Me.sz.cfl
        End If
#End Region
    End Sub
    Private Delegate Sub Ldlg(ByVal msg As String, ByVal actv As Boolean)
    ''' <summary>
    ''' Updates the link label and its enabled state, calling itself on the UI thread through Invoke
    ''' when called from the worker thread.
    ''' </summary>
    Private Sub ssLblUD(ByVal msg As String, ByVal actv As Boolean)
#Region "Sigma Like表示（処理）"
        If Me.ssLnk.InvokeRequired Then
            Dim ladd As New Ldlg(AddressOf ssLblUD)
            Dim args() As Object = New Object() {msg, actv}
            Me.ssLnk.Invoke(ladd, args)
        Else
            Me.ssLnk.Text = msg
            Me.ssLnk.Enabled = actv
        End If
#End Region
    End Sub
    Private Sub ssBGW_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
#Region "Sigma Size 終了時処理（終了処理）"
        ' On error, the message box appears and the link keeps the "calculating" text from DoWork.
        If Not (e.Error Is Nothing) Then
            MbxErr("サイズ計算　失敗", e.Error.ToString)
            Return
        End If
        If e.Cancelled Then
            ''途中打切り
            Me.ssLblUD("ファイル計算を中断しました(クリックで再処理します)", True)
            Return
        End If
        Me.ssLblUD("全バックアップ対象　" & Me.sz.Msg, True)
#End Region
    End Sub
    ''' <summary>
    ''' The link toggles: it cancels a running count, or starts a new one when idle.
    ''' </summary>
    Private Sub ssLnk_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ssLnk.LinkClicked
        If ssBGW.IsBusy Then
            ssBGW.CancelAsync()
            Windows.Forms.Application.DoEvents()
        Else
            ssBGW.RunWorkerAsync()
        End If
    End Sub


#End Region
#Region "HELP"
    ''' <summary>
    ''' F1 on key-up opens the same help topic as the help picture.
    ''' </summary>
    Private Sub EXinf_HelpButtonClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyData = Keys.F1 Then
            HlpShow("06_02_03_ext", "")
        End If
    End Sub

    Private Sub HlpPbx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HlpPbx.Click
        HlpShow("06_02_03_ext", "")
    End Sub
#End Region

#Region "Fil"
    Private Sub EXAddBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EXAddBtn.Click
        ' Empty filter text is ignored; the new filter takes effect through the TVLoad rebuild.
        If Me.exFltrCBx.Text = "" Then Exit Sub
        Me.L.ExFltrAdd(Me.exFltrCBx.Text)
        If ssBGW.IsBusy Then
            ssBGW.CancelAsync()
            Windows.Forms.Application.DoEvents()
        End If
        Me.TVLoad()
    End Sub
    Private Sub ExDelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExDelBtn.Click
        ' Needs a chosen list item; typed text alone cannot remove a filter.
        If Me.exFltrCBx.SelectedIndex <= -1 Then Exit Sub
        If ssBGW.IsBusy Then
            ssBGW.CancelAsync()
            Windows.Forms.Application.DoEvents()
        End If
        Me.L.ExFltrRMV(Me.exFltrCBx.SelectedItem.ToString)
        Me.TVLoad()
    End Sub

    ''' <summary>
    ''' Same as EXAddBtn_Click, but for the AexFltrs list and AExFltrAdd.
    ''' </summary>
    Private Sub AEXAddBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AEXAddBtn.Click
        If Me.AexFltrCBx.Text = "" Then Exit Sub
        Me.L.AExFltrAdd(Me.AexFltrCBx.Text)
        If ssBGW.IsBusy Then
            ssBGW.CancelAsync()
            Windows.Forms.Application.DoEvents()
        End If
        Me.TVLoad()
    End Sub
    ''' <summary>
    ''' Same as ExDelBtn_Click, but for the AexFltrs list and AExFltrRMV.
    ''' </summary>
    Private Sub AEXDelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AEXDelBtn.Click
        If Me.AexFltrCBx.SelectedIndex <= -1 Then Exit Sub
        If ssBGW.IsBusy Then
            ssBGW.CancelAsync()
            Windows.Forms.Application.DoEvents()
        End If
        Me.L.AExFltrRMV(Me.AexFltrCBx.SelectedItem.ToString)
        Me.TVLoad()
    End Sub

#End Region

#Region "コンテクストメニュー"

    ''' <summary>
    ''' Selects the node under the menu's position so the menu acts on it, and cancels the menu when
    ''' no node is there.
    ''' </summary>
    Private Sub Tcms_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Tcms.Opening
        Dim m As ContextMenuStrip = DirectCast(sender, System.Windows.Forms.ContextMenuStrip)
        TV.SelectedNode = TV.GetNodeAt(TV.PointToClient(m.Bounds.Location))
        m = Nothing
        e.Cancel = (TV.SelectedNode Is Nothing)
    End Sub
    Private Sub TMvMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TMvMenu.Click
#Region " 移動"
        If TV.SelectedNode Is Nothing Then Exit Sub
        If TV.SelectedNode.ImageKey <> "Noic" Then
            ' Explorer's /select switch opens the parent folder with this path highlighted.
            LSIO.Shexec("explorer.exe", "/select," & TV.SelectedNode.Name)
        Else
            Call MbxWar("表示できません", TV.SelectedNode.Name & " は現在存在していません。")
        End If
#End Region
    End Sub

    ''' <summary>
    ''' Same node selection and cancel rule as Tcms_Opening, for the excluded tree.
    ''' </summary>
    Private Sub Xcms_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Xcms.Opening
        Dim m As ContextMenuStrip = DirectCast(sender, System.Windows.Forms.ContextMenuStrip)
        Me.EXTV.SelectedNode = Me.EXTV.GetNodeAt(Me.EXTV.PointToClient(m.Bounds.Location))
        m = Nothing
        e.Cancel = (Me.EXTV.SelectedNode Is Nothing)
    End Sub

    ''' <summary>
    ''' Shows the excluded path in Explorer, or warns when its key is "Noic".
    ''' </summary>
    Private Sub XMvMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XMvMenu.Click
        If Me.EXTV.SelectedNode Is Nothing Then Exit Sub
        If Me.EXTV.SelectedNode.ImageKey <> "Noic" Then
            LSIO.Shexec("explorer.exe", "/select," & Me.EXTV.SelectedNode.Name)
        Else
            Call MbxWar("表示できません", Me.EXTV.SelectedNode.Name & " は現在存在していません。")
        End If
    End Sub

#End Region

End Class
