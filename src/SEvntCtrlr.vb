' Makes sure only one copy of the program runs per Windows user, and hands the command-line
' arguments of any later copy to the first one. WStrtLk.Start first tries to host an IPC remoting
' server. If that setup fails with a remoting error, it treats the port as already owned and
' connects as a client instead. The client's proxy call runs WSsndArg.Strt inside the owning
' process. That call reaches the lazily created WSEvntCtrlr singleton, which raises WSEvnt
' carrying the arguments in a WSEvntArgs.
Option Compare Text
Option Explicit On

Friend Class WStrtLk

    Private pNm As String = "EvlaRen_" & Environment.UserName, oUri As String = Diagnostics.Process.GetCurrentProcess.ProcessName & "_WstLk", ags() As String = {}
    ''' <summary>
    ''' The server registers this type and the client asks for a proxy of it, so both sides resolve
    ''' the same class.
    ''' </summary>
    Private rClass As Type = GetType(WSsndArg)


    Public Sub New()
    End Sub

    Public Sub New(arg() As String)
        ags = arg
    End Sub

    ''' <summary>
    ''' Returns True when this process became the server, and also when server setup failed with
    ''' some other exception, which is logged and then falls through to True.
    ''' </summary>
    Public Function Start() As Boolean

        Try
            SvrStrt()
        Catch exr As Exception When TypeOf exr Is Runtime.Remoting.RemotingException OrElse TypeOf exr Is Reflection.TargetInvocationException
            Try
                ClntStrt()
            Catch sbx As Runtime.Remoting.RemotingException
                '                       ClntStrt()失敗なのです。
            Catch exx As Exception
                Dim lox As New LogItm(exx, "2重起動確認　失敗", "二重認証で例外が発生しました。", pNm & vbCrLf & oUri & String.Join(" ", ags), "ClntStrt")
                ELgADD(lox)
            End Try
            ' False means this process did not become the server, whether or not the arguments
            ' were forwarded.
            Return False
        Catch ex As Exception
            Dim lgr As New LogItm(ex, "2重起動確認　失敗", "初動認証で例外が発生しました。", pNm & vbCrLf & oUri & String.Join(" ", ags), "SvrStrt")
            ELgADD(lgr)
        End Try
        '                       SvrStrt()完了なのです。
        Return True
    End Function

    Private Sub SvrStrt()
        Dim prps As New Collections.Hashtable
        prps("portName") = pNm
        ' authorizedGroup is the current account name, which limits pipe access to the same user
        ' that owns the port.
        prps("authorizedGroup") = Security.Principal.WindowsIdentity.GetCurrent().Name
        prps("secure") = True
        Dim svrChnl As New Runtime.Remoting.Channels.Ipc.IpcServerChannel(prps, Nothing)
        Runtime.Remoting.Channels.ChannelServices.RegisterChannel(svrChnl, False)
        ' With SingleCall, each remote call gets a new WSsndArg, so no state survives in it; the
        ' arguments are passed on through the shared WSEvntCtrlr instead.
        Runtime.Remoting.RemotingConfiguration.RegisterWellKnownServiceType(rClass, oUri, Runtime.Remoting.WellKnownObjectMode.SingleCall)
    End Sub

    Private Sub ClntStrt()
        Dim prps As New Collections.Hashtable
        prps("secure") = True
        Dim clntChnl As New Runtime.Remoting.Channels.Ipc.IpcClientChannel(prps, Nothing)
        Runtime.Remoting.Channels.ChannelServices.RegisterChannel(clntChnl, False)
        ' GetObject only builds a proxy, so a server that cannot be reached first shows up as an
        ' exception from the Strt call below.
        Dim clntCl As IwsArgs = DirectCast(Activator.GetObject(rClass, "ipc://" & pNm & "/" & oUri), IwsArgs)
        clntCl.Strt(ags)
    End Sub
End Class

Friend Class WSEvntCtrlr
    Private Shared lwc As WSEvntCtrlr, ankr As New Object
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Double-checked locking: the second Nothing test inside SyncLock stops two threads that both
    ''' passed the first test from each creating an instance.
    ''' </summary>
    Friend Shared Function GI() As WSEvntCtrlr
        If lwc Is Nothing Then
            SyncLock ankr
                If lwc Is Nothing Then lwc = New WSEvntCtrlr
            End SyncLock
        End If
        Return lwc
    End Function

    Friend Sub ActvSndArgs(arg() As String)
        ' The event is raised on the calling thread, which for WSsndArg is the thread serving the
        ' remote call, so UI handlers must marshal. With no handler attached, RaiseEvent does
        ' nothing.
        RaiseEvent WSEvnt(Me, New WSEvntArgs(arg))
    End Sub
    Public Event WSEvnt As WSEvntHndlr
    Public Delegate Sub WSEvntHndlr(s As Object, e As WSEvntArgs)
End Class


Friend Class WSEvntArgs : Inherits EventArgs
    Private ags() As String
    Public Sub New()
    End Sub
    Public Sub New(args() As String)
        ags = args
    End Sub
    Public ReadOnly Property Args() As String()
        Get
            Return ags
        End Get
    End Property
End Class


''' <summary>
''' Deriving from MarshalByRefObject makes clients receive a proxy, so Strt runs in the server
''' process.
''' </summary>
Friend Class WSsndArg : Inherits MarshalByRefObject : Implements IwsArgs
    Public Sub Strt(args() As String) Implements IwsArgs.Strt
        WSEvntCtrlr.GI.ActvSndArgs(args)
    End Sub
End Class
