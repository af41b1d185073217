Option Compare Text

Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' The program as its start joins it (BaseM.Strt): tray menu items are clicked and the handlers
''' that the start added run the backup worker, end actions, settings and exit.
''' </summary>
Public Class StartTests
    Implements IDisposable

    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "bt_start_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly dst As String = Path.Combine(tmp, "dest")
    Private ReadOnly src As String = Path.Combine(tmp, "docs")

    Public Sub New()
        LPas = Path.Combine(tmp, "cnf")
        Directory.CreateDirectory(LPas)
        Directory.CreateDirectory(dst)
        Directory.CreateDirectory(src)
        File.WriteAllText(Path.Combine(src, "a.txt"), "a")
        AcnfLD()
        With Ac
            .BM = True : .Bzm = True : .BQry = False
        End With
        AcnfSV()
        LgLst = Nothing
        PowerCtl.Asked.Clear()
        Sr = New ShrLogic
    End Sub

    ' Saves the settings and starts the program's parts as Main does after the licence check.
    Private Sub Start(Optional ByVal auto As Boolean = False, Optional ByVal d As String = Nothing)
        S = New SaokCnf With {.Btp = New BTPath(If(d, dst)), .Tmp = New BTPath("/dev/shm"), .auto = auto}
        S.ALstSync(New SFinfo(src))
        S.SV()
        Strt(False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If NI IsNot Nothing Then BWc.WAppEnd() : NI.Close() : WP.Dispose() : NI = Nothing
        Directory.Delete(tmp, True)
    End Sub

    ''' <summary>Clicks a tray menu item as the user does.</summary>
    Private Shared Sub Click(ByVal item As String)
        Dim m As ToolStripMenuItem = CType(GetType(ntfyIcon).GetProperty(item, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(NI), ToolStripMenuItem)
        m.PerformClick()
    End Sub

    ''' <summary>Pumps the UI thread until cond holds (runs report and end there).</summary>
    Friend Shared Sub WaitFor(ByVal cond As Func(Of Boolean))
        Dim t As Date = Now
        Do Until cond()
            Assert.True(Now - t < TimeSpan.FromSeconds(60), "timed out")
            Application.DoEvents() : Thread.Sleep(20)
        Loop
    End Sub

    Private Shared Sub WaitRun(ByVal n As Integer)
        WaitFor(Function() LgLst.Count > n AndAlso Not NI.BWORKER)
    End Sub

    ' Backup now: the menu's start item copies the target and the run's success is logged and saved.
    <Fact>
    Public Sub BackupNowCopiesAndLogsSuccess()
        Start()
        Click("BM")
        WaitRun(0)
        Assert.Equal("a", File.ReadAllText(Path.Combine(dst, "docs", "バックアップ(BT)", "a.txt")))
        Assert.Equal(BWKinds.Manual, LgLst(0).BJ)
        Assert.Equal(Jstatus.Suc, LgLst(0).Status)
        Assert.Contains("手動バックアップ", File.ReadAllText(Path.Combine(LPas, "BackTrunk_Lg.xml")))
    End Sub

    ' Cancel (the status window's or the menu's) stops the running backup, which ends as cancelled.
    <Fact>
    Public Sub CancelEndsCancelled()
        Start()
        For i = 1 To 400 : File.WriteAllText(Path.Combine(src, i & ".txt"), New String("x"c, 20000)) : Next
        Click("BM")
        GetType(ntfyIcon).GetMethod("OnCancel", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(NI, Nothing)
        WaitRun(0)
        Assert.Equal(Jstatus.Can, LgLst(0).Status)
        ' The last-run date is saved only after a success.
        Assert.Equal(Date.MinValue, S.LUDate)
    End Sub

    ' "Backup then sleep" asks the host to sleep once the backup has ended, and only then.
    <Fact>
    Public Sub EndActionFollowsTheBackup()
        Start()
        Click("BZ")
        Assert.Empty(PowerCtl.Asked)
        WaitRun(0)
        Assert.True(File.Exists(Path.Combine(dst, "docs", "バックアップ(BT)", "a.txt")))
        Assert.Equal({"sleep"}, PowerCtl.Asked.ToArray)
    End Sub

    ' "Monitor off then backup" turns the monitor off (the host's) and backs up.
    <Fact>
    Public Sub MonitorOffThenBackup()
        Ac.BMof = True
        Start()
        Click("MofB")
        Assert.Equal({"monitor off"}, PowerCtl.Asked.ToArray)
        WaitRun(0)
        Assert.Equal(Jstatus.Suc, LgLst(0).Status)
    End Sub

    ' The settings dialog's OK saves what was changed, to S and to its file.
    <Fact>
    Public Sub SettingsOkSavesSettings()
        Start()
        Dim was As Boolean = S.MB
        Using t As New Windows.Forms.Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   Dim f As CFrom = Application.OpenForms.OfType(Of CFrom).FirstOrDefault
                                   If f Is Nothing OrElse Not f.Visible Then Return
                                   t.Stop()
                                   Try
                                       Dim cb As CheckBox = CType(f.Controls.Find("MBCBx", True).First, CheckBox)
                                       cb.Checked = Not cb.Checked
                                       CType(f.Controls.Find("OKBtn", True).First, Button).PerformClick()
                                   Finally
                                       f.Close()
                                   End Try
                               End Sub
            t.Start()
            Click("Cnf")
        End Using
        Assert.NotEqual(was, S.MB)
        Assert.NotEqual(was, CType(xload(GetType(SaokCnf), Scfil), SaokCnf).MB)
    End Sub

    ' Open the backup folder: the tray's item hands the destination E:\bk, as this machine names it
    ' (<volumes>/E/bk), to the desktop opener, and nothing goes to the error log.
    <Fact>
    Public Sub OpenFolderHandsTheDestinationToTheOpener()
        Dim bin As String = Path.Combine(tmp, "bin"), rec As String = Path.Combine(tmp, "rec"), pth As String = Environment.GetEnvironmentVariable("PATH")
        Directory.CreateDirectory(bin)
        Directory.CreateDirectory(Path.Combine(tmp, "vols", "E", "bk"))
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > '" & rec & ".t' && mv '" & rec & ".t' '" & rec & "'" & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", bin & Path.PathSeparator & pth)
        Environment.SetEnvironmentVariable("BT_VOLUMES", Path.Combine(tmp, "vols"))
        Try
            Start(d:="E:\bk")
            Click("Bex")
            WaitFor(Function() File.Exists(rec) OrElse LgLst.Count > 0)
            Assert.Empty(LgLst)
            Assert.Equal(Path.Combine(tmp, "vols", "E", "bk"), File.ReadAllText(rec))
        Finally
            Environment.SetEnvironmentVariable("PATH", pth)
            Environment.SetEnvironmentVariable("BT_VOLUMES", Nothing)
        End Try
    End Sub

    ' Paths handed over by a second start of the program reach this first instance and are backed
    ' up as a drag-and-drop job; the second start itself ends.
    <Fact>
    Public Sub SecondStartHandsItsPathsToTheFirst()
        Start()
        Dim f As String = Path.Combine(tmp, "dropped.txt")
        File.WriteAllText(f, "d")
        Dim exe As String = New Uri(GetType(BaseM).Assembly.CodeBase).LocalPath
        ' The instance check is per program (its process name): this test host stands in for the
        ' first start of the program that the second start looks for.
        Dim first As New WStrtLk()
        GetType(WStrtLk).GetField("oUri", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(first, Path.GetFileNameWithoutExtension(exe) & "_WstLk")
        Assert.True(first.Start())
        Using p As Diagnostics.Process = Diagnostics.Process.Start(New ProcessStartInfo("mono", """" & exe & """ """ & f & """") With {.UseShellExecute = False})
            If Not p.WaitForExit(30000) Then p.Kill()
            Assert.Equal(0, p.ExitCode)
        End Using
        WaitRun(0)
        Assert.Equal(BWKinds.DD, LgLst(0).BJ)
        Assert.Equal("d", File.ReadAllText(Directory.GetFiles(dst, "dropped.txt", SearchOption.AllDirectories).Single))
    End Sub
    ' Exit while automatic backup still holds changes: Ac.EndMode log records them in the log and
    ' counts the files, bup backs them up first and then ends.
    <Theory>
    <InlineData(WendMode.log)>
    <InlineData(WendMode.bup)>
    Public Sub ExitWithWaitingFilesFollowsEndMode(ByVal m As WendMode)
        Try
            RunAndExit(m)
        Finally
            ' The exit (after the success animation, on this thread) posts the quit for this
            ' thread's message loop; the test pumps it away, so later tests can show windows.
            Dim t As Date = Now
            Do While Now - t < TimeSpan.FromSeconds(2) : Application.DoEvents() : Thread.Sleep(20) : Loop
        End Try
    End Sub

    Private Sub RunAndExit(ByVal m As WendMode)
        Ac.EndMode = m
        Start(auto:=True)
        WaitRun(0)
        Assert.True(BWc.Enabled)
        For Each n In {"new.txt", "b.txt", "c.txt"} : File.WriteAllText(Path.Combine(src, n), "n") : Next
        ' Waits until the watcher holds the three changes, which the exit hands on as one batch
        ' (or, later than that, until they are queued).
        Dim f As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim q2 As Object = GetType(BTWchr).GetField("q", f).GetValue(BWc)
        Dim wt As WThread = CType(GetType(BTWchr).GetField("wLst", f).GetValue(BWc), List(Of WThread))(0)
        Dim ml As List(Of BMsg) = GetType(WThread).GetField("mlst", f).GetValue(wt), sl As Object = GetType(WThread).GetField("Slo", f).GetValue(wt)
        WaitFor(Function()
                    SyncLock sl
                        Return q2.Count = 3 OrElse ml.Select(Function(x) x.Pas).Distinct.Count = 3
                    End SyncLock
                End Function)
        Click("AE")
        If m = WendMode.log Then
            Assert.Equal("自動バックアップ・未送信", LgLst(0).Job)
            Assert.Equal("3件発生", LgLst(0).GetValue("データ"))
            Assert.Contains(LgLst(0).Jobs.OfType(Of LFitm), Function(j) j.Tar.EndsWith("new.txt") OrElse j.Bup.EndsWith("new.txt"))
            Assert.False(File.Exists(Path.Combine(dst, "docs", "バックアップ(BT)", "new.txt")))
        Else
            WaitRun(1)
            Assert.Equal(BWKinds.Auto, LgLst(0).BJ)
            Assert.Equal("n", File.ReadAllText(Path.Combine(dst, "docs", "バックアップ(BT)", "new.txt")))
        End If
    End Sub
End Class
