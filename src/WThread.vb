' Watches one directory, or optionally its whole subtree, through ReadDirectoryChangesW on a
' dedicated thread, and decodes each returned buffer into raw BMsg records in mlst. A one-shot 235
' ms timer is stopped before each read result is parsed and started again afterwards, so records
' pile up until the directory has been quiet for that long. The timer thread then turns the batch
' into Wcmd commands: it pairs remove/add and old/new-name records into moves and renames, filters
' the commands through wx, drops or merges deletes, reorders them, makes their paths absolute and
' raises Change. WStart must run first because it sets wx and opens the handle that WLoop reads.
' WStop aborts the thread, closes the handle and sends any pending records together with
' wx.EndAXLst.
Option Compare Text
Option Explicit On
Option Strict On
Imports System.Threading
Imports System.IO
Imports System.Timers

#Region "Winダイレクトリ監視"
''' <summary>
''' Winダイレクトリ監視クラス
''' </summary>
Friend Class WThread
    Implements IDisposable
#Region "メンバ宣言"
    '変更検知情報のメモリサイズ
    Private bfsz As Integer = 16384
    '連続アクセス待機用タイマー
    Private tmr As New System.Timers.Timer
    '変更検知情報リスト
    Private mlst As New System.Collections.Generic.List(Of BMsg)
    'ディレクトリハンドル
    Private dh As NativeMethods.SafeDirHndle
    '監視スレッド
    Private th As System.Threading.Thread
    ''監視条件
    Private wx As Wex
    '変更検知情報リスト用ロックオブジェクト
    Private Slo As New Object
    ''' <summary>警告を発生させるイベント</summary>
    Protected Friend Event Wrning As WHndlr
    ''' <summary>格納内容に変更があった事を発生させるイベント</summary>
    Protected Friend Event Change As CHndlr
    ''' <summary>例外発生イベント用デリゲートの定義。
    ''' 例外発生時に発生します。
    ''' </summary>
    ''' <param name="t">ヘッダ文字列</param>
    ''' <param name="m">メッセージ文字列</param>
    Protected Friend Delegate Sub ErrEventHandler(ByVal x As System.Exception, ByVal t As String, ByVal m As String, ByVal sf As SFinfo, ByVal p As String)
    ''' <summary>例外発生イベント。
    ''' 例外発生時に発生します。
    ''' </summary>
    ''' <param name="t">ヘッダ文字列</param>
    ''' <param name="m">メッセージ文字列</param>
    Protected Friend Event Err As ErrEventHandler
#End Region
    Public Sub New()
        ' AutoReset is False, so the timer fires once per quiet period; each new read restarts the
        ' countdown.
        tmr.Interval = 235
        tmr.AutoReset = False
        AddHandler tmr.Elapsed, AddressOf tmr_tick
    End Sub
#Region "プロパティ"
    ''' <summary>監視中であるか否か</summary>
    ReadOnly Property Enabled() As Boolean
        Get
            If th Is Nothing Then Return False
            ' Only the exact Running state counts, so a thread that has finished or was never
            ' started reports False.
            Return th.ThreadState = System.Threading.ThreadState.Running
        End Get
    End Property
    ''' <summary>監視対象のIDを取得する</summary>
    ReadOnly Property ID() As Integer
        Get
            ' Title and ID read wx, which is assigned only in WStart, so they need WStart to have
            ' run.
            Return wx.SF.ID
        End Get
    End Property
    ''' <summary>監視対象のタイトルを取得する</summary>
    ReadOnly Property Title() As String
        Get
            Return wx.SF.Title
        End Get
    End Property
#End Region
#Region "メソッド"
    ''' <summary>
    ''' 互換性のため残すスタート
    ''' </summary>
    Friend Function WStart(ByVal w As Wex) As Boolean
        wx = w
        ' wx is replaced even when a thread is already running; that thread keeps its old handle
        ' and True is returned at once.
        If th IsNot Nothing AndAlso th.ThreadState = Threading.ThreadState.Running Then Return True
        '開始処理
        Dim p As String = If(w.SF.Dir, w.SF.Btp.Pas, BaseM.dr(w.SF.Btp.Pas))
        Try
            ' The path p is w.SF.Btp.Pas itself when SF.Dir is set, otherwise what BaseM.dr
            ' returns for it. Sharing all modes lets other processes keep reading, writing and
            ' deleting inside the watched tree.
            dh = NativeMethods.CreateFile(p, NativeMethods.EFileAccess.FILE_LIST_DIRECTORY, _
                NativeMethods.EFileShare.ALL, IntPtr.Zero, _
                NativeMethods.ECreationDisposition.OPEN_EXISTING, NativeMethods.EFileAttributes.Snc, IntPtr.Zero)
            If dh.IsInvalid Then
                ' Converts the last Win32 error into a .NET exception so that the Catch blocks
                ' below choose between a warning and Err; Return False runs only when that HRESULT
                ' does not throw.
                System.Runtime.InteropServices.Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error())
                Return False
            End If
            '監視処理をスレッドで開始
            th = New Threading.Thread(AddressOf WLoop)
            th.Start()
            Return True
        Catch ex As DirectoryNotFoundException
            ' None of the Catch blocks returns a value, so each failure path gives the function's
            ' default of False.
            RaiseEvent Wrning(Title, w.SF.Btp.Pas & "は存在しないため、自動待機を開始出来ませんでした。")
        Catch ex As FileNotFoundException
            RaiseEvent Wrning(Title, w.SF.Btp.Pas & "は存在しないため、自動待機を開始出来ませんでした。")
        Catch ex As DriveNotFoundException
            RaiseEvent Wrning(Title, w.SF.Btp.Root & "は準備ができていないため、自動待機を開始出来ませんでした。")
        Catch ex As Exception
            RaiseEvent Err(ex, "自動待機開始で例外", "自動待機開始時に例外が発生しました。", w.SF, "WStart")
        End Try
    End Function
    ''' <summary>
    ''' 実処理
    ''' </summary>
    Private Sub WLoop()
        '保持バッファ
        Dim FNIBf As IntPtr
        ' The thread name carries the Title so watch threads can be told apart.
        Threading.Thread.CurrentThread.Name = "Wach_" & Title
        Do
            Try
                'バッファを捕獲
                FNIBf = Runtime.InteropServices.Marshal.AllocHGlobal(bfsz)
                '検知待機
                Dim rsz As Integer = 0
                ' Without an overlapped structure the call blocks until changes arrive. wx.SF.SubF
                ' decides whether subfolders are included, and rsz receives the number of bytes
                ' written.
                If Not NativeMethods.ReadDirectoryChangesW(dh, FNIBf, bfsz, _
                                                    wx.SF.SubF, NativeMethods.wfltr.BT, _
                                                    rsz, Nothing, Nothing) Then
                    ' A failed read becomes a COMException or another mapped exception, which ends
                    ' the loop through one of the Catch blocks.
                    System.Runtime.InteropServices.Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error())
                Else
                    ' Stopping here and starting again after parsing resets the 235 ms countdown,
                    ' so a burst of changes delays the flush until it ends.
                    tmr.Stop()
                    ' A zero byte count on success means the notifications did not fit and were
                    ' lost. The buffer grows by a quarter (16384 to 20480 to 25600) for the next
                    ' read, and an ALL record asks kyuCNV to request a full check.
                    If rsz = 0 Then
                        'バッファ超過時はバッファ拡大とMDLマークをセットする
                        bfsz = CInt(bfsz * 1.25)
                        '空の全件送信命令をリスト末尾に格納する
                        mlst.Add(New BMsg(NativeMethods.FileAction.ALL, ""))
                    Else
                        '変更情報を解析し送信リストへ追加する
                        If Not ReadFNC(FNIBf) Then Exit Do
                    End If
                    tmr.Start()
                End If
            Catch ex As Threading.ThreadAbortException
                ' Cancels the abort from WStop so the thread leaves through Exit Do and the
                ' Finally block still frees the buffer.
                Threading.Thread.ResetAbort()
                Exit Do
            Catch ex As System.Runtime.InteropServices.COMException
                ' Losing access to the target ends the watch with a warning rather than an Err
                ' event.
                RaiseEvent Wrning(wx.SF.Title & " の自動バックアップ待機を解除しました。", _
                                  "待機中にバックアップ対象にアクセスできなくなりました。" & _
                                  wx.SF.Title & " の自動バックアップを終了します。")
                Exit Do
            Catch ex As System.UnauthorizedAccessException
                RaiseEvent Err(ex, "自動バックアップ待機中に例外が発生しました。", _
                               "待機中にバックアップ対象にアクセスできなくなりました。" & _
                               "自動バックアップを終了します。", wx.SF, "WLoop")
                Exit Do
            Catch ex As Exception
                RaiseEvent Err(ex, "自動バックアップ待機中に例外が発生しました。", _
                                           "待機中に例外が発生しました。" & _
                                           "自動バックアップを終了します。", wx.SF, "WLoop")
                Exit Do
            Finally
                Try
                    ' Runs on every pass, including exits, because a new buffer is allocated at
                    ' the top of each pass.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(FNIBf)
                Catch ex As Exception
                End Try
            End Try
        Loop
    End Sub
    ''' <summary>
    ''' 更新情報を解析し変更情報リストへ格納する
    ''' </summary>
    ''' <param name="p">バッファアドレス</param>
    ''' <returns>処理結果（キャンセル気配ならFalse/想定外例外ならFalse）</returns>
    Private Function ReadFNC(ByVal p As IntPtr) As Boolean
        ' oAct and oP hold the last stored record, so repeats that follow each other in one buffer
        ' are stored once; two MODIFIED records for a\b.txt in a row give one entry.
        Dim oAct As NativeMethods.FileAction = 0
        Dim oP As String = ""
        Try
            ' Each record is laid out as: next-entry offset at 0, action at 4, name length in
            ' bytes at 8 and a UTF-16 name at 12, relative to the watched directory.
            Do While Not p.Equals(IntPtr.Zero)
                'ネクストエントリを取得
                Dim ni As Integer = 0
                ' A field that cannot be read stops parsing of the rest of the buffer, but True is
                ' still returned and the records already added are kept.
                If Not ReadNx(p, ni) Then Exit Do
                'Fileアクションを取得
                Dim act As NativeMethods.FileAction = 0
                If Not ReadAction(p, act) Then Exit Do
                'パス文字列を取得
                Dim Ps As String = ""
                If Not ReadPath(p, Ps) Then Exit Do
                If Not (oAct.Equals(act) AndAlso oP.Equals(Ps)) Then
                    SyncLock Slo
                        mlst.Add(New BMsg(act, Ps))
                        oAct = act
                        oP = Ps
                    End SyncLock
                End If
                ' An offset of 0 marks the last record. Any other offset is relative to the
                ' current record, so a record at base+0 with offset 32 leads to base+32.
                If ni = 0 Then Exit Do
                p = New IntPtr(ni + p.ToInt64)
            Loop
        Catch ex As System.Threading.ThreadAbortException
            ' False makes WLoop leave its loop, which ends watching.
            Return False
        Catch ex As Exception
            RaiseEvent Err(ex, "更新情報の解析で例外", _
                "更新情報の解析で例外が発生しました。ログのみ記録します。" & vbCrLf & _
                "この例外によってなんらかの影響が出た場合、" & _
                "quaderoへご報告ください。" & vbCrLf & _
                "この情報が不要な場合は設定-ログ「自動バックアップ 更新情報の解析エラーを取得する」のチェックを外してください。", wx.SF, "ReadFNC")
            Return False
        End Try
        Return True
    End Function
    'ネクストエントリを読み取る。
    'Extストは先頭アドレスからの格納位置を示す数値。0の場合最終エントリ
    Private Function ReadNx(ByVal p As IntPtr, ByRef ni As Integer) As Boolean
        Try
            ' Reads the offset at the start of the record; a negative value is rejected so the
            ' pointer never moves backwards.
            ni = Runtime.InteropServices.Marshal.ReadInt32(p)
            If ni < 0 Then Return False
        Catch ex As Exception
            ' Parse failures are logged only when BaseM.Ac.WTEr is set; the False result is
            ' returned either way.
            If BaseM.Ac.WTEr Then
                Dim lt As New LogItm(ex, "自動更新情報解析に失敗", _
                    "ネクストエントリー取得に失敗しました。", _
                    ni.ToString, wx.ToString)
                BaseM.LogADD(lt)
            End If
            Return False
        End Try
        Return True
    End Function
    'Fileアクションを読み取る
    Private Function ReadAction(ByVal p As IntPtr, ByRef a As NativeMethods.FileAction) As Boolean
        Dim iDAT As Integer = 0
        Try
            iDAT = Runtime.InteropServices.Marshal.ReadInt32(p, 4)
            ' Only actions 1 to 5 (added, removed, modified, renamed old name, renamed new name)
            ' are accepted; anything else stops parsing.
            If iDAT < 1 OrElse 5 < iDAT Then Return False
            a = CType(iDAT, NativeMethods.FileAction)
        Catch ex As Exception
            If BaseM.Ac.WTEr Then
                Dim lt As New LogItm(ex, "自動更新情報解析に失敗", _
                    "ファイルアクション取得に失敗しました。", _
                    iDAT.ToString, wx.ToString)
                BaseM.LogADD(lt)
            End If
            Return False
        End Try
        Return True
    End Function
    '更新情報構造体からパス文字列を読み取る
    Private Function ReadPath(ByVal p As IntPtr, ByRef ps As String) As Boolean
        'パス情報バイト数
        Dim sz As Integer = 0
        Try
            ' The length field counts bytes and the name is UTF-16, so 24 bytes gives 12
            ' characters. Lengths outside 1 to 32000 characters are rejected.
            sz = Runtime.InteropServices.Marshal.ReadInt32(p, 8) \ 2
            If sz < 1 OrElse 32000 < sz Then Return False
            ' The name is not null-terminated, so it is read with an explicit character count
            ' starting 12 bytes into the record.
            ps = System.Runtime.InteropServices.Marshal.PtrToStringUni(New IntPtr(12 + p.ToInt64), sz)
        Catch ex As Exception
            If BaseM.Ac.WTEr Then
                Dim lt As New LogItm(ex, "自動更新情報解析に失敗", _
                    "パス文字列取得に失敗しました。", _
                    "p=" & (p.ToInt64 + 12).ToString & "sz=" & sz.ToString, wx.ToString)
                BaseM.LogADD(lt)
            End If
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' スレッド停止
    ''' </summary>
    Friend Function WStop() As Boolean
        Try
            'スレッドの停止
            If th IsNot Nothing AndAlso th.ThreadState = Threading.ThreadState.Running Then
                ' Abort raises ThreadAbortException inside WLoop, which resets it and leaves the
                ' loop.
                th.Abort()
            End If
        Catch ex As Threading.ThreadAbortException
            Threading.Thread.ResetAbort()
        Finally
            ' The handle is closed after the abort so a read that is still blocking cannot use a
            ' released handle.
            If dh IsNot Nothing AndAlso Not dh.IsClosed Then dh.Dispose()
            ' Commands from wx.EndAXLst and any records still pending are combined so Change is
            ' raised only once on stop.
            Dim Wc As List(Of Wcmd) = If(wx Is Nothing, New List(Of Wcmd), wx.EndAXLst)
            If mlst.Count > 0 Then
                Dim L As List(Of BMsg)
                SyncLock Slo
                    L = New List(Of BMsg)(mlst)
                    mlst.Clear()
                End SyncLock
                Dim l2 As List(Of Wcmd) = kyuCNV(L)
                If ExRmv(l2) Then
                    Wc.AddRange(l2)
                End If
            End If
            If Wc IsNot Nothing AndAlso 0 < Wc.Count Then RaiseEvent Change(Wc)
        End Try
        Return True
    End Function
#Region "メッセージ結合"
    ''' <summary>
    ''' 待機時間タイムアウト毎に送信処理を実行する
    ''' </summary>
    Private Sub tmr_tick(ByVal s As Object, ByVal e As ElapsedEventArgs)
        ' System.Timers.Timer raises Elapsed on a thread-pool thread, so this runs alongside
        ' WLoop; the batch is copied and cleared under Slo.
        LstSend()
        '時間切れまで待機を繰り返した時にはタイマーが停止中の為、処理を実行した後ストップのままにする
    End Sub
    ''' <summary>
    ''' リストをデータ変換して送信する
    ''' </summary>
    Private Sub LstSend()
        If mlst.Count = 0 Then Exit Sub
        Dim L As List(Of BMsg)
        SyncLock Slo
            L = New List(Of BMsg)(mlst)
            mlst.Clear()
        End SyncLock
        Dim l2 As List(Of Wcmd) = kyuCNV(L)
        ' Change is raised only when filtering leaves at least one command.
        If ExRmv(l2) Then RaiseEvent Change(l2)
    End Sub
    ''' <summary>
    ''' 生の更新リストからコマンドリストへ
    ''' </summary>
    Private Function kyuCNV(ByRef lst As List(Of BMsg)) As List(Of Wcmd)
        ' rw holds a REMOVE or old-name record waiting for its partner. For example, REMOVE
        ' a\x.txt followed by ADD b\x.txt becomes one move, and REMOVE a\x.txt followed by ADD
        ' a\x.txt becomes an update.
        Dim r As New List(Of Wcmd)
        Dim rw As Wcmd = Nothing
        Dim ID As Integer = wx.SF.ID
        For Each l As BMsg In lst
            Dim k As String = l.Pas
            Select Case l.FileAction
                Case NativeMethods.FileAction.MODIFIED
                    ' A pending delete is sent as it is and this modification is dropped. While a
                    ' rename is pending, the modification is dropped and the rename keeps waiting.
                    If rw IsNot Nothing Then
                        If rw.Action <> Faction.RN Then
                            r.Add(rw)
                            rw = Nothing
                        End If
                    Else
                        Dim hit As Boolean = False
                        For Each v As Wcmd In r
                            ' Without a pending record, a modification is added only when
                            ' BaseM.ContainW matches it against no earlier command's Pas or OPas.
                            If BaseM.ContainW(v.Pas, k) OrElse BaseM.ContainW(v.OPas, k) Then
                                hit = True
                                Exit For
                            End If
                        Next
                        If Not hit Then r.Add(New Wcmd(ID, Faction.Mdf, k, ""))
                    End If
                Case NativeMethods.FileAction.ADD
                    If rw IsNot Nothing Then
                        ' Only a pending delete is merged with the addition; a pending rename is
                        ' added unchanged.
                        If rw.Action = Faction.Del Then
                            rw.Pas = k
                            If rw.OPas = k Then
                                rw.Action = Faction.Mdf
                            Else
                                rw.Action = Faction.MV
                            End If
                        End If
                        r.Add(rw)
                        rw = Nothing
                    Else
                        r.Add(New Wcmd(ID, Faction.CR, k, ""))
                    End If
                Case NativeMethods.FileAction.REMOVE
                    ' A new REMOVE sends any unpaired pending record as it is before it becomes
                    ' pending itself.
                    If rw IsNot Nothing Then
                        r.Add(rw)
                    End If
                    rw = New Wcmd(ID, Faction.Del, "", k)
                ' The new name completes a pending rename. Without anything pending, the new name
                ' is treated as a creation.
                Case NativeMethods.FileAction.RN_NEW_NAME
                    If rw IsNot Nothing Then
                        '直前のaction がリネーム時
                        If rw.Action = Faction.RN Then
                            rw.Pas = k
                        End If
                        r.Add(rw)
                        rw = Nothing
                    Else
                        r.Add(New Wcmd(ID, Faction.CR, k, ""))
                    End If
                Case NativeMethods.FileAction.RN_OLD_NAME
                    If rw IsNot Nothing Then
                        r.Add(rw)
                    End If
                    rw = New Wcmd(ID, Faction.RN, "", k)
                Case NativeMethods.FileAction.ALL
                    ' Overflow discards everything in the batch and returns a single full-check
                    ' command, which ExRmv passes through.
                    r.Clear()
                    lst.Clear()
                    r.Add(New Wcmd(ID, Faction.All, "", ""))
                    Return r
            End Select
        Next
        ' A leftover delete is kept. A rename with no new name is logged with the whole raw list
        ' and replaced by a full check.
        If rw IsNot Nothing Then
            If rw.Action = Faction.RN Then
                Dim lt As New LogItm("更新情報解析で不整合の例外が発生しました。", _
                    "待機中に解析結果例外が発生しました。（処理は全件確認を実行してあります。）", _
                    rw.ToString, "kyuCNV", wx.SF.ToString)
                Dim k As String = ""
                For Each l As BMsg In lst
                    k &= l.ToString & vbCrLf
                Next
                lt.Status = Jstatus.Wrr
                lt.RwADD("<リストの内容>", k)
                LogADD(lt)
                RaiseEvent Wrning("更新情報の解析で例外", _
                    "更新情報の解析で例外が発生した為全件処理を発動しました。")
                r.Clear()
                r.Add(New Wcmd(ID, Faction.All, "", ""))

            Else
                r.Add(rw)
            End If
        End If
        ' Clears the caller's copy of the batch; mlst itself was already cleared under the lock.
        lst.Clear()
        Return r
    End Function
    ''' <summary>
    ''' 例外処理要求項目の例外処理を実行する
    ''' </summary>
    ''' <remarks>同じパスのうち最後の1個を残し後は破棄する</remarks>
    Private Function ExRmv(ByRef ws As List(Of Wcmd)) As Boolean
        ' An empty list returns False so that no Change event is raised. A leading full-check
        ' command skips all filtering.
        If ws.Count = 0 Then Return False
        If ws(0).Action = Faction.All Then Return True
        Dim L As New List(Of Integer)
        ' Each Exr check returns True when the command is to be dropped; ExrMVR may also rewrite
        ' the command. Indices are removed from the end so earlier removals do not shift later
        ' ones.
        For i As Integer = 0 To ws.Count - 1
            With ws(i)
                Select Case .Action
                    Case Faction.CR
                        If ExrCR(ws(i)) Then L.Add(i)
                    Case Faction.Del
                        If ExrDel(ws(i)) Then L.Add(i)
                    Case Faction.MV
                        If ExrMVR(ws(i)) Then L.Add(i)
                    Case Faction.RN
                        If ExrRN(ws(i)) Then L.Add(i)
                    Case Faction.Mdf
                        If ExrMdf(ws(i)) Then L.Add(i)
                End Select
            End With
        Next
        For i As Integer = L.Count - 1 To 0 Step -1
            ws.RemoveAt(L(i))
        Next
        Return ExGB(ws)
    End Function
    ''' <summary>
    ''' ゴミ箱判定を実行する
    ''' </summary>
    ''' <remarks>消去された自身もしくは自身より上のフォルダーにゴミ箱への移動があった場合には、
    ''' ゴミ箱判定を行い移動扱い或いは追加扱いに変更する</remarks>
    Private Function ExGB(ByRef ws As List(Of Wcmd)) As Boolean
        '対象を抽出して判定
        For i As Integer = 0 To ws.Count - 1
            ' A command marked GB becomes an addition when BaseM.ContainWX relates its path to any
            ' command's Pas.
            If ws(i).Action = Faction.GB Then
                For Each f As Wcmd In ws
                    If BaseM.ContainWX(ws(i).Pas, f.Pas) Then
                        'ゴミ箱に移動した上位フォルダに更新情報がある場合、削除は復元後の追加であるとする
                        ws(i).Action = Faction.CR
                        Exit For
                    End If
                Next
            End If
        Next
        '移動元の判定
        Dim Ds = From f As Wcmd In ws Where f.Action = Faction.Del AndAlso Not f.OPas.Contains("\")
        For i As Integer = Ds.Count - 1 To 0 Step -1
            For j As Integer = ws.Count - 1 To 0 Step -1
                If ws(j).Action = Faction.Del Then
                    If BaseM.ContainWX(Ds(i).OPas, ws(j).OPas) Then ws.RemoveAt(j)
                End If
            Next
        Next
        Return XSort(ws)
    End Function
    Private Function XSort(ByRef ws As List(Of Wcmd)) As Boolean
        ' l2 starts with the non-folder updates in list order. The backward walk below inserts
        ' every other kept command at the front, which keeps the original relative order ahead of
        ' those updates.
        Dim l2 As New List(Of Wcmd)((From e As Wcmd In ws Where e.Action = Faction.Mdf AndAlso Not e.Dir).ToArray)
        For i As Integer = ws.Count - 1 To 0 Step -1
            If ws(i).Action = Faction.CR Then
                Dim f As Boolean = True
                '移動に先行移動が無い
                For j As Integer = i - 1 To 0 Step -1
                    ' An earlier delete of the same path as this creation is rewritten as an
                    ' update of that path, and the creation itself is not kept.
                    If ws(j).Action = Faction.Del AndAlso ws(j).OPas = ws(i).Pas Then
                        f = False
                        ws(j).Action = Faction.Mdf
                        ws(j).Pas = ws(i).Pas
                        ws(j).OPas = ""
                        Exit For
                    End If
                Next
                If f AndAlso Not l2.Contains(ws(i)) Then l2.Insert(0, ws(i))
            ElseIf ws(i).Action = Faction.Mdf Then
                '更新 フォルダは除外
                If ws(i).Dir OrElse l2.Contains(ws(i)) Then Continue For
                l2.Insert(0, ws(i))
            Else
                If Not l2.Contains(ws(i)) Then l2.Insert(0, ws(i))
            End If
        Next
        ws = l2
        '補正し絶対パスに変換
        For i As Integer = 0 To ws.Count - 1
            With ws(i)
                ' Relative paths are joined to wx.SF.Btp.Pas; empty ones, such as Pas of a delete,
                ' are left as they are.
                If Not BaseM.IsNull(.OPas) Then
                    .OPas = BaseM.Cmb(wx.SF.Btp.Pas, .OPas)
                End If
                If Not BaseM.IsNull(.Pas) Then
                    .Pas = BaseM.Cmb(wx.SF.Btp.Pas, .Pas)
                End If
            End With
        Next
        Return ws.Count > 0
    End Function
#Region "例外処理"
    ''' <summary>
    ''' 追加処理
    ''' </summary>
    Private Function ExrCR(ByRef w As Wcmd) As Boolean
        ' A True result from wx.Ex removes the addition.
        Return wx.Ex(w.Pas, w.Dir)
    End Function
    ''' <summary>
    ''' 削除処理
    ''' </summary>
    Private Function ExrDel(ByRef w As Wcmd) As Boolean
        ' The delete is removed when wx's default indexer returns True for the old path.
        Return wx(w.OPas)
    End Function
    ''' <summary>
    ''' 移動処理
    ''' </summary>
    Private Function ExrMVR(ByRef w As Wcmd) As Boolean
        ' When only the source test is True, the command becomes an addition of the destination.
        ' When only the destination test is True, it becomes a delete of the source. When neither
        ' is True, the move is kept. When both are True, it becomes an addition and is dropped.
        Dim d As Boolean = wx(w.OPas)
        Dim s As Boolean = wx.ExM(w.Pas, w.Dir)
        If d Then
            w.OPas = ""
            w.Action = Faction.CR
            Return s
        ElseIf s Then
            w.Pas = ""
            w.Action = Faction.Del
            Return d
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 更新処理
    ''' </summary>
    Private Function ExrMdf(ByRef w As Wcmd) As Boolean
        Return wx.Ex(w.Pas, w.Dir)
    End Function
    ''' <summary>
    ''' リネーム処理
    ''' </summary>
    Private Function ExrRN(ByRef w As Wcmd) As Boolean
        ' A rename goes through the same source and destination tests as a move, including its
        ' rewrites.
        Return ExrMVR(w)
    End Function
#End Region
#End Region
#End Region
#Region "IDisposable Support"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' disposedValue makes repeated Dispose calls do nothing. The timer is released only from
        ' Dispose(True), while the directory handle is released on any call.
        If Not Me.disposedValue Then
            If disposing Then
                tmr.Dispose()
            End If
            If dh IsNot Nothing Then dh.Dispose()
        End If
        Me.disposedValue = True
    End Sub
    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        ' Tells the runtime that no finalizer call is needed once disposal has been done
        ' explicitly.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
#End Region
