' Runs a hidden, zero-size form whose window procedure receives device-change and session-change
' broadcasts. On a volume arrival or removal, it works out the drive root, matches it against the
' configured device in S.Btp and the list in S.ALst, and passes the result to DevStart or DevStop.
' The result is -1 for the configured device, the list entry's ID, or -2 for no match. Session
' notifications arrive only after WTStart has registered the window handle, and WTStop undoes
' that; USActv records which state applies. A user close only hides the form, so the handle keeps
' receiving messages.
Option Compare Text
Option Explicit On

Public Class WprFrm

    Public Sub New()
        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' Showing the form in the constructor creates its window handle, so WndProc can receive
        ' broadcasts and WTStart has a handle to register.
        Me.Show()
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.Style = &H80000000 Or &H10000000 Or &H80000 Or &H10000
            ' Zero height and width keep the window from taking up any screen area.
            cp.Height = 0
            cp.Width = 0

            Return cp
        End Get
    End Property

    Const WM_DEVICECHANGE As Int32 = &H219

    Const DBT_DEVNODES_CHANGED As Int32 = &H7
    Const DBT_DEVICEARRIVAL As Int32 = &H8000
    Const DBT_DEVICEQUERYREMOVE As Int32 = &H8001
    Const DBT_DEVICEQUERYREMOVEFAILED As Int32 = &H8002
    Const DBT_DEVICEREMOVEPENDING As Int32 = &H8003
    Const DBT_DEVICEREMOVECOMPLETE As Int32 = &H8004
    Const DBT_DEVICETYPESPECIFIC As Int32 = &H8005

    Const DBT_DEVTYP_VOLUME As Int32 = &H2
    Const DBT_DEVTYP_NET As Int32 = &H4


    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case WM_DEVICECHANGE
                Select Case m.WParam.ToInt32
                    ' A failed removal query means the drive stays attached. Since EndDRV already
                    ' ran on the query, the drive is started again.
                    Case DBT_DEVICEARRIVAL, DBT_DEVICEQUERYREMOVEFAILED
                        'Devポートが存在するデバイス
                        StrtDRV(GetRoot(m.LParam))

                    ' A removal that is first queried and then completed reaches EndDRV twice,
                    ' once for each message.
                    Case DBT_DEVICEQUERYREMOVE, DBT_DEVICEREMOVECOMPLETE
                        'Devポートが存在するデバイス
                        EndDRV(GetRoot(m.LParam))

                    Case DBT_DEVICEREMOVEPENDING
                        '起動予約　利用せず

                End Select

            Case WM_WTSSESSION_CHANGE
                Select Case m.WParam.ToInt32
                    Case WTS_CONSOLE_CONNECT
                        UsrChange(False)

                    Case WTS_CONSOLE_DISCONNECT
                        UsrChange(True)

                End Select

        End Select

        ' The base procedure runs for every message, including the handled ones, so default form
        ' handling is kept.
        MyBase.WndProc(m)
    End Sub

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> _
    Private Structure DEV_BROADCAST_HDR
        <Runtime.InteropServices.FieldOffset(0)> Public dbch_size As Int32
        <Runtime.InteropServices.FieldOffset(4)> Public dbch_devicetype As Int32
        <Runtime.InteropServices.FieldOffset(8)> Public dbch_reserved As Int32

        Public Sub New(ByVal deviceType As Int32)
            Me.dbch_size = Runtime.InteropServices.Marshal.SizeOf(GetType(DEV_BROADCAST_HDR))
            Me.dbch_devicetype = deviceType
            Me.dbch_reserved = 0
        End Sub
    End Structure

    Private Structure DEV_BROADCAST_VOLUME
        Public dbcv_size As Int32
        Public dbcv_devicetype As Int32
        Public dbcv_reserved As Int32
        Public dbcv_unitmask As Int32
        Public dbcv_flags As Int32
    End Structure


    Private Shared Function GetRoot(p As IntPtr) As String
        ' Only the common header is read first, to learn the device type before the larger
        ' structure is read from the same pointer.
        Dim hdr As DEV_BROADCAST_HDR = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(p, GetType(DEV_BROADCAST_HDR)), DEV_BROADCAST_HDR)
        ' Device types other than volume and network return "nondrive", and that text still goes
        ' through the matching below.
        GetRoot = "nondrive"
        Select Case hdr.dbch_devicetype
            Case DBT_DEVTYP_VOLUME
                Dim vol As DEV_BROADCAST_VOLUME = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(p, GetType(DEV_BROADCAST_VOLUME)), DEV_BROADCAST_VOLUME)

                '                                                頭文字 A:\ の割りだし
                Dim i As Int32 = vol.dbcv_unitmask : Dim j As Int32 = 0
                ' Finds the lowest set bit of the unit mask. For a mask of &H10, four shifts give
                ' j = 4 and the result "E:". Only the first drive letter counts when several bits
                ' are set. With no bit set, j reaches 26 and the result is "[:".
                Do : If (i And &H1) = &H1 Then Exit Do Else i \= 2 : j += 1
                Loop Until j > 25
                GetRoot = Chr(&H41 + j) & ":"

            Case DBT_DEVTYP_NET
                GetRoot = "\\"

        End Select
        Return GetRoot
    End Function

    Private Shared Sub StrtDRV(r As String)
        Dim i As Integer = chkDRV(r)
        ' A result of -1 (the configured device) or a list ID starts the device; -2 means no
        ' match.
        If i > -2 Then DevStart(i)
    End Sub

    ''' <summary>
    ''' A device matches only when both the root and the volume serial number agree, checking the
    ''' configured device first and then each list entry.
    ''' </summary>
    Private Shared Function chkDRV(root As String) As Integer

        Try
            '接続されたデバイスのボリュームシリアルナンバーの取得 、ドライブ情報が存在しない場合はFalse返り値。
            Dim serial As UInteger, dType As IO.DriveType, fSys As FsysType = FsysType.NTFS
            If NativeMethods.GetDrvInfo(root, serial, dType, fSys) Then
                '設定されたデバイスの場合
                If Match(S.Btp.Root, root) AndAlso S.Btp.DSrial = serial Then Return -1
                ' Reached only when the configured device did not match, so an empty or missing
                ' list ends the search with no match.
                If S.ALst Is Nothing OrElse S.ALst.Count = 0 Then Return -2

                'リストにあるデバイスの場合
                For Each sfs As SFinfo In S.ALst
                    If Match(sfs.Btp.Root, root) AndAlso sfs.Btp.DSrial = serial Then Return sfs.ID
                Next
            End If
        Catch ex As Exception
            ' Failures are logged only when S.MB is set; either way the result is -2.
            If S.MB Then
                Dim lgr As New LogItm(ex, "デバイス接続検知", "デバイス情報の取得に失敗しました。", root, "chkDRV")
                ELgADD(lgr)
            End If
        End Try

        Return -2
    End Function

    Private Shared Sub EndDRV(r As String)
        Dim cljID As Integer = cnfDRV(r)
        If cljID > -2 Then DevStop(cljID, r)
    End Sub

    ''' <summary>
    ''' Matches by root alone, without reading the volume serial number, so any device on a
    ''' configured root counts.
    ''' </summary>
    Private Shared Function cnfDRV(r As String) As Integer

        If Match(S.Btp.Root, r) Then Return -1
        If S.ALst Is Nothing Then Return -2

        '接続を削除したデバイスがリストにある場合
        For Each sfs As SFinfo In S.ALst
            If Match(sfs.Btp.Root, r) Then Return sfs.ID
        Next

        Return -2
    End Function

    Const WM_WTSSESSION_CHANGE As Int32 = &H2B1
    Const NOTIFY_FOR_THIS_SESSION As Int32 = 0

    ' Values passed in the wParam parameter of theWM_WTSSESSION_CHANGE message.
    Const WTS_CONSOLE_CONNECT As Int32 = &H1
    Const WTS_CONSOLE_DISCONNECT As Int32 = &H2
    Const WTS_REMOTE_CONNECT As Int32 = &H3
    Const WTS_REMOTE_DISCONNECT As Int32 = &H4
    Const WTS_SESSION_LOGON As Int32 = &H5
    Const WTS_SESSION_LOGOFF As Int32 = &H6
    Const WTS_SESSION_LOCK As Int32 = &H7
    Const WTS_SESSION_UNLOCK As Int32 = &H8
    Const WTS_SESSION_REMOTE_CONTROL As Int32 = &H9




    ''' <summary>
    ''' Prevents registering twice or unregistering while not registered.
    ''' </summary>
    Private USActv As Boolean

    '    WTSRegisterSessionNotificationは期待通りにコールしても エラー コード 0x800706A6 と返り値 false を返すことがあります。

    '*   その為、本メソッドのコールに於いて例外をスロー方式ではなく、有効化を試みる事でスルーする方式にした。
    Friend Sub WTStart()
        ' Runs the call again on the UI thread, so Handle is read and registered on the thread
        ' that owns the window.
        If Me.InvokeRequired Then Me.Invoke(New MethodInvoker(AddressOf WTStart)) : Exit Sub
        If USActv Then Exit Sub

        Try
            If NativeMethods.WTSRegisterSessionNotification(Me.Handle, NOTIFY_FOR_THIS_SESSION) Then
                USActv = True
            Else
                Dim result As Int32 = Marshal.GetHRForLastWin32Error()
                ' Any other error code is thrown into the catch below and logged, so WTStart never
                ' passes an exception to its caller.
                If result <> &H800706A6 Then Runtime.InteropServices.Marshal.ThrowExceptionForHR(result)
            End If
        Catch ex As Exception
            Dim lgr As New LogItm(ex, "ユーザー切替開始", "ユーザー切り替え待機の開始に失敗しました。", "", "wp.WTStart")
            ELgADD(lgr)
        End Try
    End Sub

    Friend Sub WTStop()
        If Me.InvokeRequired Then Me.Invoke(New MethodInvoker(AddressOf WTStop)) : Exit Sub
        If Not USActv Then Exit Sub

        Try
            ' USActv stays True when unregistering fails, so a later WTStop tries again.
            If NativeMethods.WTSUnRegisterSessionNotification(Me.Handle) Then
                USActv = False
            Else
                Runtime.InteropServices.Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error())
            End If
        Catch ex As Exception
            Dim lgr As New LogItm(ex, "ユーザー切替終了", "ユーザー切り替え待機の終了に失敗しました。", "", "wp.WTStart")
            ELgADD(lgr)
        End Try
    End Sub


    Friend Sub Moff()
        ' SendMessage delivers the message synchronously to this form's own handle. WndProc does
        ' not match it, so it goes straight to base handling.
        NativeMethods.SendMessage(Me.Handle, &H112, CType(&HF170, IntPtr), CType(2, IntPtr))
    End Sub

    Private Sub WprFrm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user close is turned into hiding; closes for other reasons, such as shutdown or
        ' Application.Exit, go ahead normally.
        If e.CloseReason = CloseReason.UserClosing Then
            Me.Visible = False
            e.Cancel = True
        End If
    End Sub

End Class
