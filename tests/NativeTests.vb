Option Compare Text

Imports System.ComponentModel

''' <summary>
''' File copy, cancel, error path and folder watching, through LSIO and WThread as the program
''' uses them (they reach the Windows API stand-ins in stubs/).
''' </summary>
Public Class NativeTests
    Implements IDisposable

    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "bt_native_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(tmp)
        BaseM.LPas = Path.Combine(tmp, "cnf")
        Directory.CreateDirectory(BaseM.LPas)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        NativeMethods.CPr = Nothing
        For Each f In Directory.GetFiles(tmp, "*", SearchOption.AllDirectories)
            File.SetAttributes(f, FileAttributes.Normal)
        Next
        Directory.Delete(tmp, True)
    End Sub

    ' A tree listed by LSIO.GetFiles and copied file by file with LCopy (which first makes the
    ' parent folders) keeps each file's last-write time and its attributes.
    <Fact>
    Public Sub TreeCopyKeepsTimesAndAttributes()
        Dim src As String = Path.Combine(tmp, "src"), dst As String = Path.Combine(tmp, "dst")
        Directory.CreateDirectory(Path.Combine(src, "sub"))
        Dim a As String = Path.Combine(src, "sub", "a.txt"), h As String = Path.Combine(src, "sub", ".hid")
        File.WriteAllText(a, "a")
        File.WriteAllText(h, "h")
        Dim t As New DateTime(2011, 2, 3, 4, 5, 6, DateTimeKind.Utc)
        File.SetLastWriteTimeUtc(a, t.AddTicks(1234560))
        File.SetLastWriteTimeUtc(h, t)
        File.SetAttributes(a, FileAttributes.ReadOnly)

        Dim fl As List(Of String) = LSIO.GetFiles(src, "*", True, New BackgroundWorker)
        Assert.Equal(2, fl.Count)
        For Each f In fl
            Assert.True(LSIO.LCopy(f, dst & f.Substring(src.Length)))
        Next

        Dim da As String = Path.Combine(dst, "sub", "a.txt"), dh As String = Path.Combine(dst, "sub", ".hid")
        Assert.Equal(t.AddTicks(1234560), File.GetLastWriteTimeUtc(da))
        Assert.Equal(t, File.GetLastWriteTimeUtc(dh))
        Assert.Equal(FileAttributes.ReadOnly, File.GetAttributes(da) And FileAttributes.ReadOnly)
        Assert.Equal(FileAttributes.Hidden, File.GetAttributes(dh) And FileAttributes.Hidden)
    End Sub

    ' The progress callback in NativeMethods.CPr answering PROGRESS_CANCEL stops the copy: LCopy
    ' raises the cancel code (ERROR_REQUEST_ABORTED) and no partial file is left.
    <Fact>
    Public Sub CopyCancelledThroughProgressCallback()
        Dim a As String = Path.Combine(tmp, "big.bin"), b As String = Path.Combine(tmp, "out", "big.bin")
        File.WriteAllBytes(a, New Byte(3 * 1048576 - 1) {})
        Dim seen As Long = 0
        NativeMethods.CPr = Function(tt, tr, ss, st, sn, rs, hs, hd, d)
                                seen = tr
                                Return If(tr > 0, NativeMethods.CopyProgressResult.PROGRESS_CANCEL, NativeMethods.CopyProgressResult.PROGRESS_CONTINUE)
                            End Function
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() LSIO.LCopy(a, b))
        Assert.Equal(&H800704D3, ex.HResult)
        Assert.True(seen > 0 AndAlso seen < 3 * 1048576)
        Assert.False(File.Exists(b))
    End Sub

    ' A missing source is not a long path (LFps gives False on both paths), so LCopy does not
    ' retry and raises FileNotFoundException.
    <Fact>
    Public Sub MissingSourceTakesNotFoundPath()
        Dim a As String = Path.Combine(tmp, "none.txt"), b As String = Path.Combine(tmp, "out", "none.txt")
        Assert.Throws(Of FileNotFoundException)(Function() LSIO.LCopy(a, b))
        Assert.False(File.Exists(b))
    End Sub

    ' A folder on a drive that is not present (no Q under BT_VOLUMES) cannot be made: LCopy
    ' reports the parent folder as not found instead of retrying it until the stack overflows.
    <Fact>
    Public Sub CopyToAMissingDriveFails()
        Dim a As String = Path.Combine(tmp, "a.txt")
        File.WriteAllText(a, "a")
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() LSIO.LCopy(a, "Q:\bk\Docs\a.txt"))
        Assert.Contains("フォルダ作成", ex.Message)
        Assert.Contains(GetType(DirectoryNotFoundException).FullName, ex.Message)
    End Sub

    ' DelD empties a folder before it removes it, the Thumbs.db that GetFObjs leaves out as well.
    <Fact>
    Public Sub FolderWithAThumbnailCacheIsDeleted()
        Dim d As String = Path.Combine(tmp, "d")
        Directory.CreateDirectory(Path.Combine(d, "sub"))
        File.WriteAllText(Path.Combine(d, "Thumbs.db"), "t")
        File.WriteAllText(Path.Combine(d, "sub", "a.txt"), "a")
        Assert.True(LSIO.DelD(d))
        Assert.False(Directory.Exists(d))
    End Sub

    ' A file created in a watched folder reaches WThread's Change event as a create (CR) of its path.
    <Fact>
    Public Sub AddedFileReachesWThreadAsAdd()
        Dim w As String = Path.Combine(tmp, "w")
        Directory.CreateDirectory(w)
        BaseM.Ac = New AppCnf
        Dim got As New List(Of Wcmd)
        Dim hasCR As Func(Of Boolean) = Function()
                                            SyncLock got
                                                Return got.Any(Function(c) c.Action = Faction.CR AndAlso c.Pas.EndsWith("new.txt"))
                                            End SyncLock
                                        End Function
        Using wt As New WThread
            AddHandler wt.Change, Sub(l)
                                      SyncLock got
                                          got.AddRange(l)
                                      End SyncLock
                                  End Sub
            Assert.True(wt.WStart(New Wex(New SFinfo(w), BaseM.Ac)))
            Threading.Thread.Sleep(500)
            File.WriteAllText(Path.Combine(w, "new.txt"), "x")
            Dim sw As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew
            Do Until hasCR() OrElse sw.ElapsedMilliseconds > 5000
                Threading.Thread.Sleep(50)
            Loop
            wt.WStop()
        End Using
        Assert.True(hasCR())
    End Sub

End Class
