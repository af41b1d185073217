' Defines the change record passed from watchers through the queues. Wcmd holds the watcher Sid,
' the action, the path, the old path and a folder flag. WTcmd adds a retry counter for changes
' parked on locked files, and BMsg pairs a native file action with a path. Under Option Compare
' Text, equality compares paths case-insensitively and ignores Dir.
Option Compare Text

''' <summary>
''' XmlInclude lets the serializer write WTcmd objects stored in Wcmd-typed members.
''' </summary>
<Xml.Serialization.XmlInclude(GetType(WTcmd))>
Public Class Wcmd
    Implements IEquatable(Of Wcmd), IEquatable(Of WTcmd)
    Private id As Integer, fa As Faction, ps, ops As String

    Public Sub New()

    End Sub

    Sub New(ByVal si As Integer, ByVal actn As Faction, ByVal pas As String, ByVal old As String)
        id = si
        fa = actn
        ps = pas
        ops = old
    End Sub

    Property Sid() As Integer
        Get
            Return id
        End Get
        Set(ByVal value As Integer)
            id = value
        End Set
    End Property

    Property Action() As Faction
        Get
            Return fa
        End Get
        Set(ByVal value As Faction)
            fa = value
        End Set
    End Property

    Property Pas() As String
        Get
            Return ps
        End Get
        Set(ByVal value As String)
            ps = value
        End Set
    End Property
    Property OPas() As String
        Get
            Return ops
        End Get
        Set(ByVal value As String)
            ops = value
        End Set
    End Property
    Private _Dir As Boolean
    Public Property Dir() As Boolean
        Get
            Return _Dir
        End Get
        Set(ByVal value As Boolean)
            _Dir = value
        End Set
    End Property
    Public Overrides Function ToString() As String
        ' For example, old path a and path b give "<action> a → b"; without an old path, only the
        ' path follows the action.
        Return fa.ToStrEx() & " " & ops & If(ps <> "" AndAlso ops <> "", " → ", "") & ps
    End Function

    ''' <summary>
    ''' Implementing IEquatable(Of Wcmd) makes List and Queue Contains use this method. The WTcmd
    ''' overload applies the same test.
    ''' </summary>
    Friend Overloads Function Equals1(ByVal o As Wcmd) As Boolean Implements IEquatable(Of Wcmd).Equals
        If o Is Nothing Then Return False
        If id <> o.id Then Return False
        If ps <> o.ps Then Return False
        If ops <> o.ops Then Return False
        If fa <> o.fa Then Return False
        Return True
    End Function

    Friend Overloads Function Equals2(ByVal o As WTcmd) As Boolean Implements IEquatable(Of WTcmd).Equals
        If o Is Nothing Then Return False
        If id <> o.id Then Return False
        If ps <> o.ps Then Return False
        If ops <> o.ops Then Return False
        If fa <> o.fa Then Return False
        Return True
    End Function
End Class

Public Class WTcmd
    Inherits Wcmd
    Private i As Integer, wlp As Boolean
    Sub New()

    End Sub
    Friend Sub New(ByVal w As Wcmd, ByVal wloop As Boolean)
        ' Only Sid, Action, Pas and OPas are copied, so Dir keeps its default False and the
        ' counter starts at 0.
        MyBase.New(w.Sid, w.Action, w.Pas, w.OPas)
        wlp = wloop
    End Sub

    Property LoopCount() As Integer
        Get
            Return i
        End Get
        Set(ByVal value As Integer)
            i = value
        End Set
    End Property
    Property WLoop() As Boolean
        Get
            Return wlp
        End Get
        Set(ByVal value As Boolean)
            wlp = value
        End Set
    End Property
    ''' <summary>
    ''' Each read counts one check. Reads 1 to 99 return False, and the 100th and later return True
    ''' unless WLoop is set, in which case it never ends.
    ''' </summary>
    ReadOnly Property loopEnd() As Boolean
        Get
            i += 1
            If wlp OrElse i < 100 Then Return False
            Return True
        End Get
    End Property
    Public Overrides Function ToString() As String
        ' For example, "(3:False) " followed by the base text.
        Return "(" & i & ":" & wlp & ") " & MyBase.ToString
    End Function
End Class

Friend Class BMsg
    Private fa As NativeMethods.FileAction, ps As String
    Public Sub New(ByVal a As NativeMethods.FileAction, ByVal p As String)
        fa = a
        ps = p
    End Sub
    ReadOnly Property FileAction() As NativeMethods.FileAction
        Get
            Return fa
        End Get
    End Property
    ReadOnly Property Pas() As String
        Get
            Return ps
        End Get
    End Property
End Class
