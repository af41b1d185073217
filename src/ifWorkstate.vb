''' <summary>
''' Callback signatures taking either a Wcmd list or two strings, and an interface started with
''' string arguments.
''' </summary>
Friend Delegate Sub CHndlr(ByVal lst As List(Of Wcmd))

Friend Delegate Sub WHndlr(ByVal t As String, ByVal m As String)

Friend Interface IwsArgs
    Sub Strt(ByVal args() As String)

End Interface
