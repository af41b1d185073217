' Runs a backup on a BackgroundWorker thread. Do_WorkA calls init to check the argument, the
' destination and free space, prepares each job through BTPre into one shared CPool, and hands
' that queue to a BTFO. Progress, log and final status all live in one BWResault held in pres; a
' 60 ms timer pushes it to the UI, and it becomes e.Result. BTPre and BTFO both receive Me and
' report back through Start, FCan, War, Err and the counters. The first Err or Can status sticks,
' and later warnings stop updating the display. CPool is a queue of cmds batches, each a queue of
' cmdbase commands such as Dcmd.
Option Compare Text

Imports System.ComponentModel
Imports System.Timers
Imports System.Threading
Imports System.Runtime.CompilerServices

''' <summary>バックアップ開始　メッセージ</summary>
Friend Class BWrkr
    Inherits BackgroundWorker

#Region "プロパティ"
    ''' <summary>
    ''' Created only after the first preparation pass, so it is Nothing until then; Cancel checks
    ''' for that.
    ''' </summary>
    Private F As BTFO
    Private Args As BWSet

#Region "表示参照位置"
    ''' <summary>
    ''' These read pres, which init creates, so they are valid only after the worker has started and
    ''' init got past the argument check.
    ''' </summary>
    Friend ReadOnly Property ProgCount As BWPrgre
        Get
            Return pres.prc
        End Get
    End Property
    Friend ReadOnly Property Sdate As Date
        Get
            Return pres.lg.SDate
        End Get
    End Property
    Friend ReadOnly Property DName As String
        Get
            Return pres.lg.DName
        End Get
    End Property
#End Region
#Region "イベントリスト"
    Friend Event WarMess(ByVal m As BWResault)

    Friend Event ErrMess(ByVal m As BWPrgreM, ByVal lg As LogItm)
#End Region

    Public Sub New()
        MyBase.New()

        ' Cancellation support lets Cancel call CancelAsync, and progress reporting lets Start and
        ' ptr_elps call ReportProgress.
        Me.WorkerSupportsCancellation = True
        Me.WorkerReportsProgress = True

        ' Fires every 60 ms on a thread-pool thread. init starts it only after pres exists, and
        ' Do_WorkA stops it before the final status is set.
        ptr = New Timers.Timer
        ptr.Interval = 60
        ptr.AutoReset = True
        AddHandler ptr.Elapsed, AddressOf ptr_elps
    End Sub

#Region "開始準備"
    ''' <summary>
    ''' Args=BWSet/ログ記録/ヘディング
    ''' </summary>
    Private Function init(ByRef arg As Object) As Boolean
        Thread.CurrentThread.Name = "Bwrkr"
        Args = arg
        ' With no usable argument pres does not exist yet, so the failure goes to ELgADD and
        ' Do_WorkA returns Nothing as the result.
        If Args Is Nothing Then ELgADD(New LogItm("バックアップ開始前 システムエラー", "引数に問題があります。", If(arg Is Nothing, "引数なし", arg.ToString), "バックアップ作業開始", "引数異常")) : Return False

        pres = New BWResault(New LogItm(Now, Args.BJ))
        ptr.Start()

        Prg("準備中...", WCStat.Pre, "初期化を開始します。", "")

        '==============================================================
        Dim up As String
        ' The ACTV code picks the path: 0 goes on to the authentication check, 1 ends the run
        ' through pres.NON with a connection message, and any other code is recorded as a device
        ' mismatch error.
        Select Case S.Btp.ACTV()
            Case 0
                up = ""
                ' ACTVm fills up by reference. Actv continues and a user mismatch is an error. Any
                ' other status aborts only when BFAuth is set; otherwise the run goes on.
                Select Case BF.ACTVm(S.Btp.Pas, up)
                    Case BFStat.Actv
                    Case BFStat.UnMach_Usr
                        Err("保存先は" & up, Cmb(S.Btp.Pas, "BackTrunkFriend.ky"), "保存先使用の認証確認", "ユーザー不一致", ProgCount.ToString) : Return False

                    Case Else
                        If S.Btp.BFAuth Then pres.NON(If(Args.Contain(BWPhase.ABoot), "自動", "") & "バックアップが開始できません。" & vbCrLf & "保存先(" & S.Btp.Pas & ")の認証に失敗しました。", up) : Return False
                End Select
            Case 1
                pres.NON(If(Args.Contain(BWPhase.ABoot), "自動", "") & "バックアップが開始できません。" & vbCrLf & "保存先（" & S.Btp.Pas & "）が利用できません。", "接続を確認してから再度処理を実行してください。")
                Return False

            Case Else
                Err("保存先のデバイスが変更されました。" & vbCrLf & "このドライブを有効にするには、状況を確認してから設定で「デバイス更新」を実施してください。", "ErrCode= " & S.Btp.ACTV & "ps= " & S.Btp.Pas, "保存先デバイス確認", "デバイス不一致", ProgCount.ToString)
                Return False
        End Select
        '==============================================================
        If S.Btp.Emp > 0 Then
            Dim tm, fm As ULong
            Call LSIO.GetFree(S.Btp.Root, tm, fm)
            Dim sv As ULong = tm / 100 * S.Btp.Emp
            If sv > fm Then
                pres.lg.WrngADD("空容量報告", "空容量が" & S.Btp.Emp.ToString & "%(" & ToStrSz(CLng(fm)) & ")を切りました。")
            End If
        End If
        ' Pending items that this run already covers are dropped before any job is prepared.
        If Mi.MiActv() Then MiAjst(Args.jobs)
        Return True
    End Function
    ''' <summary>未処理スキップ
    ''' </summary>
    ''' <param name="jobs">ジョブリスト</param>
    ''' <remarks></remarks>
    Private Sub MiAjst(ByRef jobs As List(Of Phase))
        ' An item is collected at most once, because the inner loop exits on the first job that
        ' matches it.
        Dim x As New List(Of Wcmd)
        For Each i In Mi.JMiLst
            For Each j In jobs
                ' Jobs of these kinds never cause a skip. Any other job matches when its Sid is
                ' negative or equal to the item's Sid, e.g. a pending item with Sid 3 and a job
                ' with Sid 3.
                Select Case j.jb
                    Case BWPhase.DD, BWPhase.Auto, BWPhase.DE, BWPhase.Mi_pre, BWPhase.Mi_nx
                    Case Else
                        If j.Sid < 0 OrElse i.Sid = j.Sid Then x.Add(i) : Exit For
                End Select

            Next
        Next
        If x.Count > 0 Then
            pres.lg.RwADD("未処理スキップ", "前回の未処理(" & x.Count.ToString("0件") & ")は、バックアップ作業に含まれるためスキップしました。")

            For i As Integer = 0 To x.Count - 1 : Mi.Remove(x(i)) : Next

        End If
    End Sub
#End Region

    <MethodImpl(MethodImplOptions.Synchronized)>
    Private Sub Do_WorkA(ByVal sndr As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles MyBase.DoWork
        ' On failure the timer is stopped and pres is returned as it is: either Nothing, or a
        ' result already marked by NON or Err.
        If Not init(e.Argument) Then ptr.Stop() : e.Result = pres : Exit Sub
        Dim act As Boolean
        ' One CPool receives the commands of every prepared job, across both passes, and is handed
        ' to BTFO.
        Dim cp As New CPool
        Dim st As Integer = -1
        For i = 0 To Args.jobs.Count - 1
            ' Jobs before the first Mi_nx are prepared now. st marks where the second pass starts
            ' and stays -1 when there is no Mi_nx.
            If Args.jobs(i).jb = BWPhase.Mi_nx Then st = i : Exit For
            ' A cancel, an error or a failed JobStart stops preparing further jobs, but the
            ' commands queued so far still reach BTFO.
            If Not PreStart(Args.jobs(i), cp, act) Then Exit For
        Next
        F = New BTFO(Me, pres.lg.FName, cp)
        ' The jobs from the Mi_nx entry onward are prepared into the same cp, and Start is called
        ' again, only when the first Start returned True.
        If F.Start AndAlso st >= 0 Then
            For i = st To Args.jobs.Count - 1
                ' The literal False is passed ByRef, so any change PreStart makes to at is
                ' discarded here.
                If Not PreStart(Args.jobs(i), cp, False) Then Exit For
            Next

            F.Start()
        End If
        If F.FiLgs IsNot Nothing Then pres.lg.FNADD(F.FiLgs)
        Try
            ' A failure here goes through Err, which also sets the Err status and so skips the
            ' success branch below.
            Mi.Move()
        Catch ex As Exception
            Err(ex, "未処理リスト保存に失敗しました。", "", "未処理リスト保存", "Bwrkr.DoWork", ProgCount.ToString)
        End Try

        ptr.Stop()
        ' A cancelled run takes its text from F.ec and a successful one from F.cdmStr. Only
        ' success stores the start date in S.LUDate and calls S.SV; an Err status leaves pres
        ' unchanged.
        Select Case pres.st
            Case BWStat.Can : pres.CAN(F.ec())
            Case BWStat.Err
            Case Else
                pres.SUC(F.cdmStr())
                S.LUDate = pres.lg.SDate : S.SV()
        End Select
        F.Dispose()
        e.Result = pres
    End Sub

    Private Function PreStart(ByRef jb As Phase, ByRef cp As CPool, ByRef at As Boolean) As Boolean
        ' Checking before building BTPre means nothing more is prepared once the run is cancelled
        ' or has failed.
        If PCan() Then Return False
        If jb.jb = BWPhase.Auto Then at = True
        Using p As New BTPre(jb, Me)
            If Not p.JobStart(cp) Then Return False
        End Using
        Return True
    End Function

    Friend Overloads Sub Cancel()
        ' F is cancelled before CancelAsync so execution already underway sees the request; PCan
        ' or FCan then turn CancellationPending into the Can status.
        If F IsNot Nothing Then F.Cancel()
        Me.CancelAsync()
    End Sub
#Region "Bw状態更新"
    ''' <summary>
    ''' These only update pres; the timer delivers the change to the UI on its next tick.
    ''' </summary>
    Friend Sub FPer(ByVal tr As Long, ByVal tt As Long)
        pres.fpr.UD(tr, tt)
    End Sub
    Friend Overloads Sub Prg(ByVal jt As String, ByVal c As WCStat, ByVal nm As String, ByVal ps As String)
        pres.prm.UD(jt, c, nm, ps)
    End Sub
    ''' <summary>作業開始処理
    ''' </summary>
    ''' <param name="jt"></param>
    ''' <returns>Error/Cancelの場合、flaseを返す</returns>
    ''' <remarks></remarks>
    Friend Function Start(ByVal jt As String) As Boolean
        ' Once the run is cancelled or failed, no new job phase is announced and the caller is
        ' told to stop.
        Select Case pres.st
            Case BWStat.Can, BWStat.Err : Return False
        End Select
        pres.prm.UD(jt, WCStat.Pre, jt & " を開始します", "")
        ' Reported immediately instead of waiting up to 60 ms for the timer.
        Me.ReportProgress(0, pres)
        Return True
    End Function
    Friend Sub JPrg(ByVal jt As String, ByVal m As String)
        pres.lg.RwADD("　" & jt, "成功" & m)
        pres.prm.UD(jt, WCStat.non, "成功しました。", m)

    End Sub


#End Region
#Region "進捗数更新"
    Friend Sub TU()
        pres.prc.TU()

    End Sub
    Friend Sub MU()
        pres.prc.MU()

    End Sub
    Friend Sub FU()
        pres.prc.FU()
    End Sub
#End Region

#Region "中断制御"
    Private pres As BWResault
    Private ptr As Timers.Timer

    ''' <summary>更新同期参照とタイマー制御</summary>
    Private Sub ptr_elps(sender As Object, e As ElapsedEventArgs)
        ' pres is passed as user state, so each tick hands the same live object to the
        ' ProgressChanged handler; nothing is reported once the worker is no longer busy.
        If Me.IsBusy Then Me.ReportProgress(0, pres)
    End Sub

    ''' <summary>処理停止</summary>
    ''' <returns>True= Cancel. Falseにて継続</returns>
    Friend Function PCan() As Boolean
        ' An existing Err or Can status answers True without raising another warning. Otherwise a
        ' pending cancel request is turned into the Can status with the preparation label.
        Select Case pres.st
            Case BWStat.Err, BWStat.Can : Return True
            Case Else
                If Me.CancellationPending Then
                    Can("準備処理中", "中断しました。", pres.lg.Warrning)
                    Return True
                End If
                Return False
        End Select
    End Function
    ''' <summary>処理停止</summary>
    ''' <returns>Cancel要求があった場合 true</returns>
    Friend Function FCan() As Boolean
        ' Same as PCan, but the cancellation is labelled as happening during IO.
        Select Case pres.st
            Case BWStat.Err, BWStat.Can : Return True
            Case Else
                If Me.CancellationPending Then
                    Can("IO処理中", "中断しました。", pres.lg.Warrning)
                    Return True
                End If
                Return False
        End Select
    End Function
    Friend Function FCan(ByVal jt As String, ByVal m As String, ByVal t As String, ByVal b As String) As Boolean
        ' The warning is logged whether or not the run then turns out to be cancelled.
        pres.lg.WrngADD(jt, m, t, b)
        Return FCan()
    End Function
    <MethodImpl(MethodImplOptions.Synchronized)>
    Private Function Can(ByVal t As String, ByVal m As String, ByVal m2 As String) As Boolean
        ' The status is set before WarMess is raised, so handlers and later PCan or FCan calls
        ' already see the run as cancelled.
        pres.st = BWStat.Can : pres.prm.UD(t, WCStat.War, m, m2) : RaiseEvent WarMess(pres)
        Return True
    End Function
    Friend Sub War(ByVal t As String, ByVal m As String, ByVal m2 As String)
        ' The warning is always logged, but after an error the display and event are suppressed so
        ' the error message stays shown.
        pres.lg.WrngADD(t, m & vbCrLf & m2)
        If pres.st = BWStat.Err Then Exit Sub
        pres.prm.UD(t, WCStat.War, m, m2)
        RaiseEvent WarMess(pres)
    End Sub
    Friend Sub War(ByVal t As String, ByVal m As String, ByVal tar As String, ByVal b As String)
        pres.lg.WrngADD(t, m, tar, b)
        If pres.st = BWStat.Err Then Exit Sub
        pres.prm.UD(t, WCStat.War, m, tar)
        RaiseEvent WarMess(pres)
    End Sub
    Friend Sub MWar(ByVal t As String, ByVal m As String, ByVal tar As String, ByVal b As String)
        ' Logged as a pending item through WrngMADD, and shown as the target path under a fixed
        ' pending notice.
        pres.lg.WrngMADD(t, m, tar, b)
        If pres.st = BWStat.Err Then Exit Sub
        pres.prm.UD(t, WCStat.War, "未処理が発生しました。" & vbCrLf & tar, m)
        RaiseEvent WarMess(pres)
    End Sub
    Friend Sub RAD(ByVal jt As String, ByVal m As String, ByVal t As String, ByVal b As String)
        pres.lg.RwADD(jt, m, t, b)
    End Sub



    <MethodImpl(MethodImplOptions.Synchronized)>
    Friend Sub Err(ByVal x As Exception, ByVal m As String, ByVal ed As String, ByVal etr As String, ByVal ety As String, ByVal ec As String)
        ' The first error wins: later calls return at once, so the recorded message and the
        ' display keep the original failure.
        If pres.st = BWStat.Err Then Exit Sub
        pres.st = BWStat.Err
        pres.lg.ErrLgUD(x, m, ed, etr, ety, ec)
        pres.prm.UD(etr, WCStat.Err, m, ed)
    End Sub
    <MethodImpl(MethodImplOptions.Synchronized)>
    Friend Sub Err(ByVal x As Exception, ByVal m As String, ByVal tar As String, ByVal b As String, ByVal etr As String, ByVal ety As String, ByVal ec As String)
        If pres.st = BWStat.Err Then Exit Sub
        pres.st = BWStat.Err
        pres.lg.ErrLgUD(x, m, tar, b, etr, ety, ec)
        pres.prm.UD(etr, WCStat.Err, m, tar)
    End Sub
    <MethodImpl(MethodImplOptions.Synchronized)>
    Friend Sub Err(ByVal em As String, ByVal ed As String, ByVal etr As String, ByVal ety As String, ByVal ec As String)
        If pres.st = BWStat.Err Then Exit Sub
        pres.st = BWStat.Err
        ' The string overloads log ProgCount.ToString as the code argument instead of ec.
        pres.lg.ErrLgUD(em, ed, etr, ety, ProgCount.ToString)
        pres.prm.UD(etr, WCStat.Err, em, ed)
    End Sub
    <MethodImpl(MethodImplOptions.Synchronized)>
    Friend Sub Err(ByVal em As String, ByVal tar As String, ByVal b As String, ByVal etr As String, ByVal ety As String, ByVal ec As String)
        If pres.st = BWStat.Err Then Exit Sub
        pres.st = BWStat.Err
        pres.lg.ErrLgUD(em, tar, b, etr, ety, ProgCount.ToString)
        pres.prm.UD(etr, WCStat.Err, em, tar)
    End Sub

#End Region

#End Region
End Class

''' <summary> ロック可能キュー</summary>
Friend Class CPool
    Inherits Queue(Of cmds)
    ''' <summary>
    ''' Only Add takes this lock; Count, ccnt and ToString enumerate without it.
    ''' </summary>
    Private SLO As New Object()
    ''' <summary>
    ''' Each call becomes its own one-command cmds batch.
    ''' </summary>
    Public Overloads Sub Add(ByVal c As cmdbase)
        SyncLock SLO
            Enqueue(New cmds(c))
        End SyncLock
    End Sub
    Public ReadOnly Property Actv As Boolean
        Get
            Return Count > 0
        End Get
    End Property
    Public Overloads ReadOnly Property Count As Integer
        Get
            Return MyBase.Count
        End Get
    End Property
    ''' <summary>
    ''' Total commands across all batches; for example, batches of 3 and 1 give ccnt = 4 while Count
    ''' is 2.
    ''' </summary>
    Private ReadOnly Property ccnt As Integer
        Get
            Dim c As Integer
            For Each i In Me
                c += i.Count
            Next
            Return c
        End Get
    End Property
    ''' <summary>
    ''' The first two lines give the batch count and the command count, then each batch writes its
    ''' own lines, numbered from 1.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As New System.Text.StringBuilder
        s.AppendLine("コマンドセット：" & Count & "件")
        s.AppendLine("全コマンド数：" & ccnt & "件")
        Dim i As Integer = 1
        For Each l In Me
            l.Toline(s, i)
            i += 1
        Next
        Return s.ToString
    End Function

End Class
''' <summary>TODOコレクション</summary>
Friend Class cmds
    Inherits Queue(Of cmdbase)
    Implements IDisposable
    Private SLO As New Object()

    Public Sub New()
        MyBase.new()
    End Sub
    Public Sub New(ByVal fc As cmds)
        MyBase.new()
        For i = 0 To fc.Count - 1
            Enqueue(fc(i))
        Next
    End Sub
    Public Sub New(ByVal f As cmdbase)
        MyBase.new()
        Enqueue(f)
    End Sub

    Friend Shadows Sub Add(ByVal f As cmdbase)
        SyncLock SLO
            ' A clone from f.Clone is queued, not f itself.
            Enqueue(f.Clone)
        End SyncLock
    End Sub
#Region "IDisposable Support"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only an explicit Dispose clears the queue. The flag is set either way, so a second call
        ' does nothing.
        If Not Me.disposedValue Then
            If disposing Then
                Me.Clear()
            End If

        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 上の Dispose(disposing As Boolean) にクリーンアップ コードを記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub



#End Region


    Friend Sub Toline(ByRef sb As System.Text.StringBuilder, n As Integer)
        ' The custom format "No,0" prints n as No followed by the grouped number, so 5 becomes
        ' No5.
        sb.AppendLine(vbTab & n.ToString("No,0") & " count= " & Me.Count)
        For Each i In Me
            sb.AppendLine(vbTab & vbTab & i.Msg)
        Next
    End Sub


End Class
''' <summary>
''' A directory command for item b, with t as an optional second item that log and ToString show in
''' parentheses.
''' </summary>
Friend Class Dcmd
    Inherits cmdbase
    Friend b As BdItem
    Friend t As TdItem
    Public Sub New(ByVal j As BWPhase, ByVal cmd As cmdbase.cmd, ByVal bi As BdItem, ByVal ti As TdItem)
        jb = j : c = cmd : b = bi : t = ti
    End Sub
    Public Overrides Function log() As String
        Select Case c
            Case cmd.del : Return "D削除 　" & b.Pas & If(t Is Nothing, "", "( " & t.Pas & " )")
            Case cmd.md : Return "D作成 　" & b.Pas & If(t Is Nothing, "", "( " & t.Pas & " )")
            Case cmd.att : Return "D更新 　" & b.Pas & If(t Is Nothing, "", "( " & t.Pas & " )")
            ' For commands other than delete, create and update, log returns t.Pas alone and Msg
            ' below returns an empty string.
            Case Else : Return t.Pas
        End Select
    End Function
    Public Overrides Function Msg() As String
        Select Case c
            Case cmd.del : Return "D削除 [ " & b.nm & " ]"
            Case cmd.md : Return "D作成 [ " & b.nm & " ]"
            Case cmd.att : Return "D更新 [ " & b.nm & " ]"
            Case Else : Return ""
        End Select
    End Function
    Public Overrides Function Ms2() As String
        Return b.ps
    End Function
    Public Overrides Function ToString() As String
        Return "Dcmd=" & ToStrEx(c) & " : " & b.Pas & If(t Is Nothing, "", "( " & t.Pas & " )")

    End Function
End Class
