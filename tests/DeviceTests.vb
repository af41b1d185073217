Option Compare Text

Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Drives and sessions through the program's start (BaseM.Strt): a folder under BT_VOLUMES stands
''' for volume E:, and the messages Windows would send reach WprFrm's WndProc.
''' </summary>
Public Class DeviceTests
    Implements IDisposable

    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "bt_dev_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly vol As String = Path.Combine(tmp, "vols", "E")
    Private ReadOnly src As String = Path.Combine(tmp, "docs")

    Public Sub New()
        Environment.SetEnvironmentVariable("BT_VOLUMES", Path.Combine(tmp, "vols"))
        LPas = Path.Combine(tmp, "cnf")
        Directory.CreateDirectory(LPas)
        Directory.CreateDirectory(Path.Combine(vol, "bk"))
        Directory.CreateDirectory(src)
        File.WriteAllText(Path.Combine(src, "a.txt"), "a")
        AcnfLD()
        S = New SaokCnf With {.Btp = New BTPath("E:\bk"), .auto = True}
        S.ALstSync(New SFinfo(src))
        S.SV()
        LgLst = Nothing
        Sr = New ShrLogic
        Strt(False)
        ' The start-up run (automatic backup is on) ends with the target watched.
        WaitFor(Function() LgLst.Count > 0 AndAlso Not BW.IsBusy AndAlso BWc.Enabled)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        BWc.WAppEnd()
        WP.WTStop()
        NI.Close() : WP.Dispose()
        Environment.SetEnvironmentVariable("BT_VOLUMES", Nothing)
        Directory.Delete(tmp, True)
    End Sub

    Private Shared Sub WaitFor(ByVal cond As Func(Of Boolean))
        Dim t As Date = Now
        Do Until cond()
            Assert.True(Now - t < TimeSpan.FromSeconds(60), "timed out")
            Application.DoEvents() : Thread.Sleep(20)
        Loop
    End Sub

    ' The destination's volume goes: its watches stop. It comes back: its device job runs and
    ' copies the target onto it again.
    <Fact>
    Public Sub DestinationVolumeRemovedStopsAndArrivalRunsItsJob()
        Assert.Equal("E:", S.Btp.Root)
        Directory.Delete(vol, True)
        WaitFor(Function() Not BWc.Enabled)
        Directory.CreateDirectory(Path.Combine(vol, "bk"))
        WaitFor(Function() LgLst.Count > 1 AndAlso Not BW.IsBusy)
        Assert.Equal(BWKinds.DV, LgLst(0).BJ)
        Assert.Equal(Jstatus.Suc, LgLst(0).Status)
        Assert.Equal("a", File.ReadAllText(Path.Combine(vol, "bk", "docs", "バックアップ(BT)", "a.txt")))
    End Sub

    ' Another user takes the console (the folder "away" appears): watching pauses. Back at the
    ' console (it goes): a start-up run renews it.
    <Fact>
    Public Sub SessionSwitchPausesAndResumesWatching()
        Directory.CreateDirectory(Path.Combine(tmp, "vols", "away"))
        WaitFor(Function() Not BWc.Enabled)
        Directory.Delete(Path.Combine(tmp, "vols", "away"))
        WaitFor(Function() LgLst.Count > 1 AndAlso Not BW.IsBusy AndAlso BWc.Enabled)
        Assert.Equal(BWKinds.Boot, LgLst(0).BJ)
    End Sub
End Class
