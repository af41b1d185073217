' Stand-in for mpr.dll's WNetGetConnection (Windows only): the remote name of a network drive is
' taken from this machine's mount table, for a network file system (cifs, smb, nfs) mounted at
' the given root. //server/share becomes \\server\share.
Option Compare Text

Imports System.IO
Imports System.Text

Partial Public Class NativeMethods

    ''' <summary>0 on success; ERROR_NOT_CONNECTED (2250) when localName is no network mount.</summary>
    Public Shared Function WNetGetConnection(ByVal localName As String, ByVal remoteName As StringBuilder, ByRef length As Integer) As Integer
        Dim mp As String = NPs(localName)
        If Not File.Exists("/proc/mounts") Then Return 2250
        For Each l In File.ReadAllLines("/proc/mounts")
            Dim f As String() = l.Split(" "c)
            If f.Length < 3 OrElse f(1).Replace("\040", " ") <> mp Then Continue For
            Select Case f(2)
                Case "cifs", "smb3", "smbfs", "nfs", "nfs4"
                    Dim r As String = f(0).Replace("\040", " ")
                    If r.StartsWith("//") Then r = r.Replace("/"c, "\"c) Else r = "\\" & r.Replace(":/", "\").Replace("/"c, "\"c)
                    If r.Length >= length Then length = r.Length + 1 : Return 234
                    remoteName.Append(r)
                    Return 0
            End Select
        Next
        Return 2250
    End Function

End Class
