' Stand-in for the shell's open verb (ShellExecuteEx), which System.Diagnostics.Process runs when
' StartInfo.UseShellExecute is True: Mono 6.8 there only tries to run the file itself and never
' reaches the desktop opener, and no opener here knows Windows paths. Inside the BackTrunk namespace
' an unqualified "Process" finds this class first, so the callers stay as written.
' Opened with no arguments, a path that exists once mapped as stubs/Kernel32.vb maps it (E:\x is
' <volumes>/E/x), or a link (http:, mailto:), is handed to the desktop opener xdg-open; anything
' else goes to the real System.Diagnostics.Process as before.
Option Compare Text

Friend NotInheritable Class Process
    Implements IDisposable

    Private prc As Diagnostics.Process

    Public ReadOnly Property StartInfo As New ProcessStartInfo

    Public Function Start() As Boolean
        prc = Start(StartInfo)
        Return prc IsNot Nothing
    End Function

    Public Shared Function Start(ByVal fileName As String) As Diagnostics.Process
        Return Start(New ProcessStartInfo(fileName))
    End Function

    Public Shared Function Start(ByVal si As ProcessStartInfo) As Diagnostics.Process
        Dim t As String = NativeMethods.NPs(si.FileName), u As Uri = Nothing
        If Not (IO.File.Exists(t) OrElse IO.Directory.Exists(t)) Then t = If(Uri.TryCreate(si.FileName, UriKind.Absolute, u) AndAlso Not u.IsFile, si.FileName, Nothing)
        If si.UseShellExecute AndAlso si.Arguments = "" AndAlso t IsNot Nothing Then
            Return Diagnostics.Process.Start(New ProcessStartInfo("xdg-open", """" & t.Replace("""", "\""") & """") With {.UseShellExecute = False})
        End If
        Return Diagnostics.Process.Start(si)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If prc IsNot Nothing Then prc.Dispose()
    End Sub

End Class
