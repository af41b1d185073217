' Stand-in for shell32.dll, shlwapi.dll and user32.dll's DestroyIcon (Windows only):
' SHFileOperation (copy; delete, with FOF_ALLOWUNDO to the desktop's trash folder
' ~/.local/share/Trash standing for the recycle bin), SHGetFileInfo, ExtractIconEx, DestroyIcon,
' AssocQueryString (the associated program is the desktop opener xdg-open) and ShellExecute
' (starts the process through stubs/Process.vb; "explorer.exe /select,item" opens the item's
' folder, and the opener's document is opened as a path).
Option Compare Text

Imports System.IO
Imports System.Text

Partial Public Class NativeMethods

    Private Const FOF_MULTIDESTFILES As Integer = &H1
    Private Const FOF_NOCONFIRMATION As Integer = &H10
    Private Const FOF_ALLOWUNDO As Integer = &H40

    ''' <summary>Asks as the shell would; False when the user declines.</summary>
    Private Shared Function ShAsk(ByVal flg As Integer, ByVal m As String) As Boolean
        If (flg And FOF_NOCONFIRMATION) <> 0 Then Return True
        Return MessageBox.Show(m, "BackTrunk", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
    End Function

    ''' <summary>0 on success, else a Win32 error code (1223 when the user declined).</summary>
    Public Shared Function SHFileOperation(ByRef op As SHFILEOPSTRUCT) As Integer
        Dim fr As String() = If(op.pFrom, "").Split({ControlChars.NullChar}, StringSplitOptions.RemoveEmptyEntries)
        Dim tl As String() = If(op.pTo, "").Split({ControlChars.NullChar}, StringSplitOptions.RemoveEmptyEntries)
        op.fAnyOperationsAborted = False
        Try
            Select Case op.wFunc
                Case FO.DELETE
                    If Not ShAsk(op.fFlags, If((op.fFlags And FOF_ALLOWUNDO) <> 0, "ごみ箱に移動しますか？", "完全に削除しますか？") & vbCrLf & String.Join(vbCrLf, fr)) Then op.fAnyOperationsAborted = True : Return 1223
                    For Each f In fr
                        Dim p As String = NPs(f)
                        If Not Exst(p) Then Return NF(p)
                        If (op.fFlags And FOF_ALLOWUNDO) <> 0 Then
                            ToTrash(p)
                        ElseIf Directory.Exists(p) Then
                            Directory.Delete(p, True)
                        Else
                            File.Delete(p)
                        End If
                    Next
                Case FO.COPY
                    For i As Integer = 0 To fr.Length - 1
                        Dim a As String = NPs(fr(i))
                        If Not Exst(a) Then Return NF(a)
                        Dim b As String = NPs(tl(If((op.fFlags And FOF_MULTIDESTFILES) <> 0, i, 0)))
                        ' One destination that is an existing folder receives the sources inside it.
                        If (op.fFlags And FOF_MULTIDESTFILES) = 0 AndAlso Directory.Exists(b) AndAlso Not Directory.Exists(a) Then b = Path.Combine(b, Path.GetFileName(a))
                        If File.Exists(b) AndAlso Not ShAsk(op.fFlags, b & vbCrLf & "は既に存在します。上書きしますか？") Then op.fAnyOperationsAborted = True : Continue For
                        CopyTree(a, b)
                    Next
                Case Else
                    Return 1 'ERROR_INVALID_FUNCTION
            End Select
            Return 0
        Catch ex As Exception
            op.fAnyOperationsAborted = True
            Return ErrOf(ex)
        End Try
    End Function

    ''' <summary>Copies a file or a whole folder, keeping last-write times.</summary>
    Private Shared Sub CopyTree(ByVal a As String, ByVal b As String)
        If Directory.Exists(a) Then
            Directory.CreateDirectory(b)
            For Each e In Directory.GetFileSystemEntries(a)
                CopyTree(e, Path.Combine(b, Path.GetFileName(e)))
            Next
        Else
            Directory.CreateDirectory(Path.GetDirectoryName(b))
            File.Copy(a, b, True)
            SetTimes(b, 0, Ft(File.GetLastWriteTimeUtc(a)))
        End If
        If Directory.Exists(a) Then SetTimes(b, 0, Ft(Directory.GetLastWriteTimeUtc(a)))
    End Sub

    ''' <summary>Moves p into the trash folder with its .trashinfo record (original path, deletion date).</summary>
    Private Shared Sub ToTrash(ByVal p As String)
        Dim dh As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
        If String.IsNullOrEmpty(dh) Then dh = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".local", "share")
        Dim fd As String = Path.Combine(dh, "Trash", "files"), idr As String = Path.Combine(dh, "Trash", "info")
        Directory.CreateDirectory(fd)
        Directory.CreateDirectory(idr)
        Dim n As String = Path.GetFileName(p), tn As String = n, i As Integer = 1
        While Exst(Path.Combine(fd, tn)) OrElse File.Exists(Path.Combine(idr, tn & ".trashinfo"))
            tn = n & "." & i
            i += 1
        End While
        Dim fp As String = Path.GetFullPath(p)
        File.WriteAllText(Path.Combine(idr, tn & ".trashinfo"), "[Trash Info]" & vbLf & _
            "Path=" & String.Join("/", fp.Split("/"c).Select(Function(s) Uri.EscapeDataString(s))) & vbLf & _
            "DeletionDate=" & Now.ToString("yyyy-MM-ddTHH:mm:ss") & vbLf)
        Dim t As String = Path.Combine(fd, tn)
        Try
            If Directory.Exists(p) Then Directory.Move(p, t) Else File.Move(p, t)
        Catch ex As IOException
            ' Another volume: copy, then delete.
            CopyTree(p, t)
            If Directory.Exists(p) Then Directory.Delete(p, True) Else File.Delete(p)
        End Try
    End Sub

    ''' <summary>Icons handed out by handle, kept alive until DestroyIcon.</summary>
    Private Shared ReadOnly Icns As New Dictionary(Of IntPtr, Drawing.Icon)

    Private Shared Function IcnHndl(ByVal ic As Drawing.Icon) As IntPtr
        SyncLock Icns
            Icns(ic.Handle) = ic
        End SyncLock
        Return ic.Handle
    End Function

    ''' <summary>
    ''' The icon the desktop associates with an existing file. With SHGFI.Ext (type only, no file)
    ''' no per-type icon exists here, so nothing is returned.
    ''' </summary>
    Public Shared Function SHGetFileInfo(ByVal ps As String, ByVal attr As UInteger, ByRef sfi As SHFILEINFO, ByVal cb As Integer, ByVal flags As SHGFI) As IntPtr
        sfi.hIcon = IntPtr.Zero
        Dim p As String = NPs(ps)
        If flags = SHGFI.Ext OrElse Not File.Exists(p) Then Return IntPtr.Zero
        Try
            sfi.hIcon = IcnHndl(Drawing.Icon.ExtractAssociatedIcon(p))
            Return New IntPtr(1)
        Catch ex As Exception
            Return IntPtr.Zero
        End Try
    End Function

    Public Shared Function DestroyIcon(ByVal h As IntPtr) As Boolean
        SyncLock Icns
            If Not Icns.ContainsKey(h) Then Return False
            Icns(h).Dispose()
            Icns.Remove(h)
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' A file holds one icon here: a .ico file's own, otherwise the one associated with it. Index -1
    ''' returns the count.
    ''' </summary>
    Public Shared Function ExtractIconEx(ByVal fn As String, ByVal ix As Integer, ByVal large As IntPtr(), ByVal small As IntPtr(), ByVal n As Integer) As Integer
        Dim p As String = NPs(fn)
        If Not File.Exists(p) Then Return 0
        If ix = -1 Then Return 1
        If ix <> 0 OrElse n < 1 Then Return 0
        Try
            Dim ic As Drawing.Icon = If(Path.GetExtension(p) = ".ico", New Drawing.Icon(p), Drawing.Icon.ExtractAssociatedIcon(p))
            If large IsNot Nothing Then large(0) = IcnHndl(ic)
            If small IsNot Nothing Then small(0) = IcnHndl(If(large Is Nothing, ic, CType(ic.Clone, Drawing.Icon)))
            Return 1
        Catch ex As Exception
            Fail(ErrOf(ex))
            Return 0
        End Try
    End Function

    ''' <summary>The opener on PATH (xdg-open), or Nothing.</summary>
    Private Shared Function Opener() As String
        For Each d In If(Environment.GetEnvironmentVariable("PATH"), "").Split(Path.PathSeparator)
            If d <> "" AndAlso File.Exists(Path.Combine(d, "xdg-open")) Then Return Path.Combine(d, "xdg-open")
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' ASSOCSTR_EXECUTABLE: the program that opens files of type ext. Without a buffer only the
    ''' length (with terminator) is returned in outLen. 0x80070483 (no association) when none.
    ''' </summary>
    Public Shared Function AssocQueryString(ByVal flags As AssocF, ByVal str As AssocStr, ByVal ext As String, ByVal extra As String, ByVal out As StringBuilder, ByRef outLen As UInteger) As Integer
        Dim ex As String = Opener()
        If ex Is Nothing Then outLen = 0 : Return &H80070483
        If out Is Nothing Then outLen = CUInt(ex.Length + 1) : Return 1
        If outLen < ex.Length + 1 Then Return &H80004003
        out.Append(ex)
        Return 0
    End Function

    ''' <summary>Starts file (a program, a document or a folder). Above 32 on success, else an SE_ERR code.</summary>
    Public Shared Function ShellExecute(ByVal hwnd As IntPtr, ByVal verb As String, ByVal fn As String, ByVal prm As String, ByVal dir As String, ByVal show As ShCmd) As IntPtr
        ' The associated program (AssocQueryString's answer) is the opener: its parameter is the document.
        If prm <> "" AndAlso fn = Opener() Then fn = prm.Trim(""""c) : prm = ""
        Dim si As New ProcessStartInfo With {.UseShellExecute = True, .Arguments = If(prm, ""), .WorkingDirectory = If(dir, "")}
        If fn = "explorer.exe" AndAlso si.Arguments.StartsWith("/select,") Then
            ' The file manager opens the folder holding the item.
            si.FileName = Path.GetDirectoryName(NPs(si.Arguments.Substring(8)))
            si.Arguments = ""
        Else
            si.FileName = If(Exst(NPs(fn)), NPs(fn), fn)
        End If
        Try
            Process.Start(si)
            Return New IntPtr(42)
        Catch ex As ComponentModel.Win32Exception
            Return New IntPtr(If(ex.NativeErrorCode = 5, 5, 2))
        Catch ex As Exception
            Return New IntPtr(2)
        End Try
    End Function

End Class
