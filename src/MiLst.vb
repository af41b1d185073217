' Keeps two deduplicated queues of Wcmd items. The SetBlst overloads add to the buffer list, and
' Move merges the buffer into the main list, empties the buffer and calls MiLstSV. All access to
' both lists locks one private object, and the J-prefixed functions return copies so callers can
' iterate without holding that lock. Msg summarizes both lists and counts MCpy, MMov and MRen
' apart from other actions.
Option Compare Text
Option Strict On
Imports System.Linq
Imports System.Text
Imports System.Xml.Serialization

Public Class MiLst
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Passing False returns at once and leaves both lists Nothing; only True creates them empty.
    ''' </summary>
    Friend Sub New(b As Boolean)
        If Not b Then Exit Sub
        WLst = New List(Of Wcmd)
        BFLst = New List(Of Wcmd)
    End Sub
    <XmlElement("新未処理ファイルリスト")> Public WLst As List(Of Wcmd) 'ファイルリスト
    <XmlElement("新未処理ファイルリストバッファ")> Public BFLst As List(Of Wcmd) 'ファイルリスト便乗用
    Private SLO As New Object
    Public ReadOnly Property Actv As Boolean 'キューがあるかどうかをリターン
        Get
            SyncLock SLO : Return If(WLst.Count <= 0 AndAlso BFLst.Count <= 0, False, True) : End SyncLock
        End Get
    End Property
    Friend Sub SetBlst(f As Faction, c As Tcmd)
        SetBlst(c.op.ID, f, c.t.Pas, c.b.Pas)
    End Sub
    ''' <summary>
    ''' Wcmd receives b before a, so the Tcmd overload passes c.b.Pas ahead of c.t.Pas.
    ''' </summary>
    Friend Sub SetBlst(sid As Integer, fa As Faction, a As String, b As String)
        Call SetBlst(New Wcmd(sid, fa, b, a))
    End Sub
    Friend Sub SetBlst(lst As List(Of Wcmd))
        For Each wc As Wcmd In lst
            Call SetBlst(wc)
        Next
    End Sub
    ''' <summary>
    ''' Adds only when no buffered item is Equals1 to w, so repeated calls keep one copy.
    ''' </summary>
    Friend Sub SetBlst(w As Wcmd)
        SyncLock SLO
            If Serc(BFLst, w) < 0 Then BFLst.Add(w)
        End SyncLock
    End Sub
    Friend Sub SetBlst(p As Phase)
        For Each w As Wcmd In p.wcmds
            Call SetBlst(w)
        Next
    End Sub
    Friend Function MiActv() As Boolean
        SyncLock SLO : Return WLst.Count > 0 : End SyncLock
    End Function
    ''' <summary>
    ''' Copies into an array sized under the lock, so the result is a snapshot; an empty WLst gives
    ''' an empty list.
    ''' </summary>
    Friend Function JMiLst() As List(Of Wcmd)
        Dim lst(-1) As Wcmd
        SyncLock SLO
            Array.Resize(lst, WLst.Count)
            WLst.CopyTo(lst)
        End SyncLock
        Return lst.ToList
    End Function
    ''' <summary>
    ''' True once any buffered item has an action other than MCpy, MMov or MRen; an empty buffer, or
    ''' one holding only those actions, gives False.
    ''' </summary>
    Friend Function NxActv() As Boolean
        SyncLock SLO : For i As Integer = 0 To BFLst.Count - 1
                Dim w As Wcmd = BFLst(i)
                If w.Action <> Faction.MCpy AndAlso w.Action <> Faction.MMov AndAlso w.Action <> Faction.MRen Then Return True
            Next : End SyncLock
        Return False
    End Function
    Friend Function JNxLst() As List(Of Wcmd)
        Dim lst(-1) As Wcmd
        SyncLock SLO
            Array.Resize(lst, BFLst.Count)
            BFLst.CopyTo(lst)
        End SyncLock
        Return lst.ToList
    End Function
    ''' <summary>
    ''' Items already in WLst by Equals1 are skipped, the buffer is emptied either way, and MiLstSV
    ''' runs after the lock is released.
    ''' </summary>
    Friend Sub Move()
        SyncLock SLO
            For Each w As Wcmd In BFLst
                If Serc(WLst, w) < 0 Then WLst.Add(w)
            Next
            BFLst.Clear()
        End SyncLock
        MiLstSV()
    End Sub
    Private Shared Function Serc(ByRef lst As List(Of Wcmd), ByRef o As Wcmd) As Integer
        If lst.Count = 0 Then Return -1
        For i As Integer = 0 To lst.Count - 1 : If lst(i).Equals1(o) Then Return i
        Next : Return -1
    End Function
    Friend Sub Clear()
        SyncLock SLO : WLst.Clear() : End SyncLock
        MiLstSV()
    End Sub
    ''' <summary>
    ''' Needs Equals1 and an equal OPas, which Option Compare Text compares ignoring case; only the
    ''' first match is removed.
    ''' </summary>
    Friend Sub Remove(w As Wcmd)
        If WLst.Count = 0 Then Exit Sub
        SyncLock SLO
            For i As Integer = 0 To WLst.Count - 1
                Dim t As Wcmd = WLst(i)
                If t.Equals1(w) AndAlso t.OPas = w.OPas Then WLst.RemoveAt(i) : Exit Sub
            Next
        End SyncLock
    End Sub
    Friend Sub BRemove(m As Wcmd)
        If BFLst.Count = 0 Then Exit Sub
        SyncLock SLO
            For i As Integer = 0 To BFLst.Count - 1
                Dim t As Wcmd = BFLst(i)
                If t.Equals1(m) Then BFLst.RemoveAt(i) : Exit Sub
            Next
        End SyncLock
    End Sub
    ''' <summary>
    ''' x counts MCpy, MMov and MRen in both lists, and y counts the other actions, whose ToString
    ''' lines follow a header. Example: WLst with two MCpy and one other, BFLst with one MMov, i = 3
    ''' gives x = 3, y = 1, total 4.
    ''' </summary>
    Friend Function Msg(ByVal i As Integer) As String
        Dim x As Integer, y As Integer
        Dim sb As New StringBuilder
        SyncLock SLO
        For Each m In WLst
            If m.Action = Faction.MCpy OrElse m.Action = Faction.MMov OrElse m.Action = Faction.MRen Then
                x += 1
            Else
                sb.AppendLine(m.ToString)
                y += 1
            End If
        Next
        For Each m In BFLst
            If m.Action = Faction.MCpy OrElse m.Action = Faction.MMov OrElse m.Action = Faction.MRen Then
                x += 1
            Else
                sb.AppendLine(m.ToString)
                y += 1
            End If
        Next
        ' Each format string is a custom numeric format where 0 is the digit and the other
        ' characters are literals.
        Return x.ToString("0件") & i.ToString("(内今回追加分：0件)") & y.ToString("処理中追加：0件") & (WLst.Count + BFLst.Count).ToString("　合計：0件") & If(sb.Length > 0, vbCrLf & "－追加された処理－" & vbCrLf & sb.ToString, "")
        End SyncLock
    End Function
End Class
