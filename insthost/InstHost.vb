' Install host: does for BackTrunk.exe what .NET's installutil does, and no more (Mono's installutil
' gives the installer no Context, runs Install for /u and takes no parameters).
'   insthost [/u] <BackTrunk.exe> [key=value]...
' Loads the program, makes its RunInstaller(True) class, gives it a Context holding the key=value
' arguments as given, and runs Install then Commit (Rollback when Install throws), or Uninstall.
Module InstHost
    Sub Main(args As String())
        Dim c As New InstallContext
        For Each a In args.Where(Function(s) s.Contains("="))
            c.Parameters(a.Substring(0, a.IndexOf("="))) = a.Substring(a.IndexOf("=") + 1)
        Next
        Dim asm = Reflection.Assembly.LoadFrom(args.First(Function(s) s <> "/u" AndAlso Not s.Contains("=")))
        Dim t = asm.GetTypes().First(Function(x) TypeDescriptor.GetAttributes(x).Contains(RunInstallerAttribute.Yes))
        ' Windows always has the Run key; a fresh Mono registry does not.
        Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run").Close()
        Using i As Installer = Activator.CreateInstance(t)
            i.Context = c
            If args.Contains("/u") Then
                i.Uninstall(Nothing)
            Else
                Dim st As New Hashtable
                Try
                    i.Install(st)
                Catch
                    i.Rollback(st)
                    Throw
                End Try
                i.Commit(st)
            End If
        End Using
    End Sub
End Module
