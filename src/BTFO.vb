' Carries out queued backup commands against a backup destination. Start pulls batches of commands
' from a CPool, and Wjb routes each one by its exact type to the copy, move, rename, delete,
' folder-create or attribute handler; each handler reports success through jrprt and raises a
' per-kind counter. Before overwriting, moving onto or renaming onto an existing destination item,
' the handlers move that item into a $LSBT_Buf folder beside it. After success they either shift
' it into numbered generations (option SK above zero) or delete it, and on failure they copy or
' move it back. Native Win32 failures arrive as HRESULTs, and the error helpers map them to 0
' (done), 1 (skipped), 2 (in use, queued through Mi.SetBlst) or -1 (logged error). The shared can
' flag lets Cancel stop a running native copy or move through the progress callback.
Option Compare Text
Option Strict On
Imports System.IO
Imports System.Runtime.InteropServices
Friend Class BTFO
    Inherits NativeMethods
    Implements IDisposable

    ''' <summary>
    ''' Command pool drained by Start; it is cleared when a command fails and again in Dispose.
    ''' </summary>
    Private CP As CPool
    ''' <summary>
    ''' Completion reporter chosen once in the constructor: jend_f also appends the command's log to
    ''' FiLgs, while jend_n only advances progress.
    ''' </summary>
    Private jrprt As rpdlg
    ''' <summary>
    ''' Title of the current job, set by CountReset on each JS command and passed to every warning
    ''' and error so messages are grouped under their job.
    ''' </summary>
    Private jt As String = ""
    ''' <summary>
    ''' Cancel flag read by CpyPrgrssHndlr during native copies and moves. relCpy, relMovF, relMovD,
    ''' preCBack and preMBackD reset it to False before they start, so a cancel affects the
    ''' operation running when it was set.
    ''' </summary>
    Private can As Boolean
    ''' <summary>
    ''' Like patterns taken from Ac.ALP. In auto phases, a locked source path that matches one of
    ''' them is skipped (result 1) rather than reported as in use (result 2).
    ''' </summary>
    Private Alps As List(Of String)
    ''' <summary>
    ''' Per-file log, created when both Ac.BLog and Ac.BLogFN are set; otherwise it stays Nothing
    ''' and jend_n is used instead of jend_f.
    ''' </summary>
    Friend FiLgs As BFLog

    ''' <summary>
    ''' Whole-run totals, one per kind of completed action; cnt and cdmStr sum and print them.
    ''' </summary>
    Private c_cpy As Integer        '更新
    Private c_cr As Integer         '新規
    Private c_rn As Integer         'リネーム
    Private c_mv As Integer         '移動
    Private c_mkd As Integer        'D作成
    Private c_mfd As Integer        'D更新
    Private c_del As Integer        '削除
    Private c_delm As Integer       '削除m
    Private c_dels As Integer       '削除s

    ''' <summary>
    ''' Snapshot of the c_ totals taken by CountReset at each job start, so Jcdm can report the
    ''' differences for that job alone.
    ''' </summary>
    Private bfc_cpy As Integer      '更新
    Private bfc_rn As Integer       'リネーム
    Private bfc_cr As Integer       '新規
    Private bfc_mv As Integer       '移動
    Private bfc_mkd As Integer      'D作成
    Private bfc_mfd As Integer      'D更新
    Private bfc_del As Integer      '削除
    Private bfc_delm As Integer     '削除m
    Private bfc_dels As Integer     '削除s

    ''' <summary>
    ''' Sink for every progress line, warning and error; its FCan property is polled between steps
    ''' as the cancel signal.
    ''' </summary>
    Private BW As BWrkr
#Region "世代管理"

    ''' <summary>
    ''' Retires destination file b into numbered generations. GetSKDrs lists the existing
    ''' generations of b.nm; if drs(0) Mach-es b, b is deleted instead of becoming another
    ''' generation. Otherwise every generation shifts up one slot, and b then moves into generation
    ''' 1. Example with o.SK = 3 and generations 1 to 3 present: 3 is removed, 2 becomes 3, 1
    ''' becomes 2, and b becomes 1. It returns False as soon as a delete, shift, folder creation or
    ''' move fails.
    ''' </summary>
    Private Function SCpyF(ByRef b As BItem, ByRef o As boption) As Boolean
        BW.Prg("世代管理調整中", WCStat.chk, "[世代] " & b.nm, b.ps)
        '世代数調整（古い世代の削除、最後に最新世代作成）
        Dim dps As String = CD(b.ps, "\バックアップ(BT)", "\世代管理(BT)")
        BW.Prg("世代管理調整中", WCStat.chk, "世代ファイルを取得しています ", b.nm)
        Dim drs As List(Of SItem) = GetSKDrs(dps, b.nm)
        ' Folder of generation 1. It is created below only when no generation exists yet;
        ' otherwise generation 1 already holds the file that ShftF moves out, so the folder
        ' exists.
        Dim nps As String = Cmb(dps, NativeMethods.SetSKC(1))
        If drs.Count > 0 Then
            drs.Sort()
            If drs(0).Mach(b) Then
                Return (DelF(b.Pas))
            End If
            ' With drs in ascending generation order, walking from the last index down moves each
            ' generation into a slot that is already free. Walking upward would push generation 1
            ' onto generation 2 before 2 had moved.
            For i = drs.Count - 1 To 0 Step -1
                BW.Prg("世代管理調整中", WCStat.Mv, "世代ファイルをシフトしています " & i, b.nm)
                If Not ShftF(dps, drs(i), o) Then
                    Return False
                End If
            Next
            drs.Clear()
        Else
            If MD(nps) < 0 Then
                Return False
            End If
        End If
        drs = Nothing
        ' relMovF gets no buffer, no generation count and thr False. A locked file therefore comes
        ' back as 2, and any result other than 0 counts as failure here.
        Return relMovF(b.Pas, Cmb(nps, b.nm), Nothing, 0, False, False) = 0
    End Function

    ''' <summary>
    ''' Same generation shift as the other overload, except that the generation folders are located
    ''' from destination item b while the file being retired is the buffered old copy bf. AftCpy and
    ''' AftMovF call it after the new content is already at b. This overload compares drs(0) with bf
    ''' without sorting drs first.
    ''' </summary>
    Private Function SCpyF(ByVal bf As BItem, ByVal b As BItem, ByRef o As boption) As Boolean
        '世代数調整（古い世代の削除、最後に最新世代作成）
        Dim dps As String = CD(b.ps, "\バックアップ(BT)", "\世代管理(BT)")
        BW.Prg("世代管理調整中", WCStat.chk, "世代ファイルを取得しています ", b.nm)
        Dim drs As List(Of SItem) = GetSKDrs(dps, b.nm)
        Dim nps As String = Cmb(dps, NativeMethods.SetSKC(1))
        If drs.Count > 0 Then
            If drs(0).Mach(bf) Then
                Return (DelF(bf.Pas))
            End If
            For i = drs.Count - 1 To 0 Step -1
                BW.Prg("世代管理調整中", WCStat.Mv, "世代ファイルをシフトしています " & i, b.nm)
                If Not ShftF(dps, drs(i), o) Then
                    Return False
                End If
            Next
            drs.Clear()
        Else
            If MD(nps) < 0 Then
                Return False
            End If
        End If
        drs = Nothing
        Return relMovF(bf.Pas, Cmb(nps, bf.nm), Nothing, 0, False, False) = 0
    End Function

    ''' <summary>
    ''' Moves generation si up one slot, or discards it once si.sc has reached o.SK. Example with SK
    ''' = 3: sc 2 moves to the folder for 3, and sc 3 is discarded. With SKTrsh set it first tries
    ''' the recycle bin; if that fails it logs a warning and falls back to DelF. The warning text
    ''' attributes the failure to paths over 247 characters.
    ''' </summary>
    Private Function ShftF(ByVal dps As String, ByRef si As SItem, ByRef o As boption) As Boolean
        If si.sc >= o.SK Then
            'ゴミ箱削除ON
            If o.SKTrsh Then
                If Trash(si.Pas) Then
                    Return True
                Else
                    BW.War("(世代管理)ゴミ箱移動できずに削除しました。", "世代管理で、世代数を超えた古いファイルの削除を実行中に例外が発生しました。パス文字列が２４７文字を超えたためゴミ箱に入らず、直接削除しました。", si.Pas, "")
                End If
            End If
            Return DelF(si.Pas)
        End If
        ' The next slot keeps the name and changes only the generation folder. MD returns 1 when
        ' that folder already exists, and that result is accepted.
        Dim nsi As New SItem(Cmb(dps, NativeMethods.SetSKC(si.sc + 1)), si.sc + 1, si.nm)
        If MD(nsi.ps) < 0 Then
            Return False
        End If
        Return relMovF(si.Pas, nsi.Pas, Nothing, 0, False, False) = 0
    End Function

    ''' <summary>
    ''' Retires a whole destination folder into generations. Each file goes through SCpyF, each
    ''' subfolder recurses, and the folder itself is then removed with DelD. b.Items must already be
    ''' filled, for example by GetBObjs. With an empty Items list nothing is retired, and DelD
    ''' removes the folder together with anything still inside it.
    ''' </summary>
    Private Function SCpyD(ByRef b As BdItem, ByRef o As boption) As Boolean
        Dim wi As BItem, wd As BdItem
        For Each itm In b.Items
            If itm.GetType Is GetType(BItem) Then
                wi = DirectCast(itm, BItem)
                If Not SCpyF(wi, o) Then
                    Return False
                End If
            Else
                wd = DirectCast(itm, BdItem)
                If Not SCpyD(wd, o) Then
                    Return False
                End If
            End If
        Next
        Return DelD(b.Pas)
    End Function

    ''' <summary>
    ''' Pairs each item of buffered folder bf with the same-named item of destination bd, so SCpyF
    ''' files the generations under bd's paths. bext and bdext remove each match from bd.Items so it
    ''' is paired only once. When no match exists they build a new item from bd's path and the name.
    ''' bf itself is removed at the end.
    ''' </summary>
    Private Function SCpyD(ByRef bf As BdItem, ByRef bd As BdItem, ByRef o As boption) As Boolean
        Dim wf As BItem, wdf As BdItem, sf As BItem, sdf As BdItem
        For Each itm In bf.Items
            If itm.GetType Is GetType(BItem) Then
                wf = DirectCast(itm, BItem)
                sf = bext(bd, wf)
                If Not SCpyF(wf, sf, o) Then
                    Return False
                End If
            Else
                wdf = DirectCast(itm, BdItem)
                sdf = bdext(bd, wdf)
                If Not SCpyD(wdf, sdf, o) Then
                    Return False
                End If
            End If
        Next
        Return DelD(bf.Pas)
    End Function

    ''' <summary>
    ''' Linear search for an exact BItem with the same name; under Option Compare Text the name test
    ''' ignores case. Removing the match mutates b.Items.
    ''' </summary>
    Private Shared Function bext(ByRef b As BdItem, ByRef bf As BItem) As BItem
        Dim itm As wItem
        For i = 0 To b.Items.Count - 1
            itm = b.Items(i)
            If itm.GetType Is GetType(BItem) AndAlso itm.nm = bf.nm Then
                b.Items.RemoveAt(i)
                Return DirectCast(itm, BItem)
            End If
        Next
        Return New BItem(b.Pas, bf.nm)
    End Function

    ''' <summary>
    ''' Folder counterpart of bext. A missing match yields a new BdItem built from b's path and bf's
    ''' name.
    ''' </summary>
    Private Shared Function bdext(ByRef b As BdItem, ByRef bf As BdItem) As BdItem
        Dim itm As wItem
        For i = 0 To b.Items.Count - 1
            itm = b.Items(i)
            If itm.GetType Is GetType(BdItem) AndAlso itm.nm = bf.nm Then
                b.Items.RemoveAt(i)
                Return DirectCast(itm, BdItem)
            End If
        Next
        Return New BdItem(b.Pas, bf.nm)
    End Function

    ''' <summary>
    ''' Probes generation folders 1, 2, 3 and so on under ps, stopping at the first one that has no
    ''' file named nm. The format pads with zeros and copies its other characters literally, so s =
    ''' 1 gives ＜BT001＞ and s = 12 gives ＜BT012＞. A gap hides later generations: if generation 2 is
    ''' missing, generation 3 is never listed.
    ''' </summary>
    Friend Shared Function GetSKDrs(ByVal ps As String, ByVal nm As String) As List(Of SItem)
        Dim r As New List(Of SItem)
        Dim wfd As New NativeMethods.WIN32_FIND_DATA
        Dim s As Integer
        s = 1
        While (GetInfo(Cmb(ps, s.ToString("＜BT000＞"), nm), wfd))
            ' Each SItem keeps its generation number plus the file's last write time, size and
            ' attributes from the find data.
            r.Add(New SItem(Cmb(ps, s.ToString("＜BT000＞")), s, nm, wfd.LWd, wfd.Size, wfd.Attrib))
            s = s + 1
        End While
        Return r
    End Function

#End Region

#Region "テンプ処理"

    ''' <summary>
    ''' Fills b.Items recursively with the files and subfolders found on disk, skipping empty names,
    ''' dot entries and Thumbs.db. Each subfolder is filled before it is added, so every BdItem
    ''' carries its full subtree. The Using block closes the find handle even when a recursive call
    ''' returns early. If Zokko refuses to start the enumeration, b simply keeps no items.
    ''' </summary>
    Private Function GetBObjs(ByRef b As BdItem) As Boolean
        Dim fd As New NativeMethods.WIN32_FIND_DATA

        Using sh As NativeMethods.SafeFindHandle = NativeMethods.FFF(b.Pas, "*", fd)
            If Zokko(sh, b.Pas) Then
                Dim irt As BdItem
                Do
                    Select Case fd.Fname
                        Case Is = "", ".", "..", "Thumbs.db"
                            'パス：なし　とばす
                        Case Else
                            If fd.Dir Then
                                irt = New BdItem(b.Pas, fd)
                                If Not GetBObjs(irt) Then
                                    Return False
                                End If

                                b.Items.Add(irt)
                            Else
                                b.Items.Add(New BItem(b.Pas, fd))
                            End If
                    End Select
                Loop While FNF(sh, fd, b.Pas)
            End If
        End Using
        Return True
    End Function

#End Region

#Region "IO処理"

    ''' <summary>
    ''' Warning helper: appends the operation kind t and the exception text to msg, filed under the
    ''' current job title.
    ''' </summary>
    Private Sub WR(ByVal x As Exception, ByVal msg As String, ByVal t As String, ByVal a As String, ByVal b As String)
        BW.War(jt, msg & " (" & t & ")<システムメッセージ>" & vbCrLf & x.ToString, a, b)
    End Sub

    ''' <summary>
    ''' Error helpers pass the job title and the summary from ec, so each logged error carries the
    ''' run's counts so far.
    ''' </summary>
    Private Sub ER(ByVal x As Exception, ByVal msg As String, ByVal typ As String, ByVal a As String, ByVal b As String)
        BW.Err(x, msg, a, b, jt, typ, ec)
    End Sub

    Private Sub ER(ByVal msg As String, ByVal typ As String, ByVal a As String, ByVal b As String)
        BW.Err(msg, a, b, jt, typ, ec)
    End Sub

    ''' <summary>
    ''' Native progress callback used by CopyFileEx and MoveFileWithProgress through
    ''' NativeMethods.CPr. Once can is True it returns PROGRESS_CANCEL, which makes the native call
    ''' fail; the error mappers log that as cancelled under code &amp;H800704D3. Otherwise it
    ''' forwards the bytes transferred and the total to the progress display.
    ''' </summary>
    Private Function CpyPrgrssHndlr(ByVal total As Long, ByVal tran As Long, ByVal strmSz As Long, ByVal StrmBytTrns As Long, ByVal dwStreamNumber As UInt32, ByVal reason As NativeMethods.CopyProgressCallbackReason, ByVal hSourceFile As IntPtr, ByVal hDestinationFile As IntPtr, ByVal lpData As IntPtr) As NativeMethods.CopyProgressResult
        If can Then
            Return NativeMethods.CopyProgressResult.PROGRESS_CANCEL
        Else
            BW.FPer(tran, total)
            Return (NativeMethods.CopyProgressResult.PROGRESS_CONTINUE)
        End If
    End Function

    ''' <summary>
    ''' Tests the path against each Alps pattern with Like; under Option Compare Text the match
    ''' ignores case. It returns False when no pattern matches.
    ''' </summary>
    Private Function thrchk(ByVal afl As String) As Boolean
        For Each alp As String In Alps
            If afl Like alp Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Creates one folder. Returns 0 when created, 1 for &amp;H800700B7, and -1 after logging any
    ''' other failure. On a not-found or too-long error it retries after LDps, or after creating
    ''' dr(ps) first unless ps is a drive root.
    ''' </summary>
    Private Function MD(ByVal ps As String) As Integer
        ' Example: creating D:\a\b\c when only D:\a exists fails with a not-found code. MD(D:\a\b)
        ' runs first and returns 0, then the retry creates c. Each missing level recurses one
        ' parent up, and IsRoot stops the climb at a drive root.
        Try
            If NativeMethods.CreateDirectory(ps, IntPtr.Zero) Then Return 0
            ' The HRESULT is read straight after the native call, before anything else can
            ' overwrite the thread's last error.
            Dim hr As Integer = Marshal.GetHRForLastWin32Error
            Select Case hr
                Case &H800700B7
                    Return 1
                Case COR_E_PATHTOOLONG, COR_E_DIRECTORYNOTFOUND, STG_E_PATHNOTFOUND
                    If NativeMethods.LDps(ps) Then
                        Return MD(ps)
                    End If
                    If Not IsRoot(ps) AndAlso MD(dr(ps)) >= 0 Then
                        Return MD(ps)
                    End If
            End Select
            ' Reached for any other code, or when neither retry applied. The exception is caught
            ' just below, so the failure is logged once and -1 is returned.
            Marshal.ThrowExceptionForHR(hr)
        Catch ex As Exception
            ER(ex, "フォルダが作成できません。原因を取り除き再処理してください。", "ディレクトリ作成", Nothing, ps)
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Creates folder mps and copies the times and attributes of source folder aps onto it. It
    ''' returns 0 on full success, 2 when the folder was created but InfoCpy failed, 1 when the
    ''' folder already exists, and -1 after logging.
    ''' </summary>
    Private Function MD(ByVal aps As String, ByVal mps As String) As Integer
        Try
            If NativeMethods.CreateDirectory(mps, IntPtr.Zero) Then
                If InfoCpy(aps, mps) Then
                    Return 0
                Else
                    Return 2
                End If
            End If
            Dim hr As Integer = Marshal.GetHRForLastWin32Error
            Select Case hr
                Case &H800700B7
                    Return 1
                Case COR_E_PATHTOOLONG, COR_E_DIRECTORYNOTFOUND, STG_E_PATHNOTFOUND
                    ' The retry runs when LDps reports True for either path; Or evaluates both
                    ' calls.
                    If NativeMethods.LDps(aps) Or NativeMethods.LDps(mps) Then
                        Return MD(aps, mps)
                    End If
                    Dim adr As String = dr(aps)
                    Dim mdr As String = dr(mps)
                    ' When source and destination parents share a name, the parent is created with
                    ' MD(adr, mdr), so it also receives the source's times and attributes;
                    ' otherwise the plain overload creates it. Example: for aps = A:\dir\dir1 and
                    ' mps = B:\bk\dir\dir1, both parents are named dir, so B:\bk\dir is made from
                    ' A:\dir first.
                    If Not IsNull(nm(adr)) AndAlso nm(adr) = nm(mdr) Then
                        '親のディレクトリ名が同じ（Ａ：\dir1のコピー待ちでＡ：\dirがある場合）
                        If MD(adr, mdr) < 0 Then
                            ' Jumping to ERR rethrows this folder's own code, so the logged
                            ' exception describes the requested folder and not its parent.
                            GoTo ERR
                        Else
                            Return MD(aps, mps)
                        End If
                    Else
                        If MD(mdr) >= 0 Then
                            Return MD(aps, mps)
                        End If
                    End If
            End Select
ERR:
            Marshal.ThrowExceptionForHR(hr)
        Catch ex As Exception
            ER(ex, "フォルダが作成できません。原因を取り除き再処理してください。", "ディレクトリ作成", aps, mps)
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Folder-create command: c.b is the destination and c.t the source, and info is copied with
    ''' the TdItem overload of InfoCpy. When the parent is missing it switches to the string
    ''' overload, so retries copy info from the source path.
    ''' </summary>
    Private Function MD(ByRef c As Dcmd) As Integer
        Try
            If NativeMethods.CreateDirectory(c.b.Pas, IntPtr.Zero) Then
                If InfoCpy(c.b, c.t) Then
                    Return 0
                Else
                    Return 2
                End If
            End If
            Dim hr As Integer = Marshal.GetHRForLastWin32Error
            Select Case hr
                Case &H800700B7
                    Return 1
                Case COR_E_PATHTOOLONG, COR_E_DIRECTORYNOTFOUND, STG_E_PATHNOTFOUND
                    Dim aps As String = c.t.Pas
                    Dim mps As String = c.b.Pas
                    If NativeMethods.LDps(aps) Or NativeMethods.LDps(mps) Then
                        Return MD(aps, mps)
                    End If
                    Dim adr As String = c.t.ps
                    Dim mdr As String = c.b.ps
                    If Not IsNull(nm(adr)) AndAlso nm(adr) = nm(mdr) Then
                        '親のディレクトリ名が同じ（Ａ：\dir1のコピー待ちでＡ：\dirがある場合）
                        If MD(adr, mdr) < 0 Then
                            GoTo ERR
                        Else
                            Return MD(aps, mps)
                        End If
                    Else
                        If MD(mdr) >= 0 Then
                            Return MD(aps, mps)
                        End If
                    End If
            End Select
ERR:
            Marshal.ThrowExceptionForHR(hr)
        Catch ex As Exception
            ER(ex, "フォルダが作成できません。原因を取り除き再処理してください。", "ディレクトリ作成", c.b.Pas, c.t.Pas)
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Copies creation and last-write times, then attributes, from folder aps onto bps. It returns
    ''' True without doing anything when aps is empty, the two names differ, or aps's attributes
    ''' cannot be read, so those cases never count as failures. False comes only from a failed
    ''' SetFileTime or SetAt.
    ''' </summary>
    Private Function InfoCpy(ByVal aps As String, ByVal bps As String) As Boolean
        If IsNull(aps) Then Return True
        If nm(aps) <> nm(bps) Then Return True
        Dim Wad As New NativeMethods.WIN32_FILE_ATTRIBUTE_DATA
        If Not NativeMethods.GetAtEX(aps, Wad) Then Return True
        Try
            '属性を先にするとセットした時刻情報が変更されるので注意
            Using sh As NativeMethods.SafeDirHndle = NativeMethods.GetWHndle(bps)
                If Not NativeMethods.SetFileTime(sh, Wad.CRLng, 0, Wad.LWLng) Then
                    Try
                        Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error)
                    Catch ex As Exception
                        ER(ex, "コピー先の時刻情報の設定に失敗しました。", "属性コピー", aps, bps)
                        Return False
                    End Try
                End If
            End Using
        Catch ex As FileNotFoundException

        Catch ex As DirectoryNotFoundException

        Catch ex As Exception
            ' Any other exception skips the attribute step and still reports success. A missing
            ' file or folder instead falls through to SetAt below.
            Return True
        End Try

        Return SetAt(bps, Wad.Att)
    End Function

    ''' <summary>
    ''' Applies the source's recorded last-write time t.lwd and attributes t.at to destination
    ''' folder b. The creation and access arguments are passed as 0. Every exception ends in True:
    ''' the missing-path catches fall through to the final Return True, and the general catch
    ''' returns it directly.
    ''' </summary>
    Private Function InfoCpy(ByVal b As BdItem, ByRef t As TdItem) As Boolean
        Try
            '属性を先にするとセットした時刻情報が変更されるので注意
            Using sh As NativeMethods.SafeDirHndle = NativeMethods.GetWHndle(b.Pas)
                If Not NativeMethods.SetFileTime(sh, 0, 0, t.lwd) Then
                    Try
                        Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error)
                    Catch ex As Exception
                        ER(ex, "コピー先の時刻情報の設定に失敗しました。", "属性コピー", t.Pas, b.Pas)
                        Return False
                    End Try
                End If
            End Using
            Return SetAt(b.Pas, CInt(t.at))
        Catch ex As FileNotFoundException

        Catch ex As DirectoryNotFoundException

        Catch ex As Exception
            Return True
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Sets attributes, retrying after LDps for not-found codes or after LFps for the path-denied
    ''' code when those calls return True. Callers pass 0 to clear read-only before deleting. Any
    ''' remaining failure is logged and returns False.
    ''' </summary>
    Private Function SetAt(ByVal ps As String, ByVal at As Integer) As Boolean
        Try
            If NativeMethods.SetFileAttributes(ps, at) Then
                Return True
            Else
                Dim hr As Integer = Marshal.GetHRForLastWin32Error
                Select Case hr
                    Case COR_E_FILENOTFOUND, COR_E_DIRECTORYNOTFOUND, STG_E_PATHNOTFOUND
                        If NativeMethods.LDps(ps) Then
                            Return SetAt(ps, at)
                        End If
                    Case COR_E_EPATHDENYED
                        If NativeMethods.LFps(ps) Then
                            Return SetAt(ps, at)
                        End If
                End Select
                Marshal.ThrowExceptionForHR(hr)
            End If
        Catch ex As Exception
            ER(ex, "属性のセットに失敗しました。(" & at & ")", "属性セット", Nothing, ps)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns the attributes, retrying after LDps or LFps in the same way as SetAt.
    ''' GetFileAttributes signals failure with all bits set, which reads as a negative Integer,
    ''' hence the fa &lt; 0 test. Failures are logged and then rethrown, so callers need their own
    ''' Try; DelF and DelD have one.
    ''' </summary>
    Private Function GetAt(ByVal ps As String) As FileAttributes
        Dim fa As Integer
        Try
            fa = NativeMethods.GetFileAttributes(ps)
            If fa < 0 Then
                Dim hr As Integer = Marshal.GetHRForLastWin32Error
                Select Case hr
                    Case COR_E_FILENOTFOUND, COR_E_DIRECTORYNOTFOUND, STG_E_PATHNOTFOUND
                        If NativeMethods.LDps(ps) Then
                            Return GetAt(ps)
                        End If
                    Case COR_E_EPATHDENYED
                        If NativeMethods.LFps(ps) Then
                            Return GetAt(ps)
                        End If
                End Select
                Marshal.ThrowExceptionForHR(hr)
            Else
                Return CType(fa, FileAttributes)
            End If
        Catch ex As Exception
            ER(ex, "属性の取得に失敗しました。", "属性取得", ps, Nothing)
            Throw ex
        End Try
        Return Nothing
    End Function
#End Region

#Region "コマンドレベル"

    'コマンドレベル------------------
    Private Function cpy(ByVal c As Tcmd) As Boolean
        ' The destination must lie under the backup root S.Btp.Pas; anything else is refused
        ' before the disk is touched.
        If Not Contain(S.Btp.Pas, c.b.Pas) Then
            ER("選択異常", "対象選択で異常が発生しました。C0882", c.t.Pas, c.b.Pas)
            Return False
        End If
        Dim dmk As Boolean = False
        Dim bf As BItem = Nothing
        ' Auto phases enable the Alps skip list in the copy and move error mappers.
        Dim [auto] As Boolean = (c.jb = BWPhase.ABoot OrElse c.jb = BWPhase.Auto)
        If c.b.ext Then
            '既にバックアップ先にファイルが存在する場合、バッファーに退避
            bf = New BItem(c.b, MKBfPas(c.b.ps))
            ' Buffer move results: 1 means the old file was skipped or had vanished, and 2 means
            ' it is in use and is queued with Mi.SetBlst. Both end the command as handled without
            ' copying. -1 stops the run, and only 0 falls through to the copy.
            Select Case relMovF(c.b.Pas, bf.Pas, Nothing, 0, True, [auto])
                Case -1
                    Return False
                Case 1
                    Return True
                Case 2
                    Mi.SetBlst(Faction.MCpy, c)
                    Return True
            End Select
        Else
            '移動元のファイル操作に変更が発生する可能性があるため既存バックアップ先がある場合dmkスイッチ有効
            Select Case MD(c.t.ps, c.b.ps)
                Case 0, 2 : dmk = True
                Case -1 : Return False
            End Select
        End If
        ' The cancel check comes after preparation, so the buffer move or the new folder is undone
        ' before returning.
        If BW.FCan Then '最初のパス１キャンセル選択
            preCBack(bf, c.b.Pas, dmk)
            Return False
        End If
        ' mi True selects the in-use message that suggests the wait and exclude settings. Passing
        ' bf lets CpyErr free space by moving the buffer to temp when no generations are kept.
        Select Case relCpy(c.t.Pas, c.b.Pas, bf, c.op.SK, True, [auto])
            Case 0
                ' Runs only when an old file was buffered. A failure here leaves the new copy in
                ' place and returns False, which stops the run.
                If c.b.ext AndAlso Not AftCpy(bf, c.b, c.op) Then Return False
                c_cpy += 1
                jrprt(DirectCast(c, cmdbase))
            Case 1
                preCBack(bf, c.b.Pas, dmk)
            Case 2
                preCBack(bf, c.b.Pas, dmk)
                Mi.SetBlst(Faction.MCpy, c)
            Case Else
                preCBack(bf, c.b.Pas, dmk)
                Return False
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Auto-phase copy for an Acmd. Both paths are re-read from disk with GetTItem and GetBItem; if
    ''' f.EQL fails for them, the file changed after the command was queued, so it is reported as
    ''' unhandled and skipped with True. Otherwise it follows the same flow as cpy, counts cr_a
    ''' commands as new and others as updates, and records the copied state with SetTItem.
    ''' </summary>
    Private Function cpy_a(ByVal f As Acmd) As Boolean
        If Not Contain(S.Btp.Pas, f.bps) Then
            '書き込み前
            ER("選択異常", "対象選択で異常が発生しました。C0882A", f.tps, f.bps)
            Return False
        End If
        Dim t As TItem = GetTItem(f.tps), b As BItem = GetBItem(f.bps)
        Dim [auto] As Boolean = (f.jb = BWPhase.ABoot OrElse f.jb = BWPhase.Auto)
        If Not f.EQL(b, t) Then
            '処理中に書かれた場合発生するケース
            BW.RAD("　 未対応", "更新済です。対象のファイルは更新頻度が高い可能性があります。自動対象外に登録することをご検討ください。", t.Pas, b.Pas)
            BW.MU()
            Return True
        End If
        Dim dmk As Boolean = False
        Dim bf As BItem = Nothing
        If b.ext Then
            '既にバックアップ先にファイルが存在する場合、バッファーに退避
            bf = New BItem(b, MKBfPas(b.ps))
            Select Case relMovF(b.Pas, bf.Pas, Nothing, 0, True, [auto])
                Case -1
                    Return False
                Case 1
                    Return True
                Case 2
                    Mi.SetBlst(f.op.ID, Faction.MCpy, t.Pas, b.Pas)
                    Return True
            End Select
        Else
            '移動元のファイル操作に変更が発生する可能性があるため既存バックアップ先がある場合dmkスイッチ有効
            Select Case MD(t.ps, b.ps)
                Case 0, 2 : dmk = True
                Case -1 : Return False
            End Select
        End If
        If BW.FCan Then '最初のパス２キャンセル選択
            preCBack(bf, b.Pas, dmk)
            Return False
        End If
        Select Case relCpy(t.Pas, b.Pas, bf, f.op.SK, True, [auto])
            Case 0
                If b.ext AndAlso Not AftCpy(bf, b, f.op) Then Return False
                ' The command kind decides which counter grows, so new files and updates appear
                ' separately in the summaries.
                If f.c = cmdbase.cmd.cr_a Then
                    c_cr += 1
                Else
                    c_cpy += 1
                End If
                f.SetTItem(t, b.ext)
                jrprt(DirectCast(f, cmdbase))
            Case 1
                preCBack(bf, b.Pas, dmk)
            Case 2
                preCBack(bf, b.Pas, dmk)
                Mi.SetBlst(f.op.ID, Faction.MCpy, t.Pas, b.Pas)
            Case Else
                preCBack(bf, b.Pas, dmk)
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Wrapper for a file move: both paths must lie under the backup root, and MovF does the work.
    ''' Only result 0 is counted and reported; 1 and 2 let the run continue, and -1 stops it.
    ''' </summary>
    Private Function mv(ByVal c As Mcmd) As Boolean
        If Not Contain(S.Btp.Pas, c.b.Pas) OrElse Not Contain(S.Btp.Pas, c.m.Pas) Then
            ER("選択異常", "対象選択で異常が発生しました。M0512", c.b.Pas, c.m.Pas)
            Return False
        End If
        Select Case MovF(c)
            Case 0
                c_mv += 1
                jrprt(DirectCast(c, cmdbase))
            Case 1, 2
            Case Else
                Return False
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Moves backup file c.b to c.m inside the destination and returns 0 for done, 1 for skipped, 2
    ''' for in use (queued through Mi.SetBlst) or -1 for error. An existing file at c.m is buffered
    ''' first and retired by AftMovF after the move. Otherwise the parent of c.m is created plainly
    ''' with MD, and dmk marks it for removal on rollback.
    ''' </summary>
    Friend Function MovF(ByRef c As Mcmd) As Integer
        Dim dmk As Boolean = False
        Dim bf As BItem = Nothing
        Dim [auto] As Boolean = (c.jb = BWPhase.ABoot OrElse c.jb = BWPhase.Auto)
        If c.m.ext Then
            '既にバックアップ先にファイルが存在する場合、バッファーに退避
            bf = New BItem(c.m, MKBfPas(c.m.ps))
            Select Case relMovF(c.m.Pas, bf.Pas, Nothing, 0, True, [auto])
                Case 0
                Case 1
                    Return 1
                Case 2
                    Mi.SetBlst(c.op.ID, Faction.MMov, c.b.Pas, c.m.Pas)
                    Return 2
                Case Else
                    Return -1
            End Select
        Else
            '移動先のファイル操作に変更が発生する可能性があるため既存バックアップ先がある場合dmkスイッチ有効
            Select Case MD(c.m.ps)
                Case 0, 2 : dmk = True
                Case -1 : Return -1
            End Select
        End If
        If BW.FCan Then '最初のパス１キャンセル選択
            preMBackF(bf, c.m.Pas, dmk)
            Return -1
        End If
        Select Case relMovF(c.b.Pas, c.m.Pas, bf, c.op.SK, True, [auto])
            Case 0
                If Not AftMovF(bf, c.m, c.op) Then
                    Return -1
                End If
            Case 1
                preMBackF(bf, c.m.Pas, dmk)
                Return 1
            Case 2
                ' For an in-use result, the pair is queued for a later attempt and then the
                ' preparation is rolled back.
                Mi.SetBlst(c.op.ID, Faction.MMov, c.b.Pas, c.m.Pas)
                preMBackF(bf, c.m.Pas, dmk)
                Return 2
            Case Else
                preMBackF(bf, c.m.Pas, dmk)
                Return -1
        End Select
        Return 0
    End Function
    ''' <summary>
    ''' Folder move wrapper with the same root check and result handling as the file version.
    ''' </summary>
    Private Function mv(ByVal c As Mdcmd) As Boolean
        If Not Contain(S.Btp.Pas, c.b.Pas) OrElse Not Contain(S.Btp.Pas, c.m.Pas) Then
            ER("選択異常", "対象選択で異常が発生しました。DM0512", c.b.Pas, c.m.Pas)
            Return False
        End If
        Select Case MovD(c)
            Case 0
                c_mv += 1
                jrprt(DirectCast(c, cmdbase))
            Case 1, 2
            Case Else
                Return False
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Folder version of MovF. relMovD takes no skip-list argument, and Mi.SetBlst receives the
    ''' paths through ED. If the rollback after an in-use result fails, the result becomes -1
    ''' instead of 2.
    ''' </summary>
    Friend Function MovD(ByRef c As Mdcmd) As Integer
        Dim dmk As Boolean = False
        Dim bf As BdItem = Nothing
        If c.m.ext Then
            '既にバックアップ先にフォルダが存在する場合、バッファーに退避
            bf = New BdItem(c.m, MKBfPas(c.m.ps))
            Select Case relMovD(c.m.Pas, bf.Pas, Nothing, 0, True)
                Case 0
                Case 1
                    Return 1
                Case 2
                    Mi.SetBlst(c.op.ID, Faction.MMov, ED(c.b.Pas), ED(c.m.Pas))
                    Return 2
                Case Else
                    Return -1
            End Select
        Else
            '移動先のファイル操作に変更が発生する可能性があるため既存バックアップ先がある場合dmkスイッチ有効
            Select Case MD(c.m.ps)
                Case 0, 2 : dmk = True
                Case -1 : Return -1
            End Select
        End If
        If BW.FCan Then '最初のパス１キャンセル選択
            preMBackD(bf, c.m.Pas, dmk)
            Return -1
        End If
        Select Case relMovD(c.b.Pas, c.m.Pas, bf, c.op.SK, True)
            Case 0
                If Not AftMovD(bf, c.m, c.op) Then
                    Return -1
                End If
            Case 1
                preMBackD(bf, c.m.Pas, dmk)
                Return 1
            Case 2
                If Not preMBackD(bf, c.m.Pas, dmk) Then
                    Return -1
                End If
                Mi.SetBlst(c.op.ID, Faction.MMov, ED(c.b.Pas), ED(c.m.Pas))
                Return 2
            Case Else
                preMBackD(bf, c.m.Pas, dmk)
                Return -1
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Rename wrapper; only result 0 is counted and reported.
    ''' </summary>
    Private Function rn(ByVal c As Mcmd) As Boolean
        If Not Contain(S.Btp.Pas, c.b.Pas) OrElse Not Contain(S.Btp.Pas, c.m.Pas) Then
            ER("選択異常", "対象選択で異常が発生しました。R0512", c.b.Pas, c.m.Pas)
            Return False
        End If
        Select Case RenF(c)
            Case 0
                c_rn += 1
                jrprt(DirectCast(c, cmdbase))
            Case 1, 2
            Case Else
                Return False
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Rename inside the destination. It follows the same flow and results as MovF, but in-use
    ''' items are queued as Faction.MRen.
    ''' </summary>
    Friend Function RenF(ByRef c As Mcmd) As Integer
        Dim dmk As Boolean = False
        Dim bf As BItem = Nothing
        Dim [auto] As Boolean = (c.jb = BWPhase.ABoot OrElse c.jb = BWPhase.Auto)
        ' smn is True when the names differ only by case, e.g. Report.txt renamed to REPORT.TXT.
        ' On a case-insensitive file system c.m then names the very file c.b, so buffering it
        ' would move the source away; the else branch is taken instead.
        Dim smn As Boolean = (String.Compare(c.b.nm, c.m.nm, True) = 0)
        If c.m.ext AndAlso Not smn Then
            '既にバックアップ先にファイルが存在する場合、バッファーに退避
            bf = New BItem(c.m, MKBfPas(c.m.ps))
            Select Case relMovF(c.m.Pas, bf.Pas, Nothing, 0, True, [auto])
                Case 0
                Case 1
                    Return 1
                Case 2
                    Mi.SetBlst(c.op.ID, Faction.MRen, c.b.Pas, c.m.Pas)
                    Return 2
                Case Else
                    Return -1
            End Select
        Else
            '移動先のファイル操作に変更が発生する可能性があるため既存バックアップ先がある場合dmkスイッチ有効
            Select Case MD(c.m.ps)
                Case 0, 2 : dmk = True
                Case -1 : Return -1
            End Select
        End If
        If BW.FCan Then '最初のパス１キャンセル選択
            preMBackF(bf, c.m.Pas, dmk)
            Return -1
        End If
        Select Case relMovF(c.b.Pas, c.m.Pas, bf, c.op.SK, True, [auto])
            Case 0
                If Not AftMovF(bf, c.m, c.op) Then
                    Return -1
                End If
            Case 1
                preMBackF(bf, c.m.Pas, dmk)
                Return 1
            Case 2
                Mi.SetBlst(c.op.ID, Faction.MRen, c.b.Pas, c.m.Pas)
                preMBackF(bf, c.m.Pas, dmk)
                Return 2
            Case Else
                preMBackF(bf, c.m.Pas, dmk)
                Return -1
        End Select
        Return 0
    End Function
    ''' <summary>
    ''' Folder rename wrapper with the same checks and counting as the file version.
    ''' </summary>
    Private Function rn(ByVal c As Mdcmd) As Boolean
        If Not Contain(S.Btp.Pas, c.b.Pas) OrElse Not Contain(S.Btp.Pas, c.m.Pas) Then
            ER("選択異常", "対象選択で異常が発生しました。DR0512", c.b.Pas, c.m.Pas)
            Return False
        End If
        Select Case RenD(c)
            Case 0
                c_rn += 1
                jrprt(DirectCast(c, cmdbase))
            Case 1, 2
            Case Else
                Return False
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Folder rename with the same case-only name check as RenF, and the same results and in-use
    ''' rollback rule as MovD.
    ''' </summary>
    Friend Function RenD(ByRef c As Mdcmd) As Integer
        Dim dmk As Boolean = False
        Dim bf As BdItem = Nothing
        Dim smn As Boolean = (String.Compare(c.b.nm, c.m.nm, True) = 0)
        If c.m.ext AndAlso Not smn Then
            '既にバックアップ先にフォルダが存在する場合、バッファーに退避
            bf = New BdItem(c.m, MKBfPas(c.m.ps))
            Select Case relMovD(c.m.Pas, bf.Pas, Nothing, 0, True)
                Case 0
                Case 1
                    Return 1
                Case 2
                    Mi.SetBlst(c.op.ID, Faction.MRen, ED(c.b.Pas), ED(c.m.Pas))
                    Return 2
                Case Else
                    Return -1
            End Select
        Else
            '移動先のファイル操作に変更が発生する可能性があるため既存バックアップ先がある場合dmkスイッチ有効
            Select Case MD(c.m.ps)
                Case 0, 2 : dmk = True
                Case -1 : Return -1
            End Select
        End If
        If BW.FCan Then '最初のパス１キャンセル選択
            preMBackD(bf, c.m.Pas, dmk)
            Return -1
        End If
        Select Case relMovD(c.b.Pas, c.m.Pas, bf, c.op.SK, True)
            Case 0
                If Not AftMovD(bf, c.m, c.op) Then
                    Return -1
                End If
            Case 1
                preMBackD(bf, c.m.Pas, dmk)
                Return 1
            Case 2
                If Not preMBackD(bf, c.m.Pas, dmk) Then
                    Return -1
                End If
                Mi.SetBlst(c.op.ID, Faction.MRen, ED(c.b.Pas), ED(c.m.Pas))
                Return 2
            Case Else
                preMBackD(bf, c.m.Pas, dmk)
                Return -1
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Deletes one file and returns True once it is gone. For not-found and path errors it retries
    ''' after LFps; when LFps declines, the file is taken as already absent and True is returned.
    ''' Access denied on a read-only file clears the attributes with SetAt(…, 0) and retries. Other
    ''' failures are logged and return False.
    ''' </summary>
    Private Function DelF(ByVal bfl As String) As Boolean
        Try
            If NativeMethods.DeleteFile(bfl) Then
                Return True
            Else
                Dim hr As Integer = Marshal.GetHRForLastWin32Error
                Select Case hr
                    Case COR_E_DIRECTORYNOTFOUND, COR_E_FILENOTFOUND, STG_E_PATHNOTFOUND, COR_E_PATHTOOLONG, COR_E_EPATHDENYED
                        If NativeMethods.LFps(bfl) Then
                            Return DelF(bfl)
                        Else
                            Return True
                        End If
                    Case COR_E_ACCESSDENIED
                        ' GetAt throws on failure; the Catch below turns that into a logged False.
                        If (GetAt(bfl) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                            If SetAt(bfl, 0) Then
                                Return DelF(bfl)
                            End If
                        End If
                End Select
                Marshal.ThrowExceptionForHR(hr)
            End If
        Catch ex As Exception
            ER(ex, "ファイルの削除に失敗しました。", "ファイル削除", Nothing, bfl)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Removes a folder. When RemoveDirectory reports it is not empty, the files are deleted first,
    ''' then each subfolder recursively, and the removal is retried. A missing folder counts as
    ''' removed unless LDps allows a retry, and a read-only folder has its attributes cleared and is
    ''' retried.
    ''' </summary>
    Private Function DelD(ByVal bps As String) As Boolean
        Try
            If NativeMethods.RemoveDirectory(bps) Then
                Return True
            Else
                Dim hr As Integer = Marshal.GetHRForLastWin32Error
                Select Case hr
                    Case DELD_E_NOT_EMPTY
                        ' GetFObjsD also lists Thumbs.db, so that file does not block removal, but
                        ' it omits the recycle bin, system volume and page or hibernation file
                        ' names. A folder that is not empty but yields no listed entry, such as
                        ' one holding only $RECYCLE.BIN, is logged as an error.
                        Dim fl As New List(Of String), dl As New List(Of String)
                        If GetFObjsD(bps, fl, dl) Then
                            If fl.Count = 0 AndAlso dl.Count = 0 Then
                                ER("オブジェクトは存在しているが、情報の取得に失敗しました。", "フォルダ削除（配下取得）", Nothing, bps)
                                Return False
                            End If
                            For i = 0 To fl.Count - 1
                                If Not DelF(fl(i)) Then
                                    Return False
                                End If
                            Next
                            For i = 0 To dl.Count - 1
                                If Not DelD(dl(i)) Then
                                    Return False
                                End If
                            Next
                            fl.Clear() : fl = Nothing
                            dl.Clear() : dl = Nothing
                        End If
                        ' Retry after emptying. If a listed item could not be removed, the loops
                        ' above have already returned False.
                        Return DelD(bps)
                    Case COR_E_DIRECTORYNOTFOUND, COR_E_FILENOTFOUND, STG_E_PATHNOTFOUND, COR_E_PATHTOOLONG, COR_E_EPATHDENYED
                        If NativeMethods.LDps(bps) Then
                            Return DelD(bps)
                        Else
                            Return True
                        End If
                    Case COR_E_ACCESSDENIED
                        If (GetAt(bps) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                            If SetAt(bps, 0) Then
                                Return DelD(bps)
                            End If
                        End If
                End Select
                Marshal.ThrowExceptionForHR(hr)
            End If
        Catch ex As Exception
            ER(ex, "削除処理で例外が発生しました。", "フォルダ削除", Nothing, bps)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Deletes backup file c.b in one of three modes set by c.op: SK &gt; 0 retires it into
    ''' generations (c_dels), DE &lt; 0 deletes it outright (c_del), and otherwise it is moved to
    ''' c.m (c_delm) after c.m's parent is created. The second root check is skipped when c.m is
    ''' Nothing.
    ''' </summary>
    Private Function del(ByVal c As Mcmd) As Boolean
        If Not Contain(S.Btp.Pas, c.b.Pas) Then
            ER("選択異常", "対象選択で異常が発生しました。DE013", c.b.Pas, If(c.m Is Nothing, "", c.m.Pas))
            Return False
        End If
        If c.m IsNot Nothing AndAlso Not Contain(S.Btp.Pas, c.m.Pas) Then
            ER("選択異常", "対象選択で異常が発生しました。DE014", c.b.Pas, c.m.Pas)
            Return False
        End If
        If c.op.SK > 0 Then
            If Not SCpyF(c.b, c.op) Then
                Return False
            End If
            c_dels += 1
        ElseIf c.op.DE < 0 Then
            If Not DelF(c.b.Pas) Then
                Return False
            End If
            c_del += 1
        Else
            If MD(c.m.ps) < 0 Then
                Return False
            End If
            Select Case relMovF(c.b.Pas, c.m.Pas, Nothing, 0, False, False)
                Case 0 : c_delm += 1
                ' A locked file is queued for later, and the command is still reported below.
                Case 2 : Mi.SetBlst(c.op.ID, Faction.MMov, c.b.Pas, c.m.Pas)
                Case Else : Return False
            End Select
        End If
        jrprt(DirectCast(c, cmdbase))
        Return True
    End Function

    ''' <summary>
    ''' Folder delete with the same three modes. If the folder still exists, the generation mode
    ''' loads its tree with GetBObjs when Items is empty. If it no longer exists, the move mode (DE
    ''' &gt; -1 and SK = 0) creates c.m.Pas as an empty folder, clears c.b and counts a move.
    ''' Otherwise DelD runs, which returns True for a missing folder unless LDps allows a retry.
    ''' </summary>
    Private Function del(ByVal c As Mdcmd) As Boolean
        If Not Contain(S.Btp.Pas, c.b.Pas) Then
            ER("選択異常", "対象選択で異常が発生しました。DED013", c.b.Pas, If(c.m Is Nothing, "", c.m.Pas))
            Return False
        End If
        If c.m IsNot Nothing AndAlso Not Contain(S.Btp.Pas, c.m.Pas) Then
            ER("選択異常", "対象選択で異常が発生しました。DED014", c.b.Pas, c.m.Pas)
            Return False
        End If
        If LSIO.GetFexst(c.b.Pas) Then
            If c.op.SK > 0 Then
                If c.b.Items.Count = 0 Then
                    GetBObjs(c.b)
                End If
                If Not SCpyD(c.b, c.op) Then
                    Return False
                End If
                c_dels += 1
            ElseIf c.op.DE < 0 Then
                If Not DelD(c.b.Pas) Then
                    Return False
                End If
                c_del += 1
            Else
                If MD(c.m.ps) < 0 Then
                    Return False
                End If
                Select Case relMovD(c.b.Pas, c.m.Pas, Nothing, 0, False)
                    Case 0 : c_delm += 1
                    Case 2 : Mi.SetBlst(c.op.ID, Faction.MMov, ED(c.b.Pas), ED(c.m.Pas))
                    Case Else : Return False
                End Select
            End If
        Else
            If c.op.DE > -1 AndAlso c.op.SK = 0 Then
                If MD(c.m.Pas) < 0 Then
                    Return False
                End If
                If Not DelD(c.b.Pas) Then
                    Return False
                End If
                c_delm += 1
            Else
                If Not DelD(c.b.Pas) Then
                    Return False
                End If
                c_del += 1
            End If
        End If
        jrprt(DirectCast(c, cmdbase))
        Return True
    End Function

    ''' <summary>
    ''' Removes folder c.b; the root check is made on its parent path c.b.ps.
    ''' </summary>
    Private Function del(ByVal c As Dcmd) As Boolean
        If Not Contain(S.Btp.Pas, c.b.ps) Then
            ER("選択異常", "対象選択で異常が発生しました。DE015", Nothing, c.b.ps)
            Return False
        End If
        If Not DelD(c.b.Pas) Then
            Return False
        End If
        c_del += 1
        jrprt(DirectCast(c, cmdbase))
        Return True
    End Function

    ''' <summary>
    ''' Sends one path to the recycle bin with SHFileOperation's delete function. pFrom takes a list
    ''' that ends in a double null: one vbNullChar is appended here, and string marshaling adds the
    ''' other. A zero return means success; exceptions are logged and return False.
    ''' </summary>
    Private Function Trash(ByVal ps As String) As Boolean
        Try
            Dim Rct As Integer
            Dim shfo As New NativeMethods.SHFILEOPSTRUCT
            With shfo
                .hwnd = System.IntPtr.Zero
                .wFunc = NativeMethods.FO.DELETE
                .pFrom = ps & vbNullChar
                .pTo = Nothing
                .fFlags = &H54
                .fAnyOperationsAborted = True
                .hNameMappings = System.IntPtr.Zero
                .lpszProgressTitle = Nothing
            End With
            Rct = NativeMethods.SHFileOperation(shfo)
            Return (Rct = 0)
        Catch ex As Exception
            ER(ex, "ゴミ箱移動処理で例外が発生しました。", "ゴミ箱移動失敗", Nothing, ps)
            Return False
        End Try
    End Function
#End Region

#Region "退避ディレクトリ処理"
    ''' <summary>
    ''' Creates a new buffer folder in dr and returns its path. MD returns 1 when a name is taken,
    ''' so numbered names are tried next: with $LSBT_Buf and $LSBT_Buf_1 present, the result is
    ''' $LSBT_Buf_2. The loop ends at the first result that is not above 0. Attribute value 2 is
    ''' then applied with SetAt.
    ''' </summary>
    Private Function MKBfPas(ByVal dr As String) As String
        Dim nps As String = Cmb(dr, "$LSBT_Buf"), i As Integer = 1
        While MD(nps) > 0
            nps = Cmb(dr, "$LSBT_Buf_" & i.ToString)
            i += 1
        End While
        SetAt(nps, 2)
        Return nps
    End Function
    ''' <summary>
    ''' Deletes dr only when its name matches $LSBT_Buf*, ignoring case; any other folder is left
    ''' alone and True is returned. Cleanup calls that pass a folder which is not a buffer, such as
    ''' the temp location after BfMovF, therefore leave it in place.
    ''' </summary>
    Private Function DelBfPas(ByVal dr As String) As Boolean
        If Not nm(dr) Like "$LSBT_Buf*" Then Return True
        Return DelD(dr)
    End Function
#End Region

#Region "コマンド動作処理"

    ''' <summary>
    ''' Undoes cpy's preparation after a failed, skipped or cancelled copy. With dd set, it removes
    ''' the parent folder MD created, including anything inside it. Otherwise it puts the buffered
    ''' old file back at bfl: copied back and deleted when BfMovF placed it under S.Tmp.Pas, moved
    ''' back otherwise. The buffer folder is then removed.
    ''' </summary>
    Private Function preCBack(ByRef bf As BItem, ByVal bfl As String, ByVal dd As Boolean) As Boolean
        ' Cleared first so that a pending cancel cannot abort the restoring copy or move.
        can = False
        Try
            If dd Then
                Return DelD(dr(bfl))
            End If
            If bf Is Nothing OrElse Not bf.ext Then Return True
            If Contain(S.Tmp.Pas, bf.ps) Then
                If relCpy(bf.Pas, bfl, Nothing, 0, False, False) <> 0 Then
                    Return False
                Else
                    If Not DelF(bf.Pas) Then
                        Return False
                    End If
                End If
            Else
                If relMovF(bf.Pas, bfl, Nothing, 0, False, False) <> 0 Then
                    Return False
                End If
            End If
            Return DelBfPas(bf.ps)
        Catch ex As Exception
            ER(ex, "コピー戻し処理で例外が発生しました。", "コピー戻し処理", bf.Pas, bfl)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies afl to bfl with CopyFileEx, reporting progress through CPr. On success it copies
    ''' times and attributes with InfoCpy, whose result is not checked, and returns 0. Any failure
    ''' is passed to CpyErr, which returns 0, 1, 2 or -1.
    ''' </summary>
    Private Function relCpy(ByVal afl As String, ByVal bfl As String, ByRef bf As BItem, ByVal sk As Integer, ByVal mi As Boolean, ByVal thr As Boolean) As Integer
        can = False
        If NativeMethods.CopyFileEx(afl, bfl, NativeMethods.CPr, IntPtr.Zero, False, NativeMethods.CpyFlgs.NON) Then
            InfoCpy(afl, bfl)
            Return 0
        End If
        Return CpyErr(Marshal.GetHRForLastWin32Error, afl, bfl, bf, sk, mi, thr)
    End Function

    ''' <summary>
    ''' Turns a failed copy's HRESULT into a result. The partial target is deleted first, and if
    ''' that fails the result is -1 without further checks. Locked files give 1 when thr is set and
    ''' the source matches Alps, and 2 otherwise, with the message chosen by mi. Missing paths retry
    ''' when LFps allows; otherwise the source is taken as gone (1). Other codes are thrown and
    ''' logged by exception type.
    ''' </summary>
    Private Function CpyErr(ByVal eid As Integer, ByVal afl As String, ByVal bfl As String, ByRef bf As BItem, ByVal sk As Integer, ByVal mi As Boolean, ByVal thr As Boolean) As Integer
        If Not DelF(bfl) Then Return -1
        Try
            Select Case eid
                ' The code logged as cancelled, which follows PROGRESS_CANCEL from CpyPrgrssHndlr.
                Case &H800704D3
                    BW.FCan(jt, "コピー中に処理がキャンセルされました。（コピー）", afl, bfl)
                    Return -1
                Case COR_E_ACCESSDENIED, &H80070020, &H80070021
                    If thr AndAlso thrchk(afl) Then
                        BW.War(jt, "アクセス出来ないファイルの為スキップしました。（コピー）", afl, bfl)
                        Return 1
                    Else
                        If mi Then
                            BW.MWar(jt, "ファイルが使用中の為コピー出来ませんでした。（コピー）" & vbCrLf & "頻繁に発生する場合は、以下の方法をお試しください。" & vbCrLf & "1.設定「自動」「(3)更新時に作業終了まで待機する」に追加する" & vbCrLf & "2.設定「保存対象」「対象外登録」に追加する", afl, bfl)
                        Else
                            BW.MWar(jt, "ファイルが使用中の為コピー出来ませんでした。（コピー）" & vbCrLf & "起動中でないか確認した後に再度バックアップを行ってください。", afl, bfl)
                        End If
                        Return 2
                    End If
                Case &H800700B7
                    ER("保存先にファイルが存在しています。（一時退避に失敗している可能性があります）", "コピー", afl, bfl)
                    Return -1
                Case COR_E_FILENOTFOUND, COR_E_DIRECTORYNOTFOUND, STG_E_PATHNOTFOUND, COR_E_EPATHDENYED
                    If NativeMethods.LFps(afl) Or NativeMethods.LFps(bfl) Then
                        Return relCpy(afl, bfl, bf, sk, mi, thr)
                    Else
                        BW.War(jt, "バックアップ対象はすでに存在しませんでした。（コピー）", afl, bfl)
                        Return 1
                    End If
                ' Both codes are handled as a space problem. On a FAT destination, a source of
                ' 4294967296 bytes or more is skipped (1) because it cannot be stored there.
                ' Otherwise, when no generations are kept (sk = 0), the buffered old file is moved
                ' to temp to free destination space, and the copy is retried once with bf Nothing.
                ' A second shortage therefore ends as a logged error.
                Case &H80070070, &H80070057
                    If S.Btp.Fsys = FsysType.FAT AndAlso LSIO.Getsz(afl) >= 4294967296 Then
                        BW.War(jt, "保存先のドライブが対応していないサイズのファイルです。（コピー）" & vbCrLf & ToStrSz(4294967296) & " 以上のファイルが作成できません。" & vbCrLf & "ファイルを対象外にするか保存先のファイルシステムをFAT以外に変更してください。", afl, bfl)
                        Return 1
                    End If
                    BW.Prg("空容量不足が発生しました。", WCStat.Mv, "更新前データを一時退避へ移動しています", bfl)
                    If sk = 0 AndAlso BfMovF(bf, thr) Then
                        Return relCpy(afl, bfl, Nothing, sk, mi, thr)
                    Else
                        ER("保存先の空容量が不足しバックアップが行えません。" & vbCrLf & "保存先を変更してください", "コピー", afl, bfl)
                        Return -1
                    End If
                Case Else
                    Marshal.ThrowExceptionForHR(eid)
            End Select
        Catch ex As DriveNotFoundException
            ER(ex, "ドライブの準備が出来ていません。", "コピー", afl, bfl)
        Catch ex As InternalBufferOverflowException
            ER(ex, "保存先へのコピーでオーバーフローが発生しました。", "コピー", afl, bfl)
        Catch ex As InvalidDataException
            ER(ex, "保存先へのコピーで形式不正が発生しました。", "コピー", afl, bfl)
        Catch ex As IOException
            ER(ex, "[保存先へのコピーでファイル処理の問題があります：" & eid & "]", "コピー", afl, bfl)
        Catch ex As Exception
            ER(ex, "[保存先へのコピーで未分類エラーが発生しました：" & eid & "]", "コピー", afl, bfl)
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Moves a buffered old file out of the destination into S.Tmp.Pas by copying it there and
    ''' deleting its buffer folder. It then repoints bf, passed ByRef, at the temp copy so a later
    ''' restore or cleanup finds it. It returns False when nothing was buffered or the buffer
    ''' already sits under S.Tmp.Pas, which stops repeated attempts.
    ''' </summary>
    Private Function BfMovF(ByRef bf As BItem, ByVal thr As Boolean) As Boolean
        If bf Is Nothing OrElse Not bf.ext Then Return False
        If Contain(S.Tmp.Pas, bf.ps) Then Return False
        Dim tps As String = Cmb(S.Tmp.Pas, bf.nm)
        If relCpy(bf.Pas, tps, Nothing, 0, False, thr) <> 0 Then
            Return False
        End If
        If Not DelBfPas(bf.ps) Then
            Return False
        End If
        bf = New BItem(bf, S.Tmp.Pas)
        Return True
    End Function

    ''' <summary>
    ''' Finishes a successful copy. The buffered old file becomes the newest generation under b's
    ''' folder when o.SK &gt; 0, or is deleted otherwise; then the buffer folder is removed. When
    ''' nothing was buffered, there is nothing to do.
    ''' </summary>
    Private Function AftCpy(ByRef bf As BItem, ByRef b As BItem, ByRef o As boption) As Boolean
        Try
            If bf Is Nothing OrElse Not bf.ext Then Return True
            If o.SK > 0 Then
                If Not SCpyF(bf, b, o) Then
                    Return False
                End If
            Else
                If Not DelF(bf.Pas) Then
                    Return False
                End If
            End If
            Return DelBfPas(bf.ps)
        Catch ex As Exception
            ER(ex, "コピー完了処理で例外が発生しました。" & "(" & o.ToString & ")", "コピー完了処理", bf.Pas, b.Pas)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Rollback for file moves and renames, working like preCBack. In the temp branch the temp file
    ''' is deleted and True is returned without calling DelBfPas.
    ''' </summary>
    Private Function preMBackF(ByRef bf As BItem, ByVal bfl As String, ByRef dd As Boolean) As Boolean
        Try
            If dd Then
                Return DelD(dr(bfl))
            End If
            If bf Is Nothing OrElse Not bf.ext Then Return True
            If Contain(S.Tmp.Pas, bf.ps) Then
                If relCpy(bf.Pas, bfl, Nothing, 0, False, False) <> 0 Then
                    Return False
                Else
                    If Not DelF(bf.Pas) Then
                        Return False
                    End If
                End If
            Else
                If relMovF(bf.Pas, bfl, Nothing, 0, False, False) <> 0 Then
                    Return False
                End If
                Return (DelBfPas(bf.ps))
            End If
            Return True
        Catch ex As Exception
            ER(ex, "ファイル移動の戻し処理で例外が発生しました。", "移動戻し処理", bf.Pas, bfl)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Moves afl to bfl with MoveFileWithProgress and the shared progress callback, so Cancel can
    ''' interrupt it. It returns 0 on success and MovFErr's mapping otherwise.
    ''' </summary>
    Private Function relMovF(ByVal afl As String, ByVal bfl As String, ByRef bf As BItem, ByVal sk As Integer, ByVal mi As Boolean, ByVal thr As Boolean) As Integer
        can = False
        If NativeMethods.MoveFileWithProgress(afl, bfl, NativeMethods.CPr, IntPtr.Zero, 9) Then
            Return 0
        End If
        Return MovFErr(Marshal.GetHRForLastWin32Error, afl, bfl, bf, sk, mi, thr)
    End Function

    ''' <summary>
    ''' Same mapping as CpyErr, applied to moves, except that nothing is deleted first. A cancel, or
    ''' a space shortage that cannot be relieved, is logged and ends as -1 through the final return.
    ''' </summary>
    Private Function MovFErr(ByVal eid As Integer, ByVal afl As String, ByVal bfl As String, ByRef bf As BItem, ByVal sk As Integer, ByVal mi As Boolean, ByVal thr As Boolean) As Integer
        Try
            Select Case eid
                Case &H800704D3
                    BW.FCan(jt, "移動中に処理がキャンセルされました。（ファイル移動）", afl, bfl)
                Case &H80070020, COR_E_ACCESSDENIED, &H80070021
                    If thr AndAlso thrchk(afl) Then
                        BW.War(jt, "バックアップ先の移動元ファイルがアクセス出来ない為スキップしました。（ファイル移動）", afl, bfl)
                        Return 1
                    Else
                        If mi Then
                            BW.MWar(jt, "バックアップ先の移動元ファイルが使用中で移動ができませんでした。（ファイル移動）" & vbCrLf & "＊このワーニングが繰り返し発生する場合、ファイルがロックしている可能性があります。関連するアプリケーションの終了か、端末の再起動で復旧すると思われます。一度お試しください。", afl, bfl)
                        Else
                            BW.MWar(jt, "バックアップ先の移動元ファイルが使用中で移動ができませんでした。（ファイル移動）" & vbCrLf & "ファイルが使用中でないか確認した後に再度バックアップを行ってください。", afl, bfl)
                        End If
                        Return 2
                    End If
                Case COR_E_FILENOTFOUND, COR_E_DIRECTORYNOTFOUND, STG_E_PATHNOTFOUND, COR_E_EPATHDENYED
                    If NativeMethods.LFps(afl) Or NativeMethods.LFps(bfl) Then
                        Return relMovF(afl, bfl, bf, sk, mi, thr)
                    Else
                        BW.War(jt, "バックアップ先の移動元ファイルがすでに存在しませんでした。（ファイル移動）", afl, bfl)
                        Return 1
                    End If
                Case &H80070070
                    ' With sk = 0, BfMovF moves the buffer away and the move is retried once with
                    ' no buffer; the retry also passes sk as 0.
                    If sk = 0 AndAlso BfMovF(bf, thr) Then
                        Return relMovF(afl, bfl, Nothing, 0, mi, thr)
                    Else
                        ER("保存先の空容量が不足しバックアップが行えません。" & vbCrLf & "保存先を変更してください", "ファイル移動", afl, bfl)
                    End If
                Case Else
                    Marshal.ThrowExceptionForHR(eid)
            End Select
        Catch ex As DriveNotFoundException
            ER(ex, "保存先ドライブの準備が出来ていません。", "ファイル移動", afl, bfl)
        Catch ex As InternalBufferOverflowException
            ER(ex, "バックアップ保存先内での移動でオーバーフローが発生しました。", "ファイル移動", afl, bfl)
        Catch ex As InvalidDataException
            ER(ex, "バックアップ保存先内での移動で形式不正の例外が発生しました。", "ファイル移動", afl, bfl)
        Catch ex As IOException
            ER(ex, "[バックアップ保存先内での移動でファイル処理の問題があります：" & eid & "]", "ファイル移動", afl, bfl)
        Catch ex As Exception
            ER(ex, "[バックアップ保存先内での移動で未分類エラーが発生しました：" & eid & "]", "ファイル移動", afl, bfl)
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Finishes a successful move or rename by retiring the buffered file under the moved item's
    ''' name, the same way AftCpy does.
    ''' </summary>
    Private Function AftMovF(ByRef bf As BItem, ByRef b As BItem, ByRef o As boption) As Boolean
        Try
            If bf Is Nothing OrElse Not bf.ext Then Return True
            If o.SK > 0 Then
                If Not SCpyF(bf, b, o) Then
                    Return False
                End If
            Else
                If Not DelF(bf.Pas) Then
                    Return False
                End If
            End If
            Return (DelBfPas(bf.ps))
        Catch ex As Exception
            ER(ex, "移動完了処理で例外が発生しました。", "移動完了処理", bf.Pas, b.Pas)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Folder rollback. With dd set it removes the parent created by MD. Otherwise it restores the
    ''' buffered folder to bps, copying it back with relCpyD from S.Tmp.Pas or moving it back from
    ''' the buffer folder, and then removes the buffer.
    ''' </summary>
    Private Function preMBackD(ByRef bf As BdItem, ByVal bps As String, ByRef dd As Boolean) As Boolean
        can = False
        Try
            If dd Then
                Return DelD(dr(bps))
            End If
            If bf Is Nothing OrElse Not bf.ext Then Return True
            If Contain(S.Tmp.Pas, bf.ps) Then
                If relCpyD(bf.Pas, bps) <> 0 Then
                    Return False
                Else
                    If Not DelD(bf.Pas) Then
                        Return False
                    End If
                End If
            Else
                If relMovD(bf.Pas, bps, Nothing, 0, False) <> 0 Then
                    Return False
                End If
                Return DelBfPas(bf.ps)
            End If
            Return True
        Catch ex As Exception
            ER(ex, "フォルダ移動の戻し処理で例外が発生しました。", "移動戻し処理", bf.Pas, bps)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Folder move using the shared progress callback; no Alps skip list applies to folders.
    ''' </summary>
    Private Function relMovD(ByVal aps As String, ByVal bps As String, ByRef bf As BdItem, ByVal sk As Integer, ByVal mi As Boolean) As Integer
        can = False
        If NativeMethods.MoveFileWithProgress(aps, bps, NativeMethods.CPr, IntPtr.Zero, 9) Then
            Return 0
        End If
        Return MovDErr(Marshal.GetHRForLastWin32Error, aps, bps, bf, sk, mi)
    End Function

    ''' <summary>
    ''' Maps folder move failures. &amp;H80070021 is skipped (1) with a warning in every phase.
    ''' &amp;H80070020 and access denied give 2, with the message chosen by mi. Missing paths retry
    ''' after LDps or count as gone (1). A space shortage tries BfMovD once. A cancel, or a shortage
    ''' that cannot be relieved, ends as -1 through the final return.
    ''' </summary>
    Private Function MovDErr(ByVal eid As Integer, ByVal aps As String, ByVal bps As String, ByRef bf As BdItem, ByVal sk As Integer, ByVal mi As Boolean) As Integer
        Try
            Select Case eid
                Case &H800704D3
                    BW.FCan(jt, "移動中に処理がキャンセルされました。（フォルダ移動）", aps, bps)
                Case &H80070021
                    BW.War(jt, "バックアップ先の移動元フォルダがアクセス出来ない為スキップしました。（フォルダ移動）", aps, bps)
                    Return 1
                Case COR_E_FILENOTFOUND, COR_E_DIRECTORYNOTFOUND, STG_E_PATHNOTFOUND, COR_E_EPATHDENYED
                    If NativeMethods.LDps(aps) Or NativeMethods.LDps(bps) Then
                        Return relMovD(aps, bps, bf, sk, mi)
                    Else
                        BW.War(jt, "バックアップ先の移動元フォルダがすでに存在しませんでした。（フォルダ移動）", aps, bps)
                        Return 1
                    End If

                Case &H80070020, COR_E_ACCESSDENIED
                    If mi Then
                        BW.MWar(jt, "バックアップ先の移動元フォルダが使用中の為フォルダの移動ができませんでした。（フォルダ移動）" & vbCrLf & "＊このエラーが繰り返し発生する場合、ファイルがロックしている可能性があります。関連するアプリケーションの終了か、端末の再起動で復旧すると思われます。一度お試しください。", aps, bps)
                    Else
                        BW.MWar(jt, "バックアップ先の移動元フォルダが使用中の為フォルダの移動ができませんでした。（フォルダ移動）" & vbCrLf & "使用中のファイルが含まれていないか確認後、バックアップを実施してください。", aps, bps)
                    End If
                    Return 2
                Case &H80070070
                    If sk = 0 AndAlso BfMovD(bf) Then
                        Return relMovD(aps, bps, Nothing, 0, mi)
                    Else
                        ER("保存先の空容量が不足しバックアップが行えません。" & vbCrLf & "保存先を変更してください", "フォルダ移動", aps, bps)
                    End If
                Case Else
                    Marshal.ThrowExceptionForHR(eid)
            End Select
        Catch ex As DriveNotFoundException
            ER(ex, "保存先ドライブの準備が出来ていません。", "フォルダ移動", aps, bps)
        Catch ex As InternalBufferOverflowException
            ER(ex, "バックアップ保存先内での移動でオーバーフローが発生しました。", "フォルダ移動", aps, bps)
        Catch ex As InvalidDataException
            ER(ex, "バックアップ保存先内での移動で形式不正が発生しました。", "フォルダ移動", aps, bps)
        Catch ex As IOException
            ER(ex, "[バックアップ保存先内での移動でファイル処理の問題があります：" & eid & "]", "フォルダ移動", aps, bps)
        Catch ex As Exception
            ER(ex, "[バックアップ保存先内での移動で未分類エラーが発生しました：" & eid & "]", "フォルダ移動", aps, bps)
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Folder counterpart of BfMovF: it copies the buffered folder tree into S.Tmp.Pas with
    ''' relCpyD, removes the buffer folder, and repoints bf at the temp copy.
    ''' </summary>
    Private Function BfMovD(ByRef bf As BdItem) As Boolean
        If bf Is Nothing OrElse Not bf.ext Then Return False
        If Contain(S.Tmp.Pas, bf.ps) Then Return False
        Dim tps As String = Cmb(S.Tmp.Pas, bf.nm)
        If relCpyD(bf.Pas, tps) <> 0 Then
            Return False
        End If
        If Not DelBfPas(bf.ps) Then
            Return False
        End If
        bf = New BdItem(bf, S.Tmp.Pas)
        Return True
    End Function

    ''' <summary>
    ''' Retires the buffered old folder after a folder move. SCpyD pairs items by name, so both
    ''' trees are loaded from disk first when they are empty. Without generations the buffered
    ''' folder is simply removed.
    ''' </summary>
    Private Function AftMovD(ByRef bf As BdItem, ByRef b As BdItem, ByRef o As boption) As Boolean
        Try
            If bf Is Nothing OrElse Not bf.ext Then Return True
            If o.SK > 0 Then
                If bf.Items.Count = 0 Then
                    GetBObjs(bf)
                End If
                If b.Items.Count = 0 Then
                    GetBObjs(b)
                End If
                If Not SCpyD(bf, b, o) Then
                    Return False
                End If
            Else
                If Not DelD(bf.Pas) Then
                    Return False
                End If
            End If
            Return (DelBfPas(bf.ps))
        Catch ex As Exception
            ER(ex, "フォルダ移動完了処理で例外が発生しました。" & "(" & o.ToString & ")", "移動完了処理", bf.Pas, b.Pas)
            Return False
        End Try
    End Function

#End Region

#Region "  ディレクトリ移動＆コピー処理"

    ''' <summary>
    ''' ファイル移動で代用不可のディレクトリコピー
    ''' </summary>
    ''' <param name="aps">コピー元</param>
    ''' <param name="bps">コピー先</param>
    ''' <returns></returns>
    ''' <remarks>コピー先ディレクトリへの配下コピー完了後に実行すること</remarks>
    Private Function relCpyD(ByVal aps As String, ByVal bps As String) As Integer
        ' Creates bps with aps's info through MD, accepting an existing folder (1) or a failed
        ' info copy (2). It then copies each file with relCpy and each subfolder recursively,
        ' building every target path with CD(p, aps, bps). The first failing child returns -1, and
        ' children copied earlier stay in place.
        Dim fl As New List(Of String), dl As New List(Of String)
        If MD(aps, bps) < 0 Then Return -1
        GetFObjs(aps, fl, dl)
        For Each p As String In fl
            If relCpy(p, CD(p, aps, bps), Nothing, 0, False, False) <> 0 Then
                Return -1
            End If
        Next
        For Each p As String In dl
            If relCpyD(p, CD(p, aps, bps)) <> 0 Then
                Return -1
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' ディレクトリ内のオブジェクト取得
    ''' </summary>
    ''' <param name="ps">対象フォルダ</param>
    ''' <param name="Flst">ファイルの場合リストに追加</param>
    ''' <param name="Dlst">フォルダの場合リストに追加</param>
    ''' <returns></returns>
    ''' <remarks>自身は取得対象に含まれない</remarks>
    Private Function GetFObjs(ByVal ps As String, ByRef Flst As List(Of String), ByRef Dlst As List(Of String)) As Boolean
        ' Lists the immediate children of ps into the two lists, skipping dot entries, Thumbs.db
        ' and the listed system names. Zokko decides whether the enumeration starts and FNF
        ' advances it; both stop when a cancel is seen.
        Dim fd As New NativeMethods.WIN32_FIND_DATA
        Using sh As NativeMethods.SafeFindHandle = NativeMethods.FFF(ps, "*", fd)
            If Zokko(sh, ps) Then
                Do
                    Select Case fd.Fname
                        Case Is = "", ".", "..", "Thumbs.db", "$RECYCLE.BIN", "System Volume Information", "$Recycle.Bin", "hiberfil.sys", "pagefile.sys"
                            'パス：なし　とばす
                        Case Else
                            If fd.Dir Then
                                Dlst.Add(Cmb(ps, fd.Fname))
                            Else
                                Flst.Add(Cmb(ps, fd.Fname))
                            End If
                    End Select
                Loop While FNF(sh, fd, ps)
            End If
        End Using
        Return True
    End Function
    Private Function GetFObjsD(ByVal ps As String, ByRef Flst As List(Of String), ByRef Dlst As List(Of String)) As Boolean
        ' Same as GetFObjs except that Thumbs.db is listed, so DelD deletes it too when emptying a
        ' folder.
        Dim fd As New NativeMethods.WIN32_FIND_DATA
        Using sh As NativeMethods.SafeFindHandle = NativeMethods.FFF(ps, "*", fd)
            If Zokko(sh, ps) Then
                Do
                    Select Case fd.Fname
                        Case Is = "", ".", "..", "$RECYCLE.BIN", "System Volume Information", "$Recycle.Bin", "hiberfil.sys", "pagefile.sys"
                            'パス：なし　とばす
                        Case Else
                            If fd.Dir Then
                                Dlst.Add(Cmb(ps, fd.Fname))
                            Else
                                Flst.Add(Cmb(ps, fd.Fname))
                            End If
                    End Select
                Loop While FNF(sh, fd, ps)
            End If
        End Using
        Return True
    End Function

    ''' <summary>
    ''' BItemを取得する
    ''' </summary>
    ''' <param name="ps"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetBItem(ByVal ps As String) As BItem
        ' Builds the item from find data when the path is found, and otherwise from its parent
        ' folder and name alone.
        Dim wf32 As New NativeMethods.WIN32_FIND_DATA
        If GetInfo(ps, wf32) Then
            Return New BItem(dr(ps), wf32)
        Else
            Return New BItem(dr(ps), nm(ps))
        End If
    End Function
    Private Shared Function GetTItem(ByVal ps As String) As TItem
        ' Source-side counterpart of GetBItem, with the same fallback to parent folder and name.
        Dim wf32 As New NativeMethods.WIN32_FIND_DATA
        If GetInfo(ps, wf32) Then
            Return New TItem(dr(ps), wf32)
        Else
            Return New TItem(dr(ps), nm(ps))
        End If
    End Function

    ''' <summary>
    ''' Decides whether an enumeration opened by NativeMethods.FFF may proceed. A cancel or one of
    ''' the listed end or not-found codes returns False. Locked or access-denied errors log a
    ''' warning and return True; any other error logs a warning and returns False.
    ''' </summary>
    Private Function Zokko(ByRef sh As NativeMethods.SafeFindHandle, ByVal ps As String) As Boolean
        If BW.FCan Then Return False
        If sh.IsInvalid Then
            Dim hr As Integer = Marshal.GetHRForLastWin32Error
            Select Case hr
                Case 18, &H80070012, COR_E_DIRECTORYNOTFOUND, COR_E_FILENOTFOUND, STG_E_PATHNOTFOUND, &H80070000
                    Return False
                Case Else
                    Try
                        Marshal.ThrowExceptionForHR(hr)
                    Catch ex As System.IO.FileLoadException
                        WR(ex, "使用中でアクセスできませんでした。スキップします。", "保存先ファイル取得(0)", Nothing, ps)
                        Return True
                    Catch ex As UnauthorizedAccessException
                        WR(ex, "アクセス権限がありません。スキップします。", "保存先ファイル取得(0)", Nothing, ps)
                        Return True
                    Catch ex As Exception
                        WR(ex, "ファイル情報の取得に失敗しました。", "保存先ファイル取得(0)", Nothing, ps)
                    End Try
            End Select
        Else
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Advances the enumeration with FindNextFile. It returns False on cancel, on the listed end
    ''' codes, or after an unexpected error is logged. Locked or access-denied errors are logged and
    ''' return True, so the loop keeps going.
    ''' </summary>
    Private Function FNF(ByRef sh As NativeMethods.SafeFindHandle, ByRef fa As NativeMethods.WIN32_FIND_DATA, ByRef ps As String) As Boolean
        If BW.FCan Then Return False
        If NativeMethods.FindNextFile(sh, fa) Then
            Return True
        End If
        Dim hr As Integer = Marshal.GetHRForLastWin32Error
        Select Case hr
            Case 18, &H80070012, COR_E_DIRECTORYNOTFOUND, COR_E_FILENOTFOUND, STG_E_PATHNOTFOUND
                Return False
            Case Else
                Try
                    Marshal.ThrowExceptionForHR(hr)
                Catch ex As System.IO.FileLoadException
                    WR(ex, "使用中でアクセスできませんでした。スキップします。", "保存先ファイル取得", Nothing, ps)
                    Return True
                Catch ex As UnauthorizedAccessException
                    WR(ex, "アクセス権限がありません。スキップします。", "保存先ファイル取得", Nothing, ps)
                    Return True
                Catch ex As Exception
                    WR(ex, "ファイル情報の取得に失敗しました。", "保存先ファイル取得", Nothing, ps)
                End Try
        End Select
        Return False
    End Function

#End Region

#Region "ステートマシン"

    ''' <summary>
    ''' Stores the worker and the pool, installs CpyPrgrssHndlr as the shared progress delegate,
    ''' splits the skip patterns on |, and picks the completion reporter. Keeping the delegate in
    ''' NativeMethods.CPr holds a reference to it while native calls use it.
    ''' </summary>
    Public Sub New(ByRef b As BWrkr, ByVal fps As String, ByRef c As CPool)
        BW = b
        CP = c
        NativeMethods.CPr = New NativeMethods.CopyProgressRoutine(AddressOf CpyPrgrssHndlr)
        Alps = New List(Of String)(Split(Ac.ALP, "|", , CompareMethod.Text))
        If Ac.BLog AndAlso Ac.BLogFN Then
            FiLgs = New BFLog(fps)
            jrprt = AddressOf jend_f
        Else
            jrprt = AddressOf jend_n
        End If
    End Sub

    ''' <summary>
    ''' Drains CP batch by batch while it is active. A cancel seen between commands ends both loops
    ''' but leaves the result True. The first command that returns False clears the pool and ends
    ''' the run with False. DoEvents lets the UI handle pending messages before returning.
    ''' </summary>
    Friend Function Start() As Boolean
        Dim Jtsk As Boolean = True
        While CP.Actv
            For Each c As cmdbase In CP.Dequeue()
                If BW.FCan Then Exit While
                If Not Wjb(c) Then
                    Jtsk = False
                    Exit For
                End If
            Next
            If Jtsk = False Then
                CP.Clear()
                Exit While
            End If
        End While
        System.Windows.Forms.Application.DoEvents()
        Return Jtsk
    End Function

    ''' <summary>
    ''' Dispatches one command by its exact runtime type; because GetType Is is used, derived types
    ''' match no branch and fall through to True. A handler's False stops the run. Any exception
    ''' escaping a handler is logged with the command's text and also stops the run.
    ''' </summary>
    Private Function Wjb(ByVal f As cmdbase) As Boolean
        Try
            ' JStart posts the progress line and returns True in every case.
            If Not JStart(f) Then
                Return True
            End If
            If f.GetType Is GetType(Jcmd) Then
                Dim mc As Jcmd = DirectCast(f, Jcmd)
                Select Case mc.c
                    Case cmdbase.cmd.JS
                        CountReset(mc)
                    Case cmdbase.cmd.JE
                        BW.JPrg(jt, If(mc.count < 0, "　", mc.count.ToString("　(対象：0件)　")) & Jcdm)
                End Select
            ElseIf f.GetType Is GetType(Tcmd) Then
                Return cpy(DirectCast(f, Tcmd))
            ElseIf f.GetType Is GetType(Mcmd) Then
                Dim mc As Mcmd = DirectCast(f, Mcmd)
                Select Case mc.c
                    Case cmdbase.cmd.mv
                        Return mv(mc)
                    Case cmdbase.cmd.rn
                        Return rn(mc)
                    Case cmdbase.cmd.del
                        Return del(mc)
                    Case Else
                        '未サポート
                End Select
            ElseIf f.GetType Is GetType(Mdcmd) Then
                Dim mc As Mdcmd = DirectCast(f, Mdcmd)
                Select Case mc.c
                    Case cmdbase.cmd.mv
                        Return mv(mc)
                    Case cmdbase.cmd.rn
                        Return rn(mc)
                    Case cmdbase.cmd.del
                        Return del(mc)
                    Case Else
                        '未サポート
                End Select
            ElseIf f.GetType Is GetType(Dcmd) Then
                Dim d As Dcmd = DirectCast(f, Dcmd)
                ' MD(d) returns 0 or 2 when the folder was made (2 meaning the info copy failed)
                ' and 1 when it already existed; 3 is ignored as well. Only creations are counted.
                If d.c = cmdbase.cmd.md Then
                    Select Case MD(d)
                        Case 0, 2
                            c_mkd += 1
                            jrprt(f)
                        Case 1, 3
                        Case Else
                            Return False
                    End Select
                ElseIf d.c = cmdbase.cmd.del Then
                    Return del(d)
                ElseIf d.c = cmdbase.cmd.att Then
                    If InfoCpy(d.b, d.t) Then
                        If d.jb = BWPhase.Auto Then
                            '　作成のみの場合、作業数制限に含めないため件数も加算しない
                            jrprt(f)
                            c_mfd += 1
                        End If
                    Else
                        Return False
                    End If
                End If
            ElseIf f.GetType Is GetType(Acmd) Then
                ' Other Acmd kinds fall through and count as success.
                If f.c = cmdbase.cmd.cpy_a OrElse f.c = cmdbase.cmd.cr_a Then
                    Return cpy_a(DirectCast(f, Acmd))
                End If
            End If
        Catch ex As Exception
            BW.Err(ex, "バックアップ処理で例外が発生しました。（作業振分工程で取得）", ToStrEx(f.c), f.ToString, "Wjb", ec)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Sets can so that the next progress callback aborts the running native copy or move; DoEvents
    ''' then handles pending UI messages.
    ''' </summary>
    Friend Sub Cancel()
        can = True
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Signature shared by jend_f and jend_n so the constructor can choose one.
    ''' </summary>
    Private Delegate Sub rpdlg(ByRef f As cmdbase)

    ''' <summary>
    ''' Advances the file progress count and appends the command's log to FiLgs.
    ''' </summary>
    Private Sub jend_f(ByRef c As cmdbase)
        BW.FU()

        FiLgs.Add(c.log)
    End Sub

    Private Sub jend_n(ByRef c As cmdbase)
        BW.FU()
    End Sub

    ''' <summary>
    ''' Starts a job: takes its title for messages and snapshots every counter as the baseline for
    ''' Jcdm.
    ''' </summary>
    Private Sub CountReset(ByRef c As Jcmd)
        jt = c.title
        bfc_cpy = c_cpy
        bfc_cr = c_cr
        bfc_rn = c_rn
        bfc_mv = c_mv
        bfc_mkd = c_mkd
        bfc_mfd = c_mfd
        bfc_del = c_del
        bfc_delm = c_delm
        bfc_dels = c_dels
    End Sub

    ''' <summary>
    ''' Maps the command kind to a status and posts the command's two message lines; unlisted kinds
    ''' use WCStat.non.
    ''' </summary>
    Private Function JStart(ByRef c As cmdbase) As Boolean
        Dim cs As WCStat
        Select Case c.c
            Case cmdbase.cmd.cpy, cmdbase.cmd.cpy_a, cmdbase.cmd.cr_a : cs = WCStat.cpy
            Case cmdbase.cmd.mv, cmdbase.cmd.rn : cs = WCStat.Mv
            Case cmdbase.cmd.md : cs = WCStat.Cr
            Case cmdbase.cmd.del : cs = WCStat.del
            Case Else : cs = WCStat.non
        End Select
        BW.Prg(jt, cs, c.Msg, c.Ms2)
        Return True
    End Function

    ''' <summary>
    ''' Summarises the current job as counter differences from the CountReset baseline, printing
    ''' only the kinds that are not zero. Example: if c_cpy went from 10 to 13 and c_mv from 2 to 3
    ''' during the job, the result is 処理：4件( 更新=3件 移動=1件).
    ''' </summary>
    Friend Function Jcdm() As String
        Dim _cpy As Integer = c_cpy - bfc_cpy
        Dim _cr As Integer = c_cr - bfc_cr
        Dim _rn As Integer = c_rn - bfc_rn
        Dim _mv As Integer = c_mv - bfc_mv
        Dim _mkd As Integer = c_mkd - bfc_mkd
        Dim _mfd As Integer = c_mfd - bfc_mfd
        Dim _del As Integer = c_del - bfc_del
        Dim _delm As Integer = c_delm - bfc_delm
        Dim _dels As Integer = c_dels - bfc_dels
        Dim r As String
        Dim c As Integer = _cpy + _cr + _rn + _mv + _mkd + _mfd + _del + _delm + _dels
        If c = 0 Then
            Return "処理：なし"
        Else
            r = "処理：" & c.ToString("0件(")
            r &= If(_cpy = 0, "", " 更新=" & _cpy.ToString("0件"))
            r &= If(_cr = 0, "", " 新規=" & _cr.ToString("0件"))
            r &= If(_rn = 0, "", " 名変＝" & _rn.ToString("0件"))
            r &= If(_mv = 0, "", " 移動=" & _mv.ToString("0件"))
            r &= If(_mkd = 0, "", " D作成＝" & _mkd.ToString("0件"))
            r &= If(_mfd = 0, "", " D更新＝" & _mfd.ToString("0件"))
            r &= If(_del = 0, "", " 削除=" & _del.ToString("0件"))
            r &= If(_delm = 0, "", " 削除m=" & _delm.ToString("0件"))
            r &= If(_dels = 0, "", " 削除s＝" & _dels.ToString("0件"))
            Return r & ")"
        End If
    End Function

    ''' <summary>
    ''' Suffix for error logs: the worker's total target count followed by the whole-run summary
    ''' from cdmStr.
    ''' </summary>
    Friend Function ec() As String
        Return BW.ProgCount.Total.ToString("(対象：0件)　") & cdmStr()
    End Function

    ''' <summary>
    ''' Total actions counted over the whole run, summing all nine kinds.
    ''' </summary>
    Public ReadOnly Property cnt As Integer
        Get
            Return (c_cpy + c_cr + c_rn + c_mv + c_mkd + c_mfd + c_del + c_dels + c_delm)
        End Get
    End Property

    ''' <summary>
    ''' Whole-run counterpart of Jcdm with the same layout, built from the raw totals instead of
    ''' differences.
    ''' </summary>
    Friend Function cdmStr() As String
        If cnt = 0 Then
            Return "処理：なし"
        Else
            Dim r As String
            Dim c As Integer = c_cpy + c_cr + c_rn + c_mv + c_mkd + c_mfd + c_del + c_delm + c_dels
            r = "処理：" & c.ToString("0件(")
            r &= If(c_cpy = 0, "", " 更新=" & c_cpy.ToString("0件"))
            r &= If(c_cr = 0, "", " 新規=" & c_cr.ToString("0件"))
            r &= If(c_rn = 0, "", " 名変＝" & c_rn.ToString("0件"))
            r &= If(c_mv = 0, "", " 移動=" & c_mv.ToString("0件"))
            r &= If(c_mkd = 0, "", " D作成＝" & c_mkd.ToString("0件"))
            r &= If(c_mfd = 0, "", " D更新＝" & c_mfd.ToString("0件"))
            r &= If(c_del = 0, "", " 削除=" & c_del.ToString("0件"))
            r &= If(c_delm = 0, "", " 削除m=" & c_delm.ToString("0件"))
            r &= If(c_dels = 0, "", " 削除s＝" & c_dels.ToString("0件"))
            Return r & ")"
        End If
    End Function

#End Region
#Region "IDisposable Support"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Clears the pool and drops the shared progress delegate so NativeMethods.CPr no longer
        ' refers to this instance; with disposing False, only the flag changes.
        If Not Me.disposedValue Then
            If disposing Then
                CP.Clear()
                CP = Nothing
                NativeMethods.CPr = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ''' <summary>
    ''' Runs the cleanup with disposing True and suppresses finalization, since the cleanup has
    ''' already happened.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
