' Keeps the program's settings as an XML-serializable object that owns a list of copy-target
' definitions (SFinfo), each numbered from the SCID counter. Entries enter the list through
' ALstSync, which updates an entry with the same ID in place or appends the incoming one with a
' new ID. After loading, ALstCnv gives new IDs to entries still at 0. SFinfo decides from its
' path, filter, exclusion lists and attribute flags whether a path belongs to it, and AFChk asks
' each entry in list order. Option Compare Text makes the = and Like string tests in this file
' case-insensitive.
Option Compare Text
Option Explicit On
Option Strict On

''' <summary>
''' 設定クラス
''' </summary>
Public Class SaokCnf

    ''' <summary>タイトル(未使用)</summary>
    <Xml.Serialization.XmlElement("タイトル")>
    Public Property Title As String = "BackTrunk"
    ''' <summary>自動開始</summary>
    <Xml.Serialization.XmlElement("自動開始")>
    Public Property auto As Boolean = True
    ''' <summary>自動検知</summary>
    <Xml.Serialization.XmlElement("自動検知")>
    Public Property MB As Boolean = True
    ''' <summary>前回作業日時(未使用)</summary>
    <Xml.Serialization.XmlElement("前回作業日時")>
    Public Property LUDate As DateTime
    ''' <summary>設定連番カウント</summary>
    <Xml.Serialization.XmlElement("設定連番カウント")>
    Public Property SCID As Integer
    ''' <summary>保存先パス情報</summary>
    <Xml.Serialization.XmlElement("保存先情報")>
    Public Property Btp As New BTPath
    ''' <summary>作業用ディレクトリ</summary>
    <Xml.Serialization.XmlElement("作業領域")>
    Public Property Tmp As New BTPath(My.Computer.FileSystem.SpecialDirectories.Temp)
    ''' <summary>空フォルダコピー(false:不可)</summary>
    <Xml.Serialization.XmlElement("空フォルダコピー")>
    Public Property EFCopy As Boolean = True
    ''' <summary>DD用削除分保存日数</summary>
    <Xml.Serialization.XmlElement("DD用削除分保存日数")>
    Public Property DDE As Integer = 40
    ''' <summary>DD用世代管理数</summary>
    <Xml.Serialization.XmlElement("DD用世代管理数")>
    Public Property DSKc As Integer
    ''' <summary>DD用世代管理後ゴミ箱移動</summary>
    <Xml.Serialization.XmlElement("DD用世代管理後ゴミ箱移動")>
    Public Property DSKtr As Boolean
    ''' <summary>コピー設定定義クラスリスト</summary>
    <Xml.Serialization.XmlElement("対象リスト")>
    Public Property ALst As New List(Of SFinfo)

    ''' <summary>
    ''' Returns the ID of the first entry whose FChk accepts the path. When entries overlap, the
    ''' earlier one in ALst wins, and -1 means no entry claims the path.
    ''' </summary>
    Public Function AFChk(ByVal ps As String) As Integer
        For Each sf In _ALst
            If sf.FChk(ps) Then Return sf.ID
        Next
        Return -1
    End Function
    ''' <summary>連番カウント</summary>
    Private Function NewID() As Integer
        ' SCID is serialized with the settings and NewID only ever increments it, so numbering
        ' continues across a save and reload instead of restarting.
        _SCID += 1
        Return _SCID
    End Function
    ''' <summary>コピーリストに追加</summary>
    ''' <param name="sf">ソースファイル情報</param>
    Private Function ALstAdd(ByVal sf As SFinfo) As Integer
        ' Any ID the caller set is overwritten, so an appended entry always receives a fresh
        ' number.
        sf.ID = NewID()
        _ALst.Add(sf)
        Return sf.ID
    End Function
    ''' <summary>コピーリストに追加</summary>
    Friend Function ALstSync(ByVal sf As SFinfo) As Integer
        ' Matching is by ID alone, through Mach. The existing object stays in the list and takes
        ' the incoming values through Sync, so references already held to it see the change. An ID
        ' with no match is appended under a new ID.
        For Each i In _ALst
            If i.Mach(sf) Then
                i.Sync(sf)
                Return i.ID
            End If
        Next
        Return ALstAdd(sf)
    End Function
    ''' <summary>コピーリスト変換</summary>
    ''' <returns>書き換え有ならtrue</returns>
    Friend Function ALstCnv() As Boolean
        ' Normalizes loaded entries. For example, IDs 0, 0, 5 with SCID at 5 become 6, 7, 5 and
        ' the result is True, which tells the caller the settings changed and may need saving.
        Dim flg As Boolean
        For i = 0 To _ALst.Count - 1
            ' Under Like, "*.*" needs a literal dot in the name, so "*" is used to also match
            ' names without an extension.
            If _ALst(i).Filtr = "*.*" Then _ALst(i).Filtr = "*"
            If _ALst(i).ID = 0 Then
                _ALst(i).ID = NewID()
                flg = True
            End If
        Next
        Return flg
    End Function

    Friend Function ALstID() As List(Of Integer)
        Dim tlst As New List(Of Integer)
        Dim t As SFinfo
        For Each t In _ALst
            tlst.Add(t.ID)
        Next
        Return tlst
    End Function

    Friend Function ALstDel(ByVal lst As List(Of Integer)) As Boolean
        ' Each requested ID removes at most its first matching entry, and IDs not found are
        ' ignored. Exit For is required because the For bound was fixed when the loop started, and
        ' after RemoveAt shifts later items, continuing would index past the end. The result is
        ' True in every case.
        For Each id In lst
            For i = 0 To _ALst.Count - 1
                If _ALst(i).ID = id Then
                    _ALst.RemoveAt(i)
                    Exit For
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Linear search by ID. On failure rsf is set to Nothing, so callers must test the result
    ''' before using rsf.
    ''' </summary>
    Friend Function GetSF(ByVal id As Integer, ByRef rsf As SFinfo) As Boolean
        For i = 0 To _ALst.Count - 1
            If id = _ALst(i).ID Then
                rsf = _ALst(i)
                Return True
            End If
        Next
        rsf = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Titles are compared case-insensitively because of Option Compare Text. If titles repeat, the
    ''' first entry wins.
    ''' </summary>
    Friend Function GetSFt(ByVal title As String, ByRef rsf As SFinfo) As Boolean
        For i = 0 To _ALst.Count - 1
            If _ALst(i).Title = title Then
                rsf = _ALst(i)
                Return True
            End If
        Next
        rsf = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Maps a path from the backup area back to a path under an entry's own Btp. After both
    ''' prefixes are passed through CD, p must read "title\folder\rest". For example, p =
    ''' "Docs\バックアップ(BT)\a\b.txt" gives tit "Docs". Then flg becomes 5, f becomes 15 and fnm is the
    ''' 10-character folder name, so tps = Cmb(sf.Btp.Pas, "a\b.txt"). It returns False when no
    ''' title matches, a segment is missing or the folder name is not one of the three cases.
    ''' </summary>
    Public Function GetTps(ByVal bps As String, ByRef tps As String) As Boolean
        tps = Nothing
        Dim flg As Integer
        Dim BFAth As Boolean

        Dim p As String = CD(Cut_bf(bps), Btp.Pas, Nothing)
        If p.StartsWith("\") Then p = p.Substring(1)
        flg = p.IndexOf("\")
        If flg < 0 Then Return False
        Dim tit As String = p.Substring(0, flg)

        For Each sf In ALst
            If sf.Title = tit Then
                ' flg now points just past the first backslash, which is where the folder segment
                ' starts.
                flg += 1
                Dim f As Integer = p.IndexOf("\", flg)
                If f < 0 Then Return False
                Dim fnm As String = p.Substring(flg, f - flg)
                f += 1
                Select Case fnm
                    Case "バックアップ(BT)"
                        tps = Cmb(sf.Btp.Pas, p.Substring(f))
                        BFAth = True
                    Case "削除データ(BT)"
                        ' For deleted data, one further segment after the folder name is skipped.
                        ' The tail taken from f keeps its leading backslash.
                        f = p.IndexOf("\", f)
                        If f < 0 Then Return False
                        tps = Cmb(sf.Btp.Pas, p.Substring(f))
                        BFAth = True
                    Case "世代管理(BT)"
                        p = Cmb(dr(dr(p)), nm(p))
                        tps = Cmb(sf.Btp.Pas, p.Substring(f))
                        BFAth = True
                    Case Else
                        Return False
                End Select
                Exit For
            End If
        Next
        Return BFAth
    End Function

    Private Function Cut_bf(ByVal ps As String) As String
        ' GetTps strips its own prefix afterwards. When the "$LSBT_Buf" marker appears, its
        ' "\$LSBT_Buf" segment is also passed through CD with Nothing.
        ps = CD(ps, Tmp.Pas, Btp.Pas)
        If ps.Contains("$LSBT_Buf") Then
            Return CD(ps, "\$LSBT_Buf", Nothing)
        End If
        Return ps
    End Function

    Friend Function GetTitle(ByVal id As Integer) As String
        ' ID 0 is reserved for drag-and-drop work and is never looked up in the list. An unknown
        ' ID yields "設定なし", so callers always get a displayable string rather than Nothing.
        If id = 0 Then Return "ドラッグ＆ドロップ"
        For Each sf In _ALst
            If id = sf.ID Then Return sf.Title
        Next
        Return "設定なし"
    End Function

    Friend Function Getroot(ByVal id As Integer) As String
        If id = 0 Then Return "ドラッグ＆ドロップ"
        For Each sf In _ALst
            If id = sf.ID Then Return sf.Btp.Root
        Next
        Return "設定なし"
    End Function

    Public Function SV() As Boolean
        ' SetFree is called on the settings' Btp when its ACTV is 0, before the object is written.
        If _Btp.ACTV = 0 Then _Btp.SetFree()
        ' Any exception from the XML write is logged through ELgADD with the file name and turned
        ' into False, so callers see a failure only through the return value.
        Try
            xsave(Me, GetType(SaokCnf), Scfil)
            Return True
        Catch ex As Exception
            Dim eli As New LogItm(ex, "設定ファイルの保存", "設定ファイル[ " & Scfil & " ] の保存に失敗しました。", "", "")
            ELgADD(eli)
            Return False
        End Try
    End Function

End Class

''' <summary>
''' コピー設定定義クラス
''' </summary>
Public Class SFinfo
    Implements ICloneable

    ''' <summary>設定連番ID</summary>
    <Xml.Serialization.XmlElement("ID")>
    Public Property ID As Integer
    ''' <summary>タイトル</summary>
    <Xml.Serialization.XmlElement("タイトル")>
    Public Property Title As String
    ''' <summary>パス情報</summary>
    <Xml.Serialization.XmlElement("パス情報")>
    Public Property Btp As BTPath
    ''' <summary>前回作業日時(未使用)</summary>
    <Xml.Serialization.XmlElement("前回作業日時")>
    Public Property LUDate As DateTime
    ''' <summary>概算ファイル数</summary>
    <Xml.Serialization.XmlElement("概算ファイル数")>
    Public Property Cnt As Integer
    ''' <summary>ディレクトリか</summary>
    <Xml.Serialization.XmlElement("ディレクトリ")>
    Public Property Dir As Boolean
    ''' <summary>ファイルフィルタ</summary>
    <Xml.Serialization.XmlElement("フィルタ")>
    Public Property Filtr As String
    ''' <summary>サブフォルダ</summary>
    <Xml.Serialization.XmlElement("サブフォルダ")>
    Public Property SubF As Boolean
    ''' <summary>システムファイル</summary>
    <Xml.Serialization.XmlElement("システムファイル")>
    Public Property SysF As Boolean
    ''' <summary>隠し属性</summary>
    <Xml.Serialization.XmlElement("隠し属性")>
    Public Property HidF As Boolean = True
    ''' <summary>世代管理数</summary>
    <Xml.Serialization.XmlElement("世代管理数")>
    Public Property SK As Integer
    ''' <summary>世代管理後ゴミ箱移動</summary>
    <Xml.Serialization.XmlElement("世代管理後ゴミ箱移動")>
    Public Property SKTrsh As Boolean
    ''' <summary>削除分保存日数</summary>
    <Xml.Serialization.XmlElement("削除分保存日数")>
    Public Property DE As Integer = 40
    ''' <summary>対象外フィルタリスト</summary>
    <Xml.Serialization.XmlElement("対象外フィルタ")>
    Public Property exFltrs As New List(Of String)
    ''' <summary>自動対象外フィルタリスト</summary>
    <Xml.Serialization.XmlElement("自動対象外フィルタ")>
    Public Property AexFltrs As New List(Of String)
    ''' <summary>対象外リスト</summary>
    <Xml.Serialization.XmlElement("対象外リスト")>
    Public Property Exlst As New List(Of BTFobj)

    ''' <summary>
    ''' XmlSerializer needs a parameterless constructor. This one also keeps Btp from being Nothing
    ''' before deserialization fills it in.
    ''' </summary>
    Public Sub New()
        Btp = New BTPath
    End Sub

    ''' <summary>ソースファイルで初期化</summary>
    ''' <param name="ps">ソースファイルパス</param>
    Public Sub New(ByVal ps As String)
        _Btp = New BTPath(ps)
        ' When At is negative, a trailing backslash decides whether the path is a directory
        ' instead of the attribute bits. Directory entries start with filter "*" and subfolders
        ' on, while file entries leave Filtr unset.
        If _Btp.At < 0 Then
            _Dir = ps.EndsWith("\")
        Else
            _Dir = (_Btp.At And IO.FileAttributes.Directory) = IO.FileAttributes.Directory
        End If

        If _Dir Then
            _Filtr = "*"
            _SubF = True
        End If
        TitleSet()
    End Sub

    ''' <summary>タイトル設定</summary>
    Private Sub TitleSet()
        ' Known shell folders get fixed names. A root gets a name built from its drive letter or
        ' network path, other folders use nm and files use nmo. For example, a readable local root
        ' "D:\" becomes "D_" followed by the name GetDrvNm returns.
        With _Btp
            If _Dir Then
                If Match(.Pas, Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)) Then
                    _Title = "デスクトップ"
                ElseIf Match(.Pas, Environment.GetFolderPath(Environment.SpecialFolder.Personal)) Then
                    _Title = "マイドキュメント"
                ElseIf Match(.Pas, Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)) Then
                    _Title = "マイミュージック"
                ElseIf Match(.Pas, Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)) Then
                    _Title = "マイピクチャ"
                ElseIf Match(.Pas, Environment.GetFolderPath(Environment.SpecialFolder.Favorites)) Then
                    _Title = "お気に入り"
                ElseIf Match(.Pas, Environment.GetFolderPath(Environment.SpecialFolder.Personal)) Then
                    _Title = "マイドキュメント"
                ElseIf Match(.Pas, .Root) Then
                    If .Pas.StartsWith("\\", StringComparison.CurrentCulture) Then
                        _Title = NetTitle(.Pas)
                    ' For a mapped network drive, the remote path from GetNetPas goes inside the
                    ' parentheses. When IsNull reports that nothing came back, the fixed text
                    ' "(NetworkDrive)" is used instead.
                    ElseIf .DType = IO.DriveType.Network Then
                        Dim tps As String = NativeMethods.GetNetPas(.Pas)
                        If IsNull(tps) Then
                            _Title = .Pas.Substring(0, 1) & "(NetworkDrive)"
                        Else
                            _Title = .Pas.Substring(0, 1) & "(" & NetTitle(tps) & ")"
                        End If
                    ElseIf .At < 0 Then
                        _Title = .Pas.Substring(0, 1) & "_drive"
                    Else
                        Dim vln As String = NativeMethods.GetDrvNm(.Root)
                        _Title = .Pas.Substring(0, 1) & "_" & vln
                    End If
                Else
                    _Title = nm(.Pas)
                End If
            Else
                _Title = nmo(.Pas)
            End If
        End With
    End Sub

    Private Function NetTitle(ByVal ps As String) As String
        ' The name is taken from the original path before ps is reassigned. Rep then turns "\\" in
        ' the remaining part into "NC[", and "]" is appended before the name.
        Dim tnm As String = nm(ps)
        ps = dr(ps)
        ps = Rep(ps, "\\", "NC[") & "]"
        Return ps & tnm
    End Function

    Friend Function FChk(ByVal ps As String) As Boolean
        ' A directory entry accepts its own path outright. Any other path must satisfy Contain,
        ' pass the hidden/system test on attributes read through LSIO.GetAt, and not be excluded
        ' by EXChk. A file entry accepts only its own path.
        If _Dir Then
            If Match(_Btp.Pas, ps) Then Return True
            If Not Contain(_Btp.Pas, ps) Then Return False
            If Not ATChk(ps) Then Return False
            Return Not EXChk(ps)
        Else
            Return Match(_Btp.Pas, ps)
        End If
    End Function

    ''' <summary>
    ''' Used when find data is already in hand, so attributes come from fa rather than a fresh read.
    ''' The checks run in order: own path, the subfolder switch, the name filter for files only, the
    ''' full-path exclusion patterns, the excluded objects, then attributes. Paths are compared with
    ''' = here, not Match.
    ''' </summary>
    Friend Function FChk(ByVal fps As String, ByRef fa As NativeMethods.WIN32_FIND_DATA) As Boolean
        If _Dir Then
            If _Btp.Pas = fps Then Return True
            If fa.Dir AndAlso Not SubF Then Return False
            ' _Filtr is applied to file names only. Directories are never rejected by it.
            If Not fa.Dir AndAlso Not fa.Fname Like _Filtr Then Return False
            For Each exf In _exFltrs
                If fps Like exf Then Return False
            Next
            For Each i In _Exlst
                If i.Dir Then
                    If Contain(i.Pas, fps) Then Return False
                Else
                    If fps = i.Pas Then Return False
                End If
            Next
            Return ATChk(fa.Attrib)
        Else
            Return _Btp.Pas = fps
        End If
    End Function

    ''' <summary>
    ''' True means excluded. Directory exclusions use Contain and file exclusions use Match, and
    ''' then come the name filter and the full-path patterns. For example, "C:\d\tmp\x" Like
    ''' "*\tmp\*" is True, so that path is excluded.
    ''' </summary>
    Friend Function EXChk(ByVal ps As String) As Boolean
        For Each t In _Exlst
            If t.Dir Then
                If Contain(t.Pas, ps) Then Return True
            Else
                If Match(ps, t.Pas) Then Return True
            End If
        Next
        If Not nm(ps) Like _Filtr Then Return True
        For Each t In _exFltrs
            If ps Like t Then Return True
        Next
        Return False
    End Function

    Friend Function WEXChk(ByVal fps As String, ByRef a As IO.FileAttributes) As Boolean
        ' True also means excluded here, the opposite sense to FChk. The entry's own path is never
        ' excluded.
        If _Btp.Pas = fps Then Return False
        Dim tn As String = nm(fps)

        If (a And IO.FileAttributes.Directory) = IO.FileAttributes.Directory Then
            If Not SubF Then Return True
        Else
            ' With SubF off, a file is excluded when IsNull does not accept dr of the path after
            ' CD removes Btp.Pas.
            If Not SubF AndAlso Not IsNull(dr(CD(fps, Btp.Pas, Nothing))) Then Return True
            If Not tn Like _Filtr Then Return True
        End If
        For Each t In _exFltrs
            If fps Like t Then Return True
        Next
        For Each t In _Exlst
            If t.Dir Then
                If Contain(t.Pas, fps) Then Return True
            Else
                If fps = t.Pas Then Return True
            End If
        Next
        Return Not ATChk(a)
    End Function

    ''' <summary>
    ''' Only the automatic exclusion patterns are checked, separately from exFltrs. The first Like
    ''' match returns True.
    ''' </summary>
    Public Function AXChk(ByVal p As String) As Boolean
        For Each t In _AexFltrs
            If p Like t Then Return True
        Next
        Return False
    End Function

    Private Function ATChk(ByVal f As String) As Boolean
        Return ATChk(LSIO.GetAt(f))
    End Function

    Private Function ATChk(ByVal at As IO.FileAttributes) As Boolean
        ' A negative value rejects the path. Hidden and system items pass only when HidF or SysF
        ' allows them. HidF defaults to True and SysF to False, so by default system items are
        ' rejected.
        If at < 0 Then Return False
        If Not _HidF AndAlso (at And IO.FileAttributes.Hidden) = IO.FileAttributes.Hidden Then Return False
        If Not _SysF AndAlso (at And IO.FileAttributes.System) = IO.FileAttributes.System Then Return False
        Return True
    End Function

    Friend Function Copy() As SFinfo
        Return DirectCast(Me.Clone, SFinfo)
    End Function

    Private Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone leaves the clone sharing the original's lists. The three lists are
        ' re-created so that editing the clone's exclusions does not change the original.
        Dim cln As SFinfo = DirectCast(Me.MemberwiseClone(), SFinfo)
        cln.Exlst = New List(Of BTFobj)(_Exlst)
        cln.exFltrs = New List(Of String)(_exFltrs)
        cln.AexFltrs = New List(Of String)(_AexFltrs)
        Return cln
    End Function
    Friend Function Mach(ByVal sf As SFinfo) As Boolean
        Return _ID = sf.ID
    End Function
    ''' <summary>
    ''' Copies every setting except ID. The lists are cleared and refilled rather than replaced, so
    ''' references already held to this entry's list objects stay attached to it.
    ''' </summary>
    Friend Sub Sync(ByVal sf As SFinfo)
        With sf
            _Title = .Title
            _Btp = .Btp
            _Dir = .Dir
            _Filtr = .Filtr
            _SubF = .SubF
            _SysF = .SysF
            _HidF = .HidF
            _SK = .SK
            _SKTrsh = .SKTrsh
            _DE = .DE
            _Cnt = .Cnt
            _LUDate = .LUDate

            _exFltrs.Clear()
            _exFltrs.AddRange(.exFltrs.ToArray)
            _Exlst.Clear()
            _Exlst.AddRange(.Exlst.ToArray)
            _AexFltrs.Clear()
            _AexFltrs.AddRange(.AexFltrs.ToArray)
        End With
    End Sub

    ''' <summary>
    ''' Compact display form in which set flags print as "sb", "sy", "hd" and "bf". For example, ID
    ''' 3, title Docs, filter "*" with SubF and HidF on, BFAuth off, SK 0 and DE 40 gives
    ''' "[3][Docs][path][*][sb hd ][sk=0  de=40]".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "[" & ID & "][" & Title & "][" & Btp.Pas & "][" & Filtr & "][" & _
                        If(_SubF, "sb ", "") & _
                        If(_SysF, "sy ", "") & _
                        If(_HidF, "hd ", "") & _
                        If(Btp.BFAuth, "bf ", "") & _
                        "][sk=" & SK & If(_SKTrsh, " tr", " ") & " de=" & DE & "]"
    End Function

End Class
