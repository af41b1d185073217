' Builds the backup work plan for one job phase. JobStart picks a routine by phase kind, and each
' routine sends a start command to the command pool Cp, then walks the source targets and the
' backup store, comparing them and queuing copy, move, rename, delete, folder-create and attribute
' commands, and ends with an end command. PintT must run for each target before any path
' conversion or command creation, because it sets the shared fields UEQ, sps, bfol, dfol, bop and
' dop that Pmk, Dmk, BtoD, dopset and the comparisons read. Every folder routine lists the source
' tree first, then the backup tree, then diffs the two. Option Compare Text makes the name
' equality tests and Like patterns below case-insensitive.
Option Compare Text
Imports System.Runtime.InteropServices

Friend Class BTPre
    Inherits NativeMethods
    Implements IDisposable

    ''' <summary>
    ''' Counts items handled since CStrt reset it to zero. It is raised only through nCU and is
    ''' reported in the end command sent by CEnd.
    ''' </summary>
    Private cc As Integer               'セクション内カウンタ
    ''' <summary>
    ''' Title given to CStrt; it is reused as the heading of every warning and progress call and is
    ''' repeated in the end command so start and end carry the same title.
    ''' </summary>
    Private jt As String                '現在のタイトル

    ''' <summary>
    ''' Set by PintT(sf): the folder path for a folder target, or the parent directory for a file
    ''' target, with any trailing backslash removed. Pmk swaps this prefix for bfol.
    ''' </summary>
    Private sps As String               '定型化されたソース指定
    ''' <summary>
    ''' Folder for deleted data, built by PintD as the per-target folder joined with BW.DName; Dmk
    ''' maps backup paths into it.
    ''' </summary>
    Private dfol As String              '定型化された差分フォルダ
    ''' <summary>
    ''' Backup folder for the current target, always the per-target folder joined with the fixed
    ''' backup subfolder name; Pmk and PmkD build destinations under it.
    ''' </summary>
    Private bfol As String              '定型化されたバックアップ保存先

    ''' <summary>
    ''' Called as UEQ(b, t); a True result is treated as an update and queues a copy, while False is
    ''' counted as skipped through BW.MU. A fresh instance is made by each PintT call.
    ''' </summary>
    Private UEQ As sfUEqual             '(JB内) 更新（有）判定方法設定クラス

    ''' <summary>
    ''' Patterns taken from Ac.SKC split on the pipe character; dopset tests source paths against
    ''' them with Like.
    ''' </summary>
    Private skcs As List(Of String)     '対象外設定の一覧
    ''' <summary>
    ''' Default options attached to every queued command unless dopset picks dop instead.
    ''' </summary>
    Private bop As boption              'バックアップ上記載オプション
    ''' <summary>
    ''' Alternate options used only for paths matching a pattern in skcs; left Nothing when the
    ''' target has no individual exclusion count, which makes dopset always return bop.
    ''' </summary>
    Private dop As boption              'バックアップ上記載オプション（個別）

    '呼び出し関連
    Private Ji As Phase                 '作業フェース
    ''' <summary>
    ''' Worker that receives progress, warnings, counters and cancellation state; every routine
    ''' checks BW.PCan or BW.CancellationPending between stages.
    ''' </summary>
    Private BW As BWrkr                 '作業側
    ''' <summary>
    ''' Set only by the JobStart overload that takes a pool; all command output of this class goes
    ''' here.
    ''' </summary>
    Private Cp As CPool                 '(JB内) 発行したコマンドの引き渡し先
    ''' <summary>
    ''' Ac.SKC is read once here, so the exclusion pattern list stays fixed for the life of the
    ''' instance.
    ''' </summary>
    Public Sub New(ByVal j As Phase, ByVal bWrkr As BWrkr)
        Ji = j
        BW = bWrkr
        skcs = New List(Of String)(Split(Ac.SKC, "|"))
    End Sub
    ''' <summary>
    ''' The phase kind in Ji.jb selects exactly one routine, whose result is returned. Any exception
    ''' from the routine is logged through BW.Err with the phase name and the worker's progress
    ''' count, and False is returned; a phase kind not listed also yields False.
    ''' </summary>
    Friend Function JobStart() As Boolean
        Try
            'ジョブタイプから対象ジョブ設定
            Select Case Ji.jb
                Case BWPhase.DE
                    Return J_DE()
                Case BWPhase.Mi_pre
                    Return J_Mi()
                Case BWPhase.ABoot
                    Return J_AB()
                Case BWPhase.Auto
                    Return J_AT()
                Case BWPhase.DD
                    Return J_DD()
                Case BWPhase.DV
                    Return J_SB()
                Case BWPhase.Full
                    Return J_FL()
                Case BWPhase.Ma
                    Return J_MA()
                Case BWPhase.Mi_nx
                    Return J_Nx()
            End Select

        Catch ex As Exception
            BW.Err(ex, "準備処理：" & ToStrEx(Ji.jb) & " で例外が発生しました。", Ji.ToString, "JOB選択処理で取得", "JobStart", BW.ProgCount.ToString)
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Stores the pool before dispatch; CStrt, CEnd, JBAdd and the diff routines all write to Cp,
    ''' so this overload is the entry point that prepares output.
    ''' </summary>
    Friend Function JobStart(ByRef c As CPool) As Boolean
        Cp = c
        Return JobStart()
    End Function
    ''' <summary>
    ''' When BW.Start refuses the title, no start command is sent and jt and cc keep their old
    ''' values. Otherwise the start command goes out with a count of 0 and cc restarts from zero for
    ''' this job.
    ''' </summary>
    Private Function CStrt(ByVal t As String) As Boolean
        If Not BW.Start(t) Then Return False

        jt = t
        Cp.Add(New Jcmd(Ji.jb, cmdbase.cmd.JS, t, 0))
        cc = 0

        Return True
    End Function
    ''' <summary>
    ''' With cancellation pending, no end command is sent and False is returned; every job routine
    ''' returns this value, so it becomes JobStart's result.
    ''' </summary>
    Private Function CEnd() As Boolean
        If BW.PCan Then Return False

        Cp.Add(New Jcmd(Ji.jb, cmdbase.cmd.JE, jt, cc))

        Return True
    End Function

    '保存・切り替え関連
    Private Sub JBAdd(ByVal c As cmdbase)
        ' Single commands go straight into the pool, while the folder diffs collect a cmds plan
        ' and enqueue it as one unit.
        Cp.Add(c)                                         '追加  
    End Sub
    '--現在対象項目採用オプション判定--
    Private Function dopset(ByVal tps As String) As boption
        '--指定がない場合デフォルトを指定--
        If dop Is Nothing Then Return bop

        '--除外指定か判定--
        For Each sk As String In skcs
            ' Like under Option Compare Text ignores case, so a pattern "*.tmp" selects dop for
            ' "C:\w\A.TMP". The first matching pattern wins; with no match the default bop is
            ' used.
            If tps Like sk Then Return dop
        Next

        Return bop
    End Function
    '--コマンド追加--
    Private Sub JBCpy(ByRef b As BItem, ByRef t As TItem)
        ' The option set is chosen from the source path t.Pas, not the backup path.
        JBAdd(New Tcmd(Ji.jb, b, t, dopset(t.Pas)))
    End Sub
    Private Sub JBCpyA(ByVal bps As String, ByVal tps As String)
        ' Unlike JBCpy, this builds a path-based command that also carries the current UEQ. JBCrA
        ' differs only in using the cr_a kind.
        JBAdd(New Acmd(Ji.jb, cmdbase.cmd.cpy_a, bps, tps, dopset(tps), UEQ))
    End Sub
    Private Sub JBCrA(ByVal bps As String, ByVal tps As String)
        JBAdd(New Acmd(Ji.jb, cmdbase.cmd.cr_a, bps, tps, dopset(tps), UEQ))
    End Sub
    ''' <summary>
    ''' The option is chosen from tps, which callers pass as the old source path or as an empty
    ''' string.
    ''' </summary>
    Private Sub JBMov(ByRef b As BItem, ByRef m As BItem, ByVal tps As String)
        JBAdd(New Mcmd(Ji.jb, cmdbase.cmd.mv, b, m, dopset(tps)))
    End Sub
    Private Sub JBRn(ByRef b As BItem, ByRef m As BItem, ByVal tps As String)
        JBAdd(New Mcmd(Ji.jb, cmdbase.cmd.rn, b, m, dopset(tps)))
    End Sub
    Private Sub JBDel(ByRef b As BItem, ByRef d As BItem, ByVal tps As String)
        JBAdd(New Mcmd(Ji.jb, cmdbase.cmd.del, b, d, dopset(tps)))
    End Sub
    ''' <summary>
    ''' The folder overloads build Mdcmd instead of Mcmd but otherwise match the file versions.
    ''' </summary>
    Private Sub JBDel(ByRef b As BdItem, ByRef d As BdItem, ByVal tps As String)
        JBAdd(New Mdcmd(Ji.jb, cmdbase.cmd.del, b, d, dopset(tps)))
    End Sub
    Private Sub JBMov(ByRef b As BdItem, ByRef m As BdItem, ByVal tps As String)
        JBAdd(New Mdcmd(Ji.jb, cmdbase.cmd.mv, b, m, dopset(tps)))
    End Sub
    Private Sub JBRn(ByRef b As BdItem, ByRef m As BdItem, ByVal tps As String)
        JBAdd(New Mdcmd(Ji.jb, cmdbase.cmd.rn, b, m, dopset(tps)))
    End Sub
    'cc加算
    Protected Sub nCU()
        ' Counts one item for the job and also notifies the worker through BW.TU, so the job
        ' counter and the worker's total advance together.
        cc += 1
        BW.TU()
    End Sub
    '実行可能状態にあるか確認
    Protected Function sfActv(ByRef sf As SFinfo) As Boolean
        ' ACTV 0 means the target must still be confirmed through BF.ACTVm; 1 and every other
        ' value are refused outright with different advice. Each refusal logs a warning under jt
        ' and returns False, and callers then skip the target.
        Select Case sf.Btp.ACTV
            Case 0
                Dim msg As String = Nothing
                ' BF.ACTVm fills msg, which becomes the warning detail. Actv passes; UnMach_Usr
                ' always falls through to the warning; any other status passes only when the
                ' target does not require BFAuth.
                Select Case BF.ACTVm(sf.Btp.Pas, msg)
                    Case BFStat.Actv
                        Return True
                    Case BFStat.UnMach_Usr
                    Case Else
                        If Not sf.Btp.BFAuth Then Return True
                End Select
                BW.War(jt, sf.Btp.Pas & "は現在利用できません(未実施) ", msg)
                Return False
            Case 1
                BW.War(jt, sf.Btp.Pas & "は現在利用できません(未実施) ", "アクセス可能かご確認ください。")
                Return False
            Case Else
                BW.War(jt, sf.Btp.Pas & "は現在利用できません(未実施) ドライブが変更されています。", "設定で更新を実施してください。")
                Return False
        End Select
    End Function

    '一覧取得系
    Private Function GetBItems(ByRef b As BdItem) As Boolean
        ' Lists the whole backup tree under b recursively into b.Items. Only empty and dot names
        ' and Thumbs.db are skipped, so the diff sees every stored entry and can mark the
        ' unmatched ones for deletion.
        Dim fa As New WIN32_FIND_DATA
        Dim bi As BdItem

        ' FFF opens the search and fills fa with the first entry; Using closes the handle even
        ' when a nested failure returns False early.
        Using sh As SafeFindHandle = FFF(b.Pas, "*", fa)
            If Zokko("保存先ファイル取得", sh, b.Pas) Then
                Do
                    Select Case fa.Fname
                        Case ""
                        Case "."
                        Case ".."
                        Case "Thumbs.db"                            'thumbs.dbは対象外
                        Case Else
                            If fa.Dir Then                          'フォルダ
                                bi = New BdItem(b.Pas, fa)          '名前、情報を基に作成
                                ' The child folder is filled before it is added, and a failure
                                ' anywhere below aborts the whole listing by returning False up
                                ' the chain.
                                If Not GetBItems(bi) Then Return False
                                b.Items.Add(bi)                     '一覧に追加
                            Else                                    'ファイル
                                b.Items.Add(New BItem(b.Pas, fa))   '一覧に追加
                            End If
                    End Select

                Loop While FNF("保存先ファイル取得", sh, fa, b.Pas)
            End If

        End Using

        Return True
    End Function
    ''' <summary>
    ''' Top-level listing of a source folder filtered by the target settings. Oxlst exclusions are
    ''' checked only here; nested folders go through getptitems, which skips that check, so Oxlst
    ''' applies to the direct children of the starting folder.
    ''' </summary>
    Private Function GetTItems(ByRef t As TdItem, ByRef sf As SFinfo) As Boolean
        Dim fa As New WIN32_FIND_DATA                               'エントリーごとの情報格納先
        Dim td As TdItem
        Dim oxt As String

        Using sh As SafeFindHandle = FFF(t.Pas, "*", fa)
            If Zokko("対象ファイル取得", sh, t.Pas) Then

                Do
                    Select Case fa.Fname
                        Case ""
                        Case "."
                        Case ".."
                        Case "Thumbs.db"                        'thumbs.dbは対象外
                        Case Else
                            For Each oxt In sf.Btp.Oxlst        '対象外ファイル判定
                                ' The FNF label sits just before the Loop test, so an excluded
                                ' name is skipped while the enumeration continues with the next
                                ' entry.
                                If Match(oxt, fa.Fname) Then GoTo FNF
                            Next
                            ' FChk gets the full path and find data; only passing entries are
                            ' listed, and a rejected folder is not descended into at all.
                            If sf.FChk(Cmb(t.Pas, fa.Fname), fa) Then   '対象判定
                                If fa.Dir Then                      'フォルダ
                                    td = New TdItem(t.Pas, fa)      '名前、情報を基に作成
                                    If Not getptitems(td, sf) Then Return False
                                    t.Items.Add(td)                 '一覧に追加
                                Else                                'ファイル
                                    t.Items.Add(New TItem(t.Pas, fa))
                                    ' Only files are counted; folders add nothing to cc.
                                    nCU()                           'cc加算
                                End If
                            End If
                    End Select
FNF:
                Loop While FNF("対象ファイル取得", sh, fa, t.Pas)
            End If

        End Using

        Return True
    End Function
    ''' <summary>
    ''' Recursive listing below the first level, using only FChk as the filter.
    ''' </summary>
    Protected Function getptitems(ByRef t As TdItem, ByRef sf As SFinfo) As Boolean
        Dim fa As New WIN32_FIND_DATA                               'エントリーごとの情報格納先
        Dim td As TdItem

        Using sh As SafeFindHandle = FFF(t.Pas, "*", fa)
            If Zokko("対象ファイル取得", sh, t.Pas) Then
                Do
                    Select Case fa.Fname
                        Case ""
                        Case "."
                        Case ".."
                        Case "Thumbs.db"                        'thumbs.dbは対象外
                        Case Else
                            If sf.FChk(Cmb(t.Pas, fa.Fname), fa) Then   '対象判定
                                If fa.Dir Then                      'フォルダ
                                    td = New TdItem(t.Pas, fa)      '名前、情報を基に作成
                                    If Not getptitems(td, sf) Then Return False
                                    t.Items.Add(td)                 '一覧に追加
                                Else                                'ファイル
                                    t.Items.Add(New TItem(t.Pas, fa))
                                    nCU()                           'cc加算
                                End If
                            End If
                    End Select

                Loop While FNF("対象ファイル取得", sh, fa, t.Pas)
            End If

        End Using

        Return True
    End Function
    ''' <summary>
    ''' Same walk as the SFinfo version, but filtering through Wex.Fchk with the exclusion list
    ''' taken from w.SF; SbnFol uses it so the Wex can be reported afterwards.
    ''' </summary>
    Private Function GetTItems(ByRef t As TdItem, ByRef w As Wex) As Boolean
        Dim fa As New WIN32_FIND_DATA                               'エントリーごとの情報格納先
        Dim td As TdItem
        Dim oxt As String

        Using sh As SafeFindHandle = FFF(t.Pas, "*", fa)
            If Zokko("対象ファイル取得", sh, t.Pas) Then

                Do
                    Select Case fa.Fname
                        Case ""
                        Case "."
                        Case ".."
                        Case "Thumbs.db"                        'thumbs.dbは対象外
                        Case Else
                            For Each oxt In w.SF.Btp.Oxlst        '対象外ファイル判定
                                If Match(oxt, fa.Fname) Then GoTo FNF
                            Next
                            If w.Fchk(Cmb(t.Pas, fa.Fname), fa) Then   '対象判定
                                If fa.Dir Then                      'フォルダ
                                    td = New TdItem(t.Pas, fa)      '名前、情報を基に作成
                                    If Not getptitems(td, w) Then Return False
                                    t.Items.Add(td)                 '一覧に追加
                                Else                                'ファイル
                                    t.Items.Add(New TItem(t.Pas, fa))
                                    nCU()                           'cc加算
                                End If
                            End If
                    End Select
FNF:
                Loop While FNF("対象ファイル取得", sh, fa, t.Pas)
            End If

        End Using

        Return True
    End Function
    ''' <summary>
    ''' Nested counterpart of the Wex listing; like getptitems, it does not apply Oxlst.
    ''' </summary>
    Protected Function getptitems(ByRef t As TdItem, ByRef w As Wex) As Boolean
        Dim fa As New WIN32_FIND_DATA                               'エントリーごとの情報格納先
        Dim td As TdItem

        Using sh As SafeFindHandle = FFF(t.Pas, "*", fa)
            If Zokko("対象ファイル取得", sh, t.Pas) Then
                Do
                    Select Case fa.Fname
                        Case ""
                        Case "."
                        Case ".."
                        Case "Thumbs.db"                        'thumbs.dbは対象外
                        Case Else
                            If w.Fchk(Cmb(t.Pas, fa.Fname), fa) Then   '対象判定
                                If fa.Dir Then                      'フォルダ
                                    td = New TdItem(t.Pas, fa)      '名前、情報を基に作成
                                    If Not getptitems(td, w) Then Return False
                                    t.Items.Add(td)                 '一覧に追加
                                Else                                'ファイル
                                    t.Items.Add(New TItem(t.Pas, fa))
                                    nCU()                           'cc加算
                                End If
                            End If
                    End Select

                Loop While FNF("対象ファイル取得", sh, fa, t.Pas)
            End If

        End Using

        Return True
    End Function
    ''' <summary>
    ''' Returns True to keep enumerating. The codes listed below end the enumeration quietly. In-use
    ''' and access-denied errors are logged as warnings and return True. Any other error is
    ''' rethrown to the caller.
    ''' </summary>
    Private Function FNF(ByVal title As String, ByRef sh As SafeFindHandle, ByRef fa As WIN32_FIND_DATA, ByRef ps As String) As Boolean
        ' Cancellation ends the loop at once, leaving partly filled lists; callers then see
        ' BW.PCan and stop before diffing.
        If BW.CancellationPending Then Return False                 '中断判定
        If FindNextFile(sh, fa) Then Return True                    'すべて検索するルーチン

        ' The HRESULT of the failed FindNextFile decides whether this is a normal end of listing
        ' or a real error.
        Dim er = Marshal.GetHRForLastWin32Error()                   '検索終端判断

        '終端だったら終了
        Select Case er
            Case 18, -2147024878, COR_E_DIRECTORYNOTFOUND, COR_E_FILENOTFOUND, STG_E_PATHNOTFOUND
                Return False
        End Select

        '例外の場合エラーの修理をしてもらう
        Try
            ' Converting the HRESULT into its .NET exception lets in-use and access-denied cases
            ' be caught by type below.
            Marshal.ThrowExceptionForHR(er)
        Catch ex As IO.FileLoadException                            '作業中
            ' The title decides the warning slot: backup-side and deleted-folder scans pass the
            ' path as the second location, source scans as the first.
            Select Case title
                Case "保存先ファイル取得", "削除フォルダ収集"
                    WJ(ex.ToString, "使用中でアクセスできませんでした。スキップします。", title, Nothing, ps)          '警告分類して記録のみ
                Case "対象ファイル取得"
                    WJ(ex.ToString, "使用中でアクセスできませんでした。スキップします。", title, ps, Nothing)          '警告分類して記録のみ
            End Select
            ' True makes the caller's loop call FindNextFile again on the same handle.
            Return True

        Catch ex As UnauthorizedAccessException                     'アクセス権なし
            Select Case title
                Case "保存先ファイル取得", "削除フォルダ収集"
                    WJ(ex.ToString, "アクセス権限がありません。スキップします。", title, Nothing, ps)          '警告分類して記録のみ
                Case "対象ファイル取得"
                    WJ(ex.ToString, "アクセス権限がありません。スキップします。", title, ps, Nothing)          '警告分類して記録のみ
            End Select
            Return True

        Catch ex As Exception
            'その他の例外
            Throw
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Checks the handle returned by FFF before the first entry is used: a valid handle gives True,
    ''' and pending cancellation gives False. A missing directory, file or path gives False quietly,
    ''' so nothing is listed and the caller still reports success; in-use and access-denied cases
    ''' are logged and give True; any other error gives False.
    ''' </summary>
    Private Function Zokko(ByVal title As String, ByRef sh As SafeFindHandle, ByVal ps As String) As Boolean
        If BW.CancellationPending Then Return False                 '中断判定

        If sh.IsInvalid Then                '無効なハンドラ処理/  検索先自体が消えてしまったパターンもここに来る
            Dim er = Marshal.GetHRForLastWin32Error()
            Select Case er
                Case COR_E_DIRECTORYNOTFOUND, COR_E_FILENOTFOUND, STG_E_PATHNOTFOUND
                    Return False
            End Select

            '例外の場合エラーの修理をしてもらう
            Try
                Marshal.ThrowExceptionForHR(er)

            Catch ex As IO.FileLoadException                            '作業中
                Select Case title
                    Case "保存先ファイル取得", "削除フォルダ収集"
                        WJ(ex.ToString, "使用中でアクセスできませんでした。スキップします。", title, Nothing, ps)          '警告分類して記録のみ
                    Case "対象ファイル取得"
                        WJ(ex.ToString, "使用中でアクセスできませんでした。スキップします。", title, ps, Nothing)          '警告分類して記録のみ
                End Select
                Return True

            Catch ex As UnauthorizedAccessException                     'アクセス権なし
                Select Case title
                    Case "保存先ファイル取得", "削除フォルダ収集"
                        WJ(ex.ToString, "アクセス権限がありません。スキップします。", title, Nothing, ps)          '警告分類して記録のみ
                    Case "対象ファイル取得"
                        WJ(ex.ToString, "アクセス権限がありません。スキップします。", title, ps, Nothing)          '警告分類して記録のみ
                End Select
                Return True

            Catch ex As Exception
                'その他の例外

            End Try
            Return False
        End If
        Return True
    End Function

    '差分検出ロジック関連
    Private Function chkBT(ByRef b As BdItem, ByRef t As TdItem) As Boolean
        ' Compares one source folder with its backup folder. The first pass pairs each source item
        ' with a backup item, and bext and bdext remove each paired backup entry from b.Items, so
        ' the second pass sees only backup entries with no source counterpart and queues their
        ' deletion. Swapping the two passes would delete files that still exist in the source.
        Dim c As New cmds                                           'コマンドプラン作成
        Dim w As wItem

        BW.Prg(jt, WCStat.Pre, t.nm, t.ps)
        'まずは対象と保存先の突合せ
        For Each w In t.Items
            If w.GetType Is GetType(TItem) Then                     'ファイルの場合
                Dim t1 As TItem = CType(w, TItem)
                ' If no backup entry matches, bext returns a new BItem built from the name alone,
                ' so the comparison still has a destination.
                Dim b1 As BItem = bext(b, t1)

                ' A True result queues a plain copy; otherwise the worker's skip count is raised.
                If UEQ(b1, t1) Then                                 '更新あり　一覧追加
                    c.Enqueue(New Tcmd(Ji.jb, b1, t1, dopset(w.Pas)))    '単純コピーコマンド発行
                Else
                    BW.MU()
                End If

            ElseIf w.GetType Is GetType(TdItem) Then                'フォルダの場合
                Dim t1 As TdItem = CType(w, TdItem)
                Dim b1 As BdItem = bdext(b, t1)

                ' The child folder's plan is enqueued to Cp inside this call, before this folder's
                ' own plan, so deeper folders reach the pool first.
                If Not chkBT(b1, t1) Then Return False              '元のフォルダがなかったらフォルダごと
            End If
        Next

        '次に削除対象の処理
        For Each w In b.Items                                       '残っているのは削除すべきファイル
            ' Every entry left here is an orphan. BtoD and BdtoDd give the matching place under
            ' the deleted-data folder, or Nothing when bop.DE is negative.
            If w.GetType Is GetType(BItem) Then                     'ファイルなら単純削除
                Dim i1 As BItem = CType(w, BItem)
                c.Enqueue(New Mcmd(Ji.jb, cmdbase.cmd.del, i1, BtoD(i1), dopset(w.Pas)))

            ElseIf w.GetType Is GetType(BdItem) Then              'フォルダの場合
                Dim j1 As BdItem = CType(w, BdItem)
                c.Enqueue(New Mdcmd(Ji.jb, cmdbase.cmd.del, j1, BdtoDd(j1), dopset(w.Pas)))
            End If
            ' Each orphan, file or folder, advances the worker total once.
            BW.TU()
        Next

        'フォルダの場合特別作業
        If c.Count > 0 Then
            ' The attribute update is queued after every file command of this folder.
            c.Enqueue(New Dcmd(Ji.jb, cmdbase.cmd.att, b, t))              '属性更新命令追加
        Else

            '何も無いときのための補正
            If S.EFCopy Then
                ' With nothing to do, EFCopy makes a missing backup folder get created so empty
                ' source folders are still mirrored. Without EFCopy, an existing backup folder is
                ' deleted when t.Fexst is False.
                If Not b.ext Then c.Enqueue(New Dcmd(Ji.jb, cmdbase.cmd.md, b, t))     'フォルダを作る命令追加
            Else
                If b.ext AndAlso Not t.Fexst Then c.Enqueue(New Dcmd(Ji.jb, cmdbase.cmd.del, b, t))
            End If

        End If

        'プランを実行キューに追加
        If c.Count > 0 Then Cp.Enqueue(c)

        Return True
    End Function
    ''' <summary>
    ''' Same two-pass diff as chkBT, except that changed files become path-based Acmd commands of
    ''' kind c, so the caller chooses between cpy_a and cr_a.
    ''' </summary>
    Private Function chkBTA(ByRef b As BdItem, ByRef t As TdItem, ByVal c As cmdbase.cmd) As Boolean
        Dim cl As New cmds                                          'コマンドプラン作成
        Dim w As wItem

        BW.Prg(jt, WCStat.Pre, t.nm, t.ps)
        'まずは対象と保存先の突合せ
        For Each w In t.Items
            If w.GetType Is GetType(TItem) Then                     'ファイルの場合
                Dim t1 As TItem = CType(w, TItem)
                Dim b1 As BItem = bext(b, t1)

                If UEQ(b1, t1) Then                                 '更新あり　一覧追加
                    cl.Enqueue(New Acmd(Ji.jb, c, b1.Pas, t1.Pas, dopset(w.Pas), UEQ))
                Else
                    BW.MU()
                End If

            ElseIf w.GetType Is GetType(TdItem) Then                'フォルダの場合
                Dim t1 As TdItem = CType(w, TdItem)
                Dim b1 As BdItem = bdext(b, t1)

                If Not chkBTA(b1, t1, c) Then Return False          '元のフォルダがなかったらフォルダごと
            End If
        Next

        '次に削除対象の処理
        For Each w In b.Items
            If w.GetType Is GetType(BItem) Then
                Dim i1 As BItem = CType(w, BItem)
                cl.Enqueue(New Mcmd(Ji.jb, cmdbase.cmd.del, i1, BtoD(i1), dopset(w.Pas)))
            ElseIf w.GetType Is GetType(BdItem) Then
                Dim j1 As BdItem = CType(w, BdItem)
                cl.Enqueue(New Mdcmd(Ji.jb, cmdbase.cmd.del, j1, BdtoDd(j1), dopset(w.Pas)))
            End If
            BW.TU()
        Next

        'フォルダの場合特別作業
        If cl.Count > 0 Then
            cl.Enqueue(New Dcmd(Ji.jb, cmdbase.cmd.att, b, t))              '属性更新命令追加
        Else
            '何も無いときのための補正
            If S.EFCopy Then
                If Not b.ext Then cl.Enqueue(New Dcmd(Ji.jb, cmdbase.cmd.md, b, t))        'フォルダを作る命令追加
            Else
                If b.ext AndAlso Not t.Fexst Then cl.Enqueue(New Dcmd(Ji.jb, cmdbase.cmd.del, b, t))
            End If

        End If

        'プランを実行キューに追加
        If cl.Count > 0 Then Cp.Enqueue(cl)
        Return True
    End Function
    ''' <summary>
    ''' Full-mode diff: every source file gets a copy command with no UEQ check, and no skip count
    ''' or per-folder progress is reported; orphan deletion and the folder fix-ups match chkBT.
    ''' </summary>
    Private Function FLchkBT(ByRef b As BdItem, ByRef t As TdItem) As Boolean
        Dim c As New cmds                                           'コマンドプラン作成
        Dim w As wItem

        'まずは対象と保存先の突合せ
        For Each w In t.Items
            If w.GetType Is GetType(TItem) Then                     'ファイルの場合
                Dim t1 As TItem = CType(w, TItem)
                Dim b1 As BItem = bext(b, t1)

                c.Enqueue(New Tcmd(Ji.jb, b1, t1, dopset(w.Pas)))

            ElseIf w.GetType Is GetType(TdItem) Then                'フォルダの場合
                Dim t1 As TdItem = CType(w, TdItem)
                Dim b1 As BdItem = bdext(b, t1)

                If Not FLchkBT(b1, t1) Then Return False            '元のフォルダがなかったらフォルダごと
            End If
        Next

        '次に削除対象の処理
        For Each w In b.Items                                       '残っているのは削除すべきファイルの判断
            If w.GetType Is GetType(BItem) Then                     'ファイルなら単純削除
                Dim i1 As BItem = CType(w, BItem)
                c.Enqueue(New Mcmd(Ji.jb, cmdbase.cmd.del, i1, BtoD(i1), dopset(w.Pas)))

            ElseIf w.GetType Is GetType(BdItem) Then                'フォルダの場合
                Dim j1 As BdItem = CType(w, BdItem)
                c.Enqueue(New Mdcmd(Ji.jb, cmdbase.cmd.del, j1, BdtoDd(j1), dopset(w.Pas)))
            End If
            BW.TU()
        Next

        'フォルダの場合特別作業
        If c.Count > 0 Then
            c.Enqueue(New Dcmd(Ji.jb, cmdbase.cmd.att, b, t))
        Else
            If S.EFCopy Then
                If Not b.ext Then c.Enqueue(New Dcmd(Ji.jb, cmdbase.cmd.md, b, t))     'フォルダを作る命令追加
            Else
                If b.ext AndAlso Not t.Fexst Then c.Enqueue(New Dcmd(Ji.jb, cmdbase.cmd.del, b, t))
            End If

        End If

        'プランを実行キューに追加
        If c.Count > 0 Then Cp.Enqueue(c)

        Return True
    End Function
    ''' <summary>
    ''' Drag-and-drop diff: copies changed files but has no orphan pass, so nothing already in the
    ''' backup is ever deleted here.
    ''' </summary>
    Private Function DDchkBT(ByRef b As BdItem, ByRef t As TdItem) As Boolean
        Dim c As New cmds                                           'コマンドプラン作成
        Dim w As wItem

        'まずは対象と保存先の突合せ
        For Each w In t.Items
            If w.GetType Is GetType(TItem) Then                     'ファイルの場合
                Dim t1 As TItem = CType(w, TItem)
                Dim b1 As BItem = bext(b, t1)

                If UEQ(b1, t1) Then
                    c.Enqueue(New Tcmd(Ji.jb, b1, t1, dopset(w.Pas)))
                End If

            ElseIf w.GetType Is GetType(TdItem) Then                'フォルダの場合
                Dim t1 As TdItem = CType(w, TdItem)
                Dim b1 As BdItem = bdext(b, t1)

                If Not DDchkBT(b1, t1) Then Return False            '元のフォルダがなかったらフォルダごと
            End If
        Next

        'フォルダの場合特別作業
        If Not b.ext AndAlso S.EFCopy Then c.Enqueue(New Dcmd(Ji.jb, cmdbase.cmd.md, b, t))

        ' A queued md alone makes the count positive, so a newly created folder always gets its
        ' attribute update after it.
        If c.Count > 0 Then
            c.Enqueue(New Dcmd(Ji.jb, cmdbase.cmd.att, b, t))
            Cp.Enqueue(c)
        End If

        Return True
    End Function

    '検索一覧内存在確認系
    Private Shared Function bext(ByRef b As BdItem, ByRef t As TItem) As BItem

        'ファイルをさがす     あればリスト上からの削除とともにそれを返す
        For i As Integer = 0 To b.Items.Count - 1
            Dim w As wItem = b.Items(i)
            ' The name test is case-insensitive under Option Compare Text. The first match is
            ' removed and returned immediately, so the index shift from RemoveAt never affects the
            ' loop.
            If w.GetType Is GetType(BItem) AndAlso w.nm = t.nm Then
                b.Items.RemoveAt(i)
                Return CType(w, BItem)
            End If
        Next

        '無ければ作って返す
        Return New BItem(b.Pas, t.nm)
    End Function
    ''' <summary>
    ''' Folder counterpart of bext; it removes the matched BdItem from b.Items or builds a new one
    ''' from the name alone.
    ''' </summary>
    Private Shared Function bdext(ByRef b As BdItem, ByRef t As TdItem) As BdItem

        'フォルダを探す。あればリスト上からの削除とともにそれを返す
        For i1 As Integer = 0 To b.Items.Count - 1
            Dim w As wItem = b.Items(i1)
            If w.GetType Is GetType(BdItem) AndAlso w.nm = t.nm Then
                b.Items.RemoveAt(i1)
                Return CType(w, BdItem)
            End If
        Next

        '無ければ作って返す
        Return New BdItem(b.Pas, t.nm)
    End Function

    '警告一次処理用
    Private Sub WJ(ByRef exm As String, ByVal msg As String, ByVal t As String, ByVal a As String, ByVal b As String)
        ' Adds the scan title and the system text after the message and logs it as a warning under
        ' the current job title.
        BW.War(jt, msg & " (" & t & ")<システムメッセージ>" & vbCrLf & exm, a, b)
    End Sub

    Private disposedValue As Boolean                            ' IDisposable の重複する呼び出しを検出するには
    ''' <summary>
    ''' Only skcs is cleared; disposedValue is set even when disposing is False.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                skcs.Clear()
            End If
        End If
        Me.disposedValue = True
    End Sub


    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        ' Suppresses finalization.
        GC.SuppressFinalize(Me)
    End Sub

#Region "2013/4/15作成の作業一覧"
    '[2]基本メソッド

    '[完全] 対象ファイルと削除対象ファイル一覧の作成
    Private Function J_FL() As Boolean
        ' The CStrt result is not checked. The loop stops at the first target whose sfFL returns
        ' False; cancelled or inactive targets return True and are passed over.
        CStrt("完全")                                                   '処理開始

        For i As Integer = 0 To S.ALst.Count - 1                        '対象件数ループ          
            If Not sfFL(S.ALst(i)) Then Exit For                        '1件作業終了
        Next

        Return CEnd()                                                   '処理終了
    End Function

    '起動時準備完了：1c7
    Private Function sfFL(ByRef sf As SFinfo) As Boolean
        ' Returning True on cancellation or an unusable target lets the caller's loop move on
        ' rather than stop the whole job.
        If BW.PCan Then Return True
        If Not sfActv(sf) Then Return True                          '実行可能状態にあるか確認

        Dim b As BItem
        Dim t As TItem
        Dim fn As Integer = 0

        PintT(sf)                                                   '指定待機管理

        ' A folder target goes through the full listing and diff; a file target is compared
        ' directly here.
        If sf.Dir Then                                              '対象がフォルダ
            If Not FllFol(sf, fn) Then Return False

        Else
            t = GetTItem(sf.Btp.Pas)
            b = TtoB(t)
            BW.Prg(jt, WCStat.chk, t.nm, t.ps)

            nCU()

            If t.ext Then                                               '存在する場合
                JBCpy(b, t)                                                 '更新コマンド発行

            Else                                                        '実在しない場合  存在しない場合 ＝　バックアップファイル消去
                ' A missing source with an existing backup copy queues its deletion; when neither
                ' exists, the item only counts as skipped.
                If b.ext Then
                    JBDel(b, BtoD(b), t.Pas)                                'コマンド発行
                Else
                    BW.MU()
                End If
            End If
            ' A file target always counts as one; a folder target gets its file count from FllFol.
            fn = 1
        End If

        ' The date and count are recorded only when the run was not cancelled, so an interrupted
        ' run keeps the previous values.
        If Not BW.PCan Then                                             'バックアップ日数記録
            sf.LUDate = BW.Sdate
            sf.Cnt = fn
        End If

        Return True
    End Function

    'フォルダ同期 部分管理
    Private Function FllFol(ByRef sf As SFinfo, ByRef c As Integer) As Boolean

        ' Each stage checks cancellation before the next: source listing, backup listing, then
        ' FLchkBT.
        If BW.PCan Then Return False
        Dim b As BdItem
        Dim t As TdItem
        t = GetTdItem(sf.Btp.Pas)                                   '対象の取得
        b = TdtoBd(t)                                               '対象のBackTrunk保存先の取得

        BW.Prg(jt, WCStat.Pre, "対象ファイル一覧の取得中", t.Pas)
        If Not GetTItems(t, sf) Then Return False

        If BW.PCan Then Return False
        BW.Prg(jt, WCStat.Pre, "バックアップ済みファイル一覧の取得中", b.Pas)

        If Not GetBItems(b) Then Return False

        If BW.PCan Then Return False

        BW.Prg(jt, WCStat.Pre, "作業データの登録開始", "（完全同期作業を開始します。）")
        If Not FLchkBT(b, t) Then Return False
        ' t.Files is reported back through c, the ByRef count.
        c = t.Files
        Return True
    End Function

    '[同期]対象ファイルと削除対象ファイル一覧の作成
    Private Function J_SB() As Boolean                                  '同期
        Dim i As Integer

        ' A negative Sid processes every configured target; any other value processes just that
        ' one target. When GetSF finds nothing, no start command is sent, but CEnd still runs.
        If (Ji.Sid < 0) Then                                                    '全体
            CStrt("同期")                                               '処理開始

            For i = 0 To S.ALst.Count - 1                               '対象件数ループ
                If BW.PCan Then Exit For
                If Not sfSbn(S.ALst(i)) Then Exit For                   '1件作業終了
            Next

        Else                                                                    '単品
            Dim sf As SFinfo = Nothing
            If S.GetSF(Ji.Sid, sf) Then
                CStrt("[ " + sf.Title + " ]の差分確認")                 '処理開始
                sfSbn(sf)
            End If
        End If

        Return CEnd()
    End Function

    '[同期][全体] 対象ファイルと削除対象ファイル一覧の指定１件分作成
    Private Function sfSbn(ByRef sf As SFinfo) As Boolean
        ' The same skip rules as sfFL apply, but a file target is copied only when UEQ reports a
        ' change.
        If BW.PCan Then Return True
        If Not sfActv(sf) Then Return True                              '実行可能状態にあるか確認

        Dim b As BItem
        Dim t As TItem
        Dim c As Integer

        PintT(sf)                                                       '指定待機管理

        If sf.Dir Then                                                  '対象がフォルダ
            If Not SbnFol(sf, c) Then Return False

        Else
            t = GetTItem(sf.Btp.Pas)
            b = TtoB(t)
            BW.Prg(jt, WCStat.chk, t.nm, t.ps)

            nCU()

            If t.ext Then                                               '存在する場合
                ' A file is copied only when UEQ reports it as changed; otherwise it is counted as
                ' skipped.
                If UEQ(b, t) Then                                       '更新があれば
                    JBCpy(b, t)                                         '更新コマンド発行
                Else
                    BW.MU()         'Update skip
                End If

            Else                                                        '実在しない場合  存在しない場合 ＝　バックアップファイル消去
                If b.ext Then
                    JBDel(b, BtoD(b), t.Pas)                            'コマンド発行
                Else
                    BW.MU()
                End If
            End If
            c = 1

        End If

        If Not BW.PCan Then                                             'バックアップ日数記録
            sf.LUDate = BW.Sdate
            sf.Cnt = c
        End If

        Return True
    End Function

    '[同期][フォルダー] 対象ファイルと削除対象ファイル一覧の指定１件分作成
    Private Function SbnFol(ByRef sf As SFinfo, ByRef c As Integer) As Boolean
        ' Like FllFol, but listing goes through a Wex built from sf and Ac, and the changes are
        ' found with chkBT instead of a full copy.
        If BW.PCan Then Return False

        Dim b As BdItem
        Dim t As TdItem

        t = GetTdItem(sf.Btp.Pas)                                   '対象の取得
        b = TdtoBd(t)                                               '対象のBackTrunk保存先の取得

        BW.Prg(jt, WCStat.Pre, "対象ファイル一覧の取得中", t.Pas)
        Dim w As New Wex(sf, Ac)
        If Not GetTItems(t, w) Then Return False

        If Not BW.PCan Then     'UpdateSKip分の加算
            ' After listing, the Wex is handed to the worker with progress code 9; a cancelled run
            ' returns False without reporting.
            BW.ReportProgress(9, w)
        Else
            Return False
        End If

        BW.Prg(jt, WCStat.Pre, "バックアップ済みファイル一覧の取得中", b.Pas)
        If Not GetBItems(b) Then Return False

        If BW.PCan Then Return False

        BW.Prg(jt, WCStat.Pre, "作業データの更新チェック開始", "（更新ファイルを検索します。）")
        If Not chkBT(b, t) Then Return False

        c = t.Files     'ファイル数だけは呼び出し元に記録
        Return True
    End Function

    '[起動時確認] 手続きの呼び出し
    Private Function J_AB() As Boolean
        Dim i As Integer

        ' Same selection as J_SB, but each target goes through sfAb.
        If (Ji.Sid < 0) Then                                                        '全体
            CStrt("自動(開始)")                                             '処理開始

            For i = 0 To S.ALst.Count - 1                                   '対象件数ループ          
                If BW.PCan Then Exit For
                If Not sfAb(S.ALst(i)) Then Exit For                        '1件作業終了
            Next

        Else                                                                        '単品
            Dim sf As SFinfo = Nothing
            If S.GetSF(Ji.Sid, sf) Then
                CStrt("[ " + sf.Title + " ]の差分確認")                     '処理開始
                sfAb(sf)
            End If
        End If

        Return CEnd()                                                               '処理終了
    End Function

    '起動時準備完了：1c7
    Private Function sfAb(ByRef sf As SFinfo) As Boolean
        If BW.PCan Then Return True
        ' An unusable target also logs that the automatic backup was not started, then returns
        ' True so other targets still run.
        If Not sfActv(sf) Then
            BW.War(jt, sf.Btp.Pas & "の自動バックアップは開始されませんでした。", "")
            Return True                                               '実行可能状態にあるか確認
        End If
        Dim b As BItem
        Dim t As TItem
        Dim fn As Integer
        PintT(sf)                                                   '指定待機管理

        If sf.Dir Then                                              '対象がフォルダ
            If Not SbnFol(sf, fn) Then Return False

        Else
            t = GetTItem(sf.Btp.Pas)
            b = TtoB(t)
            BW.Prg(jt, WCStat.chk, t.nm, t.ps)

            ' A single file target also hands a new Wex to the worker with code 9, matching what
            ' SbnFol reports for folders.
            If Not BW.PCan Then BW.ReportProgress(9, New Wex(sf, Ac))

            nCU()

            If t.ext Then                                               '存在する場合
                If UEQ(b, t) Then
                    JBCpy(b, t)                                         '更新コマンド発行
                Else
                    BW.MU()
                End If
            Else                                                        '実在しない場合  存在しない場合 ＝　バックアップファイル消去
                If b.ext Then
                    JBDel(b, BtoD(b), t.Pas)                            'コマンド発行
                Else
                    BW.MU()
                End If
            End If
            fn = 1
        End If

        If Not BW.PCan Then
            sf.LUDate = BW.Sdate                                        'バックアップ日数記録
            sf.Cnt = fn
        End If

        Return True
    End Function

    '[自動作業] 手続きの呼び出し
    Private Function J_AT() As Boolean
        ' Processes the queued change commands in order. Target lookup and PintT run only when Sid
        ' changes between consecutive commands, so runs of commands for one target share one set
        ' of settings.
        CStrt("自動")                                               '処理開始
        Dim sf As SFinfo = Nothing
        ' -9 serves as the starting value, so the first command triggers a lookup unless its Sid
        ' is -9 itself.
        Dim c As Integer = -9

        For i As Integer = 0 To Ji.wcmds.Count - 1
            If BW.PCan Then Exit For
            Dim w As Wcmd = Ji.wcmds(i)

            If c <> w.Sid Then
                c = w.Sid
                If Not S.GetSF(c, sf) Then                         '一致する自動設定がなかったらやめる
                    BW.War(jt, "自動バックアップで未設定のコマンドを受信しました。(" & ToStrEx(w.Action) & ")", w.OPas, w.Pas)
                    ' An unknown Sid stops the job here and returns False without going through
                    ' CEnd.
                    Return False                                            '警告記録
                End If
                If Not sfActv(sf) Then Return False                         '実行可能状態にあるか確認
                PintT(sf)                                                   '指定待機管理
            End If

            ' A False result from any handler ends the loop, but CEnd still runs; an action not
            ' listed logs a warning and also ends it.
            Select Case w.Action
                Case Faction.All
                    If Not ATJ_All(sf) Then Exit For

                Case Faction.AX
                    If Not ATJ_AX(sf, Ji.wcmds(i)) Then Exit For

                Case Faction.CR, Faction.GB                                 '状況から判断
                    If Not ATJ_CRGB(sf, Ji.wcmds(i)) Then Exit For

                Case Faction.Del
                    If Not ATJ_Del(sf, Ji.wcmds(i)) Then Exit For

                Case Faction.MV
                    If Not ATJ_Mv(sf, Ji.wcmds(i)) Then Exit For

                Case Faction.RN
                    If Not ATJ_Rn(sf, Ji.wcmds(i)) Then Exit For

                Case Faction.Mdf
                    If Not ATJ_Mdf(sf, Ji.wcmds(i)) Then Exit For

                Case Else
                    BW.War(jt, "自動バックアップ以外のコマンドを受信しました。(" & ToStrEx(w.Action) & ")", w.OPas, w.Pas)
                    Exit For

            End Select
            w = Nothing
        Next

        Return CEnd()
    End Function

    '[自動作業][全チェック]差分チェック呼び出し
    Private Function ATJ_All(ByRef sf As SFinfo) As Boolean
        ' Logs a warning that the change count went over its limit, then rechecks the whole target
        ' with sfSbn.
        BW.War(jt, "[" & sf.Title & "] の更新検知数が上限を超えました。", "更新状況を把握するため全件チェックします。")      '全体チェック警告

        Return sfSbn(sf)

    End Function

    '[自動作業][属性更新]手続きの呼び出し
    Private Function ATJ_AX(ByRef sf As SFinfo, ByRef w As Wcmd) As Boolean
        Dim t As wItem
        ' GetTobj reports the current state of the changed path. A missing item is ignored; a
        ' folder is fully compared through SbnFoll; a file gets a path-based copy.
        t = GetTobj(w.Pas)
        If Not t.ext Then
            'なかった項目は記録しない
        Else
            If t.GetType Is GetType(TdItem) Then
                ' Folders return straight from SbnFoll, so nCU and the date update below run only
                ' for files and missing paths.
                Return SbnFoll(sf, CType(t, TdItem))         'フォルダなら内容を確認
            Else
                JBCpyA(Pmk(w.Pas), w.Pas)
            End If
        End If

        nCU()                                                       'バックアップ完了件数加算
        sf.LUDate = BW.Sdate                                        'バックアップ日数記録

        Return True
    End Function

    '[自動作業][作成]手続きの呼び出し  フォルダかそうじゃないか判断する
    Private Function ATJ_CRGB(ByRef sf As SFinfo, ByRef w As Wcmd) As Boolean
        Dim t As wItem
        ' A missing item is reported as not handled; folders and files take different branches
        ' below.
        t = GetTobj(w.Pas)
        If Not t.ext Then
            BW.RAD("　 未対応", "バックアップをしようとしましたが対象はすでに存在しませんでした。", w.Pas, t.Pas)
        ElseIf t.GetType Is GetType(TdItem) Then                    'フォルダの場合
            Dim td As TdItem = CType(t, TdItem)
            ' GB on a folder scans it and queues cr_a commands for changed files; CR on a folder
            ' only makes sure the backup folder exists.
            If w.Action = Faction.GB Then Return ACRFol(sf, td)     'フォルダ内を走査してバックアップ開始

            If S.EFCopy Then                                        '空ファイルコピー有効にするなら
                Dim x As BdItem = TdtoBd(td)                        'バックアップフォルダ作成
                If Not x.ext Then JBAdd(New Dcmd(Ji.jb, cmdbase.cmd.md, x, td))  'コマンドを追加する
            End If
        Else
            ' A created file is queued with the cr_a kind, mapped into the backup folder by Pmk.
            JBCrA(Pmk(w.Pas), w.Pas)
        End If

        nCU()                                                       'バックアップ完了件数加算
        sf.LUDate = BW.Sdate                                        'バックアップ日数記録

        Return True
    End Function

    '[自動作業][削除]手続きの呼び出し
    Private Function ATJ_Del(ByRef sf As SFinfo, ByRef w As Wcmd) As Boolean
        Dim t As wItem
        Dim td As BdItem
        Dim tf As BItem

        ' The deleted item no longer exists in the source, so the backup side is inspected at the
        ' path Pmk maps the old path to.
        t = GetBobj(Pmk(w.OPas))
        If Not t.ext Then
            BW.RAD("　 未対応", "バックアップから削除しようとしましたが存在しませんでした。", w.OPas, t.Pas)
        Else
            If t.GetType Is GetType(BdItem) Then                            'フォルダなら
                td = CType(t, BdItem)
                ' The option is chosen from the old source path; the destination is the
                ' deleted-data location, or Nothing when deletions are not kept.
                JBDel(td, BdtoDd(td), w.OPas)

            Else                                                            'ファイル
                tf = CType(t, BItem)
                JBDel(tf, BtoD(tf), w.OPas)

            End If
        End If

        nCU()                                                       'バックアップ完了件数加算
        sf.LUDate = BW.Sdate                                        'バックアップ日数記録

        Return True
    End Function

    '[自動作業][移動]手続きの呼び出し
    Private Function ATJ_Mv(ByRef sf As SFinfo, ByRef w As Wcmd) As Boolean
        Dim t As wItem
        Dim b As wItem
        Dim f As BItem
        Dim ft As TItem
        Dim d As BdItem
        Dim [of] As BItem

        ' t is the new source location and b the backup of the old one. With no old backup, the
        ' moved item is backed up afresh (a folder by scan, a file by copy). With an old backup, a
        ' folder moves only onto a folder and a file only onto a file; a folder-file mismatch is
        ' logged as not handled.
        t = GetTobj(w.Pas)                                              '移動先状況分析
        b = GetBobj(Pmk(w.OPas))                                        '移動元状況分析

        If Not b.ext Then                                                       '移動元無
            If Not t.ext Then                                                           '移動先無
                BW.RAD("　 未対応", "移動分のバックアップをしようとしましたが対象はすでに存在しませんでした。", w.OPas, w.Pas)
            Else                                                                        '移動先のみ
                If t.GetType Is GetType(TdItem) Then                                        'フォルダの場合
                    Return AMVFol(sf, CType(t, TdItem))                                         'フォルダ内を走査してバックアップ開始

                Else                                                                        'ファイル(更新日時などの記録が移動では成されない場合を考慮
                    ' A moved file with no old backup is copied without a UEQ check.
                    ft = CType(t, TItem)
                    f = TtoB(ft)
                    JBCpy(f, ft)
                End If
            End If
        Else                                                                    '移動元有
            If b.GetType Is GetType(BdItem) Then                                    'フォルダの場合
                If t.GetType Is GetType(TdItem) Then                                    '移動先確認**ファイルならエラーで良いかも。
                    ' The destination folder's state is read before the move is queued; if it
                    ' already exists, its contents are compared after the move is queued.
                    d = GetBdItem(Pmk(w.Pas))                                               '移動先をPM
                    JBMov(CType(b, BdItem), d, w.OPas)                                      '移動命令を発行
                    If d.ext Then Return AMVFol(sf, CType(t, TdItem))                       '移動先でフォルダがあればフォルダ内走査
                Else
                    BW.RAD("　 未対応", "移動分のバックアップをしようとしましたが保存先に同名のフォルダが存在しました。", w.OPas, w.Pas)
                End If

            ElseIf t.GetType Is GetType(TdItem) Then
                BW.RAD("　 未対応", "移動分のバックアップをしようとしましたが保存先に同名のファイルが存在しました。", w.OPas, w.Pas)

            Else                                                                    'ファイル
                ' A file move always takes its destination from the mapped new path, without
                ' checking whether something is already there.
                [of] = GetBItem(Pmk(w.Pas))
                JBMov(CType(b, BItem), [of], w.OPas)

            End If
        End If

        nCU()                                                       'バックアップ完了件数加算
        sf.LUDate = BW.Sdate                                        'バックアップ日数記録

        Return True
    End Function

    '[自動作業][名前変更]手続きの呼び出し
    Private Function ATJ_Rn(ByRef sf As SFinfo, ByRef w As Wcmd) As Boolean
        Dim t As wItem                                                  '対象(変更後)
        Dim b As wItem                                                  '保存先(変更後)
        Dim s As Boolean                                                '大文字小文字だけの変更

        t = GetTobj(w.Pas)
        b = GetBobj(Pmk(w.OPas))                                        '処理分析
        ' The comparison ignores case, so "C:\a\Foo" renamed to "C:\a\foo" gives s True and is
        ' handled as a case-only rename.
        s = (String.Compare(w.Pas, w.OPas, True) = 0)                   '大文字小文字だけの変更かを評価

        If Not b.ext Then                                                       '保存先無
            If Not t.ext Then                                                       '対象無し
                BW.RAD("　 未対応", "名前変更分のバックアップをしようとしましたが対象はすでに存在しませんでした。", w.OPas, w.Pas)
            Else
                If t.GetType Is GetType(TdItem) Then                                '保存先に存在しないフォルダの場合
                    Return AMVFol(sf, CType(t, TdItem))                                 'フォルダ内を走査してバックアップ開始

                Else                                                                'ファイル
                    Dim ft = CType(t, TItem)                                            '念のため保存
                    Dim f As BItem = TtoB(ft)
                    JBCpy(f, ft)                                                        'コピー
                End If
            End If
        Else
            If b.GetType Is GetType(BdItem) Then
                If t.GetType Is GetType(TdItem) Then
                    Dim p As String = Pmk(w.Pas)
                    ' For a case-only rename the destination is built from the existing backup
                    ' item with the new directory and name, since a lookup by path would find the
                    ' old entry itself. IIf evaluates both arguments, so GetBdItem(p) runs in both
                    ' cases.
                    Dim d As BdItem = CType(IIf(s, New BdItem(CType(b, BdItem), dr(p), nm(p)), GetBdItem(p)), BdItem)    '名前だけの変更ならば自身から、異なる場合改めて作成
                    JBRn(CType(b, BdItem), d, w.OPas)                                   '継続
                    ' A folder scan follows only for a true rename onto a backup folder that
                    ' already exists.
                    If d.ext AndAlso Not s Then Return AMVFol(sf, CType(t, TdItem))     '大文字小文字の変更以外で、バックアップ先に既にフォルダが存在する場合
                Else
                    BW.RAD("　 未対応", "ファイルの名前変更の反映をしようとしましたが保存先に同名のフォルダが存在しました。", w.OPas, w.Pas)
                End If
            Else
                If t.GetType Is GetType(TdItem) Then
                    BW.RAD("　 未対応", "フォルダの名前変更の反映をしようとしましたが保存先に同名のファイルが存在しました。", w.OPas, w.Pas)
                Else                                                                'ファイル
                    Dim p As String = Pmk(w.Pas)
                    Dim f As BItem = CType(IIf(s, New BItem(CType(b, BItem), dr(p), nm(p)), GetBItem(p)), BItem)           '名前だけの変更ならば自身から、異なる場合改めて作成
                    JBRn(CType(b, BItem), f, w.OPas)                                    '継続
                End If
            End If
        End If

        nCU()                                                       'バックアップ完了件数加算
        sf.LUDate = BW.Sdate                                        'バックアップ日数記録

        Return True
    End Function

    '[自動作業][改変]手続きの呼び出し
    Private Function ATJ_Mdf(ByRef sf As SFinfo, ByRef w As Wcmd) As Boolean
        Dim t As wItem
        Dim td As TdItem

        ' Same shape as ATJ_AX, except that a changed folder gets only an attribute update, not a
        ' scan of its contents.
        t = GetTobj(w.Pas)
        If Not t.ext Then
            'なかった項目は記録しない
        Else
            If t.GetType Is GetType(TdItem) Then
                td = CType(t, TdItem)
                JBAdd(New Dcmd(Ji.jb, cmdbase.cmd.att, TdtoBd(td), td))     '属性更新命令を追加
            Else
                JBCpyA(Pmk(w.Pas), w.Pas)
            End If
        End If

        nCU()                                                       'バックアップ完了件数加算
        sf.LUDate = BW.Sdate                                        'バックアップ日数記録

        Return True
    End Function

    '[自動作業][フォルダ移動関連]該当フォルダ内の個々判断が必要な処理
    Private Function AMVFol(ByRef sf As SFinfo, ByRef td As TdItem) As Boolean
        ' Used when a folder appears at a new location: list source, list backup, then diff with
        ' path-based cpy_a commands.
        If BW.PCan Then Return False

        Dim b As BdItem = TdtoBd(td)                                '名前を指定

        BW.Prg(jt, WCStat.Pre, "対象ファイル一覧の取得中", td.Pas)
        If Not GetTItems(td, sf) Then Return False                  '対象リスト取得(バックアップ除外を確認)

        If BW.PCan Then Return False
        BW.Prg(jt, WCStat.Pre, "バックアップ済みファイル一覧の取得中", b.Pas)
        If Not GetBItems(b) Then Return False                       '保存先一覧取得

        If BW.PCan Then Return False
        BW.Prg(jt, WCStat.Pre, "作業データの更新チェック開始", "（更新ファイルが存在するか確認します）")
        ' The source listing uses the target's exclusions through GetTItems with sf.
        Return chkBTA(b, td, cmdbase.cmd.cpy_a)

    End Function

    '[自動作業][作成・全ファイル]該当フォルダ内の個々判断が必要な処理
    Private Function ACRFol(ByRef sf As SFinfo, ByRef td As TdItem) As Boolean
        ' Same stages as AMVFol; the only difference is that chkBTA gets the cr_a kind.
        If BW.PCan Then Return False

        Dim b As BdItem = TdtoBd(td)                                '名前を指定

        BW.Prg(jt, WCStat.Pre, "対象ファイル一覧の取得中", td.Pas)
        If Not GetTItems(td, sf) Then Return False                  '対象リスト取得(バックアップ除外を確認)

        If BW.PCan Then Return False
        BW.Prg(jt, WCStat.Pre, "バックアップ済みファイル一覧の取得中", b.Pas)
        If Not GetBItems(b) Then Return False                       '保存先一覧取得

        If BW.PCan Then Return False
        BW.Prg(jt, WCStat.Pre, "作業データの更新チェック開始", "（更新ファイルが存在するか確認します）")
        Return chkBTA(b, td, cmdbase.cmd.cr_a)

    End Function

    '[ドラッグ＆ドロップ][対象がうしろ] ドラッグ＆ドロップバックアップの呼び出し
    'バックアップ対象一覧の作成
    Private Function J_DD() As Boolean
        ' Each queued drop is handled in order; cancellation or the first failing DDJob ends the
        ' loop before CEnd.
        CStrt("ドラッグ＆ドロップ")

        For i As Integer = 0 To Ji.wcmds.Count - 1
            If BW.PCan Then Exit For
            If Not DDJob(Ji.wcmds(i)) Then Exit For
        Next

        Return CEnd()
    End Function

    '[自動作業][DroDro]手続きの呼び出し　対象を保存先に登録する（とりあえず）
    Private Function DDJob(ByVal w As Wcmd) As Boolean
        ' Only DD actions are accepted; anything else is logged and stops the loop in J_DD.
        If w.Action <> Faction.DD Then
            BW.War(jt, "ドラッグ＆ドロップ以外のコマンドを受信しました。(" & ToStrEx(w.Action) & ")", w.OPas, w.Pas)
            Return False
        End If
        ' The store itself or anything under it, in either separator, is rejected. With the store at
        ' "D:\BK", a drop of "D:\BK\x.txt" is rejected.
        If Contain(S.Btp.Pas, w.Pas) Then
            BW.War(jt, "バックアップ保存先のファイルが指定されました。(" & ToStrEx(w.Action) & ")", w.OPas, w.Pas)
            Return False
        End If

        Dim sf As SFinfo = Nothing

        ' A drop matching a configured target is backed up into that target's backup folder with
        ' its settings, and a folder goes through the normal diff with deletions.
        If S.GetSF(w.Sid, sf) Then                                      '一致する自動設定があったら
            If Not sfActv(sf) Then Return False                         '実行可能状態にあるか確認
            PintT(sf)                                                   '指定待機管理

            Dim t As wItem = GetTobj(w.Pas)                             '対象の分析

            If Not t.ext Then                                           '対象不存在の場合、おわり
            ElseIf t.GetType Is GetType(TdItem) Then                    'フォルダならば
                Return SbnFoll(sf, CType(t, TdItem))                    'フォルダの比較
            Else
                nCU()                                                   '宛先を変更する、ものが
                Dim b As BItem
                Dim ft As TItem = CType(t, TItem)

                b = TtoB(ft)

                If UEQ(b, ft) Then JBCpy(b, ft) Else BW.MU()
            End If

        Else
            '一致する自動設定がなかったら
            PintT()                                                     '指定待機管理

            ' Without a matching target, PintT() applies the default drag-and-drop settings, and a
            ' folder goes through DDFol, which never deletes.
            Dim t As wItem = GetTobj(w.Pas)                             '対象の分析
            If Not t.ext Then                                           '対象不存在の場合、おわり
            ElseIf t.GetType Is GetType(TdItem) Then                    'フォルダならば
                Return DDFol(CType(t, TdItem))                          'フォルダの比較
            Else
                nCU()                                                   '宛先を変更する、ものが
                Dim b As BItem
                Dim ft As TItem = CType(t, TItem)

                ' TtoD maps through PmkD, which keeps the full original path inside the backup
                ' folder instead of swapping a prefix.
                b = TtoD(ft)                                            '保存先は直接指定にする

                If UEQ(b, ft) Then JBCpy(b, ft) Else BW.MU()
            End If
        End If

        Return True
    End Function

    '[自動作業]DroDro]該当フォルダ内の個々判断が必要な処理
    Private Function DDFol(ByRef td As TdItem) As Boolean
        ' Maps the folder with PmkD, lists the source with the fixed skip list of GetDDTItems,
        ' lists the backup, then diffs with DDchkBT, which has no deletion pass.
        If BW.PCan Then Return False

        Dim b As BdItem = TdtoDd(td)                                '名前を指定

        BW.Prg(jt, WCStat.Pre, "対象ファイル一覧の取得中", td.Pas)
        If Not GetDDTItems(td) Then Return False                    '対象リスト取得(バックアップ除外を確認)

        If BW.PCan Then Return False
        BW.Prg(jt, WCStat.Pre, "バックアップ済みファイル一覧の取得中", b.Pas)
        If Not GetBItems(b) Then Return False                       '保存先一覧取得

        If BW.PCan Then Return False
        BW.Prg(jt, WCStat.Pre, "作業データの登録開始", "（更新ファイルが存在するか確認します）")
        Return DDchkBT(b, td)

    End Function

    '[ドラッグ＆ドロップ][対象がうしろ] 社内フォルダ比較
    Private Function SbnFoll(ByRef sf As SFinfo, ByRef td As TdItem) As Boolean
        ' Like SbnFol but filtered through sf instead of a Wex and without the code 9 report; also
        ' used by ATJ_AX and by DDJob for folders.
        If BW.PCan Then Return False

        Dim b As BdItem = TdtoBd(td)

        BW.Prg(jt, WCStat.Pre, "対象ファイル一覧の取得中", td.Pas)
        If Not GetTItems(td, sf) Then Return False                              '対象ファイル一覧作成

        If BW.PCan Then Return False
        BW.Prg(jt, WCStat.Pre, "バックアップ済みファイル一覧の取得中", b.Pas)
        If Not GetBItems(b) Then Return False

        If BW.PCan Then Return False
        BW.Prg(jt, WCStat.Pre, "作業データの更新チェック開始", "（更新ファイルが存在するか確認します）")
        Return chkBT(b, td)
    End Function

    '[手動作業] 手続きの呼び出し
    Private Function J_MA() As Boolean
        Dim i As Integer

        ' Same loop as the full-target case of J_SB, under a different title.
        CStrt("手動")                                           '処理開始

        For i = 0 To S.ALst.Count - 1                          '対象件数ループ          
            If BW.PCan Then Exit For                            '中止なら中止
            If Not sfSbn(S.ALst(i)) Then Exit For               '1件作業終了
        Next

        Return CEnd()
    End Function
    '[前回異常終了] 処理中一覧にあった作業順に処理する
    Private Function J_Mi() As Boolean
        Dim i As Integer

        ' With no pending list, True is returned at once and no start or end command is sent.
        If Not Mi.MiActv Then Return True                   '一覧を持っていなかったら処理せず終了

        CStrt("前回未処理")

        Dim r As New List(Of Wcmd)                                  '処理済み項目の部分を空けておく入れる箱
        Dim w As List(Of Wcmd) = Mi.JMiLst()                        'Miの隙間を使わせてもらう
        Dim c As Wcmd

        For Each c In w
            ' Commands run in list order, and the first failure stops the loop; only the
            ' successful ones are collected in r.
            If Not MJ(c) Then Exit For
            r.Add(c)
        Next

        ' Only processed commands are removed, so anything after a failure stays in the list for a
        ' later run.
        For i = 0 To r.Count - 1                                    '処理済みの分を消す処理
            Mi.Remove(r(i))
        Next

        w.Clear()
        w = Nothing
        r.Clear()
        r = Nothing

        Return CEnd()
    End Function

    '[処理中の物] 処理中一覧にあった作業順に処理する
    Private Function J_Nx() As Boolean
        Dim i As Integer

        ' Same pattern as J_Mi over the list from JNxLst, with removal through BRemove.
        If Not Mi.NxActv Then Return True                   '一覧を持っていなかったら処理せず終了

        CStrt("処理中追加")

        Dim r As New List(Of Wcmd)                                  '処理済み項目の部分を空けておく入れる箱
        Dim w As List(Of Wcmd) = Mi.JNxLst()                        'MiNxの隙間を使わせてもらう
        Dim c As Wcmd

        For Each c In w
            Select Case c.Action
                ' Pending copy, move and rename entries are skipped and stay in the list; every
                ' other action is run through MJ.
                Case Faction.MCpy, Faction.MMov, Faction.MRen
                    'Mi0蒸し5及び中までは放置

                Case Else
                    If Not MJ(c) Then Exit For
                    r.Add(c)
            End Select

        Next

        For i = 0 To r.Count - 1                                    '処理済みの分を消す処理
            Mi.BRemove(r(i))
        Next

        Return CEnd()
    End Function
    Private Function MJ(ByVal w As Wcmd) As Boolean
        ' Pending copy, move and rename and drag-and-drop go to their own handlers. Every other
        ' action needs a configured target, which is looked up, checked and prepared with PintT
        ' before dispatch to the same ATJ handlers that J_AT uses.
        Select Case w.Action
            Case Faction.MCpy
                Return MiJobC(w)
            Case Faction.MMov
                Return MiJobM(w)
            Case Faction.MRen
                Return MiJobR(w)

            Case Faction.DD
                Return DDJob(w)

            Case Else
                Dim sf As SFinfo = Nothing
                If Not S.GetSF(w.Sid, sf) Then
                    BW.War(jt, "自動バックアップで未設定のコマンドを受信しました。(" & ToStrEx(w.Action) & ")", w.OPas, w.Pas)
                    Return False                                            '警告記録
                End If
                If Not sfActv(sf) Then Return False                         '実行可能状態にあるか確認
                PintT(sf)                                                   '指定待機管理
                Select Case w.Action
                    Case Faction.All
                        Return ATJ_All(sf)

                    Case Faction.AX
                        Return ATJ_AX(sf, w)

                    Case Faction.CR, Faction.GB                                 '状況から判断
                        Return ATJ_CRGB(sf, w)

                    Case Faction.Del
                        Return ATJ_Del(sf, w)

                    Case Faction.MV
                        Return ATJ_Mv(sf, w)

                    Case Faction.RN
                        Return ATJ_Rn(sf, w)

                    Case Faction.Mdf
                        Return ATJ_Mdf(sf, w)

                End Select

        End Select
        Dim r As Boolean
        ' An action that matches none of the inner cases falls through to here and returns the
        ' default False, which stops the caller's loop.
        Return r
    End Function
    Private Function MiJobM(ByVal w As Wcmd) As Boolean
        ' Both paths are taken as given, already backup-side paths; GetWBItem treats a missing
        ' path ending in a backslash as a folder.
        Dim wb As wItem = GetWBItem(w.OPas)
        Dim wt As wItem = GetWBItem(w.Pas)
        Dim bd, br As BdItem
        Dim b, t As BItem
        Dim sf As SFinfo = Nothing

        ' The item is counted before any check, even when the move cannot be done.
        nCU()

        If wb.ext Then                  '元は消えていない場合
            If S.GetSF(w.Sid, sf) Then  '一致する自動設定があったら
                If Not sfActv(sf) Then Return False                             '実行可能状態にあるか確認
                PintT(sf)                                                   '指定待機管理

                If wb.GetType Is GetType(BdItem) Then       '元がフォルダの場合
                    bd = CType(wb, BdItem)
                    br = CType(wt, BdItem)
                    JBMov(bd, br, "")                '移動作業
                Else                                        '元がファイルの場合
                    b = CType(wb, BItem)
                    t = CType(wt, BItem)
                    JBMov(b, t, "")                  '移動作業
                End If

            Else                                                'チェック項目なし
                ' With no matching target, default settings from PintT() are used and the move is
                ' still queued.
                PintT()                                                   '指定待機管理

                If wb.GetType Is GetType(BdItem) Then       '元がフォルダの場合
                    br = CType(wb, BdItem)
                    bd = CType(wt, BdItem)
                    JBMov(br, bd, "")                '移動作業
                Else                                        '元がファイルの場合
                    t = CType(wb, BItem)
                    b = CType(wt, BItem)
                    JBMov(t, b, "")                  '移動作業
                End If

            End If

        Else                              '元は消えている場合
            BW.MU()
            BW.War(jt, "未処理移動が実施できませんでした。", wb.Pas & " はすでに存在しません。")
        End If

        Return True
    End Function
    Private Function MiJobR(ByVal w As Wcmd) As Boolean
        ' Mirrors MiJobM with rename commands.
        Dim wb As wItem = GetWBItem(w.OPas)
        Dim wt As wItem = GetWBItem(w.Pas)
        Dim bd, br As BdItem
        Dim b, t As BItem
        Dim sf As SFinfo = Nothing

        nCU()

        If wb.ext Then                  '元は消えていない場合
            If S.GetSF(w.Sid, sf) Then  '一致する自動設定があったら
                If Not sfActv(sf) Then Return False                             '実行可能状態にあるか確認
                PintT(sf)                                                       '指定待機管理

                If wb.GetType Is GetType(BdItem) Then       '元がフォルダの場合
                    bd = CType(wb, BdItem)
                    br = CType(wt, BdItem)
                    JBRn(bd, br, "")                '移動作業
                Else
                    b = CType(wb, BItem)
                    t = CType(wt, BItem)
                    JBRn(b, t, "")                    '名変作業
                End If

            Else                                                'チェック項目なし
                PintT()                                                       '指定待機管理

                If wb.GetType Is GetType(BdItem) Then       '元がフォルダの場合
                    br = CType(wb, BdItem)
                    bd = CType(wt, BdItem)
                    JBRn(br, bd, "")
                Else
                    t = CType(wb, BItem)
                    b = CType(wt, BItem)
                    JBRn(t, b, "")                    '名変作業
                End If

            End If
        Else                              '元は消えている場合
            BW.MU()
            BW.War(jt, "未処理名変が実施できませんでした。", wb.Pas & " はすでに存在しません。")
        End If

        Return True
    End Function
    Private Function MiJobC(ByVal w As Wcmd) As Boolean
        ' OPas is the source file and Pas the backup path; the copy is queued only when UEQ
        ' reports a change, using target settings when found and defaults otherwise.
        Dim t As TItem = GetTItem(w.OPas)                       '対象
        Dim b As BItem = GetBItem(w.Pas)
        Dim sf As SFinfo = Nothing

        nCU()

        If S.GetSF(w.Sid, sf) Then                      '一致する自動設定があったら
            If Not sfActv(sf) Then Return False                         '実行可能状態にあるか確認
            PintT(sf)                                                   '指定待機管理
            If UEQ(b, t) Then
                JBCpy(b, t)
            Else
                BW.MU()
            End If
        Else                                            '一致する自動設定がなかったら
            PintT()                                                   '指定待機管理
            If UEQ(b, t) Then
                JBCpy(b, t)
            Else
                BW.MU()
            End If
        End If
        Return True                                      '更新作業

    End Function
    '[削除分整理] 手続きの呼び出し
    Private Function J_DE() As Boolean
        Dim i As Integer

        ' The drag-and-drop deleted-data folder is cleaned first, and then each configured
        ' target's folder in order.
        CStrt("削除分整理")

        ' Passing Nothing selects the drag-and-drop retention days and folder in sfDE.
        sfDE(Nothing)                                               'ドラッグ＆ドロップ分
        For i = 0 To S.ALst.Count - 1                               '対象件数ループ
            If BW.PCan Then Exit For                                '中止確認
            If Not sfDE(S.ALst(i)) Then Exit For                    '1件作業終了
        Next

        Return CEnd()
    End Function
    '起動時準備完了：1c7
    Private Function sfDE(ByRef sf As SFinfo) As Boolean
        Dim dt As Integer
        Dim dp As String
        ' Nothing means drag-and-drop data, kept under the backup root with S.DDE as the day
        ' count; otherwise the target's own folder and its DE value are used.
        If sf Is Nothing Then                       'ドラッグ＆ドロップの場合
            dt = S.DDE
            dp = Cmb(S.Btp.Pas, "ドラッグ＆ドロップ", "削除データ(BT)")
        Else                                        '手動の場合
            dt = sf.DE
            dp = Cmb(S.Btp.Pas, sf.Title, "削除データ(BT)")
        End If
        ' A day count of zero turns cleanup off for this folder.
        If dt = 0 Then Return True

        ' The cutoff is the run date minus dt days; with dt = 30, only folders whose names encode
        ' a time more than 30 days before BW.Sdate qualify.
        Dim fd As Date = DateAdd(DateInterval.Day, -dt, BW.Sdate)         '消去対象作成日の基準日を算出

        Dim fa As New WIN32_FIND_DATA
        Dim cs As New cmds

        Using sh As SafeFindHandle = FFF(dp, "*", fa)

            If Zokko("削除フォルダ収集", sh, dp) Then                   '検索開始コマンド
                Do
                    Select Case fa.Fname                                '処理分岐
                        Case ""
                        Case "."
                        Case ".."
                        Case Else
                            ' Only subfolders are examined; each one counts as an item and as
                            ' skipped, whether or not it is queued for deletion.
                            If fa.Dir Then                                  'フォルダのみ対象
                                nCU()
                                If fd > dd(fa.Fname) Then                       'フォルダ名の日付が基準者より過去なら
                                    ' The deletion has no target item; all qualifying folders go
                                    ' into one plan enqueued after the scan.
                                    cs.Enqueue(New Dcmd(Ji.jb, cmdbase.cmd.del, New BdItem(dp, fa), Nothing))
                                End If

                                BW.MU()
                            End If
                    End Select

                Loop While FNF("削除フォルダ収集", sh, fa, dp)                  '次がなかったら終わり
            End If

        End Using
        '作業中一覧に追加　呼び出し元に帰り終了
        If cs.Count > 0 Then Cp.Enqueue(cs)     '送ってもらえるのであればコマンド追加

        Return True
    End Function

    Private Shared Function dd(ByVal fn As String) As Date
        ' The name is read as a fixed layout: characters 0-3 year, 4-5 month, 6-7 day, 9-10 hour,
        ' 11-12 minute and 13-14 second, with character 8 not read.
        Const syear As Integer = 0
        Const smonth As Integer = 4
        Const sdateh As Integer = 6
        Const stimeh As Integer = 9
        Const stin As Integer = 11
        Const stnbyo As Integer = 13


        Dim cnv As Date
        Try
            cnv = New Date(CType(fn.Substring(syear, 4), Integer), CType(fn.Substring(smonth, 2), Integer), CType(fn.Substring(sdateh, 2), Integer), CType(fn.Substring(stimeh, 2), Integer), CType(fn.Substring(stin, 2), Integer), CType(fn.Substring(stnbyo, 2), Integer))
            Return cnv
        Catch ex As Exception
            ' A name that does not parse gives the current time, which keeps the folder unless the
            ' cutoff lies later than now.
            Return Now                                                        '問題のないようなものが渡されてもオーバーラップは防ぐ
        End Try
    End Function
#End Region

#Region "各種ジャンル毎の補助手続き"
    '--自己ローカル品をリタンする定型集--
    '--パス保存先指定--
    Protected Sub PintT()
        ' Default settings for items with no configured target: comparison from the store settings
        ' alone, and a target folder fixed to the drag-and-drop folder under the backup root.
        UEQ = New sfUEqual(S.Btp)                                 '更新判定
        Dim tfol As String = Cmb(S.Btp.Pas, "ドラッグ＆ドロップ")
        ' The -1 in the first argument stands where PintT(sf) would use the target's ID.
        bop = New boption(-1, S.DSKc, S.DSKtr, S.DDE)              '標準の基本処理あり
        If S.DSKc > 0 Then
            dop = New boption(-1, 0, False, S.DDE)                  '個別除外の設定のコマンドは無し
        Else
            dop = Nothing
        End If
        PintD(tfol)                                               '削除フォルダ設定
        bfol = Cmb(tfol, "バックアップ(BT)")
        ' Lets pending UI messages run between targets.
        System.Windows.Forms.Application.DoEvents()

    End Sub
    Protected Sub PintT(ByRef sf As SFinfo)
        With sf
            ' The comparison is built from both the store settings and the target's own settings.
            UEQ = New sfUEqual(S.Btp, .Btp)                        '更新判定
            sps = If(.Dir, .Btp.Pas, dr(.Btp.Pas))
            ' Removes one trailing backslash, so "C:\data\" becomes "C:\data" and the prefix
            ' matches Pmk's input in the same form.
            If sps.EndsWith("\") Then sps = sps.Remove(sps.Count - 1, 1)
            Dim tfol As String = Cmb(S.Btp.Pas, .Title)
            bop = New boption(sf)                                    '標準の基本処理あり
            If .SK > 0 Then
                dop = New boption(.ID, 0, False, .DE)              '個別除外の設定のコマンドは無し
            Else
                dop = Nothing
            End If
            PintD(tfol)                                           '削除フォルダ設定
            bfol = Cmb(tfol, "バックアップ(BT)")
        End With
        System.Windows.Forms.Application.DoEvents()

    End Sub
    Private Sub PintD(ByVal tfol As String)
        ' The deleted-data folder sits inside the per-target folder, named by the worker.
        dfol = Cmb(tfol, BW.DName)
    End Sub

    '--各種変換定型--
    Private Function Pmk(ByVal aps As String) As String
        ' CD maps aps from the sps prefix onto bfol. A Nothing result or an unchanged path counts
        ' as failure and throws, with the input, bfol and result in the exception's Data, so a
        ' path outside the target never lands in the backup folder unchanged.
        Dim r As String = CD(aps, sps, bfol)
        If IsNull(r) OrElse CBool(r = aps) Then
            Dim ex As New Exception("指定されたパスの保存先変換に失敗しました。")
            ex.Source = "str_Pmk(str aps)"
            ex.Data.Add("aps", aps)
            ex.Data.Add("bfol", bfol)
            ex.Data.Add("res", r)
            r = Nothing
            Throw ex
        Else
            Return r
        End If
    End Function
    Protected Function PmkD(ByVal ps As String) As String
        ' A path starting with two backslashes has that sequence replaced through Rep with "NC_";
        ' otherwise the colon is replaced by an underscore followed by the drive name from
        ' GetDrvNm. The result is joined under bfol, so the whole original path is kept.
        If ps.StartsWith("\\") Then
            Return Cmb(bfol, Rep(ps, "\\", "NC_"))
        Else
            Return Cmb(bfol, Rep(ps, ":", "_" & GetDrvNm(rt(ps))))
        End If
    End Function
    Protected Function Dmk(ByVal bps As String) As String
        ' Maps a backup path from bfol onto dfol, giving the matching place in the deleted-data
        ' folder.
        Return CD(bps, bfol, dfol)
    End Function
    '--呼び出し定型--
    '--パス変換--
    Private Function TtoB(ByVal t As TItem) As BItem
        ' The returned item reflects what is on disk at the mapped path right now.
        Return GetBItem(Pmk(t.Pas))
    End Function
    Private Function TtoD(ByVal t As TItem) As BItem
        Return GetBItem(PmkD(t.Pas))
    End Function
    Private Function BtoD(ByVal b As BItem) As BItem
        ' A negative DE in the default options means deleted data is not kept, so no destination
        ' is given.
        If 0 <= bop.DE Then
            Return New BItem(Dmk(b.ps), b.nm)
        Else
            Return Nothing
        End If
    End Function
    Private Function TdtoBd(ByVal td As TdItem) As BdItem
        Return GetBdItem(Pmk(td.Pas))
    End Function
    Private Function TdtoDd(ByVal td As TdItem) As BdItem
        Return GetBdItem(PmkD(td.Pas))
    End Function
    Private Function BdtoDd(ByVal bd As BdItem) As BdItem
        If 0 <= bop.DE Then
            Return New BdItem(Dmk(bd.ps), bd.nm)
        Else
            Return Nothing
        End If
    End Function

    '--接続一覧構築--
    '基本的にPmkした後の状況を拾う事が前提（パス設定を行ってでアクセスの必要が無い事（セキュリティとして推奨）
    'BackTrunk保存先考査（処理前）（作業中作成を考えコマンドでの作業前に行う為）
    Private Shared Function GetBobj(ByVal wps As String) As wItem
        ' An empty path gives a placeholder item with a fixed text in place of a path.
        If IsNull(wps) Then Return New BItem("パス情報なし", "")

        '--ドライブレベル--ドライブだけはファイルオブジェクトでは指定できない
        If wps.Count < 4 Then Return New BdItem(wps, New System.IO.DriveInfo(wps).IsReady)

        Dim fa As New WIN32_FIND_DATA
        ' An existing entry is built from its find data and typed by its directory flag; a missing
        ' one is always treated as a file.
        If GetInfo(wps, fa) Then
            If fa.Dir Then
                Return New BdItem(dr(wps), fa)
            Else
                Return New BItem(dr(wps), fa)
            End If
        Else
            ' The item is built from the directory and name only, with no find data.
            Return New BItem(dr(wps), nm(wps))
        End If
    End Function
    Private Shared Function GetWBItem(ByVal ps As String) As wItem
        '2010/1/16変更　移動元が無かった場合に、あらかじめフォルダだと考えていないと安定した動作を望めない
        Dim fa As New WIN32_FIND_DATA
        ' EC is applied to the path only for the lookup; the item is still built from the original
        ' ps.
        If GetInfo(EC(ps), fa) Then
            If fa.Dir Then
                Return New BdItem(dr(ps), fa)
            Else
                Return New BItem(dr(ps), fa)
            End If
        End If
        ' A missing path ending in a backslash is treated as a folder, so a move or rename of a
        ' folder that has vanished still gets folder types.
        If ps.EndsWith("\") Then
            Return New BdItem(dr(ps), nm(ps))
        End If
        Return New BItem(dr(ps), nm(ps))
    End Function
    ''' <summary>
    ''' No drive check here; only GetBobj, GetBdItem, GetTobj and GetTdItem handle paths shorter
    ''' than four characters, such as "D:\".
    ''' </summary>
    Private Shared Function GetBItem(ByVal ps As String) As BItem
        Dim fa As New WIN32_FIND_DATA
        If GetInfo(ps, fa) Then
            Return New BItem(dr(ps), fa)
        Else
            Return New BItem(dr(ps), nm(ps))
        End If
    End Function
    ''' <summary>
    ''' A path under four characters, such as "D:\", is treated as a drive and built from DriveInfo
    ''' readiness.
    ''' </summary>
    Private Shared Function GetBdItem(ByVal ps As String) As BdItem
        '--ドライブレベル--ドライブだけはファイルオブジェクトでは指定できない
        If ps.Count < 4 Then Return New BdItem(ps, New System.IO.DriveInfo(ps).IsReady)

        Dim fa As New WIN32_FIND_DATA
        If GetInfo(ps, fa) Then
            Return New BdItem(dr(ps), fa)
        Else
            Return New BdItem(dr(ps), nm(ps))
        End If
    End Function
    ''' <summary>
    ''' Source-side counterpart of GetBobj with the same three cases: placeholder, drive, then file
    ''' or folder by find data.
    ''' </summary>
    Private Shared Function GetTobj(ByVal wps As String) As wItem
        If IsNull(wps) Then Return New TItem("パス情報なし", "")

        '--ドライブレベル--ドライブだけはファイルオブジェクトでは指定できない
        If wps.Count < 4 Then Return New TdItem(wps, New System.IO.DriveInfo(wps).IsReady)

        Dim fa As New WIN32_FIND_DATA
        If GetInfo(wps, fa) Then
            If fa.Dir Then
                Return New TdItem(dr(wps), fa)
            Else
                Return New TItem(dr(wps), fa)
            End If
        Else
            Return New TItem(dr(wps), nm(wps))
        End If
    End Function
    ''' <summary>
    ''' Missing files still give an item built from the directory and name, which callers test
    ''' through ext.
    ''' </summary>
    Private Shared Function GetTItem(ByVal ps As String) As TItem
        Dim fa As New WIN32_FIND_DATA
        If GetInfo(ps, fa) Then
            Return New TItem(dr(ps), fa)
        Else
            Return New TItem(dr(ps), nm(ps))
        End If
    End Function
    ''' <summary>
    ''' Same drive rule as GetBdItem, returning a source folder item.
    ''' </summary>
    Private Shared Function GetTdItem(ByVal ps As String) As TdItem
        '--ドライブレベル--ドライブだけはファイルオブジェクトでは指定できない
        If ps.Count < 4 Then Return New TdItem(ps, New System.IO.DriveInfo(ps).IsReady)

        Dim fa As New WIN32_FIND_DATA
        If GetInfo(ps, fa) Then
            Return New TdItem(dr(ps), fa)
        Else
            Return New TdItem(dr(ps), nm(ps))
        End If
    End Function

    '対象（ドラッグドロップがわちょっと違う）***
    Private Function GetDDTItems(ByRef t As TdItem) As Boolean
        ' Drop folders are listed without target filters: no FChk and no Oxlst, only a fixed set
        ' of skipped names, with each file counted through nCU.
        Dim fa As New WIN32_FIND_DATA
        Dim td As TdItem

        Using sh As SafeFindHandle = FFF(t.Pas, "*", fa)
            If Zokko("対象ファイル取得", sh, t.Pas) Then
                Do
                    Select Case fa.Fname
                        Case ""
                        Case "."
                        Case ".."
                        Case "Thumbs.db"                        'thumbs.dbは対象外
                        ' Recycle bins, system volume data, the hibernation and page files and the
                        ' lock file named here are never listed, whatever folder was dropped.
                        Case "$RECYCLE.BIN"                     'ゴミ箱も対象外にしましょう
                        Case "System Volume Information"
                        Case "RECYCLER"
                        Case "hiberfil.sys"
                        Case "pagefile.sys"
                        Case "BackTrunkFriend.ky"               '生成されるロックファイルは無視するファイルに
                        Case Else
                            If fa.Dir Then                      'フォルダ
                                td = New TdItem(t.Pas, fa)      '名前、情報を基に作成
                                If Not GetDDTItems(td) Then Return False
                                t.Items.Add(td)                 '一覧に追加
                            Else                                'ファイル
                                t.Items.Add(New TItem(t.Pas, fa))
                                nCU()                           'cc加算
                            End If
                    End Select

                Loop While FNF("対象ファイル取得", sh, fa, t.Pas)
            End If

        End Using

        Return True
    End Function

#End Region

End Class
