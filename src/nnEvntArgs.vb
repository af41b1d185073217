' Event data holding a title and a message, both set only through the constructor and exposed
' read-only as NTitle and NMsg.
Option Compare Text

Friend Class nnEvntArgs
    Inherits EventArgs

    Private nt As String
    Private msg As String

    Public Sub New(ByVal t As String, ByVal m As String)
        nt = t
        msg = m
    End Sub

    Public ReadOnly Property NTitle As String
        Get
            Return nt
        End Get
    End Property

    Public ReadOnly Property NMsg As String
        Get
            Return msg
        End Get
    End Property

End Class
