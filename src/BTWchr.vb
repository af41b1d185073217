' Collects file-change batches from several WThread watchers and turns them into backup phases
' raised through BStart. Watchers call OnChanged on their own threads, which queues each batch in
' rsv and wakes a dedicated monitor thread. That thread, looping in MLoop and GetQ, filters
' batches into q, parks locked files in tq and retries them, and sends q only once its size stops
' changing between two passes. The slo lock guards all three queues, and moxt together with the
' mon reference tells the monitor thread to exit. Stopping paths flush rsv first, then back up,
' log or ask about whatever is still pending.
Option Compare Text
Imports System.Threading
Friend Class BTWchr
    Implements IDisposable
    ''' <summary>
    ''' moxt is True while no monitor thread should run, and it starts True so the first MStart
    ''' launches one. slo is the lock and wait object for every queue below.
    ''' </summary>
    Private mon As Thread, slo As New Object, moxt As Boolean = True
    ''' <summary>操作待機スレッド</summary>
    ''' <remarks>各ファイルモニタホルダからの通知をqにキューする</remarks>
    Private rsv As New Queue(Of List(Of Wcmd)), q As New Queue(Of Wcmd), tq As New List(Of Wcmd)
    ''' <summary>監視スレッドリスト</summary>
    ''' <remarks></remarks>
    Private wLst As New List(Of WThread)
    ''' <summary>
    ''' Wildcard patterns loaded from Ac.AFC and Ac.ALP by Start and matched with Like, which Option
    ''' Compare Text makes case-insensitive.
    ''' </summary>
    Private AFClst As New List(Of String), ALPlst As New List(Of String)

#Region "キュー追加"
    ''' <summary>ロック中などでバックアップされなかった場合…一旦waittq(自動対象外)に追加</summary>
    ''' <param name="w"></param>
    Private Sub tqAdd(ByVal w As Wcmd)

        '自動バックアップ対象外なら無視
        If LLoop(w.Pas) = False Then tq.Insert(0, New WTcmd(w, False))
    End Sub

    ''' <summary>
    ''' Moves each change of a batch into q unless an equal change is already held in tq or pending
    ''' in q, or chekw rejects it. Equality comes from Wcmd's IEquatable, so Sid, Pas, OPas and
    ''' Action must all match.
    ''' </summary>
    Private Function checkq(ByRef lst As List(Of Wcmd)) As Integer
        Dim cnt As Integer
        For Each w In lst
            If tq.Contains(w) = False AndAlso Me.Contain(Me.q, w) = False AndAlso Me.chekw(w) Then
                'ロック対象以外・バックアップ対象(WatchTargets)のもの
                Me.q.Enqueue(w)
                cnt += 1
            End If
        Next
        Return cnt
    End Function


    ''' <summary>
    ''' Besides an exact match, a pending CR on the same path absorbs a later Mdf, so a create
    ''' followed by an attribute change is backed up once. Pas.Equals is case-sensitive, unlike the
    ''' string operators in Wcmd equality.
    ''' </summary>
    Private Function Contain(ByRef b As Queue(Of Wcmd), ByVal w As Wcmd) As Boolean
        If b.Contains(w) Then Return True
        '稀に CR => MDF　が存在　し、ファイル属性の変更の処理をMDF扱いでバックアップ
        For Each ww In b
            If ww.Pas.Equals(w.Pas) AndAlso ww.Action = Faction.CR AndAlso w.Action = Faction.Mdf Then Return True
        Next
        Return False
    End Function

    ''' <summary>キュー追加操作のロックチェック・自動バックアップ対象チェック</summary>
    ''' <param name="w"></param>
    ''' <returns></returns>
    ''' <remarks> True : 追加可 : 自動バックアップ対象以外</remarks>
    Private Function chekw(ByVal w As Wcmd) As Boolean
        ' There are three outcomes. A non-empty path that exists as neither file nor folder is
        ' dropped (False). A CR or Mdf whose file FLock reports and that matches no AFClst pattern
        ' is parked in tq (False). Anything else may enter q (True).
        If w.Pas <> "" AndAlso LSIO.Fexst(w.Pas) = False AndAlso LSIO.Dexst(w.Pas) = False Then
            'パスがない
        ElseIf (w.Action = Faction.CR OrElse w.Action = Faction.Mdf) AndAlso NativeMethods.FLock(w.Pas) AndAlso FCOthr(w.Pas) Then
            If tq.Contains(w) Then Return False '重複アクション
            ' tqAdd still discards the change when its path matches an ALPlst pattern.
            tqAdd(w)
            Return False
        Else
            Return True
        End If
        Return False
    End Function
#End Region
#Region "モニタリング・再生・停止"
    ''' <summary>
    ''' A parked change leaves tq after its 100th check (unless WLoop is set), when LSIO.GetAt
    ''' returns a negative value, or once FLock no longer reports the file. Reading loopEnd
    ''' increments the counter, so it is evaluated first, once per check.
    ''' </summary>
    Private Shared Function chekt(ByVal t As WTcmd) As Boolean

        If t.loopEnd Then
            Return True
        ElseIf LSIO.GetAt(t.Pas) < 0 Then
            Return True
        Else
            Return Not NativeMethods.FLock(t.Pas)
        End If
    End Function

    ''' <summary>
    ''' Body of the monitor thread: calls GetQ every 400 ms until it returns False. A
    ''' ThreadAbortException ends the thread quietly.
    ''' </summary>
    Private Sub MLoop()
        Thread.CurrentThread.Name = "Wach_Moniter"
        Try
            Do While GetQ()
                Thread.Sleep(400)
            Loop
        Catch ex As Threading.ThreadAbortException
        End Try
    End Sub
    Private Function GetQ() As Boolean
        ' Size of q at the end of the previous pass, kept across calls. A different size now means
        ' items are still arriving.
        Static nc As Integer
        Try
            Monitor.Enter(slo)
            ' Sleeps until a watcher or a stopping path pulses slo. It does not wait while tq has
            ' items, so parked files keep being retried.
            Do While Not moxt AndAlso mon Is Thread.CurrentThread AndAlso rsv.Count = 0 AndAlso q.Count = 0 AndAlso tq.Count = 0
                Monitor.Wait(slo)
            Loop
            ' A stale thread exits here once MStart has replaced mon, as does any thread after
            ' MonStop.
            If moxt = True OrElse mon IsNot Thread.CurrentThread Then Return False
            Do While rsv.Count > 0
                checkq(rsv.Dequeue)
            Loop
            ' Parked files are retried only when nothing else is waiting to go out. The 1400 ms
            ' pause runs with slo held, so watchers block in OnChanged meanwhile.
            If q.Count = 0 AndAlso tq.Count > 0 Then
                '次回ループ用     '未作用の場合　ロックチェックからの自動バックアップ対象外で追加
                Thread.Sleep(1400)
                ' Walks backwards so RemoveAt does not shift items not yet visited.
                For i = tq.Count - 1 To 0 Step -1
                    If chekt(tq(i)) Then
                        q.Enqueue(tq(i))
                        tq.RemoveAt(i)
                    End If
                Next
            End If
            ' This is a debounce. For example, a pass that finds 3 items stores nc = 3 and waits.
            ' If the next pass still sees 3, they are sent; if 2 more came (5), it waits again.
            If nc <> q.Count Then
                nc = q.Count
                Return True
            End If
            Dim lst As New List(Of Wcmd)
            Do While q.Count > 0
                lst.Add(q.Dequeue)
            Loop
            nc = q.Count
            ' BStart handlers run on the monitor thread while slo is still held.
            If lst.Count > 0 Then RaiseEvent BStart(New Phase(lst))
            Return True
        Finally
            Monitor.PulseAll(slo)
            Monitor.Exit(slo)
        End Try
    End Function
    ''' <summary>
    ''' Launches a thread only when none is flagged running, so callers run MonStop first to restart
    ''' it. The old thread then exits at its next GetQ because mon no longer points to it.
    ''' </summary>
    Friend Sub MStart()
        If moxt Then
            moxt = False
            mon = New Thread(AddressOf MLoop)
            mon.Start()
            OnWachnged()
        End If
    End Sub
    ''' <summary>
    ''' Sets the stop flag and wakes a monitor thread blocked in Monitor.Wait so that it returns
    ''' False and ends. The queues are left untouched.
    ''' </summary>
    Private Sub MonStop()
        Monitor.Enter(slo)
        Try
            moxt = True
            Monitor.PulseAll(slo)
        Finally
            Monitor.Exit(slo)
        End Try
    End Sub

    ''' <summary>
    ''' Raises Wachnged with the current Enabled state before handling what is still queued.
    ''' </summary>
    Friend Function MonEnd(ByVal w As WendMode) As Boolean
        OnWachnged()
        Return MStopTQRL(w)
    End Function


    Private Function MStopTQRL(ByVal w As WendMode) As Boolean
        Try
            Monitor.Enter(slo)
            ' rsv holds batches of changes; they are checked here, before LastBup and LastLog, so the
            ' files are counted as they are then listed.
            Do While rsv.Count > 0
                checkq(rsv.Dequeue)
            Loop
            ' Counts pending changes after rsv has been flushed; with none, nothing is asked or
            ' logged.
            Dim cnt As Integer = tq.Count + q.Count
            If cnt = 0 Then Return False
            ' qry asks the user, bup sends everything, and log records everything. True means a
            ' final backup phase was raised.
            Select Case w
                Case WendMode.qry
                    Dim nc As String = "未更新のファイルが存在します。バックアップしますか？" & vbNewLine & vbNewLine, wn As String
                    If tq.Count > 0 Then
                        ' tq(0) is the most recently parked change, since tqAdd inserts at the
                        ' front.
                        wn = "待機中のファイルが" & tq.Count & "件存在します。(" & tq(0).ToString & ")" & vbNewLine & "バックアップを行う場合は対象ファイルを使用しているアプリケーションを先に終了してください。"
                    Else
                        wn = "自動対象外の更新ファイルが " & cnt.ToString & "件存在します。"
                    End If

                    If MbxWyn("自動バックアップ　更新", nc & wn) Then
                        LastBup()
                        Return True
                    Else
                        LastLog(cnt)
                    End If
                Case WendMode.bup
                    Return LastBup()
                Case WendMode.log
                    LastLog(cnt)
            End Select
            Return False
        Finally
            Monitor.PulseAll(slo)
            Monitor.Exit(slo)
        End Try
    End Function
    ''' <summary>
    ''' Sends held files without waiting for their locks to clear and skips any already pending in
    ''' q. One final phase carries everything.
    ''' </summary>
    Private Function LastBup() As Boolean
        ' MStopTQRL has already checked rsv. Only tqAdd adds to tq, and always as WTcmd, so this cast holds.
        For Each w As WTcmd In tq
            If Not Me.Contain(Me.q, w) Then Me.q.Enqueue(w)
        Next
        tq.Clear()
        Dim lst As New List(Of Wcmd)
        Do While q.Count > 0
            lst.Add(q.Dequeue)
        Loop
        RaiseEvent BStart(New Phase(lst))
        Return lst.Count > 0
    End Function
    ''' <summary>
    ''' Records each held and each unsent change as rows of one warning log and empties both queues.
    ''' It then raises Warning with the count c passed in.
    ''' </summary>
    Private Sub LastLog(ByVal c As Integer)
        ' MStopTQRL has already checked rsv, so its changes show up here as held or unsent.
        Dim lg As New LogItm("自動バックアップ・未送信", "自動バックアップ停止により実施できなかったファイルです", c & "件発生", "", "")
        lg.Status = Jstatus.Wrr
        For Each w As WTcmd In tq
            ' LoopCount.ToString("0回)") turns a count of 3 into "3回)", closing the parenthesis
            ' opened before it.
            lg.RwADD("　待機中", w.Action.ToStrEx & " (" & w.LoopCount.ToString("0回)"), w.Pas, w.OPas)
        Next
        tq.Clear()
        Do While q.Count > 0
            Dim w As Wcmd = q.Dequeue
            lg.RwADD("　未送信", w.Action.ToStrEx, w.Pas, w.OPas)
            w = Nothing
        Loop

        LogADD(lg)
        OnWrning("自動バックアップ・未送信", c & "件のファイルが実施されませんでした。" & vbNewLine & "詳細はログをご確認ください。")
    End Sub

    ''' <summary>WThreadのSFinfoを渡す</summary>
    ''' <param name="id"></param>
    ''' <remarks>対象ID</remarks>
    Friend Sub MStop(ByVal id As Integer, ByVal sft As String)
        ' Handles removal of one device: only changes whose Sid equals id are dropped and logged,
        ' and the others stay queued in their original order.
        Monitor.Enter(slo)
        Try
            ' Exit Sub still passes through Finally, so the lock is released.
            If rsv.Count + tq.Count + q.Count = 0 Then Exit Sub
            Dim c As Integer
            Dim lg As New LogItm("自動バックアップ・未送信", sft & "は、 デバイスの取り外しによって自動バックアップが終了しました。その際に未送信だったファイルです。", "件数", "", "")
            lg.Status = Jstatus.Wrr
            Do While rsv.Count > 0
                checkq(rsv.Dequeue)
            Loop

            ' Backwards so that RemoveAt does not skip items.
            For i = tq.Count - 1 To 0 Step -1
                If tq(i).Sid = id Then
                    Dim w As WTcmd = tq(i)
                    lg.RwADD("　待機中", w.Action.ToStrEx & " (" & w.LoopCount.ToString("0回)"), w.Pas, w.OPas)
                    w = Nothing
                    tq.RemoveAt(i)
                    c += 1
                End If
            Next

            Dim lst As New List(Of Wcmd)
            Do While q.Count > 0
                Dim w As Wcmd = q.Dequeue
                If w.Sid = id Then
                    lg.RwADD("　未送信", w.Action.ToStrEx, w.Pas, w.OPas)
                    c += 1
                Else
                    lst.Add(w)
                End If
            Loop
            ' When nothing survives, q is already empty after the loop.
            If lst.Count > 0 Then
                q = New Queue(Of Wcmd)(lst)
            End If
            If c > 0 Then
                ' With c = 2 the data column reads "2件発生しました。".
                lg.UDValue("データ", c.ToString("0件発生しました。"))
                LogADD(lg)
                OnWrning("自動バックアップ・未送信", "デバイスの取り外しによって" & c & "件のファイルが実施されませんでした。詳細はログをご確認ください。")
            End If
        Finally
            Monitor.PulseAll(slo)
            Monitor.Exit(slo)
        End Try

    End Sub
#End Region
#Region "自動バックアップ対象チェック"
    ''' <summary>
    ''' True when the path matches none of the AFClst patterns. A single match makes chekw let the
    ''' locked file into q instead of parking it.
    ''' </summary>
    Private Function FCOthr(ByVal ps As String) As Boolean
        For Each cs As String In AFClst
            If ps Like cs Then Return Not True
        Next
        Return True
    End Function
    ''' <summary>
    ''' True when the path matches any ALPlst pattern.
    ''' </summary>
    Private Function LLoop(ByVal ps As String) As Boolean
        For Each cs As String In ALPlst
            If ps Like cs Then Return True
        Next
        Return False

    End Function
#End Region
    ''' <summary>
    ''' True if at least one watcher reports Enabled; an empty list gives False.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean
        Get
            For Each i In wLst
                If i.Enabled Then Return True
            Next
            Return False
        End Get
    End Property

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Stops, unhooks and disposes every watcher, then empties the list. An exception is logged and
    ''' returns False, leaving the list as it was at that point.
    ''' </summary>
    Private Function LstClear() As Boolean
        Try
            For Each w As WThread In wLst
                w.WStop()
                RemoveHandler w.Change, AddressOf OnChanged
                RemoveHandler w.Wrning, AddressOf OnWrning
                RemoveHandler w.Err, AddressOf OnErr
                w.Dispose()
            Next
            wLst.Clear()
            Return True

        Catch ex As Exception
            Dim lg As New LogItm(ex, "自動待機終了で例外", "自動待機終了で例外が発生しました。", "wlst= " & wLst.Count, "LstClear")
            ELgADD(lg)
        End Try
        Return False
    End Function
#Region "起動・終了"

    ''' <summary>
    ''' Does nothing when S.auto is False. Otherwise it reloads both pattern lists, replaces any
    ''' watcher with the same SF.ID, hooks and starts the new one, and starts the monitor thread if
    ''' it is not running.
    ''' </summary>
    Public Sub Start(ByRef w As Wex)
        If S.auto = False Then Exit Sub
        AFClst.Clear()
        ALPlst.Clear()
        If IsNull(Ac.AFC) = False Then
            ' Patterns are separated by "|".
            AFClst.AddRange(Ac.AFC.Split("|"c))
        End If
        If IsNull(Ac.ALP) = False Then
            ALPlst.AddRange(Ac.ALP.Split("|"c))
        End If

        For Each i In wLst
            If i.ID = w.SF.ID Then
                If i.Enabled Then i.WStop()
                RemoveHandler i.Change, AddressOf OnChanged
                RemoveHandler i.Wrning, AddressOf OnWrning
                RemoveHandler i.Err, AddressOf OnErr
                i.Dispose()
                wLst.Remove(i)
                ' Exit For is required, because continuing a For Each after wLst.Remove would
                ' throw.
                Exit For
            End If
        Next
        wLst.Add(New WThread)
        With wLst.Last
            AddHandler .Change, AddressOf OnChanged
            AddHandler .Wrning, AddressOf OnWrning
            AddHandler .Err, AddressOf OnErr
            .WStart(w)
        End With
        MStart()
    End Sub


    ''' <summary>
    ''' A negative id stops every watcher without logging. Otherwise only the matching watcher stops
    ''' and MStop logs its pending changes. The monitor restarts while some watcher is still
    ''' enabled; otherwise the remaining changes are logged. Returns whether any watcher is still
    ''' enabled.
    ''' </summary>
    Public Function DVStop(ByVal id As Integer) As Boolean
        MonStop()
        For i = 0 To wLst.Count - 1
            Dim w As WThread = wLst(i)
            If id < 0 Then
                w.WStop()
            ElseIf w.ID = id Then
                w.WStop()
                Me.MStop(id, w.Title)
            End If
            w = Nothing
        Next

        If Enabled Then
            MStart()
        Else
            MonEnd(WendMode.log)
        End If
        Return Enabled
    End Function
    ''' <summary>
    ''' Full shutdown: stops the monitor thread and removes all watchers. w then decides how
    ''' leftover changes are handled.
    ''' </summary>
    Public Function WStop(ByVal w As WendMode) As Boolean

        MonStop()
        LstClear()
        Return MonEnd(w)

    End Function
    ''' <summary>
    ''' Like WStop in log mode, but raises no Wachnged event.
    ''' </summary>
    Public Function WAppEnd() As Boolean
        MonStop()
        LstClear()
        Return MStopTQRL(WendMode.log)
    End Function
    Public Function CStop(ByVal w As WendMode) As Boolean
        If Enabled Then Return WStop(w)
        Return False
    End Function
    ''' <summary>
    ''' Unlike WStop, this keeps watchers in wLst and leaves queued changes in place.
    ''' </summary>
    Public Sub Pause()
        For i = 0 To wLst.Count - 1
            wLst(i).WStop()
        Next
        OnWachnged()
        MonStop()

    End Sub

#End Region

    Protected Friend Delegate Sub BStartEvntHndlr(ByVal ji As Phase)
    Protected Friend Delegate Sub WaHndlr(ByVal actv As Boolean)

    Protected Friend Event Warning As WHndlr
    Protected Sub OnWrning(ByVal t As String, ByVal m As String)

        RaiseEvent Warning(t, m)
    End Sub


    Protected Event Change As CHndlr
    ''' <summary>
    ''' Runs on the watcher's thread. Pulsing wakes the monitor thread if it is waiting in GetQ.
    ''' </summary>
    Protected Sub OnChanged(ByVal lst As List(Of Wcmd))

        Monitor.Enter(slo)
        Try
            rsv.Enqueue(lst)
            Monitor.PulseAll(slo)
        Finally
            Monitor.Exit(slo)
        End Try
    End Sub

    Protected Friend Event Wachnged As WaHndlr
    Private Sub OnWachnged()
        RaiseEvent Wachnged(Enabled)
    End Sub

    Protected Friend Event BStart As BStartEvntHndlr
    ''' <summary>
    ''' A watcher error is logged and then shuts everything down, logging whatever was pending.
    ''' </summary>
    Private Sub OnErr(ByVal x As Exception, ByVal t As String, ByVal m As String, ByVal sf As SFinfo, ByVal p As String)
        Dim lg As New LogItm(x, t, m, sf.ToString, p)
        BaseM.ELgADD(lg)
        MonStop()
        LstClear()
        MonEnd(WendMode.log)
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If wLst IsNot Nothing Then
                    For Each i In wLst
                        i.Dispose()
                    Next
                    wLst.Clear()
                    wLst = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose

        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
