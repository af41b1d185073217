' Runs a system tray icon and its context menu for a backup program. The icon's tooltip and
' balloons report status, and its image animates while a backup or real-time watch runs. Menu
' clicks and double-clicks are turned into events for the owner. The owner calls Setup once after
' construction to create the click timer and attach the first animation handler, then CnfCheng to
' load settings and icon frames, then Show. WrkChng and CWChng report backup and real-time state
' from then on. The flags bgwork, cactv, ej, cnfActv and sucDance are shared by the menu handlers,
' the timers and the balloon methods. The balloon icon on ntfy also acts as a lock: once it is
' Error, no method here replaces the balloon until a balloon click clears it.
Option Compare Text
Imports System.Timers
Partial Friend Class ntfyIcon
    Inherits System.ComponentModel.Component
    ''' <summary>
    ''' Prefix for every tooltip text set here: the product name and version, then CR LF, so the
    ''' status always sits on the tooltip's second line.
    ''' </summary>
    Private ReadOnly deftx As String = "BackTrunk " & Application.ProductVersion & vbCrLf
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'この呼び出しは、コンポーネント デザイナで必要です。
        Me.InitializeComponent()
        '若干フォントだけ配慮
        Dim cf As String = BaseM.bt_fnt
        If Me.Mstrp.Font.Name <> BaseM.bt_fnt Then
            Me.Mstrp.Font = New Font(BaseM.bt_fnt, Me.Mstrp.Font.Size)
        End If
    End Sub
#Region "メニューアイコン表示"
#Region "Minのアイコン表示"
    ''' <summary>
    ''' Repeating animation timer. HndCHenge decides which frame handler and interval it uses, and
    ''' WrkChng turns it on and off with the backup state.
    ''' </summary>
    Private Itmr As New System.Timers.Timer
    ''' <summary>
    ''' Frames for the normal animation, with their count cached in Icnt. Both are filled by
    ''' CnfCheng only when icon animation (imv) is on.
    ''' </summary>
    Private Icns As List(Of Icon)
    Private Icnt As Integer
    ''' <summary>
    ''' Frames and count for the real-time (watch active) animation, loaded together with Icns.
    ''' </summary>
    Private Icns_A As List(Of Icon)
    Private Icnt_A As Integer
    ''' <summary>
    ''' Resting icons for the idle and watch-active states. CnfCheng picks them from one of two
    ''' resource sets according to Icn7.
    ''' </summary>
    Private Ti As Icon
    Private Ti_A As Icon
    ''' <summary>
    ''' Frames of the short success animation played by SucEnd and Stmr_Tick.
    ''' </summary>
    Private SIcn As List(Of Icon)
#End Region
#End Region
#Region "バックアップ中処理"
    ''' <summary>
    ''' True while a backup runs; written only by WrkChng and read by the menu guards and DCok.
    ''' </summary>
    Private bgwork As Boolean
    Public ReadOnly Property BWORKER() As Boolean
        Get
            Return bgwork
        End Get
    End Property
#End Region
#Region "リアルタイムバックアップ処理"
    ''' <summary>
    ''' True while real-time backup is active; changed only through CWChng, and only when auto
    ''' backup is configured.
    ''' </summary>
    Private cactv As Boolean
    Public ReadOnly Property WACHER() As Boolean
        Get
            Return cactv
        End Get
    End Property
#End Region
#Region "設定"
    ''' <summary>
    ''' Settings copied by CnfCheng: imv turns on animation, bi suppresses Info balloons, biw still
    ''' lets warnings show when bi is set, biwc adds click hints to warnings, eb routes errors to a
    ''' balloon instead of a message box.
    ''' </summary>
    Private imv As Boolean
    Private bi As Boolean
    Private biw As Boolean
    Private biwc As Boolean
    Private sauto As Boolean
    Private dcm As DCMenu
    ''' <summary>
    ''' True while the configuration screen is open. DlgView and CnfMV set it, and DCok uses it to
    ''' refuse double-click actions.
    ''' </summary>
    Private cnfActv As Boolean
    Private eb As Boolean
#End Region
    ''' <summary>
    ''' End action to run after the current backup. OnBSTart and OnEJChange set it, and WrkMChng
    ''' resets it to non when the backup ends.
    ''' </summary>
    Private ej As Bend = Bend.non
    ''' <summary>
    ''' Single instance of the progress/info form, created by Inf_Click and released by IFrm_Closed
    ''' or Close.
    ''' </summary>
    Private IFrm As INForm
#Region "メニュー処理"
#Region "メニュー展開"
    ''' <summary>
    ''' Sets the initial balloon and tooltip, then builds the click timer. Both timers use Mstrp as
    ''' SynchronizingObject, so their Elapsed handlers run on the menu's UI thread.
    ''' </summary>
    Protected Friend Sub [Setup]()
        With Me.ntfy
            .BalloonTipIcon = ToolTipIcon.Info
            .BalloonTipTitle = "BackTrunk"
            .BalloonTipText = "起動処理中"
            .Text = deftx & "自動バックアップ　無効"
        End With
        dtmr = New Timers.Timer
        With dtmr
            ' One-shot timer lasting the system double-click time: a single click shows the
            ' balloon only if no double click arrives before it fires.
            .AutoReset = False
            .Interval = SystemInformation.DoubleClickTime
            .SynchronizingObject = Mstrp
            AddHandler dtmr.Elapsed, AddressOf ntfy_tick
        End With
        Itmr.AutoReset = True
        Itmr.SynchronizingObject = Mstrp
        ' Itmr is not running yet, so this attaches the handler matching cactv and sets the
        ' matching resting icon.
        Call HndCHenge()
    End Sub
    ''' <summary>
    ''' sucDance is true while the success animation owns the icon; endDance records an exit
    ''' requested during it, which Stmr_Tick then carries out.
    ''' </summary>
    Private sucDance As Boolean
    Private endDance As Boolean
    Protected Friend Sub [Show]()
        Me.ntfy.Visible = True
    End Sub
    ''' <summary>
    ''' Tears down in order: owned forms first, then the animation timer, then the tray icon is
    ''' hidden before the frame lists are dropped and the component is disposed.
    ''' </summary>
    Protected Friend Sub [Close]()
        If (IFrm IsNot Nothing) Then
            IFrm.Close()
            IFrm = Nothing
        End If

        If (Me.LFrm IsNot Nothing) Then
            LFrm.Close()
            Me.LFrm = Nothing
        End If
        If (Itmr IsNot Nothing) Then
            Itmr.Stop()
            Itmr.Dispose()
        End If
        Me.ntfy.Visible = False
        If (Icns IsNot Nothing) Then
            Icns.Clear()
            Icns = Nothing
        End If
        If (SIcn IsNot Nothing) Then
            SIcn.Clear()
            SIcn = Nothing
        End If
        MyBase.Dispose()
    End Sub
#End Region
#Region "アイコン染"
    ''' <summary>
    ''' Runs on the UI thread, as Itmr's SynchronizingObject is Mstrp. Frames stop while the
    ''' success animation owns the icon.
    ''' </summary>
    Private Sub Itmr_Tick(ByVal sender As Object, ByVal e As ElapsedEventArgs)
        If sucDance Then Return
        ' The Static counter keeps its value between ticks. Checking the bound before indexing
        ' makes it wrap: with 4 frames it shows 0,1,2,3,0,… and if CnfCheng later loads a shorter
        ' list, the next tick restarts at 0 instead of reading past the end.
        Static Idx As Integer = 0
        If Icnt <= Idx Then Idx = 0
        ntfy.Icon = Icns(Idx)
        Idx += 1
    End Sub
    Private Sub Itmr_A_Tick(ByVal sender As Object, ByVal e As ElapsedEventArgs)
        If sucDance Then Return
        ' Separate Static counter, so switching between normal and real-time frames does not
        ' disturb either sequence.
        Static Idx As Integer = 0
        If Icnt_A <= Idx Then Idx = 0
        ntfy.Icon = Icns_A(Idx)
        Idx += 1
    End Sub

    ''' <summary>
    ''' Swaps the animation to match cactv without changing whether it runs. It remembers Enabled,
    ''' stops, detaches both handlers (removing one that is not attached does nothing), attaches the
    ''' right one with its interval from Ac, and restores Enabled. When idle it shows the resting
    ''' icon at once; when running, the next frame replaces the icon anyway.
    ''' </summary>
    Private Sub HndCHenge()
        Dim nact As Boolean
        nact = Itmr.Enabled
        Itmr.Stop()
        RemoveHandler Itmr.Elapsed, AddressOf Itmr_A_Tick
        RemoveHandler Itmr.Elapsed, AddressOf Itmr_Tick
        If cactv = True Then
            Itmr.Interval = BaseM.Ac.IcnIvlA
            AddHandler Itmr.Elapsed, AddressOf Itmr_A_Tick
            If nact = False Then
                Me.ntfy.Icon = Ti_A
            End If
        Else
            Itmr.Interval = BaseM.Ac.IcnIvlM
            AddHandler Itmr.Elapsed, AddressOf Itmr_Tick
            If nact = False Then
                Me.ntfy.Icon = Ti
            End If
        End If
        Itmr.Enabled = nact
    End Sub
    ''' <summary>
    ''' Plays the success animation on a new one-shot timer per call; Stmr_Tick restarts it for each
    ''' frame and disposes it after the last.
    ''' </summary>
    Friend Sub SucEnd()
        sucDance = True  'ダンス②
        Dim stmr As New System.Timers.Timer
        stmr.AutoReset = False
        stmr.Interval = 120
        stmr.SynchronizingObject = Mstrp
        AddHandler stmr.Elapsed, AddressOf Stmr_Tick
        stmr.Start()
    End Sub
    Private Sub Stmr_Tick(ByVal s As Object, ByVal e As ElapsedEventArgs)
        Dim tmr As System.Timers.Timer = s
        ' Static frame index shared across ticks; it returns to 0 when the sequence ends.
        Static snt As Integer = 0
        ' The timer fires on the UI thread (SynchronizingObject), and ApExit may set endDance
        ' meanwhile, so the frame step is serialized on Me.
        SyncLock Me
            If SIcn IsNot Nothing AndAlso SIcn.Count > snt Then
                ntfy.Icon = SIcn(snt)
                snt += 1
                ' Each frame shortens the next delay by 7 ms, so the animation speeds up: after
                ' frames 1, 2 and 3 the waits are 113, 106 and 99 ms.
                tmr.Interval = 120 - snt * 7
                tmr.Start()
            Else
                ' Sequence finished: clearing sucDance lets Itmr frames resume, the resting icon
                ' for the current mode is restored, and any exit ApExit deferred now runs.
                sucDance = False 'ダンス②終わり
                RemoveHandler tmr.Elapsed, AddressOf Stmr_Tick

                tmr.Dispose()
                snt = 0
                If cactv = True Then
                    ntfy.Icon = Ti_A
                Else
                    ntfy.Icon = Ti
                End If
                If endDance = True Then Application.Exit()
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' If the success animation is running, only flags the exit so Stmr_Tick exits after the last
    ''' frame; otherwise exits now. The lock is the same one Stmr_Tick holds, so the flag cannot be
    ''' set after Stmr_Tick has already checked it.
    ''' </summary>
    Public Sub ApExit()
        SyncLock Me
            If sucDance Then
                endDance = True
                Return
            End If
        End SyncLock
        Application.Exit()
    End Sub
#End Region
#Region "アイコン吹〼"
    ''' <summary>
    ''' Stores a plain message without showing it; a later single click on the icon shows it through
    ''' ntfy_tick. Like every balloon setter here, it does nothing while an Error balloon is
    ''' pending.
    ''' </summary>
    Friend Sub Non(ByVal t As String, ByVal m As String)
        With Me.ntfy
            If .BalloonTipIcon = ToolTipIcon.Error Then
                Exit Sub
            End If
            .BalloonTipTitle = "BackTrunk " & t
            .BalloonTipIcon = ToolTipIcon.None
            .BalloonTipText = m
        End With

    End Sub
    ''' <summary>
    ''' Stores a warning and shows it unless balloons are suppressed (bi) without the warning
    ''' override (biw). With bi true and biw false it stays stored; in every other combination it is
    ''' shown.
    ''' </summary>
    Friend Sub War(ByVal t As String, ByVal m As String)
        With Me.ntfy
            If .BalloonTipIcon = ToolTipIcon.Error Then
                Exit Sub
            End If
            .BalloonTipTitle = "BackTrunk " & t
            .BalloonTipIcon = ToolTipIcon.Warning
            .BalloonTipText = m
            If Me.bi AndAlso Not Me.biw Then Exit Sub
            .ShowBalloonTip(1000)
        End With
    End Sub
    ''' <summary>
    ''' With eb, shows an Error balloon whose text begins with the hint NtfyBaloon_Click looks for,
    ''' which also locks out later messages. Without eb, asks in a message box, and only a Yes opens
    ''' the error log and clears the stored balloon.
    ''' </summary>
    Friend Sub Err(ByVal t As String, ByVal m As String)
        With Me.ntfy
            If .BalloonTipIcon = ToolTipIcon.Error Then
                Exit Sub
            End If
            If Me.eb Then
                .BalloonTipTitle = "BackTrunk " & t
                .BalloonTipIcon = ToolTipIcon.Error
                ' This prefix must match the StartsWith check in NtfyBaloon_Click exactly, or
                ' clicking the balloon will not open the log.
                .BalloonTipText = "このバルーンをクリックすると詳細を表示します。" & Chr(13) & Chr(10) & m
                .ShowBalloonTip(1000)
            Else
                If BaseM.MbxEyn("エラーが発生しました。", m & Chr(13) & Chr(10) & "[はい]で詳細を表示します。") Then
                    BaseM.ELgView()
                    .BalloonTipTitle = "BackTrunk..."
                    .BalloonTipIcon = ToolTipIcon.None
                    .BalloonTipText = ""
                End If


            End If
        End With
    End Sub
    ''' <summary>
    ''' Stores an info message and shows it only when balloons are not suppressed (bi false).
    ''' </summary>
    Friend Sub Info(ByVal t As String, ByVal m As String)
        With Me.ntfy
            If .BalloonTipIcon = ToolTipIcon.Error Then
                Exit Sub
            End If
            .BalloonTipTitle = "BackTrunk " & t
            .BalloonTipIcon = ToolTipIcon.Info
            .BalloonTipText = m
            If Me.bi Then Exit Sub
            .ShowBalloonTip(1000)
        End With
    End Sub
    ''' <summary>
    ''' Success flag chooses the severity: True goes to Info, False goes to War.
    ''' </summary>
    Friend Sub Info(ByVal u As Boolean, ByVal t As String, ByVal m As String)
        If u Then
            Info(t, m)
        Else
            War(t, m)
        End If
    End Sub
    ''' <summary>
    ''' Routes a backup result by its status. Warnings and errors put the progress text in the
    ''' title, while info and plain messages append it to the body. A warning mentioning "デバイス更新" or
    ''' "認証更新" gets the settings-screen hint, and other warnings get the log hint only when Ac.BLog
    ''' is on; either hint is added only with biwc.
    ''' </summary>
    Friend Sub BWRes(ByRef br As BWResault)
#If DEBUG Then
        ' Timing is compiled only into debug builds and printed to the debug output.
        Dim st As Stopwatch = Stopwatch.StartNew
#End If
        With ntfy
            If .BalloonTipIcon = ToolTipIcon.Error Then
                Exit Sub
            End If
            Dim msg As String
            Select Case br.prm.Cst
                Case WCStat.War
                    msg = br.prm.Msg1 & Chr(13) & Chr(10) & br.prm.Msg2

                    If msg.Contains("デバイス更新") OrElse msg.Contains("認証更新") Then
                        War(br.prm.Title & br.prc.ToString, If(Me.biwc, "このバルーンをクリックすると設定画面を表示します。" & Chr(13) & Chr(10), "") & msg)
                    Else
                        If (Ac.BLog) Then
                            War(br.prm.Title & br.prc.ToString, If(Me.biwc, "このバルーンをクリックするとログを表示します。" & Chr(13) & Chr(10), "") & msg)
                        Else
                            War(br.prm.Title & br.prc.ToString, msg)
                        End If
                    End If
                Case WCStat.Err
                    Me.Err(br.prm.Title & br.prc.ToString, br.prm.Msg1 & Chr(13) & Chr(10) & br.prm.Msg2)
                Case WCStat.info
                    Me.Info(br.prm.Title, br.prm.Msg1 & Chr(13) & Chr(10) & br.prm.Msg2 & br.prc.ToString)
                Case Else
                    Me.Non(br.prm.Title, br.prm.Msg1 & Chr(13) & Chr(10) & br.prm.Msg2 & br.prc.ToString)
            End Select
        End With
#If DEBUG Then
        st.Stop()
        Debug.Print("WRES:" & st.Elapsed.ToString)
        st = Nothing
#End If
    End Sub
    ''' <summary>
    ''' Same routing as BWRes for progress reports, unboxing the worker's UserState as a BWResault.
    ''' It adds no click hints and puts the progress text in the title for every status.
    ''' </summary>
    Private Sub BWpre(ByRef o As Object)
        With ntfy
            If .BalloonTipIcon = ToolTipIcon.Error Then
                Exit Sub
            End If
            Dim ResV As BWResault
            Dim br As BWPrgre
            ResV = o
            br = ResV.prc
            Dim bw As BWPrgreM = ResV.prm
            Select Case bw.Cst
                Case WCStat.War
                    Me.War(bw.Title & br.ToString, bw.Msg1 & Chr(13) & Chr(10) & bw.Msg2)
                Case WCStat.Err
                    Me.Err(bw.Title & br.ToString, bw.Msg1 & Chr(13) & Chr(10) & bw.Msg2)
                Case WCStat.info
                    Me.Info(bw.Title & br.ToString, bw.Msg1 & Chr(13) & Chr(10) & bw.Msg2)
                Case Else
                    Me.Non(bw.Title & br.ToString, bw.Msg1 & Chr(13) & Chr(10) & bw.Msg2)
            End Select
            bw = Nothing
            ResV = Nothing
        End With
    End Sub


    ''' <summary>
    ''' Acts only on the hint prefixes that the message methods write. It then clears the icon and
    ''' text, which releases the Error lock and leaves nothing for the next single click to show.
    ''' </summary>
    Private Sub NtfyBaloon_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles ntfy.BalloonTipClicked
        Select Case ntfy.BalloonTipIcon
            Case ToolTipIcon.Error
                If ntfy.BalloonTipText.StartsWith("このバルーンをクリックすると詳細を表示します。") Then
                    BaseM.ELgView()
                End If
            Case ToolTipIcon.Warning
                If ntfy.BalloonTipText.StartsWith("このバルーンをクリックするとログを表示します。") Then
                    Me.LG_Click()
                End If
                If ntfy.BalloonTipText.StartsWith("このバルーンをクリックすると設定画面を表示します。") Then
                    Me.Cnf_Click()
                End If

        End Select
        ntfy.BalloonTipIcon = ToolTipIcon.None
        ntfy.BalloonTipText = ""
    End Sub
#End Region
#Region "メニュー表示"
    ''' <summary>
    ''' Applies saved settings. The tooltip shows the setup prompt when sc is set, or the disabled
    ''' text when auto backup is off; with auto on, it is left for CWChng. Animation frames load
    ''' only when imv is set, the success frames always. Bex keeps the backup folder path in its Tag
    ''' and is enabled only when s.Btp.ACTV is 0.
    ''' </summary>
    Protected Friend Sub CnfCheng(ByVal sc As Boolean, ByRef a As AppCnf, ByRef s As SaokCnf)
        With Me.ntfy
            If sc Then
                .Text = deftx & "設定してください。"
            Else
                If Not s.auto Then .Text = deftx & "自動バックアップ　無効"
            End If
        End With
        sauto = s.auto
        Me.AB.Visible = s.auto
        Me.bi = a.Bloon()
        Me.biw = a.BlonW()
        Me.biwc = a.BlonWC()
        Me.eb = a.ErrB()
        Me.imv = a.IcnMV
        Me.dcm = a.Dcm
        Me.Bex.Tag = s.Btp.Pas
        With a
            If imv Then
                Icns = IcnLst.GetNtfyIcns(.IcnM, False, .Icn7)
                Icnt = Icns.Count
                Icns_A = IcnLst.GetNtfyIcns(.IcnA, True, .Icn7)
                Icnt_A = Icns_A.Count
            End If
            SIcn = IcnLst.GetSucIcns(.Icn7)
            If .Icn7 Then
                Ti = My.Resources.Resources.Ti
                Ti_A = My.Resources.Resources.Ti_A
            Else
                Ti = My.Resources.Resources._old_b0
                Ti_A = My.Resources.Resources._old_aply
            End If
            ' Refreshes the icon right away, since the resource set may have changed with Icn7.
            Me.ntfy.Icon = If(cactv, Ti_A, Ti)
            Me.BM.Visible = .BM
            Me.BMSpltr.Visible = .BM
            Me.BE.Visible = .Bsm
            Me.BZ.Visible = .Bzm
            Me.BL.Visible = .Blm
            Me.BR.Visible = .Brm
            ' The separator shows if any of the four end-action items is visible.
            Me.BSpltr.Visible = (.Bsm Or .Bzm Or .Blm Or .Brm)
            Me.Mof.Visible = .Mof
            Me.MofB.Visible = .BMof
            Me.MSpltr.Visible = .Mof Or .BMof
            Me.Bex.Enabled = (s.Btp.ACTV = 0)
        End With
    End Sub
    ''' <summary>
    ''' May be called from a worker thread. The flag, the BWActve event and the animation timer are
    ''' handled in the caller's thread, and the menu changes go through Invoke onto Mstrp's thread.
    ''' When the backup stops with animation on, the resting icon replaces whatever frame was
    ''' showing.
    ''' </summary>
    Protected Friend Sub WrkChng(ByVal bgw As Boolean)
        bgwork = bgw
        RaiseEvent BWActve()
        If imv Then
            Itmr.Enabled = bgw
            If bgw = False Then
                If cactv = True Then
                    Me.ntfy.Icon = Ti_A
                Else
                    Me.ntfy.Icon = Ti
                End If
            End If
        End If
        Dim cb As MethodInvoker
        If Mstrp.InvokeRequired Then
            cb = New MethodInvoker(AddressOf WrkMChng)
            Mstrp.Invoke(cb)
            Exit Sub
        End If
        Call WrkMChng()
    End Sub
    ''' <summary>
    ''' Rebuilds the menu for the current backup state. While running, each end-action item offers
    ''' to cancel itself when it matches ej, and to select itself otherwise. When idle, it clears
    ''' highlights, resets ej and tells an open progress form that the run is over.
    ''' </summary>
    Private Sub WrkMChng()
        Me.MofB.Enabled = Not bgwork
        Me.Cnf.Enabled = Not bgwork
        Me.MF.Enabled = Not bgwork
        Me.DF.Enabled = Not bgwork
        Me.SK.Enabled = Not bgwork
        Me.AB.Enabled = Not bgwork
        ' OnCancel disables Stp. It is re-enabled only when Stp goes from hidden to shown, at the
        ' start of a run, so repeated calls during a cancelled run keep it disabled.
        If Not Me.Stp.Visible AndAlso bgwork Then Me.Stp.Enabled = True
        Me.Stp.Visible = bgwork

        If bgwork Then
            If Ac.BM Then
                Me.BM.Text = "バックアップ中..."
                Me.BM.Image = My.Resources.Resources.TM_Bstart_A
            End If
            If Ac.Bzm Then
                Me.BZ.Text = If(ej = Bend.sleep, "スリープの解除", "スリープを指定する")
                Me.BZ.Image = My.Resources.Resources.TM_Bslp_A
            End If
            If Ac.Bsm Then
                Me.BE.Text = If(ej = Bend.shutdown, "シャットダウンの解除", "シャットダウンを指定する")
                Me.BE.Image = My.Resources.Resources.TM_Bsht_A
            End If
            If Ac.Blm Then
                Me.BL.Text = If(ej = Bend.logoff, "ログオフの解除", "ログオフを指定する")
                Me.BL.Image = My.Resources.Resources.TM_Blof_A
            End If
            If Ac.Brm Then
                Me.BR.Text = If(ej = Bend.reboot, "再起動の解除", "再起動を指定する")
                Me.BR.Image = My.Resources.Resources.TM_Brbt_A
            End If
            Me.Inf.Text = "状況"
            Me.Inf.Image = My.Resources.Resources.TM_pbr
        Else
            MRset()
            ej = Bend.non
            If Ac.BM Then
                Me.BM.Text = "バックアップ開始"
                Me.BM.Image = My.Resources.Resources.TM_Bstart
            End If
            If Ac.Bzm Then
                Me.BZ.Text = "バックアップ後スリープ"
                Me.BZ.Image = My.Resources.Resources.TM_Bslp
            End If
            If Ac.Bsm Then
                Me.BE.Text = "バックアップ後シャットダウン"
                Me.BE.Image = My.Resources.Resources.TM_Bsht
            End If
            If Ac.Blm Then
                Me.BL.Text = "バックアップ後ログオフ"
                Me.BL.Image = My.Resources.Resources.TM_Blof
            End If
            If Ac.Brm Then
                Me.BR.Text = "バックアップ後再起動"
                Me.BR.Image = My.Resources.Resources.TM_Brbt
            End If
            Me.Inf.Text = "情報"
            Me.Inf.Image = My.Resources.Resources.TM_info
            If Not IFrm Is Nothing Then IFrm.ProgEnd()
        End If
    End Sub
    ''' <summary>
    ''' Ignored when auto backup is not configured, which keeps cactv false. Otherwise it updates
    ''' the tooltip, lets HndCHenge swap the animation set, and updates the AB item on the UI
    ''' thread.
    ''' </summary>
    Protected Friend Sub CWChng(ByVal actv As Boolean)
        If Me.sauto = False Then Exit Sub
        cactv = actv
        If actv = True Then
            ntfy.Text = deftx & "自動バックアップ　有効"
        Else
            ntfy.Text = deftx & "自動バックアップ　停止"
        End If
        HndCHenge()
        Dim cb As MethodInvoker
        If Mstrp.InvokeRequired Then
            cb = New MethodInvoker(AddressOf CWMChng)
            Mstrp.Invoke(cb)
            Exit Sub
        End If
        Call CWMChng()
    End Sub
    Private Sub CWMChng()
        If cactv = True Then
            Me.AB.Text = "自動バックアップ　停止"
            Me.AB.Image = My.Resources.Resources.TM_Astp
        Else
            Me.AB.Text = "自動バックアップ　開始"
            Me.AB.Image = My.Resources.Resources.TM_Astrt
        End If
    End Sub

    ''' <summary>
    ''' Lets the menu-state methods below re-invoke themselves on Mstrp's thread with their Boolean
    ''' argument.
    ''' </summary>
    Public Delegate Sub ChngDLG(ByVal bool As Boolean)
    ''' <summary>
    ''' True disables every action item while a dialog is open and sets cnfActv, so double-click
    ''' actions are refused through DCok; False re-enables them.
    ''' </summary>
    Protected Friend Sub DlgView(ByVal dlg As Boolean)

        If Mstrp.InvokeRequired Then
            Mstrp.Invoke(New ChngDLG(AddressOf DlgView), dlg)
            Return
        End If
        cnfActv = dlg
        Me.BM.Enabled = Not dlg
        Me.BZ.Enabled = Not dlg
        Me.BE.Enabled = Not dlg
        Me.BL.Enabled = Not dlg
        Me.BR.Enabled = Not dlg
        Me.MofB.Enabled = Not dlg
        Me.Cnf.Enabled = Not dlg
        Me.AB.Enabled = Not dlg
        Me.MF.Enabled = Not dlg
        Me.SK.Enabled = Not dlg
        Me.DF.Enabled = Not dlg
        Me.LG.Enabled = Not dlg
    End Sub
    ''' <summary>
    ''' Inverse sense to DlgView: True enables items and clears cnfActv. It covers fewer items and
    ''' leaves SK, DF and LG unchanged.
    ''' </summary>
    Protected Friend Sub CnfMV(ByVal strt As Boolean)
        If Mstrp.InvokeRequired Then
            Mstrp.Invoke(New ChngDLG(AddressOf CnfMV), strt)
            Return
        End If
        cnfActv = Not strt
        Me.BM.Enabled = strt
        Me.BZ.Enabled = strt
        Me.BE.Enabled = strt
        Me.BL.Enabled = strt
        Me.BR.Enabled = strt
        Me.MofB.Enabled = strt
        Me.Cnf.Enabled = strt
        Me.AB.Enabled = strt
        Me.MF.Enabled = strt
    End Sub
    ''' <summary>
    ''' Toggles the same items as CnfMV but does not touch cnfActv.
    ''' </summary>
    Protected Friend Sub MiMV(ByVal strt As Boolean)
        If Mstrp.InvokeRequired Then
            Mstrp.Invoke(New ChngDLG(AddressOf MiMV), strt)
            Return
        End If
        Me.BM.Enabled = strt
        Me.BZ.Enabled = strt
        Me.BE.Enabled = strt
        Me.BL.Enabled = strt
        Me.BR.Enabled = strt
        Me.MofB.Enabled = strt
        Me.Cnf.Enabled = strt
        Me.AB.Enabled = strt
        Me.MF.Enabled = strt
    End Sub
    Protected Friend Sub MiActved(ByVal actv As Boolean)
        If Mstrp.InvokeRequired Then
            Mstrp.Invoke(New ChngDLG(AddressOf MiActved), actv)
            Return
        End If
        Me.MF.Visible = actv
    End Sub

#End Region
#End Region
#Region "ダブルクリック用 ふるまい"
    ''' <summary>
    ''' A single left press arms the click timer; the second press of a double click (Clicks = 2)
    ''' and an empty balloon are ignored. If a double click follows within the double-click time,
    ''' MouseDoubleClick stops the timer and no balloon appears.
    ''' </summary>
    Private Sub MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ntfy.MouseDown
        If e.Button <> MouseButtons.Left Then Exit Sub
        If e.Clicks = 2 Then Exit Sub
        If BaseM.IsNull(ntfy.BalloonTipText) = True Then Exit Sub
        Me.dtmr.Start()
    End Sub
    Private dtmr As Timers.Timer
    ''' <summary>
    ''' An Error balloon is shown again on every click and stays. Any other balloon is shown once
    ''' and its text is cleared, so further clicks show nothing until a new message is stored.
    ''' </summary>
    Private Sub ntfy_tick(ByVal s As Object, ByVal e As ElapsedEventArgs)
        With ntfy
            Select Case .BalloonTipIcon
                Case ToolTipIcon.Error
                    .ShowBalloonTip(1000)
                Case Else
                    If BaseM.IsNull(.BalloonTipText) = True Then
                        Exit Sub
                    End If
                    .ShowBalloonTip(1000)
                    .BalloonTipText = ""
            End Select
        End With
    End Sub
    Private Sub MouseDoubleClick(ByVal sndr As Object, ByVal e As MouseEventArgs) Handles ntfy.MouseDoubleClick
        ' Stops the pending single-click balloon before the button check, so a double click of any
        ' button cancels it.
        dtmr.Stop()
        If e.Button <> MouseButtons.Left Then Exit Sub
        ' Runs the configured double-click action. Backup-starting actions are refused while
        ' configuration is open, configuration is refused while a backup runs, and AB and SK are
        ' refused in both cases.
        Select Case Me.dcm
            Case DCMenu.Back
                If Me.DCok(True, False) Then BM_click()
            Case DCMenu.BSleep
                If Me.DCok(True, False) Then BZ_Click()
            Case DCMenu.BShutdwn
                If Me.DCok(True, False) Then Me.BE_Click()
            Case DCMenu.BLogoff
                If Me.DCok(True, False) Then Me.BL_Click()
            Case DCMenu.BReboot
                If Me.DCok(True, False) Then Me.BR_Click()
            Case DCMenu.MOFF
                Me.Mof_Click()
            Case DCMenu.MBackup
                If Me.DCok(True, False) Then Me.MofB_Click()
            Case DCMenu.CONF
                If Me.DCok(False, True) Then Me.Cnf_Click()
            Case DCMenu.HELP
                Hlp_Click()
            Case DCMenu.INFO
                Me.Inf_Click()
            Case DCMenu.BExp
                Me.Bex_Click()
            Case DCMenu.DLFr
                Me.DF_Click()
            Case DCMenu.AB
                If Me.DCok(True, True) Then Me.AB_Click()
            Case DCMenu.SK
                If Me.DCok(True, True) Then Me.SK_Click()
            Case DCMenu.ELOG
                Me.LG_Click()
            Case DCMenu.FIN
                Me.AE_Click()
        End Select
    End Sub
    ''' <summary>
    ''' Returns False, with a warning balloon, when cnf is requested and configuration is open, or
    ''' when bup is requested and a backup is running.
    ''' </summary>
    Private Function DCok(ByVal cnf As Boolean, ByVal bup As Boolean) As Boolean
        If cnf AndAlso cnfActv Then
            Me.ntfy.ShowBalloonTip(1000, "今は無理です", "設定中は開始できません。", ToolTipIcon.Warning)
            Return False
        End If
        If bup AndAlso bgwork Then
            Me.ntfy.ShowBalloonTip(1000, "今は無理です", "バックアップ中は開始できません。", ToolTipIcon.Warning)
            Return False
        End If
        Return True
    End Function
#End Region
#Region "トレイメニュー イベント"
    ''' <summary>
    ''' While a backup runs, clears any pending end action; when idle, starts a backup with no end
    ''' action. Either way BM gets the highlight.
    ''' </summary>
    Private Sub BM_click() Handles BM.Click
        Me.MRset(BM)
        If bgwork Then
            Me.OnEJChange(Bend.non)
            WrkMChng()
        Else
            Me.OnBSTart(Bend.non)
        End If
    End Sub
    ''' <summary>
    ''' While running, clicking the already pending sleep cancels it (back to BM highlighted);
    ''' otherwise sleep becomes the end action. When idle it starts a backup that ends in sleep.
    ''' With Ac.BQry, a declined confirmation returns before anything, including the highlight,
    ''' changes.
    ''' </summary>
    Private Sub BZ_Click() Handles BZ.Click
        If bgwork Then
            If ej = Bend.sleep Then
                Me.OnEJChange(Bend.non)
                Me.MRset(BM)
                WrkMChng()
                Exit Sub
            End If
            If BaseM.Ac.BQry AndAlso Not BaseM.MbxIoc("スリープ確認", "実行中のバックアップが終了後スリープ状態へ移行します。") Then Exit Sub
            Me.OnEJChange(Bend.sleep)
            WrkMChng()
        Else
            If BaseM.Ac.BQry AndAlso Not BaseM.MbxIoc("スリープ確認", "バックアップを開始し、終了後スリープ状態へ移行します。") Then Exit Sub
            Me.OnBSTart(Bend.sleep)
        End If
        Me.MRset(BZ)
    End Sub
    ''' <summary>
    ''' Same toggle-and-confirm pattern as BZ_Click, for shutdown.
    ''' </summary>
    Private Sub BE_Click() Handles BE.Click
        If bgwork Then
            If ej = Bend.shutdown Then
                Me.OnEJChange(Bend.non)
                Me.MRset(BM)
                WrkMChng()
                Exit Sub
            End If
            If BaseM.Ac.BQry AndAlso Not BaseM.MbxIoc("シャットダウン確認", "実行中のバックアップが終了後シャットダウンします。") Then Exit Sub
            Me.OnEJChange(Bend.shutdown)
            WrkMChng()
        Else
            If BaseM.Ac.BQry AndAlso Not BaseM.MbxIoc("シャットダウン確認", "バックアップを開始し、終了後シャットダウンします。") Then Exit Sub
            Me.OnBSTart(Bend.shutdown)
        End If
        Me.MRset(BE)
    End Sub
    ''' <summary>
    ''' Same toggle-and-confirm pattern as BZ_Click, for log off.
    ''' </summary>
    Private Sub BL_Click() Handles BL.Click
        If bgwork Then
            If ej = Bend.logoff Then
                Me.OnEJChange(Bend.non)
                Me.MRset(BM)
                WrkMChng()
                Exit Sub
            End If
            If BaseM.Ac.BQry AndAlso Not BaseM.MbxIoc("ログオフ確認", "実行中のバックアップが終了後ログオフします。") Then Exit Sub
            Me.OnEJChange(Bend.logoff)
            WrkMChng()
        Else
            If BaseM.Ac.BQry AndAlso Not BaseM.MbxIoc("ログオフ確認", "バックアップを開始し、終了後ログオフします。") Then Exit Sub
            Me.OnBSTart(Bend.logoff)
        End If
        Me.MRset(BL)
    End Sub

    ''' <summary>
    ''' Same toggle-and-confirm pattern as BZ_Click, for reboot.
    ''' </summary>
    Private Sub BR_Click() Handles BR.Click
        If bgwork Then
            If ej = Bend.reboot Then
                Me.OnEJChange(Bend.non)
                Me.MRset(BM)
                WrkMChng()
                Exit Sub
            End If
            If BaseM.Ac.BQry AndAlso Not BaseM.MbxIoc("再起動確認", "実行中のバックアップが終了後再起動します。") Then Exit Sub
            Me.OnEJChange(Bend.reboot)
            WrkMChng()
        Else
            If BaseM.Ac.BQry AndAlso Not BaseM.MbxIoc("再起動確認", "バックアップを開始し、終了後再起動します。") Then Exit Sub
            Me.OnBSTart(Bend.reboot)
        End If
        Me.MRset(BR)
    End Sub
    ''' <summary>
    ''' Highlights exactly one end-action item by clearing all five first.
    ''' </summary>
    Private Overloads Sub MRset(ByRef am As ToolStripMenuItem)
        Me.MRset()
        am.BackColor = Drawing.Color.Indigo
        am.ForeColor = Drawing.Color.White
    End Sub
    Private Overloads Sub MRset()
        Me.BM.BackColor = Drawing.Color.Transparent
        Me.BZ.BackColor = Drawing.Color.Transparent
        Me.BE.BackColor = Drawing.Color.Transparent
        Me.BL.BackColor = Drawing.Color.Transparent
        Me.BR.BackColor = Drawing.Color.Transparent
        Me.BM.ForeColor = Drawing.SystemColors.ControlText
        Me.BZ.ForeColor = Drawing.SystemColors.ControlText
        Me.BE.ForeColor = Drawing.SystemColors.ControlText
        Me.BL.ForeColor = Drawing.SystemColors.ControlText
        Me.BR.ForeColor = Drawing.SystemColors.ControlText
    End Sub

    ''' <summary>
    ''' Both items raise Moff; the flag tells the handler whether to back up first (MofB) or not
    ''' (Mof).
    ''' </summary>
    Private Sub Mof_Click() Handles Mof.Click
        RaiseEvent Moff(False)
    End Sub
    Private Sub MofB_Click() Handles MofB.Click
        RaiseEvent Moff(True)
    End Sub
    Private Sub Cnf_Click() Handles Cnf.Click
        RaiseEvent CnfShow()
    End Sub
    Private Shared Sub Hlp_Click() Handles Hlp.Click
        BaseM.HlpShow("00_readme", "")
    End Sub

    ''' <summary>
    ''' Keeps one progress form. A visible one is activated, and if activation throws, a new form is
    ''' created instead. The form's Canceled event shares OnCancel with the Stop item, and Show
    ''' receives bgwork so the form knows whether a run is in progress.
    ''' </summary>
    Private Sub Inf_Click() Handles Inf.Click
        If IFrm IsNot Nothing AndAlso IFrm.Visible Then
            Try
                IFrm.Activate()
                Return
            Catch ex As Exception

            End Try
        End If
        Try
            IFrm = New INForm
            With IFrm
                AddHandler IFrm.Canceled, AddressOf OnCancel
                AddHandler IFrm.FormClosed, AddressOf IFrm_Closed
                .Show(bgwork)
            End With
        Catch ex As Exception
            IFrm.Dispose()
            IFrm = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Detaches both handlers and disposes the form; clearing IFrm lets the next Inf_Click create a
    ''' fresh one.
    ''' </summary>
    Private Sub IFrm_Closed(ByVal s As Object, ByVal e As EventArgs)
        Dim f As INForm = s
        RemoveHandler IFrm.Canceled, AddressOf OnCancel
        RemoveHandler f.FormClosed, AddressOf IFrm_Closed
        f.Dispose()
        IFrm = Nothing
        f = Nothing
    End Sub
    ''' <summary>
    ''' Progress value 9 is skipped entirely. Any other report updates the stored balloon and is
    ''' forwarded to the progress form when it is open.
    ''' </summary>
    Friend Sub BWPrgress(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        If e.ProgressPercentage = 9 Then Exit Sub

        Me.BWpre(e.UserState)
        If Not IFrm Is Nothing AndAlso IFrm.Visible Then
            IFrm.Prg(e)
        End If

    End Sub
    ''' <summary>
    ''' Opens the path CnfCheng put in Bex.Tag through the shell, which shows its own error dialog;
    ''' any exception is also written to the error log.
    ''' </summary>
    Private Sub Bex_Click() Handles Bex.Click
        Using prc As New Process()
            Try
                With prc
                    .StartInfo.UseShellExecute = True
                    .StartInfo.ErrorDialog = True
                    .StartInfo.FileName = CStr(Bex.Tag)
                    .Start()

                End With
            Catch ex As Exception

                Dim li As New LogItm(ex, "保存先フォルダの表示で例外", "保存先フォルダの表示に失敗しました。", CStr(Bex.Tag), "")
                BaseM.ELgADD(li)
            End Try
        End Using
    End Sub
    Private DFrm As DKFrm
    Private SFrm As SKFrm
    ''' <summary>
    ''' One DKFrm at a time: a visible instance is brought forward, otherwise a new one is created
    ''' with this component as its owner reference and released on close.
    ''' </summary>
    Private Sub DF_Click() Handles DF.Click
        If Not DFrm Is Nothing AndAlso DFrm.Visible Then
            DFrm.Activate()
            Exit Sub
        End If
        DFrm = New DKFrm(Me)
        AddHandler DFrm.FormClosed, AddressOf DF_Closed
        DFrm.Show()
        DFrm.Activate()
    End Sub
    Private Sub DF_Closed(ByVal s As Object, ByVal e As EventArgs)
        RemoveHandler DFrm.FormClosed, AddressOf DF_Closed
        DFrm.Dispose()
        DFrm = Nothing
    End Sub
    ''' <summary>
    ''' Same single-instance pattern as DF_Click, for SKFrm.
    ''' </summary>
    Private Sub SK_Click() Handles SK.Click
        If Not SFrm Is Nothing AndAlso SFrm.Visible Then
            SFrm.Activate()
            Exit Sub
        End If
        SFrm = New SKFrm(Me)
        AddHandler SFrm.FormClosed, AddressOf SK_Closed
        SFrm.Show()
        SFrm.Activate()
    End Sub
    Private Sub SK_Closed(ByVal s As Object, ByVal e As EventArgs)
        RemoveHandler SFrm.FormClosed, AddressOf SK_Closed
        SFrm.Dispose()
        SFrm = Nothing
    End Sub

    ''' <summary>
    ''' Event handlers run synchronously, so MF's visibility reflects BaseM.Mi.Actv as left by the
    ''' MiShow handlers.
    ''' </summary>
    Private Sub MF_Click() Handles MF.Click
        RaiseEvent MiShow()
        With BaseM.Mi
            Me.MF.Visible = .Actv
        End With
    End Sub
    Private LFrm As LogFrm
    ''' <summary>
    ''' Same single-instance pattern for the log form; Close also disposes it.
    ''' </summary>
    Private Sub LG_Click() Handles LG.Click

        If Not LFrm Is Nothing AndAlso LFrm.Visible Then
            LFrm.Activate()
            Exit Sub
        End If
        LFrm = New LogFrm
        AddHandler LFrm.FormClosed, AddressOf LG_Closed
        LFrm.Show()
        LFrm.Activate()
    End Sub
    Private Sub LG_Closed(ByVal s As Object, ByVal e As EventArgs)
        RemoveHandler LFrm.FormClosed, AddressOf LG_Closed
        LFrm.Dispose()
        LFrm = Nothing
    End Sub
    ''' <summary>
    ''' Reports the current real-time state with usr True; the handler decides the new state and
    ''' calls CWChng, which is the only place cactv and the AB item change.
    ''' </summary>
    Private Sub AB_Click() Handles AB.Click
        RaiseEvent CWChnged(cactv, True)
    End Sub
    ''' <summary>
    ''' Acts only during a backup: Yes cancels, No opens the progress form, Cancel does nothing.
    ''' </summary>
    Private Sub Stp_Click() Handles Stp.Click
        If bgwork Then
            Select Case BaseM.MbxWync("バックアップ　中止確認", "バックアップを中止しますか？" & vbCrLf & "[はい] 中止します。" & vbCrLf & "[いいえ] 状況画面を表示します。" & vbCrLf & "[キャンセル]何もせず戻ります。")
                Case MsgBoxResult.Yes

                    OnCancel()
                Case MsgBoxResult.No
                    Me.Inf_Click()
                Case MsgBoxResult.Cancel

            End Select
        End If
    End Sub
    ''' <summary>
    ''' Stp is disabled and messages are pumped before BSTop is raised, so the disabled item is
    ''' drawn before the handler runs and a second cancel cannot be clicked.
    ''' </summary>
    Private Sub OnCancel()
        Stp.Enabled = False
        Application.DoEvents()
        RaiseEvent BSTop()
    End Sub
    Private Sub AE_Click() Handles AE.Click
        RaiseEvent AppEnd()
    End Sub
#End Region
#Region "トレイメニュー イベント ペースト"
    ''' <summary>
    ''' Signatures for the events the owner handles: start with an end action, change the end
    ''' action, switch off with or without backup, show settings, stop, exit, show MF, and toggle
    ''' real-time backup.
    ''' </summary>
    Protected Friend Delegate Sub BMEvntHndlr(ByVal ej As Bend)
    Protected Friend Delegate Sub EJEvntHndlr(ByVal ej As Bend)
    Protected Friend Delegate Sub MFEvntHndlr(ByVal bm As Boolean)
    Protected Friend Delegate Sub CnfEvntHndlr()
    Protected Friend Delegate Sub BStpEvntHndlr()
    Protected Friend Delegate Sub AEEvntHndlr()
    Protected Friend Delegate Sub MiEvntHndlr()
    Protected Friend Delegate Sub CWEvntHndlr(ByVal actv As Boolean, ByVal usr As Boolean)
    Protected Friend Event BSTart As BMEvntHndlr
    Protected Friend Event EJCheng As EJEvntHndlr
    Protected Friend Event Moff As MFEvntHndlr
    Protected Friend Event CnfShow As CnfEvntHndlr
    Protected Friend Event BSTop As BStpEvntHndlr
    Protected Friend Event AppEnd As AEEvntHndlr
    Protected Friend Event MiShow As MiEvntHndlr
    Protected Friend Event CWChnged As CWEvntHndlr
    Protected Friend Event BWActve()
    ''' <summary>
    ''' ej is stored before raising, so WrkMChng labels the menu with the chosen action when the
    ''' backup starts.
    ''' </summary>
    Private Sub OnBSTart(ByVal bej As Bend)
        ej = bej
        RaiseEvent BSTart(bej)
    End Sub
    ''' <summary>
    ''' Same order as OnBSTart, for a change made while a backup is already running.
    ''' </summary>
    Private Sub OnEJChange(ByVal bej As Bend)
        ej = bej
        RaiseEvent EJCheng(bej)
    End Sub
#End Region


End Class
