' Decides which backup entries are excluded. It combines the destination's Oxlst prefixes,
' thumbs.db, the hidden-attribute option, SF's checks and the wildcard patterns collected into ax.
' Ex and ExM re-evaluate a relative path and record each exclusion in xls. ExItem and later
' lookups consult that cache, and Fchk adds entries missing from the source. Full paths hit by the
' hidden or add-on rules gather in rax, which EndAXLst turns into Wcmd entries.
Option Compare Text

Imports System.IO

Friend Class Wex

    ''' <summary>
    ''' Relative paths found excluded during this run; ExItem matches against it, and Ex, ExM and
    ''' Fchk update it.
    ''' </summary>
    Private xls As New List(Of String)
    Public Property SF As SFinfo
    Private ah As Boolean
    ''' <summary>
    ''' Wildcard patterns are tested with Like against full paths; Option Compare Text makes the
    ''' match case-insensitive.
    ''' </summary>
    Private ax As New List(Of String)
    ''' <summary>
    ''' Full paths matched by the add-on exclusion or hidden rules, which EndAXLst emits later.
    ''' </summary>
    Private rax As New List(Of String)
    Private SLO As New Object()

    Public Sub New(ByRef s As SFinfo, ByVal a As AppCnf)
        SF = s
        ah = a.AH
        If Contain(s.Btp.Pas, LPas) Then ax.Add(LPas & "\*")
        ' The setting is split on "|", so "*.tmp|*\cache\*" adds two patterns.
        If Not IsNull(Ac.Aex) Then ax.AddRange(Split(a.Aex, "|", , CompareMethod.Text))
        If s.AexFltrs.Count > 0 Then ax.AddRange(s.AexFltrs)

    End Sub

    ''' <summary>ファイルシステムエントリがバックアップ側に存在するかを確認。</summary>
    ''' <param name="ps">保存先のエントリ相対パス</param>
    ''' <returns>承認する場合true</returns>
    Default Public ReadOnly Property ExItem(ByVal ps As String) As Boolean
        Get
            ' Prefix checks on the relative path come first, then the cached xls entries, then the
            ' full-path tests. An ax match caches ps in xls so the next lookup stops earlier.
            SyncLock SLO
                For Each i In SF.Btp.Oxlst
                    If ps.StartsWith(i) Then Return True
                Next
                For Each i In xls
                    If ContainW(i, ps) Then Return True
                Next

                Dim t As String = Cmb(SF.Btp.Pas, ps)
                If t Like "*\thumbs.db" Then Return True
                For Each i In ax
                    If t Like i Then
                        xls.Add(ps)
                        Return True
                    End If
                Next
            End SyncLock
            Return False

        End Get
    End Property
    ''' <summary>WEX/Hidden, オプションの判定</summary>
    ''' <param name="ps"></param>
    ''' <param name="gb">生成時優先適用であればtrueを返す</param>
    ''' <returns></returns>
    Public Function Ex(ByVal ps As String, ByRef gb As Boolean) As Boolean
        SyncLock SLO
            For Each i In SF.Btp.Oxlst
                If ps.StartsWith(i) Then Return True
            Next
            ' Any earlier verdict for ps is dropped; it is added back only if one of the checks
            ' below excludes it again.
            xls.Remove(ps)

            Dim t As String = Cmb(SF.Btp.Pas, ps)
            If t Like "*\thumbs.db" Then Return True

            Dim a As System.IO.FileAttributes = LSIO.GetAt(t)
            ' gb is True for a non-negative attribute value that includes Directory.
            gb = (a >= 0 AndAlso (a And FileAttributes.Directory) = FileAttributes.Directory)

            If SF.WEXChk(t, a) Then
                xls.Add(ps)
                Return True
            End If

            ' Hidden entries are excluded only when the AH option is on, and their full path also
            ' goes to rax.
            If ah AndAlso (a And FileAttributes.Hidden) = FileAttributes.Hidden Then
                raxAdd(t)
                xls.Add(ps)
                Return True
            End If

            If raxt(t) Then
                xls.Add(ps)
                Return True
            End If

        End SyncLock
        Return False
    End Function

    ''' <summary>WEX/Hidden, オプション,rax の判定</summary>
    ''' <param name="ps"></param>
    ''' <param name="gb">生成時優先適用であればtrueを返す</param>
    ''' <returns></returns>
    Public Function ExM(ByVal ps As String, ByRef gb As Boolean) As Boolean
        SyncLock SLO
            For Each i In SF.Btp.Oxlst
                If ps.StartsWith(i) Then Return True
            Next
            xls.Remove(ps)

            Dim t As String = Cmb(SF.Btp.Pas, ps)
            If t Like "*\thumbs.db" Then Return True

            Dim a As System.IO.FileAttributes = LSIO.GetAt(t)
            gb = (a >= 0 AndAlso (a And FileAttributes.Directory) = FileAttributes.Directory)

            If SF.WEXChk(t, a) Then
                xls.Add(ps)
                Return True
            End If

            If ah AndAlso (a And FileAttributes.Hidden) = FileAttributes.Hidden Then
                raxAdd(t)
                xls.Add(ps)
                Return True
            End If

            ' Unlike Ex, a directory that passed the checks above is put in rax and returns False
            ' without the raxt test.
            If gb Then raxAdd(t) : Exit Function

            If raxt(t) Then
                xls.Add(ps)
                Return True
            End If
        End SyncLock

        Return False
    End Function

    ''' <summary>存在確認
    ''' ソースから消されたエントリをバックアップから削除の記録
    ''' </summary>
    ''' <param name="fps"></param>
    ''' <returns></returns>
    Public Function Fchk(ByVal fps As String, ByVal fa As NativeMethods.WIN32_FIND_DATA) As Boolean
        ' SF.FChk runs outside the lock; only the xls update is serialized.
        Dim ex As Boolean = SF.FChk(fps, fa)
        SyncLock SLO
            ' An entry missing from the source is recorded in xls, so ExItem later reports it as
            ' excluded.
            If Not ex Then xls.Add(CD(fps, SF.Btp.Pas, Nothing))
        End SyncLock
        Return ex
    End Function

    Private Function raxt(ByVal p As String) As Boolean
        If AXChk(p) Then raxAdd(p) : Return True
        Return False
    End Function

    Private Function AXChk(ByVal p As String) As Boolean
        If SF.AXChk(p) Then Return True
        For Each I In ax
            If (p Like I) Then Return True
        Next
        Return False
    End Function

    Friend Function EndAXLst() As List(Of Wcmd)
        Dim l As New List(Of Wcmd)
        ' One AX command is made per rax path, in the order the paths were first added.
        For Each p In rax
            l.Add(New Wcmd(SF.ID, Faction.AX, p, ""))
        Next
        Return l
    End Function

    Friend Sub raxAdd(ByVal p As String)
        If Not rax.Contains(p) Then rax.Add(p)
    End Sub
    Public Overrides Function ToString() As String
        Dim s As New System.Text.StringBuilder
        s.AppendLine(SF.ToString)
        For Each I In xls
            s.AppendLine(I)
        Next
        Return s.ToString
    End Function

End Class
