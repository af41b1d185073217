Option Compare Text
Option Explicit On
Option Infer Off
Imports System.IO

''' <summary>
''' Marks a folder as held by one user by writing a hidden binary file named by Fn inside it,
''' holding the folder path and then the user name. ACTV and ACTVm read that file back through binLD
''' and sort the folder into a BFStat value; ACTVm also builds a message for the user. SetFriend and
''' SetFriendc write the marker through binSV, and RmvFriend deletes it only when the stored user is
''' MyUsr. A path that is an existing file, rather than a folder, counts as active or as success
''' without any marker. Option Compare Text makes every user-name comparison case-insensitive.
''' </summary>
Friend Class BTFrend

#Region "Varient"

    Private Const Fn As String = "BackTrunkFriend.ky"
    ''' <summary>
    ''' Name written into each marker and compared with the stored one; it is fixed for the life of
    ''' the instance.
    ''' </summary>
    Private ReadOnly MyUsr As String

#End Region
#Region "Initialize"

    Public Sub New(ByVal musr As String)
        MyUsr = musr
    End Sub

#End Region
#Region "Share File"

    ''' <summary>
    ''' The stored user is checked first: another user gives UnMach_Usr whether or not the path
    ''' matches. For example, a marker written for D:\A by user x and read at D:\B by x gives
    ''' UnMach_Root.
    ''' </summary>
    Default Public ReadOnly Property ACTV(ByVal ps As String) As BFStat
        Get
            If LSIO.Fexst(Cmb(ps, Fn)) Then
                Dim kp As KeyValuePair(Of String, String) = binLD(Cmb(ps, Fn))
                If Match(kp.Key, ps) Then
                    If kp.Value = MyUsr Then Return BFStat.Actv Else Return BFStat.UnMach_Usr
                Else
                    If kp.Value = MyUsr Then Return BFStat.UnMach_Root Else Return BFStat.UnMach_Usr
                End If
            ElseIf LSIO.Fexst(ps) Then
                Return BFStat.Actv
            Else
                Return BFStat.Non
            End If
        End Get
    End Property
    ''' <summary>
    ''' Makes the same decision as ACTV but also fills m with an explanation; m is left unchanged
    ''' when the result is Actv.
    ''' </summary>
    Public Function ACTVm(ByVal root As String, ByRef m As String) As BFStat
        If LSIO.Fexst(Cmb(root, Fn)) Then
            Dim kp As KeyValuePair(Of String, String) = binLD(Cmb(root, Fn))
            If Match(kp.Key, root) Then
                If kp.Value = MyUsr Then
                    Return BFStat.Actv
                Else
                    m = "別の利用者が使用しています。( " & kp.Value & " != " & MyUsr & " )" & vbNewLine & kp.Key & " は「" & kp.Value & "」さんによって専有利用されています。" & vbNewLine & "共有する場合は " & Cmb(root, Fn) & " を削除し、設定で「認証更新」を実施します。" & vbNewLine & "(利用者全員の設定で「認証実施」をOFFにする必要があります)"
                    Return BFStat.UnMach_Usr
                End If
            Else
                If kp.Value = MyUsr Then
                    m = "ルート名が変更されています。( " & kp.Key & " != " & root & " ) " & vbNewLine & "設定画面で「認証更新」を実施してください。"
                    Return BFStat.UnMach_Root
                Else
                    m = "ユーザー情報及びルートが不一致です。( " & kp.Value & " != " & MyUsr & " ) (" & kp.Key & " != " & root & " )" & vbNewLine & kp.Key & " は、ユーザーアカウント「" & kp.Value & "」によって利用されています。" & vbNewLine & "利用する場合は、「BackTrunkFriend.ky」を削除し、設定で「認証更新」が必要です。"
                    Return BFStat.UnMach_Usr
                End If
            End If
        Else
            ' With no marker, an existing file path counts as Actv; anything else is Non.
            If LSIO.Fexst(root) Then Return BFStat.Actv Else m = "認証が存在しません。" & vbNewLine & "設定画面で「認証更新」を実施してください。" : Return BFStat.Non
        End If
    End Function
    Friend Function RmvFriend(ByVal ps As String) As Boolean
        ' Returns True when there is nothing to remove: the path is a file, the folder is missing,
        ' or (next lines) no marker exists.
        If LSIO.Fexst(ps) Then Return True Else If Not LSIO.Dexst(ps) Then Return True
        Dim fpsb As String = Cmb(ps, Fn)
        If Not LSIO.Fexst(fpsb) Then Return True
        Try
            ' Refuses to delete a marker that belongs to another user; a failed read also returns
            ' False.
            If binLD(fpsb).Value <> MyUsr Then Return False
        Catch ex As Exception : Return False
        End Try
        Return LSIO.DelF(fpsb)
    End Function
    ''' <summary>
    ''' Unlike SetFriend, a missing folder returns True, and another user's marker is never
    ''' overwritten. A marker of this user that still matches the path is kept as is; one with a
    ''' different stored path is rewritten.
    ''' </summary>
    Friend Function SetFriendc(ByVal ps As String) As Boolean
        If LSIO.Fexst(ps) Then Return True Else If Not LSIO.Dexst(ps) Then Return True
        Dim fpsb As String = Cmb(ps, Fn)
        If LSIO.Fexst(fpsb) Then
            Try
                Dim kp As KeyValuePair(Of String, String) = binLD(fpsb)
                If kp.Value <> MyUsr Then Return False
                If Match(kp.Key, ps) Then Return True
            Catch ex As Exception : Return False
            End Try
        End If
        Return binSV(ps)
    End Function
    ''' <summary>
    ''' A missing folder fails here, and any state other than Actv, including another user's marker,
    ''' is overwritten by binSV.
    ''' </summary>
    Friend Function SetFriend(ByVal ps As String) As Boolean
        If LSIO.Fexst(ps) Then Return True Else If Not LSIO.Dexst(ps) Then Return False
        If ACTV(ps) = BFStat.Actv Then Return True Else Return binSV(ps)
    End Function
    Private Function binSV(ByVal ps As String) As Boolean
        Try
            Dim fpsb As String = Cmb(ps, Fn)
            ' The Hidden attribute is cleared first because File.Open with FileMode.Create throws
            ' on an existing hidden file.
            If LSIO.Fexst(fpsb) Then LSIO.SetAt(fpsb, FileAttributes.Normal)
            Using fs As System.IO.Stream = File.Open(NativeMethods.NPs(fpsb), FileMode.Create)
                Using bw As New BinaryWriter(fs)
                    ' Path first, then user: binLD reads them back in this order as Key and Value.
                    bw.Write(ps)
                    bw.Write(MyUsr)
                    LSIO.SetAt(fpsb, FileAttributes.Hidden)
                End Using
            End Using
            Dim lg As New LogItm("Friend.ky 作成", "認証ファイルの作成に成功しました。", fpsb, "", "")
            lg.Status = Jstatus.Info
            LogADD(lg)
            Return True
        Catch ex As Exception
            ELgADD(New LogItm(ex, "Friend 作成", ps & " のFriend.ky 作成に失敗しました。" & vbNewLine & ps & " を利用する為のアクセス権が存在するかご確認ください。" & vbNewLine & "ドライブを指定した場合、通常直下にはアクセス権がありません。" & vbNewLine & "その場合はフォルダを作成してご指定ください。", ps, ""))
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the path stored in the marker of folder ps.
    ''' </summary>
    Friend Shared Function ReadFriend(ByVal ps As String) As String
        Return binLD(Cmb(ps, Fn)).Key
    End Function
    ''' <summary>
    ''' Returns only the first path/user pair. An empty file, or an error (which is logged, not
    ''' thrown), yields the default pair whose Key and Value are Nothing.
    ''' </summary>
    Private Shared Function binLD(ByVal ps As String) As KeyValuePair(Of String, String)
        Try
            Using fs As System.IO.Stream = File.Open(NativeMethods.NPs(ps), FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using br As New BinaryReader(fs)
                    While br.PeekChar <> -1
                        Return New KeyValuePair(Of String, String)(br.ReadString, br.ReadString)
                    End While
                End Using
            End Using
        Catch ex As Exception
            ELgADD(New LogItm(ex, "Friend 読み込み", "BackTrunkFriend.ky の読み込みに失敗しました。", ps))
        End Try
    End Function

#End Region

End Class
