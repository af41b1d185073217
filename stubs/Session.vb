' Stand-in for wtsapi32.dll's session notification, user32.dll's SendMessage, and the
' WM_DEVICECHANGE / WM_WTSSESSION_CHANGE messages Windows sends to a window (Windows only).
' Registering a window for session notification (WprFrm.WTStart) also starts watching the volumes
' folder (stubs/Kernel32.vb, Vols): a one-letter subfolder that appears or goes is a volume
' arriving or removed, and the window's own WndProc gets WM_DEVICECHANGE (DBT_DEVICEARRIVAL /
' DBT_DEVICEREMOVECOMPLETE) with a DEV_BROADCAST_VOLUME, on its UI thread. There are no Windows
' user sessions here: a subfolder "away" that appears in the volumes folder is the user switched
' away from the console (another user took it), and its going is the user back; SessionChange
' delivers WM_WTSSESSION_CHANGE for each, as Windows does on a user switch. SendMessage serves
' the one message the program sends, WM_SYSCOMMAND / SC_MONITORPOWER "off": the monitor is the
' host's device, so the request is only recorded (PowerCtl.Asked) and this machine's display is
' left alone.
Option Compare Text

Partial Public Class NativeMethods

    ''' <summary>The registered window (the program registers one) and the watch on its volumes.</summary>
    Private Shared SWnd As Control, VWch As IO.FileSystemWatcher

    Public Shared Function WTSRegisterSessionNotification(ByVal hWnd As IntPtr, ByVal dwFlags As Integer) As Boolean
        If VWch IsNot Nothing Then VWch.Dispose()
        SWnd = Control.FromHandle(hWnd)
        IO.Directory.CreateDirectory(Vols)
        VWch = New IO.FileSystemWatcher(Vols) With {.NotifyFilter = IO.NotifyFilters.DirectoryName}
        AddHandler VWch.Created, Sub(s, e) VolMsg(e.Name, True)
        AddHandler VWch.Deleted, Sub(s, e) VolMsg(e.Name, False)
        AddHandler VWch.Renamed, Sub(s, e)
                                     VolMsg(e.OldName, False)
                                     VolMsg(e.Name, True)
                                 End Sub
        VWch.EnableRaisingEvents = True
        Return True
    End Function

    Public Shared Function WTSUnRegisterSessionNotification(ByVal hWnd As IntPtr) As Boolean
        If VWch IsNot Nothing Then VWch.Dispose()
        VWch = Nothing : SWnd = Nothing
        Return True
    End Function

    ''' <summary>A volume folder <letter>, or the session folder "away", appeared (arrive) or went.</summary>
    Private Shared Sub VolMsg(ByVal n As String, ByVal arrive As Boolean)
        If n = "away" Then SessionChange(If(arrive, 2, 1)) : Exit Sub
        If Not n Like "[A-Z]" OrElse (arrive AndAlso Not IO.Directory.Exists(IO.Path.Combine(Vols, n))) Then Exit Sub
        ' DEV_BROADCAST_VOLUME: dbcv_size, dbcv_devicetype (DBT_DEVTYP_VOLUME), dbcv_reserved, dbcv_unitmask, dbcv_flags
        Dim vol() As Integer = {20, 2, 0, 1 << (AscW(n.ToUpperInvariant) - AscW("A"c)), 0}
        Post(&H219, If(arrive, &H8000, &H8004), vol)
    End Sub

    ''' <summary>
    ''' WM_WTSSESSION_CHANGE to the registered window, as Windows sends it on a user switch:
    ''' WTS_CONSOLE_CONNECT (1), WTS_CONSOLE_DISCONNECT (2), ...
    ''' </summary>
    Private Shared Sub SessionChange(ByVal code As Integer)
        Post(&H2B1, code, Nothing)
    End Sub

    ''' <summary>
    ''' Calls the window's WndProc on its UI thread (at once when already there), with lp (Integers)
    ''' in unmanaged memory as lParam, freed afterwards. A closed window gets nothing.
    ''' </summary>
    Private Shared Sub Post(ByVal msg As Integer, ByVal wp As Integer, ByVal lp() As Integer)
        Dim w As Control = SWnd
        If w Is Nothing OrElse w.IsDisposed Then Exit Sub
        Dim d As MethodInvoker =
            Sub()
                If w.IsDisposed Then Exit Sub
                Dim p As IntPtr = IntPtr.Zero
                If lp IsNot Nothing Then
                    p = Runtime.InteropServices.Marshal.AllocHGlobal(lp.Length * 4)
                    Runtime.InteropServices.Marshal.Copy(lp, 0, p, lp.Length)
                End If
                Try
                    Dim m As Message = Message.Create(w.Handle, msg, New IntPtr(wp), p)
                    GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(w, New Object() {m})
                Finally
                    If p <> IntPtr.Zero Then Runtime.InteropServices.Marshal.FreeHGlobal(p)
                End Try
            End Sub
        If w.InvokeRequired Then w.BeginInvoke(d) Else d()
    End Sub

    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
        ' WM_SYSCOMMAND, SC_MONITORPOWER, 2 = power off
        If Msg = &H112 AndAlso wParam.ToInt32 = &HF170 AndAlso lParam.ToInt32 = 2 Then
            PowerCtl.Rec("monitor off")
        End If
        Return IntPtr.Zero
    End Function

End Class
