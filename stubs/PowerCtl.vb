' Stand-in for the operating system's power actions (sleep, shutdown, restart, logoff) that the
' program asks for after a backup. They belong to the host, so here each request is only recorded
' (Asked, and a line on the console); this machine is never touched.
Friend NotInheritable Class PowerCtl
    Private Sub New()
    End Sub
    Friend Shared ReadOnly Asked As New List(Of String)
    Friend Shared Sub Rec(ByVal a As String)
        SyncLock Asked : Asked.Add(a) : End SyncLock
        Console.WriteLine("PowerCtl: " & a)
    End Sub
    Friend Shared Sub Sleep()
        Rec("sleep")
    End Sub
    Friend Shared Sub Shutdown()
        Rec("shutdown")
    End Sub
    Friend Shared Sub Reboot()
        Rec("reboot")
    End Sub
    Friend Shared Sub Logoff()
        Rec("logoff")
    End Sub
End Class
