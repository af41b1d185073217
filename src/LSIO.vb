' Wraps Win32 and shell calls for listing, measuring, creating, copying, moving, deleting and
' launching files and folders, plus icon extraction and a timestamp probe of a volume. The listing
' methods share one shape: FFF opens a search and fills the first WIN32_FIND_DATA, Zokko decides
' whether to read it, the body filters the entry by name, and FNF advances until it returns False,
' with Using closing the SafeFindHandle. Many calls share a retry rule: on selected HRESULTs they
' call LDps or LFps and, when that returns True, call themselves again with the same arguments;
' otherwise Marshal.ThrowExceptionForHR raises the error. Option Compare Text makes every string
' =, Select Case and Like here case-insensitive, so "Thumbs.db" also skips "THUMBS.DB".
Option Compare Text

Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.IO

Friend Class LSIO
    Inherits NativeMethods

    ''' <summary>
    ''' Private and empty so the class cannot be instantiated; callers use only the Shared members.
    ''' </summary>
    Private Sub New()
    End Sub

#Region "ファイル・ディレクトリのリスト取得"

    ''' <summary>
    ''' Returns Cmb(ps, name) for each directory directly under ps, skipping dot entries and the
    ''' recycle-bin and volume-information folders; there is no recursion. A search that Zokko
    ''' rejects gives an empty list instead of an error.
    ''' </summary>
    Friend Shared Function GetDirs(ByVal ps As String) As List(Of String)
        Dim os As New List(Of String)
        Dim lf As New WIN32_FIND_DATA
        Using sh As SafeFindHandle = FFF(ps, "*", lf)
            If Not Zokko(sh) Then Return os
            Do
                Select Case lf.Fname
                    Case "", ".", "..", "$RECYCLE.BIN", "System Volume Information", "RECYCLER"
                    Case Else
                        If lf.Dir Then os.Add(Cmb(ps, lf.Fname))
                End Select
            Loop While FNF(sh, lf)
        End Using
        Return os
    End Function

    ''' <summary>
    ''' Counts directories under ps whose names match fltr as given to FFF, with the same skip list
    ''' as GetDirs. Exit Function leaves DCnt's default, so a search that Zokko rejects returns 0.
    ''' </summary>
    Friend Shared Function GetDC(ByVal ps As String, ByVal fltr As String) As Integer
        Dim DCnt As Integer = 0
        Dim lf As New WIN32_FIND_DATA
        Using sh As SafeFindHandle = FFF(ps, fltr, lf)
            If Not Zokko(sh) Then Exit Function
            Do
                Select Case lf.Fname
                    Case "", ".", "..", "$RECYCLE.BIN", "System Volume Information", "RECYCLER"
                    Case Else
                        If lf.Dir Then DCnt += 1
                End Select
            Loop While FNF(sh, lf)
        End Using
        Return DCnt
    End Function

    ''' <summary>
    ''' Non-recursive: fltr is handed to FFF and only non-directory entries are kept. The skip list
    ''' also drops Thumbs.db, hiberfil.sys and pagefile.sys.
    ''' </summary>
    Friend Shared Function GetFiles(ByVal ps As String, ByVal fltr As String) As List(Of String)
        Dim fl As New List(Of String)
        Dim wf As New WIN32_FIND_DATA
        Using sh As SafeFindHandle = FFF(ps, fltr, wf)
            If Not Zokko(sh) Then Return fl
            Do
                Select Case wf.Fname
                    Case "", ".", "..", "Thumbs.db", "$RECYCLE.BIN", "System Volume Information", "RECYCLER", "hiberfil.sys", "pagefile.sys"
                    Case Else
                        If Not wf.Dir Then fl.Add(Cmb(ps, wf.Fname))
                End Select
            Loop While FNF(sh, wf)
        End Using
        Return fl
    End Function

    ''' <summary>
    ''' Recursive overload: it always searches with "*" so subfolders are seen even when their names
    ''' do not match fltr, and applies fltr itself with Like; fltr "*.jpg" keeps "A.JPG" because of
    ''' Option Compare Text. Directories are descended only when all is True.
    ''' </summary>
    Friend Shared Function GetFiles(ByVal ps As String, ByVal fltr As String, ByVal all As Boolean, ByRef w As BackgroundWorker) As List(Of String)
        Dim fl As New List(Of String)
        Dim wf As New WIN32_FIND_DATA
        Using sh As SafeFindHandle = FFF(ps, "*", wf)
            If Not Zokko(sh) Then Return fl
            Do
                ' Checked before each entry and passed down to every recursive call, so a cancel
                ' stops all levels and returns what was gathered so far rather than an empty list.
                If w.CancellationPending Then Exit Do
                Select Case wf.Fname
                    Case "", ".", "..", "Thumbs.db", "$RECYCLE.BIN", "System Volume Information", "RECYCLER", "hiberfil.sys", "pagefile.sys"
                    Case Else
                        If wf.Dir Then
                            If all Then fl.AddRange(GetFiles(Cmb(ps, wf.Fname), fltr, True, w))
                        Else
                            If wf.Fname Like fltr Then fl.Add(Cmb(ps, wf.Fname))
                        End If
                End Select
            Loop While FNF(sh, wf)
        End Using
        Return fl
    End Function

    ''' <summary>
    ''' Appends to the caller's lists without clearing them, putting directories in Dlst and
    ''' everything else in Flst. Only dot entries and Thumbs.db are skipped, so system folders are
    ''' listed too, which DelD needs to empty a folder. It returns True on every path, including
    ''' when Zokko rejects the search.
    ''' </summary>
    Friend Shared Function GetFObjs(ByVal ps As String, ByRef Flst As List(Of String), ByRef Dlst As List(Of String)) As Boolean
        Dim ff As New WIN32_FIND_DATA
        Using sh As SafeFindHandle = FFF(ps, "*", ff)
            If Not Zokko(sh) Then Return True
            Do
                Select Case ff.Fname
                    Case "", ".", "..", "Thumbs.db"
                    Case Else
                        If ff.Dir Then
                            Dlst.Add(Cmb(ps, ff.Fname))
                        Else
                            Flst.Add(Cmb(ps, ff.Fname))
                        End If
                End Select
            Loop While FNF(sh, ff)
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Builds one level of items: directories become BdItem and other entries BItem, both stored in
    ''' the List(Of wItem).
    ''' </summary>
    Friend Shared Function GetBObjs(ByVal ps As String) As List(Of wItem)
        Dim lst As New List(Of wItem)
        Dim wf As New WIN32_FIND_DATA
        Using sh As SafeFindHandle = FFF(ps, "*", wf)
            If Not Zokko(sh) Then Return lst
            Do
                Select Case wf.Fname
                    Case "", ".", "..", "Thumbs.db", "$RECYCLE.BIN", "System Volume Information", "RECYCLER", "hiberfil.sys", "pagefile.sys"
                    Case Else
                        If wf.Dir Then lst.Add(New BdItem(ps, wf)) Else lst.Add(New BItem(ps, wf))
                End Select
            Loop While FNF(sh, wf)
        End Using
        Return lst
    End Function

#End Region

    ''' <summary>
    ''' When GetInfo succeeds the item is built from the find data, otherwise from dr(ps) and nm(ps)
    ''' alone, so a path that cannot be read still yields a BItem.
    ''' </summary>
    Friend Shared Function Getbitem(ByVal ps As String) As BItem
        Dim lf As New WIN32_FIND_DATA
        If GetInfo(ps, lf) Then Return New BItem(dr(ps), lf) Else Return New BItem(dr(ps), nm(ps))
    End Function

    ''' <summary>
    ''' Files only, one level; unlike GetFiles it keeps the recycle-bin, volume-information and
    ''' paging names, skipping only dot entries and Thumbs.db.
    ''' </summary>
    Friend Shared Function GetBItems(ByVal ps As String) As List(Of BItem)
        Dim lst As New List(Of BItem)
        Dim fwd As New WIN32_FIND_DATA
        Using sh As SafeFindHandle = FFF(ps, "*", fwd)
            If Not Zokko(sh) Then Return lst
            Do
                Select Case fwd.Fname
                    Case "", ".", "..", "Thumbs.db"
                    Case Else
                        If Not fwd.Dir Then lst.Add(New BItem(ps, fwd))
                End Select
            Loop While FNF(sh, fwd)
        End Using
        Return lst
    End Function

    ''' <summary>
    ''' One level of selection for sf: entries matching any pattern in sf.Btp.Oxlst are dropped
    ''' first, then sf.FChk decides. Accepted directories go into the caller's Dlst for the caller
    ''' to scan next, and accepted files become TItem. Thumbs.db is not pre-skipped here, unlike
    ''' GetExTItems.
    ''' </summary>
    Friend Shared Function GetTItems(ByRef sf As SFinfo, ByVal ps As String, ByRef Dlst As List(Of String)) As List(Of TItem)
        Dim lst As New List(Of TItem)
        Dim fwd As New WIN32_FIND_DATA
        Using sh As SafeFindHandle = FFF(ps, "*", fwd)
            If Not Zokko(sh) Then Return lst
            Do
                Select Case fwd.Fname
                    Case "", ".", ".."
                    Case Else
                        'まずは除外ファイル処理
                        For Each Fltr As String In sf.Btp.Oxlst
                            ' GoTo lands on the Loop While line, so the search still advances
                            ' through FNF; leaving only the For loop would fall through and still
                            ' add the entry.
                            If Match(fwd.Fname, Fltr) Then GoTo NxFe
                        Next
                        Dim spf As String = Cmb(ps, fwd.Fname)
                        If sf.FChk(spf, fwd) Then
                            If fwd.Dir Then Dlst.Add(spf) Else lst.Add(New TItem(ps, fwd))
                        End If
                End Select
NxFe:
            Loop While FNF(sh, fwd)
        End Using
        Return lst
    End Function

    ''' <summary>
    ''' The complement of GetTItems: entries for which sf.FChk returns False are collected, while
    ''' Oxlst matches and Thumbs.db stay out of both results.
    ''' </summary>
    Friend Shared Function GetExTItems(ByRef sf As SFinfo, ByVal ps As String, ByRef Dlst As List(Of String)) As List(Of TItem)
        Dim lst As New List(Of TItem)
        Dim wfd As New WIN32_FIND_DATA
        Using sh As SafeFindHandle = FFF(ps, "*", wfd)
            If Not Zokko(sh) Then Return lst
            Do
                Select Case wfd.Fname
                    Case "", ".", "..", "Thumbs.db"
                    Case Else
                        For Each Fltr As String In sf.Btp.Oxlst
                            If Match(wfd.Fname, Fltr) Then GoTo NxFe
                        Next
                        Dim spf As String = Cmb(ps, wfd.Fname)
                        ' Accepted entries do nothing here; only rejected ones reach the Else.
                        If sf.FChk(spf, wfd) Then
                        Else
                            If wfd.Dir Then Dlst.Add(spf) Else lst.Add(New TItem(ps, wfd))
                        End If
                End Select
NxFe:
            Loop While FNF(sh, wfd)
        End Using
        Return lst
    End Function

    ''' <summary>
    ''' Recursively sums Size over files that pass the Oxlst and FChk filters. f receives the count
    ''' of directories and c the count of files beneath ps, both added to what the caller already
    ''' holds.
    ''' </summary>
    Friend Shared Function GetsfSize(ByRef sf As SFinfo, ByVal ps As String, ByRef f As Integer, ByRef c As Integer, ByRef b As BackgroundWorker) As Int64
        Dim sz As Int64 = 0
        Dim fc As Integer = 0, dc As Integer = 0
        Dim wfd As New WIN32_FIND_DATA
        Using sh As SafeFindHandle = FFF(ps, "*", wfd)
            ' Exit Function returns 0 and leaves f and c unchanged.
            If Not Zokko(sh) Then Exit Function
            Do
                Select Case wfd.Fname
                    Case "", ".", "..", "Thumbs.db"
                    Case Else
                        'まずは除外ファイル処理
                        For Each Fltr As String In sf.Btp.Oxlst
                            If Match(wfd.Fname, Fltr) Then GoTo NxFe
                        Next
                        Dim spf As String = Cmb(ps, wfd.Fname)
                        If sf.FChk(spf, wfd) Then
                            '除外でなければ処理
                            If wfd.Dir Then
                                '子フォルダあれば再起相
                                dc += 1
                                ' The child gets this level's dc and fc as its f and c, so it adds
                                ' its own totals into them before returning. Example: ps holds one
                                ' accepted folder with two files; the child adds 0 to dc and 2 to
                                ' fc, and this level then adds 1 to f and 2 to c.
                                sz += GetsfSize(sf, spf, dc, fc, b)
                            Else 'ファイルなら
                                fc += 1
                                sz += wfd.Size
                            End If
                        End If
                End Select
NxFe:
            Loop While FNF(sh, wfd)
        End Using
        f += dc
        c += fc
        Return sz
    End Function

    ''' <summary>
    ''' Adds a trailing backslash, then asks GetDiskFreeSpaceEx; by the Win32 parameter order fl
    ''' receives the bytes free to the caller and tl the total size. Failure returns "-" instead of
    ''' throwing.
    ''' </summary>
    Friend Shared Function GetFree(ByVal ps As String) As String
        ps &= If(ps.EndsWith("\"), "", "\")
        Dim p1 As String = ps
        Dim fl As UInt64, tl As UInt64
        Dim nl As UInt64 = 0
        If Not GetDiskFreeSpaceEx(p1, fl, tl, nl) Then Return "-"
        Return "(空き：" & ToStrSz(CLng(fl)) & " / サイズ：" & ToStrSz(CLng(tl)) & " )"
    End Function

    ''' <summary>
    ''' Same query as GetFree, returning the free bytes as Int64, or -1 when the call fails.
    ''' </summary>
    Friend Shared Function RFree(ByVal ps As String) As Int64
        ps &= If(ps.EndsWith("\"), "", "\")
        Dim tl As UInt64 = 0
        Dim fl As UInt64 = 0
        Dim nl As UInt64 = 0
        If Not GetDiskFreeSpaceEx(ps, fl, tl, nl) Then Return -1
        Return CLng(fl)
    End Function

    ''' <summary>
    ''' Returns False on failure. The ByRef order here is tl then fl, while the call takes fl before
    ''' tl.
    ''' </summary>
    Friend Shared Function GetFree(ByVal ps As String, ByRef tl As UInt64, ByRef fl As UInt64) As Boolean
        ps &= If(ps.EndsWith("\"), "", "\")
        Dim nl As UInt64 = 0
        If Not GetDiskFreeSpaceEx(ps, fl, tl, nl) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' GetFileAttributes reports failure as all bits set, which is -1 as an Integer. Not-found
    ''' errors are retried when LDps(ps) returns True and COR_E_EPATHDENYED when LFps(ps) does;
    ''' otherwise the -1 is returned cast to FileAttributes, which DelD tests with at &lt; 0.
    ''' </summary>
    Friend Shared Function GetAt(ByVal ps As String) As FileAttributes
        Dim ia As Integer = GetFileAttributes(ps)
        If ia < 0 Then
            Dim i As Integer = Marshal.GetHRForLastWin32Error
            Select Case i
                Case COR_E_DIRECTORYNOTFOUND, COR_E_FILENOTFOUND, STG_E_PATHNOTFOUND
                    If LDps(ps) Then Return GetAt(ps)
                Case COR_E_EPATHDENYED
                    If LFps(ps) Then Return GetAt(ps)
            End Select
        End If
        Return CType(ia, FileAttributes)
    End Function

    ''' <summary>
    ''' Same retry rule as GetAt, but a failure that is left over is thrown rather than returned, so
    ''' callers such as FDateTest see exceptions.
    ''' </summary>
    Friend Shared Function SetAt(ByVal ps As String, ByVal at As Integer) As Boolean
        If SetFileAttributes(ps, at) Then Return True
        Dim i As Integer = Marshal.GetHRForLastWin32Error
        Select Case i
            Case COR_E_DIRECTORYNOTFOUND, COR_E_FILENOTFOUND, STG_E_PATHNOTFOUND
                If LDps(ps) Then Return SetAt(ps, at)
            Case COR_E_EPATHDENYED
                If LFps(ps) Then Return SetAt(ps, at)
        End Select
        Marshal.ThrowExceptionForHR(i)
        Return False
    End Function

    ''' <summary>
    ''' Probes how the volume under ps stores last-write times by writing a scratch file, setting
    ''' two known values and reading them back. sys and dt receive the classification and uip the
    ''' chosen step; the Finally deletes the scratch file on every exit, including Return False and
    ''' thrown exceptions.
    ''' </summary>
    Friend Shared Function FDateTest(ByVal ps As String, ByRef sys As FsysType, ByRef dt As FdateType, ByRef uip As Long) As Boolean
        Dim tfile As String = Cmb(ps, "BackTrunkFDateTest.txt")
        Try
            Try
                If Not Fexst(tfile) Then System.IO.File.WriteAllText(tfile, "このファイルはBackTrunkの設定時に作成したファイルです。見つけられた場合は不要ですので削除してください。")
            Catch ex As Exception
                sys = FsysType.fail
                Throw New Exception(ps & " のファイル作成に失敗しました。権限が存在するかご確認ください。", ex)
            End Try
            Try
                ' Setting attribute 1 and then 0 proves attribute writes work, and the second call
                ' leaves the file with no attributes, so DelF in the Finally needs no read-only
                ' handling.
                SetAt(tfile, 1)
                SetAt(tfile, 0)
            Catch ex As Exception
                sys = FsysType.fail
                Throw New Exception(ps & " への属性セットに失敗しました。権限が存在するかご確認ください。", ex)
            End Try
            Try
                Dim sdt As Long = 129723662403588446
                SetDate(tfile, sdt)
                Dim rdt As Long = GetDate(tfile)
                Dim rud As Long = 129723662408588446
                SetDate(tfile, rud)
                Dim eud As Long = GetDate(tfile)
                ' Both values read back unchanged, so the volume keeps them exactly.
                If sdt = rdt AndAlso rud = eud Then
                    dt = FdateType.FLAT
                    sys = FsysType.NTFS
                    Return True
                End If
                ' Otherwise each read-back must equal one of three fixed values, or the result is
                ' unknown.
                Select Case rdt
                    Case 129723662400000000, 129723662410000000, 129723662420000000
                    Case Else
                        sys = FsysType.unknown
                        Return False
                End Select
                Select Case eud
                    Case 129723662400000000, 129723662410000000, 129723662420000000
                    Case Else
                        sys = FsysType.unknown
                        Return False
                End Select
                ' Worked cases: sdt ends in 403588446, so an rdt ending in 400000000 is below it
                ' and one ending in 410000000 or 420000000 is above; rud ends in 408588446, so an
                ' eud ending in 410000000 or 420000000 is above it. rdt below with eud above gives
                ' ROUND, both above gives UP, any other mix DOWN.
                If sdt < rdt AndAlso rud < eud Then
                    dt = FdateType.UP
                    sys = FsysType.FAT
                ElseIf sdt > rdt AndAlso rud < eud Then
                    dt = FdateType.ROUND
                    sys = FsysType.FAT
                Else
                    dt = FdateType.DOWN
                    sys = FsysType.FAT
                End If
                ' Example: rdt ending in 420000000 gives dfs = 16411554, above 10000000, so uip =
                ' 20000000; rdt ending in 400000000 with eud ending in 410000000 gives 3588446 and
                ' 1411554, so uip = 10000000.
                Dim dfs As Long = Math.Abs(sdt - rdt)
                Dim dfe As Long = Math.Abs(rud - eud)
                If dfs > 10000000 OrElse dfe > 10000000 Then
                    uip = 20000000
                Else
                    uip = 10000000
                End If
            Catch ex As Exception
                sys = FsysType.fail
                Throw New Exception(ps & " への日付セットに失敗しました。権限が存在するかご確認ください。", ex)
            End Try
            Return True
        Finally
            If Fexst(tfile) Then DelF(tfile)
        End Try
    End Function

    ''' <summary>
    ''' Writes d in the last-write position of SetFileTime, the value GetDate reads back through
    ''' LWd. Returns False when GetWHndle gives an invalid handle; a failing SetFileTime throws.
    ''' </summary>
    Private Shared Function SetDate(ByVal ps As String, ByVal d As Long) As Boolean
        Using wh As SafeDirHndle = GetWHndle(ps)
            If wh.IsInvalid Then Return False
            If SetFileTime(wh, 0, 0, d) Then Return True
            Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error)
        End Using
    End Function

    ''' <summary>
    ''' Throws rather than returning a sentinel, so FDateTest's Catch handles unreadable times.
    ''' </summary>
    Private Shared Function GetDate(ByVal ps As String) As Long
        Dim lf As New WIN32_FIND_DATA
        If GetInfo(ps, lf) Then Return lf.LWd
        Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error)
    End Function

    ''' <summary>
    ''' UNC paths starting with two backslashes count as not fixed without a lookup.
    ''' DriveType.Unknown is turned into an exception only to reach the Catch, so errors and unknown
    ''' drives both give False.
    ''' </summary>
    Friend Shared Function IsFixHDD(ByVal ps As String) As Boolean
        If IsNull(ps) Then Return False
        If ps.StartsWith("\\", StringComparison.CurrentCulture) Then
            Return False
        Else
            Dim IsF As Boolean
            Try
                Dim tp As DriveType = GetDriveType(rt(ps))
                If tp = DriveType.Unknown Then Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error)
                IsF = (tp = DriveType.Fixed)
            Catch ex As Exception
                Return False
            End Try
            Return IsF
        End If
    End Function

    ''' <summary>
    ''' True only for an existing entry that is not a directory; a null or missing path gives False,
    ''' so this cannot test folders, which Dexst does.
    ''' </summary>
    Friend Shared Function Fexst(ByVal ps As String) As Boolean
        If IsNull(ps) Then Exit Function
        Dim lf As New WIN32_FIND_DATA
        If GetInfo(ps, lf) Then Return Not (lf.Attrib And FileAttributes.Directory) = FileAttributes.Directory Else Return False
    End Function

    ''' <summary>
    ''' Returns 0 for a missing path as well as for an empty file.
    ''' </summary>
    Friend Shared Function Getsz(ByVal ps As String) As Int64
        Dim lf As New WIN32_FIND_DATA
        If GetInfo(ps, lf) Then Return lf.Size
        Return 0
    End Function

    ''' <summary>
    ''' Strings under four characters, such as "C:\", are judged by DriveInfo.IsReady, and DriveInfo
    ''' throws for a string that is not a drive name. Longer paths count as present when FFF returns
    ''' a valid search handle for ps with "*".
    ''' </summary>
    Friend Shared Function Dexst(ByVal ps As String) As Boolean
        If IsNullp(ps) Then Return False
        If ps.Count < 4 Then
            Dim di As New DriveInfo(ps)
            Return di.IsReady
        End If

        Dim lf As New WIN32_FIND_DATA
        Using SH As SafeFindHandle = FFF(ps, "*", lf)
            Return Not SH.IsInvalid
        End Using
    End Function

    ''' <summary>
    ''' Depth-first search that returns True at the first entry that is not a directory and not
    ''' Thumbs.db, at any depth; a tree of empty folders, or a search Zokko rejects, gives False.
    ''' </summary>
    Friend Shared Function GetFexst(ByVal ps As String) As Boolean
        Dim lf As New WIN32_FIND_DATA
        Using sh As SafeFindHandle = FFF(ps, "*", lf)
            If Not Zokko(sh) Then Exit Function
            Do
                Select Case lf.Fname
                    Case "", ".", "..", "Thumbs.db"
                    Case Else
                        If lf.Dir Then
                            If GetFexst(Cmb(ps, lf.Fname)) Then Return True
                        Else
                            Return True
                        End If
                End Select
            Loop While FNF(sh, lf)
        End Using
        Return False
    End Function
    ''' <summary>
    ''' A valid handle returns True. For an invalid one, code 18, -2147024878 and the not-found
    ''' HRESULTs give False; any other HRESULT is thrown and caught at once only to sort it:
    ''' FileLoadException and UnauthorizedAccessException give True, anything else False.
    ''' </summary>
    Private Shared Function Zokko(ByRef sh As SafeFindHandle) As Boolean
        If sh.IsInvalid Then
            Dim i As Integer = Marshal.GetHRForLastWin32Error
            Select Case i
                Case 18, -2147024878, COR_E_DIRECTORYNOTFOUND, COR_E_FILENOTFOUND, STG_E_PATHNOTFOUND
                    Return False
            End Select
            Try
                Marshal.ThrowExceptionForHR(i)
            Catch e As IO.FileLoadException
                Return True
            Catch uae As UnauthorizedAccessException
                Return True
            Catch ex As Exception
            End Try
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Applies the same sorting as Zokko after FindNextFile fails, so the listed codes end a scan
    ''' quietly instead of throwing.
    ''' </summary>
    Private Shared Function FNF(ByRef sh As SafeFindHandle, ByRef fa As WIN32_FIND_DATA) As Boolean
        If FindNextFile(sh, fa) Then Return True
        Dim i As Integer = Marshal.GetHRForLastWin32Error
        Select Case i
            Case 18, -2147024878, COR_E_DIRECTORYNOTFOUND, COR_E_FILENOTFOUND, STG_E_PATHNOTFOUND
                Return False
        End Select
        Try
            Marshal.ThrowExceptionForHR(i)
        Catch e As IO.FileLoadException
            Return True
        Catch uae As UnauthorizedAccessException
            Return True
        Catch ex As Exception
        End Try
        Return False
    End Function

#Region "ファイル操作関連"

    ''' <summary>
    ''' Creates the destination folders first through MD, which also copies times and attributes
    ''' through AtCpy, then copies with CopyFileEx reporting through CPr. Path errors are retried
    ''' after LFps, and Or calls LFps on both paths even when the first returns True.
    ''' </summary>
    Friend Shared Function LCopy(ByVal afl As String, ByVal bfl As String) As Boolean
        Try
            If Not MD(dr(afl), dr(bfl)) Then Return False
        Catch ex As Exception
            Throw New Exception("フォルダ作成で例外が発生しました。" & bfl & " の親フォルダ作成" & vbCrLf & ex.ToString())
        End Try
        If CopyFileEx(afl, bfl, CPr, IntPtr.Zero, False, CpyFlgs.NON) Then Return True
        Dim i As Integer = Marshal.GetHRForLastWin32Error
        Select Case i
            Case COR_E_DIRECTORYNOTFOUND, COR_E_FILENOTFOUND, STG_E_PATHNOTFOUND, COR_E_EPATHDENYED, COR_E_PATHTOOLONG
                If LFps(afl) Or LFps(bfl) Then Return LCopy(afl, bfl)
        End Select
        Marshal.ThrowExceptionForHR(i)
        Return False
    End Function

    ''' <summary>
    ''' Same folder preparation as LCopy, then MoveFileWithProgress with CPr. Not-found codes retry
    ''' through LDps and COR_E_EPATHDENYED through LFps, with Or running both checks.
    ''' </summary>
    Friend Shared Function LMove(ByVal aps As String, ByVal bps As String) As Boolean
        Try
            If Not MD(dr(aps), dr(bps)) Then Return False
        Catch ex As Exception
            Throw New Exception("フォルダ作成で例外が発生しました。" & bps & " の親フォルダ作成" & vbCrLf & ex.ToString())
        End Try
        ' Lets the form process pending messages before a move that may block for a while.
        System.Windows.Forms.Application.DoEvents()
        If MoveFileWithProgress(aps, bps, CPr, IntPtr.Zero, 9) Then Return True
        Dim i As Integer = Marshal.GetHRForLastWin32Error
        Select Case i
            Case COR_E_DIRECTORYNOTFOUND, COR_E_FILENOTFOUND, STG_E_PATHNOTFOUND
                If LDps(aps) Or LDps(bps) Then Return LMove(aps, bps)
            Case COR_E_EPATHDENYED
                If LFps(aps) Or LFps(bps) Then Return LMove(aps, bps)
        End Select
        Marshal.ThrowExceptionForHR(i)
        Return False
    End Function

    ''' <summary>
    ''' Creates mps, then calls AtCpy so the new folder takes times and attributes from aps;
    ''' -2147024713 is handled the same as a successful create. For path errors it retries if LDps
    ''' returns True for either path, otherwise calls itself on dr(aps) and dr(mps) and tries
    ''' CreateDirectory once more, stopping where IsRoot returns True. Unhandled codes are thrown.
    ''' </summary>
    Friend Shared Function MD(ByVal aps As String, ByVal mps As String) As Boolean
        If IsRoot(mps) Then Return True
        If CreateDirectory(mps, IntPtr.Zero) Then Return AtCpy(aps, mps)
        Dim i As Integer = Marshal.GetHRForLastWin32Error
        Select Case i
            Case -2147024713
                Return AtCpy(aps, mps)
            Case COR_E_DIRECTORYNOTFOUND, STG_E_PATHNOTFOUND, COR_E_EPATHDENYED, COR_E_PATHTOOLONG
                If LDps(aps) Or LDps(mps) Then Return MD(aps, mps)
                If Not MD(dr(aps), dr(mps)) Then Return False
                If CreateDirectory(mps, IntPtr.Zero) Then Return AtCpy(aps, mps)
                i = Marshal.GetHRForLastWin32Error
                If i = -2147024713 Then Return AtCpy(aps, mps)
        End Select
        Marshal.ThrowExceptionForHR(i)
    End Function

    ''' <summary>
    ''' MD without attribute copying: the same codes and the same recursion through dr(ps), with
    ''' IsNull(ps) ending the descent.
    ''' </summary>
    Friend Shared Function BMD(ByVal ps As String) As Boolean
        If IsRoot(ps) Then Return True
        If CreateDirectory(ps, IntPtr.Zero) Then Return True
        Dim i As Integer = Marshal.GetHRForLastWin32Error
        Select Case i
            Case -2147024713
                Return True
            Case COR_E_DIRECTORYNOTFOUND, STG_E_PATHNOTFOUND, COR_E_EPATHDENYED, COR_E_PATHTOOLONG
                If IsNull(ps) Then Return False
                If LDps(ps) Then Return BMD(ps)
                If BMD(dr(ps)) Then
                    If CreateDirectory(ps, IntPtr.Zero) Then Return True
                    i = Marshal.GetHRForLastWin32Error
                    If i = -2147024713 Then Return True
                End If
        End Select
        Marshal.ThrowExceptionForHR(i)
        Return False
    End Function

    ''' <summary>
    ''' Copies creation and last-write times and then attributes from aps to bps only when both have
    ''' the same nm value, compared case-insensitively. An empty aps, differing names or an
    ''' unreadable source return True with nothing copied; an invalid handle or failed SetFileTime
    ''' returns False, and SetAt may throw.
    ''' </summary>
    Friend Shared Function AtCpy(ByVal aps As String, ByVal bps As String) As Boolean
        If aps = "" Then Return True
        If IsNull(nm(aps)) OrElse nm(aps) <> nm(bps) Then Return True
        Dim fr As WIN32_FILE_ATTRIBUTE_DATA
        If Not GetAtEX(aps, fr) Then Return True
        Using dh As SafeDirHndle = GetWHndle(bps)
            If dh.IsInvalid Then Return False
            If Not SetFileTime(dh, fr.CRLng, 0, fr.LWLng) Then Return False
        End Using
        Return SetAt(bps, fr.Att)
    End Function

    ''' <summary>
    ''' For path-type errors, False from LFps makes the method report success, so a missing file
    ''' gives True; otherwise the delete is retried. COR_E_ACCESSDENIED on a read-only file clears
    ''' all attributes and retries; other cases throw.
    ''' </summary>
    Friend Shared Function DelF(ByVal bfl As String) As Boolean
        If DeleteFile(bfl) Then Return True
        Dim i As Integer = Marshal.GetHRForLastWin32Error
        Select Case i
            Case COR_E_DIRECTORYNOTFOUND, STG_E_PATHNOTFOUND, COR_E_FILENOTFOUND, COR_E_PATHTOOLONG, COR_E_EPATHDENYED
                Return Not LFps(bfl) OrElse DelF(bfl)
            Case COR_E_ACCESSDENIED
                Dim at As FileAttributes = GetAt(bfl)
                If (at And FileAttributes.ReadOnly) = FileAttributes.ReadOnly AndAlso SetAt(bfl, 0) Then Return DelF(bfl)
        End Select
        Marshal.ThrowExceptionForHR(i)
        Return False
    End Function

    ''' <summary>
    ''' Deletes a folder tree bottom-up and refuses drive roots. On DELD_E_NOT_EMPTY, files are
    ''' deleted first and then each subfolder recursively, stopping at the first False; if the last
    ''' RemoveDirectory still fails, its code falls through to the throw.
    ''' </summary>
    Friend Shared Function DelD(ByVal bps As String) As Boolean
        If IsRoot(bps) Then Return False
        If RemoveDirectory(bps) Then Return True
        Dim i As Integer = Marshal.GetHRForLastWin32Error
        Select Case i
            Case DELD_E_NOT_EMPTY
                Dim lsf As List(Of String)
                Dim lsd As List(Of String)
                lsf = New List(Of String)
                lsd = New List(Of String)
                ' GetFObjs does not list Thumbs.db, so that file is deleted separately
                ' after this step.
                If GetFObjs(bps, lsf, lsd) Then
                    For j As Integer = 0 To lsf.Count - 1
                        If Not DelF(lsf.Item(j)) Then Return False
                    Next
                    For j As Integer = 0 To lsd.Count - 1
                        If Not DelD(lsd.Item(j)) Then Return False
                    Next
                    lsf.Clear()
                    lsf = Nothing
                    lsd.Clear()
                    lsd = Nothing
                End If
                If Fexst(Cmb(bps, "Thumbs.db")) Then DelF(Cmb(bps, "Thumbs.db"))
                If RemoveDirectory(bps) Then Return True
                i = Marshal.GetHRForLastWin32Error
            Case COR_E_DIRECTORYNOTFOUND, COR_E_FILENOTFOUND, STG_E_PATHNOTFOUND, COR_E_PATHTOOLONG, COR_E_EPATHDENYED
                Return Not LDps(bps) OrElse DelD(bps)
            Case COR_E_ACCESSDENIED
                Dim at As FileAttributes = GetAt(bps)
                ' -1 from GetAt means the attributes could not be read, and the method then
                ' returns True.
                If at < 0 Then Return True
                If (at And FileAttributes.ReadOnly) = FileAttributes.ReadOnly AndAlso SetAt(bps, 0) Then Return DelD(bps)
        End Select
        Marshal.ThrowExceptionForHR(i)
        Return False
    End Function

    ''' <summary>
    ''' When LFps returns True the user is asked to delete the path with DelF instead of using the
    ''' shell; declining or a DelF error returns False.
    ''' </summary>
    Friend Shared Function Trash(ByVal ps As String, Optional ByVal q As Boolean = True) As Boolean
        If LFps(ps) Then
            If Not MbxWyn("ファイル名オーバー", "ファイル名が長いためゴミ箱に移動出来ません。そのまま削除しますか？") Then Return False
            Try
                Return DelF(ps)
            Catch ex As Exception
                MbxErr("削除の失敗", "ファイルの削除に失敗しました。" & vbCrLf & ex.ToString())
                Return False
            End Try
        Else
            Try
                Dim shfst As New SHFILEOPSTRUCT
                shfst.hwnd = IntPtr.Zero
                shfst.wFunc = FO.DELETE
                ' SHFileOperation needs the list to end with two nulls; this NullChar supplies one
                ' besides the string's own terminator.
                shfst.pFrom = ps & ControlChars.NullChar
                shfst.pTo = Nothing
                ' q only picks between two flag sets; the method reports only whether
                ' SHFileOperation returned 0.
                shfst.fFlags = CUShort(If(q, &H40, &H54))
                shfst.fAnyOperationsAborted = True
                shfst.hNameMappings = IntPtr.Zero
                shfst.lpszProgressTitle = Nothing
                Dim i As Integer = SHFileOperation(shfst)
                Return i = 0
            Catch ex As Exception
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Names from lvi.Name are joined into one null-separated list for a single SHFileOperation,
    ''' while names for which LFps is True are deleted one by one with DelF after confirmation.
    ''' Declining stops at once, after any earlier direct deletes have been done, and an empty list
    ''' returns True.
    ''' </summary>
    Friend Shared Function Trash(ByVal sLV As System.Windows.Forms.ListView.SelectedListViewItemCollection) As Boolean
        Dim fls As String = ""
        For Each lvi As System.Windows.Forms.ListViewItem In sLV
            Dim sps As String = lvi.Name
            If LFps(sps) Then
                If Not MbxWyn("ファイル名オーバー", sps & "は、ファイル名が長いためゴミ箱に移動出来ません。そのまま削除しますか？") Then Return False
                If Not DelF(sps) Then Return False
            Else
                fls &= sps & ControlChars.NullChar
            End If
        Next
        If fls = "" Then Return True
        Try
            Dim shfst As New SHFILEOPSTRUCT
            shfst.hwnd = IntPtr.Zero
            shfst.wFunc = FO.DELETE
            shfst.pFrom = fls & ControlChars.NullChar
            shfst.pTo = Nothing
            shfst.fFlags = 64
            shfst.fAnyOperationsAborted = True
            shfst.hNameMappings = IntPtr.Zero
            shfst.lpszProgressTitle = Nothing
            Dim i As Integer = SHFileOperation(shfst)
            Return i = 0
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses LCopy when LFps is True for either path, showing its error instead of rethrowing;
    ''' otherwise runs a shell copy and throws with GetErrString text on a nonzero result.
    ''' </summary>
    Friend Shared Sub SHFCopy(ByVal afl As String, ByVal bfl As String)
        If LFps(afl) Or LFps(bfl) Then
            Try
                LCopy(afl, bfl)
            Catch ex As Exception
                MbxErr("コピー　失敗", "コピー処理で例外が発生しました。" & vbCrLf & ex.ToString())
            End Try
        Else
            Dim SHfst As New SHFILEOPSTRUCT
            SHfst.hwnd = IntPtr.Zero
            SHfst.wFunc = FO.COPY
            SHfst.pFrom = afl & ControlChars.NullChar
            SHfst.pTo = bfl & ControlChars.NullChar
            SHfst.fFlags = 577
            SHfst.fAnyOperationsAborted = True
            SHfst.hNameMappings = IntPtr.Zero
            SHfst.lpszProgressTitle = Nothing
            Dim i As Integer = SHFileOperation(SHfst)
            If i <> 0 Then Throw New Exception("コピー処理で例外が発生していました。" & vbCrLf & GetErrString(i))
        End If
    End Sub

    ''' <summary>
    ''' afls and bfls are paired by index, so bfls needs at least afls.Count entries. Pairs for LFps
    ''' are copied at once by LCopy and the rest are queued for one shell call at the end; a failed
    ''' LCopy exits before that call, leaving the queued pairs uncopied.
    ''' </summary>
    Friend Shared Sub SHFCopy(ByVal afls As List(Of String), ByVal bfls As List(Of String))
        Dim SHfst As New SHFILEOPSTRUCT
        SHfst.hwnd = IntPtr.Zero
        SHfst.wFunc = FO.COPY
        For fc As Integer = 0 To afls.Count - 1
            Dim afl As String = afls(fc)
            Dim bfl As String = bfls(fc)
            If LFps(afl) Or LFps(bfl) Then
                Try
                    LCopy(afl, bfl)
                Catch ex As Exception
                    MbxErr("コピー　失敗", "ファイルコピーに失敗しました。" & vbCrLf & ex.ToString())
                    Exit Sub
                End Try
            Else
                ' pFrom and pTo start as Nothing, and & treats Nothing as an empty string.
                SHfst.pFrom &= afl & ControlChars.NullChar
                SHfst.pTo &= bfl & ControlChars.NullChar
            End If
        Next
        SHfst.fFlags = 577
        SHfst.fAnyOperationsAborted = True
        SHfst.hNameMappings = IntPtr.Zero
        SHfst.lpszProgressTitle = Nothing
        ' Nothing queued means every pair went through LCopy, so success is reported without a
        ' shell call.
        If IsNull(SHfst.pFrom) Then MbxInfo("コピー　成功", "コピー処理が完了しました。") : Exit Sub
        Dim i As Integer = SHFileOperation(SHfst)
        If i = 0 Then MbxInfo("コピー　成功", "コピー処理が完了しました。") Else MbxErr("コピー　失敗", "コピー処理で例外が発生していました。" & vbCrLf & GetErrString(i))
    End Sub

    ''' <summary>
    ''' Shell copy with its own flag value and no LFps branch; a nonzero result is thrown with the
    ''' GetErrString text.
    ''' </summary>
    Friend Shared Sub SHDCopy(ByVal aps As String, ByVal bps As String)
        Dim SHfst As New SHFILEOPSTRUCT
        SHfst.hwnd = IntPtr.Zero
        SHfst.wFunc = FO.COPY
        SHfst.pFrom = aps & ControlChars.NullChar
        SHfst.pTo = bps & ControlChars.NullChar
        SHfst.fFlags = 576
        SHfst.fAnyOperationsAborted = True
        SHfst.hNameMappings = IntPtr.Zero
        SHfst.lpszProgressTitle = Nothing
        Dim i As Integer = SHFileOperation(SHfst)
        If i <> 0 Then Throw New Exception("コピー処理で例外が発生していました。" & vbCrLf & GetErrString(i))
    End Sub

    ''' <summary>
    ''' dcs maps each file's full path to the path built from its short name, or from its long
    ''' name when it has none. Add throws on a key that is already present. The result reflects
    ''' the whole dictionary, including entries added by earlier calls.
    ''' </summary>
    Friend Shared Function GetLLobjs(ByVal ps As String, ByVal fltr As String, ByRef dcs As Dictionary(Of String, String), ByRef Dlst As List(Of String)) As Boolean
        Dim ff As New WIN32_FIND_DATA
        Using sh As SafeFindHandle = FFF(ps, "*", ff)
            If Not Zokko(sh) Then Return dcs.Count > 0
            Do
                Select Case ff.Fname
                    ' Option Compare Text makes "$RECYCLE.BIN" and "$Recycle.Bin" equal, and also
                    ' makes the Like test on fltr below case-insensitive.
                    Case "", ".", "..", "Thumbs.db", "$RECYCLE.BIN", "System Volume Information", "$Recycle.Bin", "hiberfil.sys", "pagefile.sys"
                    Case Else
                        If ff.Dir Then
                            Dlst.Add(Cmb(ps, ff.Fname))
                        Else
                            If ff.Fname Like fltr Then dcs.Add(Cmb(ps, ff.Fname), Cmb(ps, If(IsNull(ff.Sname), ff.Fname, ff.Sname)))
                        End If
                End Select
            Loop While FNF(sh, ff)
        End Using
        Return dcs.Count > 0
    End Function

#End Region

#Region "アイコンの摘出"

    ''' <summary>
    ''' Tries the path's own icon, tries again after LDps when that returns True, and finally takes
    ''' the icon for the extension alone. On success the icon is stored in ilst under ky; otherwise
    ''' ky is cleared so the caller can tell nothing was added.
    ''' </summary>
    Friend Shared Sub GetIcn(ByVal ps As String, ByRef ky As String, ByRef ilst As ImageList)
        Dim ico As Drawing.Icon = gticn(ps, SHGFI.Normal)
        If ico Is Nothing AndAlso LDps(ps) Then ico = gticn(ps, SHGFI.Normal)
        If ico Is Nothing Then ico = gticn("*" & ext(ps), SHGFI.Ext)
        If ico IsNot Nothing Then
            ilst.Images.Add(ky, ico)
        Else
            ky = ""
        End If
    End Sub
    ''' <summary>
    ''' Clone copies the icon out so the Finally can release the handle from SHGetFileInfo even
    ''' after Return; exceptions are swallowed and give Nothing.
    ''' </summary>
    Private Shared Function gticn(ByVal fn As String, ByVal shg As SHGFI) As Drawing.Icon
        Dim SHFI As New SHFILEINFO
        Try
            If Not SHGetFileInfo(fn, 0, SHFI, Marshal.SizeOf(SHFI), shg).Equals(IntPtr.Zero) Then
                Return CType(Drawing.Icon.FromHandle(SHFI.hIcon).Clone, Drawing.Icon)
            End If
        Catch ex As Exception
        Finally
            DestroyIcon(SHFI.hIcon)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Index -1 asks ExtractIconEx for the count, and the second call must then return exactly that
    ''' many handles or an error is thrown. Each handle is cloned into a managed Icon and destroyed;
    ''' any exception is logged with ELgADD and the icons collected so far are returned, an empty
    ''' list for a missing file.
    ''' </summary>
    Friend Shared Function GetIcns(ByVal fn As String) As List(Of Drawing.Icon)
        Dim lst As New List(Of Drawing.Icon)
        Try
            If Not Fexst(fn) Then Exit Try
            Dim icnCNum As Integer = ExtractIconEx(fn, -1, Nothing, Nothing, 0)
            If icnCNum = 0 Then Exit Try
            If icnCNum < 0 Then Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error)
            Dim icnHndls(icnCNum - 1) As IntPtr
            If ExtractIconEx(fn, 0, Nothing, icnHndls, icnCNum) <> icnCNum Then
                Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error)
            Else
                For i As Integer = 0 To icnHndls.Count - 1
                    lst.Add(CType(Drawing.Icon.FromHandle(icnHndls(i)).Clone, Drawing.Icon))
                    DestroyIcon(icnHndls(i))
                Next
                Array.Clear(icnHndls, 0, icnCNum)
            End If
        Catch ex As Exception
            Dim lgi As New LogItm(ex, "アイコン取得", "指定ファイルからのアイコン取得に失敗しました。", fn, "")
            ELgADD(lgi)
        End Try
        Return lst
    End Function

    ''' <summary>
    ''' AssocQueryString is called twice: first without a buffer to learn the length in Rct, then
    ''' with a StringBuilder of that capacity. An association that resolves to a .dll is rejected,
    ''' giving False and an empty aps.
    ''' </summary>
    Private Shared Function GetExecPs(ByVal Ext As String, ByRef aps As String) As Boolean
        Dim Rct As UInteger = 0
        AssocQueryString(AssocF.Verify, AssocStr.Executable, Ext, Nothing, Nothing, Rct)
        If Rct = 0 Then aps = "" : Return False
        Dim sb As New System.Text.StringBuilder(CInt(Rct))
        AssocQueryString(AssocF.Verify, AssocStr.Executable, Ext, Nothing, sb, Rct)
        aps = sb.ToString()
        If aps.EndsWith(".dll", StringComparison.CurrentCultureIgnoreCase) Then aps = ""
        Return Not (aps = "")
    End Function

#End Region

    ''' <summary>
    ''' GetSfNm is applied first. .exe files and paths without an extension are launched directly
    ''' with arg; other files are opened by their associated executable with the path quoted, and
    ''' arg is not passed. If no executable is found Rct stays 0, which counts as a failure.
    ''' </summary>
    Friend Shared Function Shexec(ByVal ps As String, ByVal arg As String) As Boolean
        ps = GetSfNm(ps)
        Dim Rct As Integer
        Select Case ext(ps)
            Case ".exe", ""
                Rct = ShellExecute(IntPtr.Zero, "open", ps, arg, "", ShCmd.RESTORE).ToInt32
            Case Else
                Dim aps As String = ""
                If GetExecPs(ext(ps), aps) Then
                    Rct = ShellExecute(IntPtr.Zero, "open", aps, """" & ps & """", "", ShCmd.RESTORE).ToInt32
                End If
        End Select
        ' ShellExecute returns a value above 32 on success. After a failure the user may open
        ' dr(ps) instead; choosing Cancel sets Rct to 40 so the method returns True.
        If Rct <= 32 Then
            If MbxWoc("起動　失敗", "起動に失敗しました。" & vbCrLf & "ファイルの保存場所を表示し、直接起動してみるには「OK」をクリックしてください。") Then
                Rct = ShellExecute(IntPtr.Zero, "open", dr(ps), "", "", ShCmd.RESTORE).ToInt32
            Else
                Rct = 40
            End If
        End If
        Return Rct > 32
    End Function
End Class
