Option Compare Text

Imports System.ComponentModel
Imports System.Threading

''' <summary>
''' The backup run: BWrkr with a BWSet, as BaseM.BRun starts it, on folders under /tmp. S, Ac, Mi,
''' LgLst and BF are set up the way the program's start does it.
''' </summary>
Public Class RunTests
    Implements IDisposable

    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "bt_run_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly dst As String = Path.Combine(tmp, "dest")
    Private ReadOnly src1 As String = Path.Combine(tmp, "docs")
    Private ReadOnly src2 As String = Path.Combine(tmp, "pics")

    Public Sub New()
        BaseM.LPas = Path.Combine(tmp, "cnf")
        For Each d In {BaseM.LPas, dst, Path.Combine(src1, "sub"), src2}
            Directory.CreateDirectory(d)
        Next
        File.WriteAllText(Path.Combine(src1, "a.txt"), "a")
        File.WriteAllText(Path.Combine(src1, "sub", "b.txt"), "b")
        File.WriteAllText(Path.Combine(src2, "c.png"), "c")
        AcnfLD()
        BaseM.S = New SaokCnf With {.Btp = New BTPath(dst)}
        S.ALstSync(New SFinfo(src1))
        S.ALstSync(New SFinfo(src2))
        BaseM.Mi = New MiLst(True)
        BaseM.LgLst = New List(Of LogItm)
        BaseM.BF = New BTFrend(Environment.UserName)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(tmp, True)
    End Sub

    ''' <summary>Runs one set as BRun does (Mi_nx last) and returns the worker's result.</summary>
    Private Function Run(ByVal k As BWKinds, ByVal ph As Phase) As BWResault
        Dim a As New BWSet(k, ph) : a.jobs.Add(New Phase(BWPhase.Mi_nx))
        Dim r As RunWorkerCompletedEventArgs = Nothing
        Using bw As New BWrkr, done As New ManualResetEventSlim
            AddHandler bw.RunWorkerCompleted, Sub(s, e)
                                                  r = e
                                                  done.Set()
                                              End Sub
            bw.RunWorkerAsync(a)
            Assert.True(done.Wait(60000), "the run did not end")
        End Using
        Assert.Null(r.Error)
        Return CType(r.Result, BWResault)
    End Function

    ' A manual backup copies both targets under <dest>\<title>\バックアップ(BT) and its log entry
    ' says success.
    <Fact>
    Public Sub ManualBackupCopiesTargetsAndLogsSuccess()
        Dim r As BWResault = Run(BWKinds.Manual, New Phase(BWPhase.Ma))
        Assert.Equal("b", File.ReadAllText(Path.Combine(dst, "docs", "バックアップ(BT)", "sub", "b.txt")))
        Assert.Equal("a", File.ReadAllText(Path.Combine(dst, "docs", "バックアップ(BT)", "a.txt")))
        Assert.Equal("c", File.ReadAllText(Path.Combine(dst, "pics", "バックアップ(BT)", "c.png")))
        Assert.Equal(BWStat.Suc, r.st)
        Assert.Equal(Jstatus.Suc, r.lg.Status)
        Assert.Equal(BWKinds.Manual, r.lg.BJ)
        Assert.Equal(WCStat.Suc, r.prm.Cst)
        Assert.Equal(3, r.prc.FCount)
    End Sub

    ' After a source file is deleted, the next run moves its copy into the target's deleted-data
    ' store, a folder named after that run (削除データ(BT)\yyyyMMdd_HHmmss_M).
    <Fact>
    Public Sub DeletedSourceMovesToDeletedStore()
        Run(BWKinds.Manual, New Phase(BWPhase.Ma))
        File.Delete(Path.Combine(src1, "sub", "b.txt"))
        Dim r As BWResault = Run(BWKinds.Manual, New Phase(BWPhase.Ma))
        Assert.Equal(Jstatus.Suc, r.lg.Status)
        Assert.False(File.Exists(Path.Combine(dst, "docs", "バックアップ(BT)", "sub", "b.txt")))
        Dim moved As String = Path.Combine(dst, "docs", r.lg.DName.Replace("\", "/"), "sub", "b.txt")
        Assert.Equal("b", File.ReadAllText(moved))
        Assert.True(File.Exists(Path.Combine(dst, "docs", "バックアップ(BT)", "a.txt")))
    End Sub

    ' A destination that has gone away stops the run before any work: the result carries the
    ' "cannot start" entry and a warning status, and nothing is made.
    <Fact>
    Public Sub MissingDestinationEndsWithItsError()
        Directory.Delete(dst, True)
        Dim r As BWResault = Run(BWKinds.Manual, New Phase(BWPhase.Ma))
        Assert.Equal(Jstatus.Wrr, r.lg.Status)
        Assert.Equal("開始できません。", r.lg.GetValue("処理結果"))
        Assert.Equal(WCStat.War, r.prm.Cst)
        Assert.Contains("利用できません", r.prm.Msg1)
        Assert.False(Directory.Exists(dst))
    End Sub

    ' A path handed in (drag and drop) that lies in the destination, as this machine writes it with
    ' "/", is refused with its warning and nothing is copied.
    <Fact>
    Public Sub HandedPathInTheDestinationIsRefused()
        Dim t1 As String = Path.Combine(dst, "t1")
        Directory.CreateDirectory(t1) : File.WriteAllText(Path.Combine(t1, "x.txt"), "x")
        Dim r As BWResault = Run(BWKinds.DD, New Phase(S.AFChk(t1), t1))
        Assert.Contains("バックアップ保存先のファイルが指定されました。", r.prm.Msg2)
        Assert.Single(Directory.GetFiles(dst, "x.txt", SearchOption.AllDirectories))
    End Sub

End Class
