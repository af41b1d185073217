Option Compare Text

Imports System.IO

''' <summary>
''' ごみ箱の削除情報（Vista 以降の $I ファイル）を読み、$R 名で引く。
''' $I の形式：0 版数(Int64: 1 または 2)、8 元サイズ(Int64)、16 削除日時(FILETIME Int64)、
''' 版1 = 24 から 520 バイト(260 文字)の UTF-16 パス（NUL 終端）、
''' 版2 = 24 に文字数(Int32、NUL を含む)、28 からその文字数の UTF-16 パス。
''' $Ixxxxxx.ext と $Rxxxxxx.ext は "$I"/"$R" の後ろが同じなので、その部分をキーにする。
''' </summary>
Friend Class TRSearch
    Implements IDisposable

    Private dic As New Dictionary(Of String, TRDicItem)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>全固定ドライブの $Recycle.Bin\sid を読む</summary>
    Friend Sub Load(ByVal sid As String)
        For Each d As DriveInfo In DriveInfo.GetDrives()
            If d.DriveType = DriveType.Fixed Then Load(d.RootDirectory.FullName, sid)
        Next
    End Sub
    ''' <summary>root のごみ箱（root\$Recycle.Bin\sid）にある $I ファイルを読む</summary>
    Friend Sub Load(ByVal root As String, ByVal sid As String)
        Dim rb As String = Cmb(root, "$Recycle.Bin", sid)
        If Not Dexst(rb) Then Exit Sub
        For Each f As String In GetFiles(rb, "$I*")
            Add(f)
        Next
    End Sub
    ''' <summary>$I ファイル1件を登録。読めない・形式が違う場合 False</summary>
    Friend Function Add(ByVal ps As String) As Boolean
        Try
            Using br As New BinaryReader(File.Open(ps, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                Dim v As Long = br.ReadInt64()
                br.ReadInt64()
                Dim dd As Long = br.ReadInt64()
                Dim c As Integer
                Select Case v
                    Case 1 : c = 260
                    Case 2 : c = br.ReadInt32()
                    Case Else : Return False
                End Select
                Dim t As String = System.Text.Encoding.Unicode.GetString(br.ReadBytes(c * 2))
                Dim z As Integer = t.IndexOf(ChrW(0))
                If z >= 0 Then t = t.Substring(0, z)
                If t = "" Then Return False
                dic(Mid(nm(ps), 3)) = New TRDicItem With {.ps = t, .dd = dd}
            End Using
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>$R（または $I）の名前から削除情報を返す。無い場合 Nothing</summary>
    Default Friend ReadOnly Property Item(ByVal n As String) As TRDicItem
        Get
            Dim ti As TRDicItem = Nothing
            dic.TryGetValue(Mid(n, 3), ti)
            Return ti
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        dic.Clear()
    End Sub
End Class

''' <summary>削除情報　ps = 元のパス、dd = 削除日時(FILETIME)</summary>
Friend Class TRDicItem
    Friend ps As String
    Friend dd As Long
End Class
