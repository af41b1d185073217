Option Compare Text

Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Jobs that start from events once the program has started (BaseM.Strt): automatic backup by
''' folder watching, pending items reprocessed from the menu or by the retry timer, and restores
''' from the deleted-file store and from generations opened from the tray menu.
''' </summary>
Public Class BackgroundTests
    Implements IDisposable

    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "bt_bg_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly dst As String = Path.Combine(tmp, "dest")
    Private ReadOnly src As String = Path.Combine(tmp, "docs")
    Private ReadOnly a As String = Path.Combine(src, "a.txt")

    Public Sub New()
        LPas = Path.Combine(tmp, "cnf")
        Directory.CreateDirectory(LPas)
        Directory.CreateDirectory(dst)
        Directory.CreateDirectory(src)
        File.WriteAllText(a, "a")
        AcnfLD()
        AcnfSV()
        LgLst = Nothing
        Sr = New ShrLogic
    End Sub

    ' Saves the settings (one target, sk generations kept) and starts as Main does.
    Private Sub Start(Optional ByVal auto As Boolean = False, Optional ByVal sk As Integer = 0)
        S = New SaokCnf With {.Btp = New BTPath(dst), .Tmp = New BTPath("/dev/shm"), .auto = auto}
        S.ALstSync(New SFinfo(src) With {.SK = sk})
        S.SV()
        Strt(False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If NI IsNot Nothing Then BWc.WAppEnd() : NI.Close() : WP.Dispose() : NI = Nothing
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList : f.Close() : Next
        Directory.Delete(tmp, True)
    End Sub

    Private Shared Sub Click(ByVal item As String)
        CType(GetType(ntfyIcon).GetProperty(item, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(NI), ToolStripMenuItem).PerformClick()
    End Sub

    Private Shared Sub WaitRun(ByVal n As Integer)
        StartTests.WaitFor(Function() LgLst.Count > n AndAlso Not NI.BWORKER)
    End Sub

    Private Function Bup(ByVal nm As String) As String
        Return Path.Combine(dst, "docs", "バックアップ(BT)", nm)
    End Function

    ''' <summary>
    ''' Runs act while a timer answers the modal windows it opens: a file dialog gets the path
    ''' [to] and Save, a folder dialog the folder [to] and OK, a TSRCFrm takes generation 1 and OK,
    ''' and message boxes are closed (answered Cancel/No). Returns the titles of the message boxes.
    ''' </summary>
    Friend Shared Function Answer(ByVal act As Action, Optional ByVal [to] As String = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Using t As New Windows.Forms.Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                       If Not f.Modal OrElse Not f.Visible OrElse f.Tag IsNot Nothing Then Continue For
                                       Dim d As Object = f.GetType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f)
                                       Dim ok As Button = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Save" OrElse b.Text = "OK")
                                       f.Tag = True
                                       If TypeOf d Is SaveFileDialog Then
                                           f.Controls.OfType(Of ComboBox).Single(Function(c) c.Text = DirectCast(d, SaveFileDialog).FileName).Text = [to]
                                           f.BeginInvoke(New Action(AddressOf ok.PerformClick))
                                       ElseIf TypeOf d Is FolderBrowserDialog Then
                                           DirectCast(d, FolderBrowserDialog).SelectedPath = [to]
                                           f.BeginInvoke(New Action(AddressOf ok.PerformClick))
                                       ElseIf TypeOf f Is TSRCFrm Then
                                           With DirectCast(f, TSRCFrm)
                                               .SRBtn.Checked = True : .SCbx.SelectedItem = "1"
                                               f.BeginInvoke(New Action(AddressOf .OKBtn.PerformClick))
                                           End With
                                       Else
                                           seen.Add(f.Text) : f.Close()
                                       End If
                                   Next
                               End Sub
            t.Start()
            act()
        End Using
        Return seen
    End Function

    ' Automatic backup: the start-up run starts the watch, and a file written under the target
    ' afterwards is backed up by an Auto run.
    <Fact>
    Public Sub WatchedChangeIsBackedUpAutomatically()
        Start(auto:=True)
        WaitRun(0)
        Assert.Equal(BWKinds.Boot, LgLst(0).BJ)
        Assert.True(BWc.Enabled)
        File.WriteAllText(Path.Combine(src, "new.txt"), "n")
        WaitRun(1)
        Assert.Equal(BWKinds.Auto, LgLst(0).BJ)
        Assert.Equal("n", File.ReadAllText(Bup("new.txt")))
    End Sub

    ''' <summary>A backup now while a.txt is held open: it is left pending (Mi).</summary>
    Private Sub LeavePending()
        Start()
        Using File.Open(a, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Click("BM")
            WaitRun(0)
        End Using
        Assert.False(File.Exists(Bup("a.txt")))
        Assert.True(Mi.MiActv)
    End Sub

    ' A pending item: the tray's item shows, and clicking it reprocesses the item.
    <Fact>
    Public Sub PendingItemIsReprocessedFromTheMenu()
        LeavePending()
        Assert.True(CType(GetType(ntfyIcon).GetProperty("MF", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(NI), ToolStripMenuItem).Available)
        Click("MF")
        WaitRun(1)
        Assert.Equal(BWKinds.MI, LgLst(0).BJ)
        Assert.Equal("a", File.ReadAllText(Bup("a.txt")))
        Assert.False(Mi.Actv)
    End Sub

    ' A run that leaves pending items starts the retry timer for Ac.RMin minutes; when it fires
    ' (shortened here) the items are reprocessed.
    <Fact>
    Public Sub PendingItemIsRetriedAfterRMin()
        LeavePending()
        Dim tm As Timer = CType(GetType(BaseM).GetProperty("RTmr", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Timer)
        Assert.True(tm.Enabled)
        Assert.Equal(Ac.RMin * 60000, tm.Interval)
        tm.Interval = 100
        WaitRun(1)
        Assert.Equal(BWKinds.MI, LgLst(0).BJ)
        Assert.Equal("a", File.ReadAllText(Bup("a.txt")))
    End Sub

    ' A file deleted at the target is kept in the deleted-file store; the tray's store window
    ' restores it to where it was.
    <Fact>
    Public Sub DeletedFileIsRestoredFromTheStore()
        Start()
        Click("BM") : WaitRun(0)
        File.Delete(a)
        Click("BM") : WaitRun(1)
        Click("DF")
        Dim f As DKFrm = Application.OpenForms.OfType(Of DKFrm).Single
        f.TV.SelectedNode = f.TV.Nodes(0).Nodes(0)
        f.LV.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "a.txt").Selected = True
        Assert.Equal({"復元　完了"}, Answer(AddressOf f.RCMenu.PerformClick, a).ToArray)
        Assert.Equal("a", File.ReadAllText(a))
    End Sub

    ' Generations: an older version shown in the generations window is restored over a lost
    ' file, and a restore by generation (TSRCFrm) copies that generation to a chosen folder.
    <Fact>
    Public Sub GenerationIsRestored()
        Start(sk:=2)
        Click("BM") : WaitRun(0)
        File.WriteAllText(a, "a2")
        Click("BM") : WaitRun(1)
        File.Delete(a)
        Click("SK")
        Dim f As SKFrm = Application.OpenForms.OfType(Of SKFrm).Single
        Dim fn As TreeNode = f.TV.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "a.txt")
        f.TV.SelectedNode = fn
        f.LV.Items.Cast(Of ListViewItem).Single(Function(i) Not i.Name.Contains("バックアップ(BT)")).Selected = True
        Assert.Equal({"復元　成功"}, Answer(AddressOf f.RCMenu.PerformClick, a).ToArray)
        Assert.Equal("a", File.ReadAllText(a))

        Dim r As String = Path.Combine(tmp, "restore")
        Directory.CreateDirectory(r)
        f.TV.SelectedNode = f.TV.Nodes(0)
        Assert.Equal({"コピー　成功"}, Answer(AddressOf f.TSRCMenu.PerformClick, r).ToArray)
        Assert.Equal("a", File.ReadAllText(Directory.GetFiles(r, "a.txt", SearchOption.AllDirectories).Single))
    End Sub
    ' The start-up run clears deleted data past the target's days (DE 40) and keeps recent data.
    <Fact>
    Public Sub ExpiredDeletedDataIsRemovedAtStart()
        Dim store As String = Path.Combine(dst, "docs", "削除データ(BT)")
        Dim old As String = Path.Combine(store, "20200101_000000_M")
        Dim recent As String = Path.Combine(store, Now.AddDays(-1).ToString("yyyyMMdd_HHmmss") & "_M")
        Directory.CreateDirectory(old) : File.WriteAllText(Path.Combine(old, "x.txt"), "x")
        Directory.CreateDirectory(recent) : File.WriteAllText(Path.Combine(recent, "y.txt"), "y")
        Start(auto:=True)
        WaitRun(0)
        Assert.False(Directory.Exists(old))
        Assert.True(File.Exists(Path.Combine(recent, "y.txt")))
    End Sub
End Class
