' Stand-in for the Windows Script Host shell object, COM ProgId "WScript.Shell", that shMake gets
' through CreateObject to make the installer's shortcuts. There is no COM here: Mono's CreateObject
' makes the program's own class whose ProgId matches, which is this one. Only what shMake calls is
' here: CreateShortcut, and the shortcut's TargetPath and Save. Save writes the shortcut as a plain
' text file (not the binary .lnk format), two lines: "[Shortcut]" and "TargetPath=<target>".
<Runtime.InteropServices.ProgId("WScript.Shell")>
Friend Class WshShell
    Public Function CreateShortcut(ByVal lnk As String) As WshShortcut
        Return New WshShortcut(lnk)
    End Function
End Class

Friend Class WshShortcut
    Private ReadOnly lnk As String
    Public Property TargetPath As String
    Friend Sub New(ByVal l As String)
        lnk = l
    End Sub
    Public Sub Save()
        IO.File.WriteAllText(lnk, "[Shortcut]" & vbCrLf & "TargetPath=" & TargetPath & vbCrLf)
    End Sub
End Class
