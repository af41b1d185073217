' Stand-in for wtsapi32.dll's session notification and user32.dll's SendMessage (Windows only).
' There are no Windows user sessions here: registering for session-change messages succeeds and no
' WM_WTSSESSION_CHANGE ever arrives. SendMessage serves the one message the program sends,
' WM_SYSCOMMAND / SC_MONITORPOWER "off": the monitor is the host's device, so the request is only
' recorded (PowerCtl.Asked) and this machine's display is left alone.
Option Compare Text

Partial Public Class NativeMethods

    Public Shared Function WTSRegisterSessionNotification(ByVal hWnd As IntPtr, ByVal dwFlags As Integer) As Boolean
        Return True
    End Function

    Public Shared Function WTSUnRegisterSessionNotification(ByVal hWnd As IntPtr) As Boolean
        Return True
    End Function

    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
        ' WM_SYSCOMMAND, SC_MONITORPOWER, 2 = power off
        If Msg = &H112 AndAlso wParam.ToInt32 = &HF170 AndAlso lParam.ToInt32 = 2 Then
            PowerCtl.Rec("monitor off")
        End If
        Return IntPtr.Zero
    End Function

End Class
