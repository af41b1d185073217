' Stand-in for kernel32.dll (Windows only): the file, folder, volume and change-notification
' functions that NativeMethods declares (FindFirstFile as FFF, FindNextFile, FindClose, GetInfo,
' GetAtEX, Get/SetFileAttributes, GetWHndle, SetFileTime, CloseHandle, CreateDirectory,
' RemoveDirectory, DeleteFile, CopyFileEx, MoveFileWithProgress, GetDiskFreeSpaceEx, GetDriveType,
' GetVolumeInformation, GetShortPathName, CreateFile, ReadDirectoryChangesW).
' The work is done with System.IO; failures set the Win32 last-error code the callers test,
' read back through BackTrunk.Marshal.GetHRForLastWin32Error. Paths may be \-separated or \\?\ long
' forms and are mapped to this machine's separator.
' Drive letters: this machine has none, so a folder stands for each volume. The volumes folder
' (environment variable BT_VOLUMES, else <temp>/bt_volumes) holds one subfolder per letter:
' "E:\x\y" is <volumes>/E/x/y. While <volumes>/E exists, E: is a removable drive whose serial
' number comes from the folder's path; without it, E: is a missing drive.
' Also a stand-in for System.IO.DriveInfo where the classes built on NativeMethods (LSIO) ask a
' drive root whether it is ready: Mono's DriveInfo knows no drive letters.
Option Compare Text

Imports System.IO
Imports System.Text

Partial Public Class NativeMethods

#Region "Last error / paths / handles"
    <ThreadStatic()> Private Shared LErr As Integer

    ''' <summary>The calling thread's last Win32 error (GetLastError).</summary>
    Friend Shared ReadOnly Property LastErr As Integer
        Get
            Return LErr
        End Get
    End Property

    Private Shared Function Fail(ByVal e As Integer) As Boolean
        LErr = e
        Return False
    End Function

    ''' <summary>Windows path to this machine's form: drops \\?\ and maps \ to the separator.</summary>
    Friend Shared Function NPs(ByVal ps As String) As String
        ' No path is no file: every call with it fails, as on Windows.
        If String.IsNullOrEmpty(ps) Then Return ""
        If ps.StartsWith("\\?\UNC\") Then
            ps = "\\" & ps.Substring(8)
        ElseIf ps.StartsWith("\\?\") Then
            ps = ps.Substring(4)
        End If
        If Ltr(ps) <> "" Then ps = Path.Combine(Vols, Ltr(ps), ps.Substring(2).TrimStart("\"c, "/"c))
        If Path.DirectorySeparatorChar <> "\"c Then ps = ps.Replace("\"c, Path.DirectorySeparatorChar)
        If ps.Length > 1 Then ps = ps.TrimEnd(Path.DirectorySeparatorChar)
        Return ps
    End Function

    ''' <summary>The folder that holds one subfolder per drive letter (read at each use).</summary>
    Friend Shared ReadOnly Property Vols As String
        Get
            Dim v As String = Environment.GetEnvironmentVariable("BT_VOLUMES")
            Return If(String.IsNullOrEmpty(v), Path.Combine(Path.GetTempPath(), "bt_volumes"), v)
        End Get
    End Property

    ''' <summary>The drive letter (upper case) a path starts with ("E:", "E:\x", "\\?\E:\x"), else "".</summary>
    Private Shared Function Ltr(ByVal ps As String) As String
        If ps.StartsWith("\\?\") Then ps = ps.Substring(4)
        If ps.Length >= 2 AndAlso ps(1) = ":"c AndAlso ps.Substring(0, 1) Like "[A-Z]" Then Return ps.Substring(0, 1).ToUpperInvariant
        Return ""
    End Function

    ''' <summary>ERROR_FILE_NOT_FOUND when the parent exists, else ERROR_PATH_NOT_FOUND.</summary>
    Private Shared Function NF(ByVal p As String) As Integer
        If p = "" Then Return 3
        Dim d As String = Path.GetDirectoryName(p)
        Return If(d Is Nothing OrElse Directory.Exists(d), 2, 3)
    End Function

    Private Shared Function Exst(ByVal p As String) As Boolean
        Return File.Exists(p) OrElse Directory.Exists(p)
    End Function

    ''' <summary>The Win32 error code for a System.IO exception.</summary>
    Friend Shared Function ErrOf(ByVal ex As Exception) As Integer
        If TypeOf ex Is FileNotFoundException Then Return 2
        If TypeOf ex Is DirectoryNotFoundException Then Return 3
        If TypeOf ex Is PathTooLongException Then Return 206
        If TypeOf ex Is UnauthorizedAccessException Then Return 5
        If (ex.HResult And &HFFFF0000) = &H80070000 Then Return ex.HResult And &HFFFF
        Return 31 'ERROR_GEN_FAILURE
    End Function

    Private Shared Function Hold(ByVal o As Object) As IntPtr
        Return Runtime.InteropServices.GCHandle.ToIntPtr(Runtime.InteropServices.GCHandle.Alloc(o))
    End Function

    Private Shared Function Held(ByVal h As Runtime.InteropServices.SafeHandle) As Object
        Return Runtime.InteropServices.GCHandle.FromIntPtr(h.DangerousGetHandle).Target
    End Function

    Private Shared Function FindClose(ByVal h As IntPtr) As Boolean
        Runtime.InteropServices.GCHandle.FromIntPtr(h).Free()
        Return True
    End Function

    Private Shared Function CloseHandle(ByVal h As IntPtr) As Boolean
        Dim gh As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(h)
        Dim w As DirWatch = TryCast(gh.Target, DirWatch)
        If w IsNot Nothing Then w.Close()
        gh.Free()
        Return True
    End Function

    Private Shared Function Ft(ByVal d As Date) As Long
        Return d.ToFileTimeUtc
    End Function
#End Region

#Region "Find"
    Private NotInheritable Class FindState
        Friend Dr As String
        Friend Names As New List(Of String)
        Friend Ix As Integer
    End Class

    ''' <summary>Windows wildcard match (* and ?, "*.*" matches every name), case-insensitive.</summary>
    Private Shared Function WMatch(ByVal n As String, ByVal fltr As String) As Boolean
        If fltr = "*" OrElse fltr = "*.*" Then Return True
        Dim rx As String = "^" & RegularExpressions.Regex.Escape(fltr).Replace("\*", ".*").Replace("\?", ".") & "$"
        Return RegularExpressions.Regex.IsMatch(n, rx, RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    ''' <summary>Fills fd from the entry at p (named n). False when the entry is gone.</summary>
    Private Shared Function Fill(ByVal p As String, ByVal n As String, ByRef fd As WIN32_FIND_DATA) As Boolean
        Dim fi As FileSystemInfo
        If Directory.Exists(p) Then fi = New DirectoryInfo(p) Else fi = New FileInfo(p)
        If Not fi.Exists Then Return False
        fd = New WIN32_FIND_DATA
        fd.Fname = n
        fd.Sname = ""
        fd.Attrib = fi.Attributes
        fd.LWd = Ft(fi.LastWriteTimeUtc)
        If TypeOf fi Is FileInfo Then fd.Size = DirectCast(fi, FileInfo).Length
        Return True
    End Function

    ''' <summary>FindFirstFile(ps\fltr). A folder always lists "." and "..", so an empty folder still gives a valid handle.</summary>
    Public Shared Function FFF(ByVal ps As String, ByVal fltr As String, ByRef fd As WIN32_FIND_DATA) As SafeFindHandle
        Dim st As New FindState With {.Dr = NPs(ps)}
        Try
            If Not Directory.Exists(st.Dr) Then Fail(3) : Return New SafeFindHandle
            For Each n As String In New String() {".", ".."}.Concat(Directory.GetFileSystemEntries(st.Dr).Select(Function(e) Path.GetFileName(e)))
                If WMatch(n, fltr) Then st.Names.Add(n)
            Next
        Catch ex As Exception
            Fail(ErrOf(ex)) : Return New SafeFindHandle
        End Try
        Dim h As New SafeFindHandle(Hold(st))
        If FindNextFile(h, fd) Then Return h
        h.Dispose()
        Fail(2)
        Return New SafeFindHandle
    End Function

    ''' <summary>The next entry; False with ERROR_NO_MORE_FILES (18) at the end.</summary>
    Public Shared Function FindNextFile(ByVal h As SafeFindHandle, ByRef fd As WIN32_FIND_DATA) As Boolean
        If h.IsInvalid OrElse h.IsClosed Then Return Fail(6)
        Dim st As FindState = DirectCast(Held(h), FindState)
        Do While st.Ix < st.Names.Count
            Dim n As String = st.Names(st.Ix)
            st.Ix += 1
            If Fill(Path.Combine(st.Dr, n), n, fd) Then Return True
        Loop
        Return Fail(18)
    End Function

    ''' <summary>FindFirstFile of one path (no wildcard), closed at once.</summary>
    Public Shared Function GetInfo(ByVal ps As String, ByRef fd As WIN32_FIND_DATA) As Boolean
        Dim p As String = NPs(ps)
        Try
            If Fill(p, Path.GetFileName(p), fd) Then Return True
        Catch ex As Exception
            Return Fail(ErrOf(ex))
        End Try
        Return Fail(NF(p))
    End Function
#End Region

#Region "Attributes and times"
    ''' <summary>GetFileAttributesEx</summary>
    Public Shared Function GetAtEX(ByVal ps As String, ByRef fad As WIN32_FILE_ATTRIBUTE_DATA) As Boolean
        Dim p As String = NPs(ps)
        If Not Exst(p) Then Return Fail(NF(p))
        Dim fi As FileSystemInfo
        If Directory.Exists(p) Then fi = New DirectoryInfo(p) Else fi = New FileInfo(p)
        fad = New WIN32_FILE_ATTRIBUTE_DATA
        fad.Att = CInt(fi.Attributes)
        fad.CRLng = Ft(fi.CreationTimeUtc)
        fad.LWLng = Ft(fi.LastWriteTimeUtc)
        Return True
    End Function

    ''' <summary>-1 on failure.</summary>
    Public Shared Function GetFileAttributes(ByVal ps As String) As Integer
        Dim p As String = NPs(ps)
        If Not Exst(p) Then Fail(NF(p)) : Return -1
        Return CInt(File.GetAttributes(p))
    End Function

    ''' <summary>Attributes this file system cannot hold (Hidden, Archive, ...) are dropped; ReadOnly is kept.</summary>
    Public Shared Function SetFileAttributes(ByVal ps As String, ByVal at As Integer) As Boolean
        Dim p As String = NPs(ps)
        If Not Exst(p) Then Return Fail(NF(p))
        Try
            File.SetAttributes(p, If(at = 0, FileAttributes.Normal, CType(at And Not FileAttributes.Directory, FileAttributes)))
            Return True
        Catch ex As Exception
            Return Fail(ErrOf(ex))
        End Try
    End Function

    ''' <summary>A handle to set times on a file or folder (CreateFile with FILE_WRITE_ATTRIBUTES).</summary>
    Public Shared Function GetWHndle(ByVal ps As String) As SafeDirHndle
        Dim p As String = NPs(ps)
        If Not Exst(p) Then Fail(NF(p)) : Return New SafeDirHndle
        Return New SafeDirHndle(Hold(p))
    End Function

    <Runtime.InteropServices.DllImport("libc", SetLastError:=True)>
    Private Shared Function utimensat(ByVal dirfd As Integer, ByVal pathname As String, ByVal times As Long(), ByVal flags As Integer) As Integer
    End Function

    ''' <summary>Sets the access and write times of p in 100 ns FILETIME units; 0 leaves one unchanged.</summary>
    Private Shared Function SetTimes(ByVal p As String, ByVal la As Long, ByVal lw As Long) As Boolean
        Const UTIME_OMIT As Long = (1L << 30) - 2
        Const EPOCH As Long = 116444736000000000
        Dim ts() As Long = {0, UTIME_OMIT, 0, UTIME_OMIT}
        If la <> 0 Then ts(0) = (la - EPOCH) \ 10000000 : ts(1) = ((la - EPOCH) Mod 10000000) * 100
        If lw <> 0 Then ts(2) = (lw - EPOCH) \ 10000000 : ts(3) = ((lw - EPOCH) Mod 10000000) * 100
        If utimensat(-100, p, ts, 0) = 0 Then Return True
        Select Case Runtime.InteropServices.Marshal.GetLastWin32Error
            Case 2 : Return Fail(NF(p))
            Case 1, 13 : Return Fail(5)
            Case Else : Return Fail(31)
        End Select
    End Function

    ''' <summary>Creation time cannot be set on this file system and is ignored.</summary>
    Public Shared Function SetFileTime(ByVal h As SafeDirHndle, ByVal cr As Long, ByVal la As Long, ByVal lw As Long) As Boolean
        If h.IsInvalid OrElse h.IsClosed Then Return Fail(6)
        Return SetTimes(DirectCast(Held(h), String), la, lw)
    End Function
#End Region

#Region "Create / delete"
    ''' <summary>ERROR_ALREADY_EXISTS (183) when the path exists, ERROR_PATH_NOT_FOUND when the parent is missing.</summary>
    Public Shared Function CreateDirectory(ByVal ps As String, ByVal sa As IntPtr) As Boolean
        Dim p As String = NPs(ps)
        If Exst(p) Then Return Fail(183)
        Dim d As String = Path.GetDirectoryName(p)
        If d IsNot Nothing AndAlso Not Directory.Exists(d) Then Return Fail(3)
        Try
            Directory.CreateDirectory(p)
            Return True
        Catch ex As Exception
            Return Fail(ErrOf(ex))
        End Try
    End Function

    ''' <summary>ERROR_DIR_NOT_EMPTY (145) when the folder holds anything.</summary>
    Public Shared Function RemoveDirectory(ByVal ps As String) As Boolean
        Dim p As String = NPs(ps)
        If Not Directory.Exists(p) Then Return Fail(NF(p))
        Try
            If Directory.EnumerateFileSystemEntries(p).Any Then Return Fail(145)
            Directory.Delete(p)
            Return True
        Catch ex As Exception
            Return Fail(ErrOf(ex))
        End Try
    End Function

    ''' <summary>A folder or a read-only file gives ERROR_ACCESS_DENIED, as on Windows.</summary>
    Public Shared Function DeleteFile(ByVal ps As String) As Boolean
        Dim p As String = NPs(ps)
        If Directory.Exists(p) Then Return Fail(5)
        If Not File.Exists(p) Then Return Fail(NF(p))
        Try
            If (File.GetAttributes(p) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then Return Fail(5)
            File.Delete(p)
            Return True
        Catch ex As Exception
            Return Fail(ErrOf(ex))
        End Try
    End Function
#End Region

#Region "Copy / move"
    ''' <summary>
    ''' Copies in 1 MB chunks, calling prg after each (and once at the start). A result other than
    ''' PROGRESS_CONTINUE, or pbCancel set, removes the partial copy and fails with
    ''' ERROR_REQUEST_ABORTED (1235). Like Windows, the copy takes the source's attributes and
    ''' last-write time; an existing read-only destination gives ERROR_ACCESS_DENIED.
    ''' </summary>
    Public Shared Function CopyFileEx(ByVal src As String, ByVal dst As String, ByVal prg As CopyProgressRoutine, ByVal lpData As IntPtr, ByRef pbCancel As Boolean, ByVal flags As CpyFlgs) As Boolean
        Dim a As String = NPs(src), b As String = NPs(dst)
        If Directory.Exists(a) OrElse Directory.Exists(b) Then Return Fail(5)
        If Not File.Exists(a) Then Return Fail(NF(a))
        Dim bd As String = Path.GetDirectoryName(b)
        If bd IsNot Nothing AndAlso Not Directory.Exists(bd) Then Return Fail(3)
        If File.Exists(b) Then
            If (flags And CpyFlgs.COPY_FILE_FAIL_IF_EXISTS) <> 0 Then Return Fail(80)
            If (File.GetAttributes(b) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then Return Fail(5)
        End If
        Dim can As Boolean = False, made As Boolean = False
        Try
            Using fi As New FileStream(a, FileMode.Open, FileAccess.Read, FileShare.Read)
                Using fo As New FileStream(b, FileMode.Create, FileAccess.Write, FileShare.None)
                    made = True
                    Dim tt As Long = fi.Length, tr As Long = 0
                    Dim bf(1048575) As Byte
                    Dim rs As CopyProgressCallbackReason = CopyProgressCallbackReason.CALLBACK_STREAM_SWITCH
                    Do
                        If pbCancel OrElse (prg IsNot Nothing AndAlso prg(tt, tr, tt, tr, 1, rs, IntPtr.Zero, IntPtr.Zero, lpData) <> CopyProgressResult.PROGRESS_CONTINUE) Then can = True : Exit Do
                        rs = CopyProgressCallbackReason.CALLBACK_CHUNK_FINISHED
                        Dim n As Integer = fi.Read(bf, 0, bf.Length)
                        If n = 0 Then Exit Do
                        fo.Write(bf, 0, n)
                        tr += n
                    Loop
                End Using
            End Using
            If can Then File.Delete(b) : Return Fail(1235)
            File.SetAttributes(b, File.GetAttributes(a))
            Return SetTimes(b, 0, Ft(File.GetLastWriteTimeUtc(a)))
        Catch ex As Exception
            Dim e As Integer = ErrOf(ex)
            If made Then Try : File.Delete(b) : Catch : End Try
            Return Fail(e)
        End Try
    End Function

    ''' <summary>
    ''' Renames a file or folder (flags: 1 = MOVEFILE_REPLACE_EXISTING). An existing destination
    ''' without that flag, or any existing folder, gives ERROR_ALREADY_EXISTS.
    ''' </summary>
    Public Shared Function MoveFileWithProgress(ByVal src As String, ByVal dst As String, ByVal prg As CopyProgressRoutine, ByVal lpData As IntPtr, ByVal flags As Integer) As Boolean
        Dim a As String = NPs(src), b As String = NPs(dst)
        If Not Exst(a) Then Return Fail(NF(a))
        Dim bd As String = Path.GetDirectoryName(b)
        If bd IsNot Nothing AndAlso Not Directory.Exists(bd) Then Return Fail(3)
        Try
            If Exst(b) AndAlso Not String.Equals(a, b, StringComparison.OrdinalIgnoreCase) Then
                If (flags And 1) = 0 OrElse Directory.Exists(a) OrElse Directory.Exists(b) Then Return Fail(183)
                File.Delete(b)
            End If
            If Directory.Exists(a) Then Directory.Move(a, b) Else File.Move(a, b)
            Return True
        Catch ex As Exception
            Return Fail(ErrOf(ex))
        End Try
    End Function
#End Region

#Region "Volumes"
    Public Shared Function GetDiskFreeSpaceEx(ByVal ps As String, ByRef freeAvail As UInt64, ByRef total As UInt64, ByRef totalFree As UInt64) As Boolean
        Dim p As String = NPs(ps)
        If Not Directory.Exists(p) Then Return Fail(3)
        Try
            Dim di As New IO.DriveInfo(Path.GetFullPath(p))
            freeAvail = CULng(di.AvailableFreeSpace)
            total = CULng(di.TotalSize)
            totalFree = CULng(di.TotalFreeSpace)
            Return True
        Catch ex As Exception
            Return Fail(ErrOf(ex))
        End Try
    End Function

    ''' <summary>NoRootDirectory for a root that does not exist.</summary>
    Public Shared Function GetDriveType(ByVal root As String) As DriveType
        Dim p As String = NPs(root)
        If Not Directory.Exists(p) Then Fail(3) : Return DriveType.NoRootDirectory
        If Ltr(root) <> "" Then Return DriveType.Removable
        Try
            Return New IO.DriveInfo(Path.GetFullPath(p)).DriveType
        Catch ex As Exception
            Fail(ErrOf(ex))
            Return DriveType.Unknown
        End Try
    End Function

    <Runtime.InteropServices.DllImport("libc", SetLastError:=True)>
    Private Shared Function statvfs(ByVal path As String, ByVal buf As Byte()) As Integer
    End Function

    ''' <summary>
    ''' Volume label (the mount point's name), serial number (the file system id, f_fsid of
    ''' statvfs) and file system name of the volume holding root. A volume folder (E:) has no
    ''' label and a serial of its own.
    ''' </summary>
    Public Shared Function GetVolumeInformation(ByVal root As String, ByVal volName As StringBuilder, ByVal volNameSize As Integer, ByRef serial As UInteger, ByRef maxComp As UInteger, ByRef fsFlags As UInteger, ByVal fsName As StringBuilder, ByVal fsNameSize As Integer) As Boolean
        Dim p As String = NPs(root)
        If Not Directory.Exists(p) Then Return Fail(3)
        Try
            Dim di As New IO.DriveInfo(Path.GetFullPath(p))
            If Not di.IsReady Then Return Fail(21)
            Dim sv(255) As Byte
            If statvfs(p, sv) <> 0 Then Return Fail(21)
            Dim fsid As ULong = BitConverter.ToUInt64(sv, 64)
            serial = CUInt(fsid And &HFFFFFFFFUL) Xor CUInt(fsid >> 32)
            maxComp = CUInt(BitConverter.ToUInt64(sv, 80))
            fsFlags = 0
            ' A volume folder: the serial is an FNV-1a hash of its full path, the same each time the
            ' folder is there; it has no label.
            If Ltr(root) <> "" Then
                Dim h As ULong = 2166136261UL
                For Each c As Char In Path.GetFullPath(p).ToUpperInvariant
                    h = ((h Xor CULng(AscW(c))) * 16777619UL) And &HFFFFFFFFUL
                Next
                serial = CUInt(h)
            ElseIf volName IsNot Nothing Then
                volName.Append(Path.GetFileName(di.RootDirectory.FullName.TrimEnd(Path.DirectorySeparatorChar)))
            End If
            ' Windows names the file systems the program tells apart (BaseM.GetFsys). A local volume
            ' of this machine (ext4, overlay, tmpfs, ...) stands for a Windows one, which is NTFS; a
            ' network volume keeps the name its server gives.
            If fsName IsNot Nothing Then
                Select Case di.DriveFormat.ToLowerInvariant
                    Case "vfat", "msdos" : fsName.Append("FAT32")
                    Case "ntfs", "ntfs3", "fuseblk" : fsName.Append("NTFS")
                    Case Else : fsName.Append(If(di.DriveType = IO.DriveType.Network, di.DriveFormat, "NTFS"))
                End Select
            End If
            Return True
        Catch ex As Exception
            Return Fail(ErrOf(ex))
        End Try
    End Function

    ''' <summary>System.IO.DriveInfo for LSIO: a drive letter's root is ready while its volume folder exists.</summary>
    Protected NotInheritable Class DriveInfo
        Friend ReadOnly IsReady As Boolean

        Friend Sub New(ByVal driveName As String)
            If Ltr(driveName) <> "" Then IsReady = Directory.Exists(NPs(driveName)) Else IsReady = New IO.DriveInfo(driveName).IsReady
        End Sub
    End Class

    ''' <summary>No 8.3 names exist here, so an existing path is returned unchanged; 0 on failure.</summary>
    Public Shared Function GetShortPathName(ByVal ps As String, ByVal sb As StringBuilder, ByVal sz As Integer) As Integer
        If Not Exst(NPs(ps)) Then Fail(NF(NPs(ps))) : Return 0
        If ps.Length >= sz Then Return ps.Length + 1
        sb.Append(ps)
        Return ps.Length
    End Function
#End Region

#Region "Change notification"
    ''' <summary>A folder opened by CreateFile; its watcher starts with the first ReadDirectoryChangesW.</summary>
    Private NotInheritable Class DirWatch
        Friend ReadOnly Pas As String
        Private fsw As IO.FileSystemWatcher
        Private ReadOnly q As New List(Of KeyValuePair(Of FileAction, String))
        Private ovf As Boolean, closed As Boolean

        ' ReadDirectoryChangesW waits in the kernel, where the waiting thread stays Running, and
        ' WThread.Enabled reads that state. A managed wait would show WaitSleepJoin, so Take waits in
        ' a native read on a pipe that Add and Close write a byte to.
        <Runtime.InteropServices.DllImport("libc", SetLastError:=True)> Private Shared Function pipe(ByVal fds As Integer()) As Integer
        End Function
        <Runtime.InteropServices.DllImport("libc", SetLastError:=True)> Private Shared Function read(ByVal fd As Integer, ByVal b As Byte(), ByVal n As IntPtr) As IntPtr
        End Function
        <Runtime.InteropServices.DllImport("libc", SetLastError:=True)> Private Shared Function write(ByVal fd As Integer, ByVal b As Byte(), ByVal n As IntPtr) As IntPtr
        End Function
        <Runtime.InteropServices.DllImport("libc", SetLastError:=True)> Private Shared Function close(ByVal fd As Integer) As Integer
        End Function
        Private ReadOnly fds(1) As Integer

        Friend Sub New(ByVal p As String)
            Pas = p
            pipe(fds)
        End Sub

        Private Sub Wake()
            write(fds(1), {1}, New IntPtr(1))
        End Sub

        Friend Sub Start(ByVal subtree As Boolean, ByVal fltr As wfltr)
            SyncLock q
                If fsw IsNot Nothing OrElse closed Then Exit Sub
                fsw = New IO.FileSystemWatcher(Pas)
                fsw.IncludeSubdirectories = subtree
                fsw.NotifyFilter = CType(fltr, NotifyFilters)
                AddHandler fsw.Created, Sub(s, e) Add(FileAction.ADD, e.Name)
                AddHandler fsw.Deleted, Sub(s, e) Add(FileAction.REMOVE, e.Name)
                AddHandler fsw.Changed, Sub(s, e) Add(FileAction.MODIFIED, e.Name)
                AddHandler fsw.Renamed, Sub(s, e)
                                            Add(FileAction.RN_OLD_NAME, e.OldName)
                                            Add(FileAction.RN_NEW_NAME, e.Name)
                                        End Sub
                AddHandler fsw.Error, Sub(s, e)
                                          SyncLock q
                                              ovf = True
                                          End SyncLock
                                          Wake()
                                      End Sub
                fsw.EnableRaisingEvents = True
            End SyncLock
        End Sub

        Private Sub Add(ByVal a As FileAction, ByVal n As String)
            SyncLock q
                q.Add(New KeyValuePair(Of FileAction, String)(a, n.Replace(Path.DirectorySeparatorChar, "\"c)))
            End SyncLock
            Wake()
        End Sub

        ''' <summary>Waits for changes. Nothing when the handle was closed; an empty list after an overflow.</summary>
        Friend Function Take() As List(Of KeyValuePair(Of FileAction, String))
            Dim b(0) As Byte
            Do
                SyncLock q
                    If q.Count > 0 OrElse ovf OrElse closed Then Exit Do
                End SyncLock
                read(fds(0), b, New IntPtr(1))
            Loop
            SyncLock q
                ' The handle is closed: the waiting is over for good, and so is the pipe.
                If closed Then close(fds(0)) : close(fds(1)) : Return Nothing
                Dim r As New List(Of KeyValuePair(Of FileAction, String))(If(ovf, New List(Of KeyValuePair(Of FileAction, String)), q))
                q.Clear()
                ovf = False
                Return r
            End SyncLock
        End Function

        Friend Sub Close()
            SyncLock q
                closed = True
                If fsw IsNot Nothing Then fsw.Dispose()
            End SyncLock
            Wake()
        End Sub
    End Class

    ''' <summary>Only opening a folder for change notification is supported.</summary>
    Public Shared Function CreateFile(ByVal ps As String, ByVal access As EFileAccess, ByVal share As EFileShare, ByVal sa As IntPtr, ByVal disp As ECreationDisposition, ByVal flags As EFileAttributes, ByVal template As IntPtr) As SafeDirHndle
        Dim p As String = NPs(ps)
        If Not Directory.Exists(p) Then Fail(NF(p)) : Return New SafeDirHndle
        Return New SafeDirHndle(Hold(New DirWatch(p)))
    End Function

    ''' <summary>
    ''' Blocks until something changes, then writes FILE_NOTIFY_INFORMATION records (NextEntryOffset,
    ''' Action, FileNameLength in bytes, UTF-16 name relative to the folder, each record DWORD
    ''' aligned). When the changes do not fit, or the watcher overflowed, it succeeds with 0 bytes.
    ''' A closed handle fails with ERROR_OPERATION_ABORTED (995).
    ''' </summary>
    Public Shared Function ReadDirectoryChangesW(ByVal h As SafeDirHndle, ByVal buf As IntPtr, ByVal len As Integer, ByVal subtree As Boolean, ByVal fltr As wfltr, ByRef ret As Integer, ByVal ov As IntPtr, ByVal cr As IntPtr) As Boolean
        If h.IsInvalid OrElse h.IsClosed Then Return Fail(6)
        Dim w As DirWatch = DirectCast(Held(h), DirWatch)
        w.Start(subtree, fltr)
        Dim l As List(Of KeyValuePair(Of FileAction, String)) = w.Take()
        If l Is Nothing Then Return Fail(995)
        Dim off As Integer = 0, prv As Integer = -1
        For Each c In l
            Dim nb As Byte() = Encoding.Unicode.GetBytes(c.Value)
            Dim rl As Integer = (12 + nb.Length + 3) And Not 3
            If off + rl > len Then ret = 0 : Return True
            If prv >= 0 Then Runtime.InteropServices.Marshal.WriteInt32(buf, prv, off - prv)
            Runtime.InteropServices.Marshal.WriteInt32(buf, off, 0)
            Runtime.InteropServices.Marshal.WriteInt32(buf, off + 4, CInt(c.Key))
            Runtime.InteropServices.Marshal.WriteInt32(buf, off + 8, nb.Length)
            Runtime.InteropServices.Marshal.Copy(nb, 0, buf + off + 12, nb.Length)
            prv = off
            off += rl
        Next
        ret = off
        Return True
    End Function
#End Region

End Class
