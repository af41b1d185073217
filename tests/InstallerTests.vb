Option Compare Text

Imports System.Configuration.Install
Imports Microsoft.Win32

''' <summary>
''' Installer1 as an install tool runs it (installutil: Install then Commit, or Uninstall), with the
''' parameters the setup passes: aps/eps the program's path, ddir/sdir the desktop and start-menu
''' folders, dtp/stp "1" to make each shortcut. LocalApplicationData (where Install reads the
''' saved AppCnf) is pointed at a temp folder through XDG_DATA_HOME.
''' </summary>
Public Class InstallerTests
    Implements IDisposable

    Private Const RunKey As String = "Software\Microsoft\Windows\CurrentVersion\Run"
    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "bt_inst_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly ddir As String = Path.Combine(tmp, "Desktop")
    Private ReadOnly sdir As String = Path.Combine(tmp, "Programs")
    Private ReadOnly exe As String = Path.Combine(tmp, "app", "BackTrunk.exe")
    Private ReadOnly dsk As String = Path.Combine(ddir, "BackTrunk.lnk")
    Private ReadOnly stp As String = Path.Combine(sdir, "BackTrunkでバックアップ.lnk")
    Private ReadOnly xdg As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
    Private ReadOnly runOld As Object

    Public Sub New()
        Directory.CreateDirectory(ddir)
        Directory.CreateDirectory(sdir)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(tmp, "share"))
        ' The Run key always exists on Windows; Mono's registry starts without it.
        Using k As RegistryKey = Registry.CurrentUser.CreateSubKey(RunKey)
            runOld = k.GetValue("BackTrunk")
            k.DeleteValue("BackTrunk", False)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Using k As RegistryKey = Registry.CurrentUser.CreateSubKey(RunKey)
            If runOld Is Nothing Then k.DeleteValue("BackTrunk", False) Else k.SetValue("BackTrunk", runOld)
        End Using
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", xdg)
        Directory.Delete(tmp, True)
    End Sub

    ''' <summary>
    ''' The parameters as .NET's InstallContext hands them on (name without "/", value as given).
    ''' Mono's InstallContext parses a command line differently (keeps the "/", turns "1" into
    ''' "true") and Mono's installutil passes none, so they are set directly.
    ''' </summary>
    Private Function Inst() As Installer1
        Dim c As New InstallContext
        For Each kv In {({"aps", exe}), ({"eps", exe}), ({"ddir", ddir}), ({"sdir", sdir}), ({"dtp", "1"}), ({"stp", "1"})}
            c.Parameters(kv(0)) = kv(1)
        Next
        Return New Installer1 With {.Context = c}
    End Function

    Private Shared Function RunValue() As Object
        Using k As RegistryKey = Registry.CurrentUser.OpenSubKey(RunKey)
            Return k.GetValue("BackTrunk")
        End Using
    End Function

    ' Settings saved with logon start (ABoot) keep it through a reinstall: Install writes the Run
    ' value with the quoted program path, and Commit makes both shortcuts to the program.
    <Fact>
    Public Sub InstallKeepsLogonStartAndCommitMakesShortcuts()
        BaseM.LPas = Path.Combine(tmp, "share", "evlaren")
        Directory.CreateDirectory(BaseM.LPas)
        BaseM.Ac = New AppCnf With {.ABoot = True}
        AcnfSV()
        Dim st As New Hashtable
        Using i As Installer1 = Inst()
            i.Install(st)
            Assert.Equal("""" & exe & """", RunValue())
            Assert.False(File.Exists(dsk))
            i.Commit(st)
        End Using
        For Each l In {dsk, stp}
            Assert.Contains("TargetPath=" & exe, File.ReadAllText(l))
        Next
    End Sub

    ' Without saved settings (a first install) no Run value is written.
    <Fact>
    Public Sub InstallWithoutSettingsLeavesRunAlone()
        Using i As Installer1 = Inst()
            i.Install(New Hashtable)
        End Using
        Assert.Null(RunValue())
    End Sub

    ' Uninstall removes both shortcuts and the Run value.
    <Fact>
    Public Sub UninstallRemovesShortcutsAndRunValue()
        File.WriteAllText(dsk, "x")
        File.WriteAllText(stp, "x")
        Using k As RegistryKey = Registry.CurrentUser.OpenSubKey(RunKey, True)
            k.SetValue("BackTrunk", """" & exe & """")
        End Using
        Using i As Installer1 = Inst()
            i.Uninstall(New Hashtable)
        End Using
        Assert.False(File.Exists(dsk))
        Assert.False(File.Exists(stp))
        Assert.Null(RunValue())
    End Sub

    ' A shortcut the user already has is not replaced; the missing one is still made.
    <Fact>
    Public Sub ExistingShortcutIsKept()
        File.WriteAllText(dsk, "mine")
        Dim st As New Hashtable
        Using i As Installer1 = Inst()
            i.Install(st)
            i.Commit(st)
        End Using
        Assert.Equal("mine", File.ReadAllText(dsk))
        Assert.Contains("TargetPath=" & exe, File.ReadAllText(stp))
    End Sub

End Class
