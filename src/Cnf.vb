' Hosts the main settings screen: a tree on the left picks which of nine child panels (C0–C8)
' fills the right pane, and Actv switches between them. CLoad copies the current values from S and
' Ac into the panels and clears the change flag mf, which the wired input events set again on any
' edit. CCheck validates the panels group by group, selecting each group's tree node first so a
' failing message appears over its own page. CSave must follow a successful CCheck; it writes back
' only the values that differ, saves S, then Ac. DVBFChk decides whether the device-update and
' auth-update links are shown, and their click handlers perform those updates. Option Compare Text
' makes every =, <> and Split comparison in this file case-insensitive.
Option Compare Text

''' <summary>
''' BackTrunk メイン設定用コントロール
''' </summary>
''' <remarks></remarks>
Friend Class Cnf

    ''' <summary>
    ''' Each panel is docked to fill the right pane, and Actv leaves only the one matching the
    ''' selected node visible. The license constructor creates only C8, so C0–C7 stay Nothing in
    ''' that mode.
    ''' </summary>
    Private C0 As Cnf0_all
    Private C1 As Cnf1_Bup
    Private C2 As Cnf2_SFcnf
    Private C3 As Cnf3_AB
    Private C4 As Cnf4_Ntfy
    Private C5 As Cnf5_TMenu
    Private C6 As Cnf6_DCMenu
    Private C7 As Cnf7_Log
    Private C8 As Cnf8_shky
    ''' <summary>
    ''' Set by Cnf_Changed. Cleared by CLoad, ShrLoad and a successful CSave.
    ''' </summary>
    Private mf As Boolean '設定が更新されたらtrue
    ''' <summary>
    ''' Only CSave sets this, when the backup target or the C2 list has been written to S. Nothing
    ''' in this class resets it.
    ''' </summary>
    Private smf As Boolean
    ''' <summary>
    ''' CLoad resets this to False. The link handlers set it to True after a successful device or
    ''' auth update, and DVLnk_LinkClicked sets it back to False when an auth update is still
    ''' pending.
    ''' </summary>
    Public Property DSync As Boolean
    ''' <summary>
    ''' Checks run in order. License mode returns False before touching C2, which is Nothing there.
    ''' Next come the local flag and C2's own flag, and last the Mdf of list item 0. An empty list
    ''' gives False, so Items(0) is never read out of range.
    ''' </summary>
    Public ReadOnly Property Mdf As Boolean
        Get
            If lic Then Return False
            If mf Then Return True
            If C2.Mdf Then Return True
            If C2.LV.Items.Count = 0 Then Return False
            ' Item 0 is treated differently from the rest. CSave copies only its DE, SK and SKTrsh
            ' into S and loops over the other items from index 1.
            Return DirectCast(C2.LV.Items.Item(0), LVitm).Mdf
        End Get
    End Property
    Public ReadOnly Property SFMdf As Boolean
        Get
            Return smf
        End Get
    End Property
    ''' <summary>
    ''' シェル拡張機能を強制停止した方が良いか
    ''' </summary>
    ''' <value>現在有効である場合true</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property shr As Boolean
        Get
            ' Passed straight through from C8.
            Return C8.shr
        End Get
    End Property
    ''' <summary>
    ''' 各種設定入力用コントロールのインスタンスを生成
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        If Me.Font.Name <> bt_fnt Then Me.Font = New Font(bt_fnt, Me.Font.Size)
        ' The full constructor builds every panel. The single-argument constructor builds only C8.
        C0 = New Cnf0_all
        C1 = New Cnf1_Bup
        C2 = New Cnf2_SFcnf
        C3 = New Cnf3_AB
        C4 = New Cnf4_Ntfy
        C5 = New Cnf5_TMenu
        C6 = New Cnf6_DCMenu
        C7 = New Cnf7_Log
        ' C8 is created with False here. The license constructor passes its own flag instead.
        C8 = New Cnf8_shky(False)

        Me.Dock = DockStyle.Fill
        ' All nine panels share the same area, so visibility set in Actv decides which one shows,
        ' not the add order.
        With SplitContainer1.Panel2.Controls
            .Add(C8)
            .Add(C7)
            .Add(C6)
            .Add(C5)
            .Add(C4)
            .Add(C3)
            .Add(C2)
            .Add(C1)
            .Add(C0)
        End With
        C0.Dock = DockStyle.Fill
        C1.Dock = DockStyle.Fill
        C2.Dock = DockStyle.Fill
        C3.Dock = DockStyle.Fill
        C4.Dock = DockStyle.Fill
        C5.Dock = DockStyle.Fill
        C6.Dock = DockStyle.Fill
        C7.Dock = DockStyle.Fill
        C8.Dock = DockStyle.Fill

        ' Selecting node 0 raises AfterSelect and so Actv, which reads C0–C8. That is why this
        ' runs only after every panel is created and added.
        TV.ExpandAll()
        TV.SelectedNode = TV.Nodes.Item(0)
        ' Handlers are attached after construction. The values CLoad writes later still raise
        ' these events, which is why CLoad clears mf at its end.
        Hndlr()
    End Sub
    ''' <summary>
    ''' 変更がされた場合は変更通知を行います
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Hndlr()
        ' Sends almost every input's change event to Cnf_Changed, so any edit sets mf. The two
        ' links, C0's DVBFChk request and C8's shell change are routed to their own handlers.
        With C0
            AddHandler .ABootCBx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .MBCBx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .AutoCBx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .bTbx.TextChanged, AddressOf Cnf_Changed
            ' Jumps the tree to a fixed child node (see ETCLnk_Click).
            AddHandler .ETCLnk.Click, AddressOf ETCLnk_Click
            AddHandler .BFACbx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .DVLnk.LinkClicked, AddressOf DVLnk_LinkClicked
            AddHandler .BFLnk.LinkClicked, AddressOf BFLnk_LinkClicked
            AddHandler .dbgCbx.CheckedChanged, AddressOf Cnf_Changed
            ' Lets C0 ask this control to recompute which update links are visible.
            AddHandler .DVBFChk, AddressOf DVBFChk
        End With
        With C1
            AddHandler .DDCBx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .EFCCBx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .RAutoCBx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .RMinTBx.TextChanged, AddressOf Cnf_Changed
            AddHandler .FLCbx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .BfTbx.TextChanged, AddressOf Cnf_Changed
            AddHandler .EmpTbx.TextChanged, AddressOf Cnf_Changed
            AddHandler .SKCTbx.TextChanged, AddressOf Cnf_Changed
        End With
        ' C2 gets no handlers. Its edits are tracked through C2.Mdf and the list items' Mdf, which
        ' the Mdf property reads.
        With C2
        End With
        With C3
            AddHandler .AEXTbx.TextChanged, AddressOf Cnf_Changed
            AddHandler .AFCTbx.TextChanged, AddressOf Cnf_Changed
            AddHandler .ALPTbx.TextChanged, AddressOf Cnf_Changed
            AddHandler .AHCbx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .RbtnWqry.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .RbtnWlog.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .RbtnWbup.CheckedChanged, AddressOf Cnf_Changed
        End With
        With C4
            AddHandler .BaloonCBx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .BlonWCbx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .BlonWCCbx.CheckedChanged, AddressOf Cnf_Changed
            ' Aicn and Micn raise their own change event rather than a standard control event.
            AddHandler .Aicn.Chenged, AddressOf Cnf_Changed
            AddHandler .Micn.Chenged, AddressOf Cnf_Changed
            AddHandler .icn7Rbtn.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .ErrCBx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .IcnMVCBx.CheckedChanged, AddressOf Cnf_Changed
        End With
        With C5
            AddHandler .BCBx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .BLCBx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .BMofCBx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .BQryCBx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .BRCBx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .BSCBx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .BZCBx.CheckedChanged, AddressOf Cnf_Changed
            AddHandler .MofCBx.CheckedChanged, AddressOf Cnf_Changed
        End With
        With C6
            ' C6 and C7 each expose one combined change event instead of one event per input.
            AddHandler .CChnged, AddressOf Cnf_Changed
        End With
        With C7
            AddHandler .CChnged, AddressOf Cnf_Changed
        End With
        With C8
            ' Only C8's shell-extension change is forwarded outward, through OnShChnged.
            AddHandler .shChng, AddressOf OnShChnged
        End With
    End Sub
    ''' <summary>
    ''' Backing field for lic. When True, Mdf always returns False.
    ''' </summary>
    Private _lic As Boolean
    Public Property lic As Boolean
        Get
            Return _lic
        End Get
        Set(value As Boolean)
            _lic = value
        End Set
    End Property
    ''' <summary>
    ''' ライセンス件変更用コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(li As Boolean)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        If Me.Font.Name <> bt_fnt Then Me.Font = New Font(bt_fnt, Me.Font.Size)
        ' License mode builds only C8 and a single tree node. CLoad, CCheck, CSave, DVBFChk and
        ' Hndlr all dereference C0–C7, which stay Nothing here, so they cannot be used on an
        ' instance built this way.
        C8 = New Cnf8_shky(li)
        lic = li
        ' Replaces the designer's tree with one node named "ky". Actv maps that name to C8 and to
        ' the license description text.
        TV.Nodes.Clear()
        TV.Nodes.Add("ky", "ライセンス")
        Me.Dock = DockStyle.Fill
        SplitContainer1.Panel2.Controls.Add(C8)
        C8.Dock = DockStyle.Fill
        C8.Show()
        TV.SelectedNode = TV.Nodes.Item(0)

        ' Hndlr is not called in this mode, so C8's shell change event is the only one wired.
        AddHandler C8.shChng, AddressOf OnShChnged
    End Sub
    ''' <summary>
    ''' 主従設定をロードします
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ShrLoad()
        ' Only clears the change flag. No values are read.
        mf = False
    End Sub
    ''' <summary>
    ''' 現行設定値をロードします
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub CLoad()
        ' DSync starts False on every load, so only a link update made after this load can set it.
        DSync = False

        ' sc and S are used side by side and refer to the same object. sc is released once the
        ' S-based values are copied.
        Dim sc As SaokCnf = S
        With C0
            .Btp = S.Btp
            .bTbx.Text = sc.Btp.Pas
            .BFACbx.Checked = sc.Btp.BFAuth
            ' Runs after Btp, the path text and the auth box are filled. CCheck calls the same
            ' method and stops validation when it returns False.
            .fLnk_Sync()
            .AutoCBx.Checked = sc.auto
            .MBCBx.Checked = sc.MB
        End With
        With C1
            .EFCCBx.Checked = sc.EFCopy
            .BfTbx.Text = sc.Tmp.Pas
            ' Stored as text. CCheck later requires it to parse as a number from 0 to 99.
            .EmpTbx.Text = CStr(sc.Btp.Emp)
            ' An empty temp folder falls back to the system temporary directory, so CCheck's empty
            ' check passes after a fresh load.
            If IsNull(C1.BfTbx.Text) Then
                C1.BfTbx.Text = My.Computer.FileSystem.SpecialDirectories.Temp
            End If
        End With
        sc = Nothing
        ' DVBFChk compares S.Btp.Pas with bTbx.Text and walks S.ALst, so it must run after the
        ' path text and the list are loaded.
        C2.LoadLst()
        DVBFChk()

        Dim acf As AppCnf = Ac
        With C0
            .ABootCBx.Checked = acf.ABoot
            .dbgCbx.Checked = acf.DbgMode
        End With
        With C1
            .DDCBx.Checked = acf.Ddc
            .RAutoCBx.Checked = acf.RAuto
            .RMinTBx.Text = CStr(acf.RMin)
            .FLCbx.Checked = acf.Full
            .SKCTbx.Text = acf.SKC
        End With
        With C3
            .AHCbx.Checked = acf.AH
            .AEXTbx.Text = acf.Aex
            .AFCTbx.Text = acf.AFC
            .ALPTbx.Text = acf.ALP
            .EndMode = acf.EndMode
        End With
        With C4
            .icn7Rbtn.Checked = acf.Icn7
            ' Only icn7Rbtn's state is stored, so its partner radio button is set to the opposite
            ' value explicitly.
            .oldRBtn.Checked = Not .icn7Rbtn.Checked
            .IcnMVCBx.Checked = acf.IcnMV
            .Micn.Mode = acf.IcnM
            .Micn.Inval = acf.IcnIvlM
            .Aicn.Mode = acf.IcnA
            .Aicn.Inval = acf.IcnIvlA
            .BaloonCBx.Checked = acf.Bloon
            .BlonWCbx.Checked = acf.BlonW
            .BlonWCCbx.Checked = acf.BlonWC
            .ErrCBx.Checked = acf.ErrB
        End With
        With C5
            .BCBx.Checked = acf.BM
            .BSCBx.Checked = acf.Bsm
            .BZCBx.Checked = acf.Bzm
            .BLCBx.Checked = acf.Blm
            .BRCBx.Checked = acf.Brm
            .MofCBx.Checked = acf.Mof
            .BMofCBx.Checked = acf.BMof
            .BQryCBx.Checked = acf.BQry
        End With
        With C6
            .DCM = acf.Dcm
        End With
        With C7
            .BlogCbx.Checked = acf.BLog
            .BlogDayTbx.Text = CStr(acf.BLogDay)
            .BlogFnCbx.Checked = acf.BLogFN
            .BlogSnCbx.Checked = acf.BLogSN
            .ElogDay = acf.ELogDay
            .ElogSndCbx.Checked = acf.ELogSnd
            .WTErCbx.Checked = acf.WTEr
        End With
        acf = Nothing
        ' The Checked and Text assignments above fire the wired change events and set mf. Clearing
        ' it here keeps a plain load from counting as a user edit.
        mf = False
    End Sub
    ''' <summary>
    ''' DB更新の確認
    ''' </summary>
    ''' <returns>本コントロール内で失敗した場合はFalse</returns>
    ''' <remarks></remarks>
    Public Function DBCheck() As Boolean
        ' Returns True only when an update link is visible and the user answers No to continuing.
        ' Every other path returns False, including a typed path that differs from the saved one
        ' (compared case-insensitively) and an edited C2 list. In those two cases no prompt is
        ' shown.
        If S IsNot Nothing AndAlso C0.bTbx.Text <> S.Btp.Pas Then Return False
        If C2.Mdf Then Return False
        DVBFChk()
        If C0.DVLnk.Visible Then
            If Not MbxWyn(ttl_dvc, msg_dvc) Then Return True
        End If
        If C0.BFLnk.Visible Then
            If Not MbxWyn(ttl_bf, msg_bf) Then Return True
        End If
        Return False
    End Function
    Private Const ttl_dvc As String = "デバイス更新の確認"
    Private Const msg_dvc As String = "「デバイス更新」が発生していますが実行されていません。このまま処理を続行しますか？"
    Private Const ttl_bf As String = "認証更新の確認"
    Private Const msg_bf As String = "「認証更新」が発生していますが実行されていません。このまま処理を続行しますか？"
    ''' <summary>
    ''' 現行設定コントロールの入力制限等をチェックします
    ''' </summary>
    ''' <returns>入力に問題がある場合はFalse</returns>
    ''' <remarks></remarks>
    Friend Function CCheck() As Boolean
        ' Each check group first selects its tree node. The failing page is then on screen when a
        ' message box opens or SelectAll highlights a field. The first failure returns False.
        TV_select("Base")
        ' While sLnk is enabled, a False result from fLnk_Sync stops validation here.
        If C0.sLnk.Enabled Then
            If Not C0.fLnk_Sync() Then Return False
        End If
        If IsNull(C0.bTbx.Text) Then
            MbxErr(ttl_svlnn, msg_svlnn)
            Return False
        End If
        ' The target must be a folder. A path that names an existing file is refused.
        If LSIO.Fexst(C0.bTbx.Text) Then
            MbxErr(ttl_svek, msg_svek)
            Return False
        End If

        ' A new or first-time target is checked through C0.Btp. A mapped network drive (root
        ' without a leading "\\") needs confirmation, Removable and Fixed pass, and every other
        ' drive type (CDRom, Ram, Unknown, NoRootDirectory) is refused.
        If IsNull(S.Btp.Pas) OrElse Not Match(S.Btp.Pas, C0.bTbx.Text) Then
            With C0.Btp
                Select Case .DType
                    Case IO.DriveType.Network
                        If Not .Root.StartsWith("\\") Then
                            If Not MbxWyn(ttl_rtdvn, msg_rtdvn) Then Return False
                        End If
                    Case IO.DriveType.Removable, IO.DriveType.Fixed
                    Case Else
                        MbxErr(ttl_sNsp, msg_snsp)
                        Return False
                End Select
                ' A file system of fail or unknown is refused. Any other FsysType value passes.
                Select Case .Fsys
                    Case FsysType.fail
                        MbxErr(ttl_sFf, msg_sff)
                        Return False
                    Case FsysType.unknown
                        MbxErr(ttl_sFnot, msg_sFno)
                        Return False
                End Select
            End With
        Else
            ' For an unchanged target, ACTV 1 brings up the message that the root cannot be used
            ' now, prefixed with that root. The user may still continue.
            If S.Btp.ACTV = 1 Then
                If Not MbxWyn(ttl_sCf, S.Btp.Root & msg_sCf) Then Return False
            End If
        End If
        ' With auth checked and ACTV 0, a status of UnMach_Usr for the chosen path is refused
        ' outright.
        If C0.BFACbx.Checked AndAlso C0.Btp.ACTV = 0 AndAlso BF(C0.Btp.Pas) = BFStat.UnMach_Usr Then
            MbxErr(ttl_bfuf, msg_bfuf)
            Return False
        End If

        TV_select("Bup")
        ' The retry minutes must be numeric and within 1–300. If auto retry is off, a bad value is
        ' replaced with re_cmin instead of blocking. For example, "0" becomes "5". CInt rounds, so
        ' "1.5" passes as 2.
        If Not IsNumeric(C1.RMinTBx.Text) OrElse CInt(C1.RMinTBx.Text) < 1 OrElse CInt(C1.RMinTBx.Text) > 300 Then
            If C1.RAutoCBx.Checked Then
                MbxErr(ttl_RmF, msg_RmF)
                Return False
            Else
                C1.RMinTBx.Text = re_cmin
            End If
        End If
        ' Temp folder checks, in order: not empty, not an existing file, not on the same root as
        ' the target, accepted by C2.Schk, and finally an existing directory.
        If IsNull(C1.BfTbx.Text) Then
            MbxErr(ttl_bfl, msg_bfl)
            Return False
        End If
        If LSIO.Fexst(C1.BfTbx.Text) Then
            MbxErr(ttl_bfk, msg_bfk)
            Return False
        End If
        ' Compares the result of rt on the temp path with the target root, so the temp folder
        ' cannot sit on the target's drive.
        If Match(rt(C1.BfTbx.Text), C0.Btp.Root) Then
            MbxErr(ttl_bfksvd, msg_bfksvd)
            Return False
        End If
        If Not C2.Schk(C1.BfTbx.Text, "一時退避する場所") Then Return False
        If Not LSIO.Dexst(C1.BfTbx.Text) Then
            MbxErr(ttl_bftnn, msg_bftnn)
            Return False
        End If
        If Not IsNumeric(C1.EmpTbx.Text) Then
            MbxErr(ttl_emp, msg_emp)
            Return False
        End If
        ' Inclusive range 0–99. "100" or "-1" is refused, "0" is accepted.
        Dim e As Integer = CInt(C1.EmpTbx.Text)
        If e < 0 OrElse e > 99 Then
            MbxErr(ttl_emp, msg_emp)
            Return False
        End If
        ' The Text property is passed ByRef, so VB writes the value back after the call. A
        ' trailing "|" that exLstxhk trims is therefore removed from the box itself.
        If Not exLstxhk(C1.SKCTbx.Text) Then
            C1.SKCTbx.SelectAll()
            Return False
        End If

        TV_select("SFCnf")
        ' For a changed target that is not a fixed disk, FixHDD is cleared before C2.Chk runs.
        ' TV_select("SFCnf") has just reset FixHDD from the same path through Actv.
        If S.Btp.Pas <> C0.bTbx.Text AndAlso Not LSIO.IsFixHDD(C0.bTbx.Text) Then
            C2.FixHDD = False
        End If
        If Not C2.Chk(C0.bTbx.Text) Then Return False

        TV_select("AB")
        ' The three AB pattern lists each get the same "match everything" check. The failing box
        ' is highlighted.
        If Not exLstxhk(C3.AEXTbx.Text) Then
            C3.AEXTbx.SelectAll()
            Return False
        End If
        If Not exLstxhk(C3.AFCTbx.Text) Then
            C3.AFCTbx.SelectAll()
            Return False
        End If
        If Not exLstxhk(C3.ALPTbx.Text) Then
            C3.ALPTbx.SelectAll()
            Return False
        End If

        TV_select("Ntfy")
        If Not C4.Micn.CHK Then Return False
        If Not C4.Aicn.CHK Then Return False

        TV_select("Log")
        ' Only numeric form is checked here. CSave converts the value with CInt.
        If Not IsNumeric(C7.BlogDayTbx.Text) Then
            MbxErr(ttl_Lfd, msg_Lfd)
            Return False
        End If
        ' Runs only after an edit. ABoot on with Auto off, or ABoot off with Auto on, each ask for
        ' confirmation. Both on or both off pass without a prompt.
        TV_select("Base")
        If mf Then
            If C0.ABootCBx.Checked Then
                If Not C0.AutoCBx.Checked Then
                    If Not MbxWyn(ttl_astnai, msg_astnai) Then Return False
                End If
            Else
                If C0.AutoCBx.Checked Then
                    If Not MbxWyn(ttl_asntai, msg_asntai) Then Return False
                End If
            End If
        End If
        Return True
    End Function
    Private Const ttl_svlnn As String = "保存先　未指定"
    Private Const msg_svlnn As String = "保存先が指定されていません。ご確認ください。"
    Private Const ttl_svek As String = "保存先　不整合"
    Private Const msg_svek As String = "保存先にファイルを指定することはできません。"
    Private Const ttl_rtdvn As String = "ネットワークドライブ指定を検知しました。"
    Private Const msg_rtdvn As String = "ネットワークドライブ（ネットワーク上の保存先にドライブレターを割り当てた状態）を検知しました。" & vbCrLf & _
            "使用環境によってはドライブ情報などが正常に判断出来ずバックアップに失敗します。" & vbCrLf & _
            "このまま登録を続行しますか？" & vbCrLf & _
            "問題がある場合は、[いいえ]を選択し「\\コンピュータ名\～」で始まるパスに変更してください。"
    Private Const ttl_sNsp As String = "保存先がサポートされていません"
    Private Const msg_snsp As String = "指定された保存先は、BackTrunkでサポートされていません。別の保存先を検討してください。"
    Private Const ttl_sFf As String = "保存先情報　取得失敗"
    Private Const msg_sff As String = "保存先のファイルシステム取得に失敗しました。別の保存先を検討してください。"
    Private Const ttl_sFnot As String = "保存先情報　不明"
    Private Const msg_sFno As String = "保存先のファイルシステムが未確認のタイプです。別の保存先を検討してください。"
    Private Const ttl_sCf As String = "保存先　情報取得失敗"
    Private Const msg_sCf As String = "は現在利用できません。確認できませんがそのまま続行しますか？"
    Private Const ttl_bfuf As String = "保存先　別の利用者の場所"
    Private Const msg_bfuf As String = "指定された保存先は他ユーザーが利用していた可能性があります。別の保存先を指定するか、指定した保存先にある「BackTrunkFriend.ky」ファイルを削除してください。"
    Private Const ttl_RmF As String = "自動再処理　範囲外"
    Private Const msg_RmF As String = "自動再処理の時間は、分単位（１～300の間）で入力してください。"
    ''' <summary>
    ''' Value written into the retry minutes box when it is out of range and auto retry is off.
    ''' </summary>
    Private Const re_cmin As String = "5"
    Private Const ttl_bfl As String = "一時保存先　未指定"
    Private Const msg_bfl As String = "一時保存先が指定されていません。確認してください。"
    Private Const ttl_bfk As String = "一時保存先　不整合"
    Private Const msg_bfk As String = "一時保存先にファイルを指定することはできません。"
    Private Const ttl_bfksvd As String = "一時保存先　不整合"
    Private Const msg_bfksvd As String = "一時保存先に保存先と同じドライブを指定することはできません。"
    Private Const ttl_bftnn As String = "一時保存先　未接続"
    Private Const msg_bftnn As String = "一時保存先が存在しません。確認してください。"
    Private Const ttl_emp As String = "空容量警告　範囲外"
    Private Const msg_emp As String = "空容量警告をパーセントで指定してください。"
    Private Const ttl_Lfd As String = "ログファイル保存日数　範囲外"
    Private Const msg_Lfd As String = "ログファイル保存日数は、日単位で入力してください。"
    Private Const ttl_astnai As String = "自動バックアップを推奨します"
    Private Const msg_astnai As String = "コンピュータの起動時にBackTrunkは開始されますが、自動バックアップは有効になっていません。よろしいですか？"
    Private Const ttl_asntai As String = "自動起動を推奨します"
    Private Const msg_asntai As String = "コンピュータの起動時にBackTrunkが開始されない設定になっています。" & vbCrLf & _
            "このため自動バックアップは開始されません。（BackTrunk起動中は実行します）よろしいですか？"
    ''' <summary>
    ''' 除外リスト入力値をチェックする
    ''' </summary>
    ''' <param name="slst">除外リスト入力値</param>
    ''' <returns>問題がある場合はFalse</returns>
    ''' <remarks></remarks>
    Private Shared Function exLstxhk(ByRef slst As String) As Boolean
        ' Trims one trailing "|", splits on "|" with no limit, and rejects any element that equals
        ' "*.*" or "*". Example: "*.tmp|*|" becomes "*.tmp|*", then ["*.tmp","*"], which is
        ' refused. "a||" becomes "a|", then ["a",""], which passes, and so does an empty string.
        ' Elements are not trimmed, so " *" passes.
        If slst.EndsWith("|") Then
            slst = slst.Substring(0, slst.Length - 1)
        End If
        Dim lst As List(Of String)
        ' Any exception from the split is shown with its message, and the list counts as invalid.
        Try
            lst = New List(Of String)(Split(slst, "|", -1, CompareMethod.Text))
        Catch ex As Exception
            MbxErr(ttl_xho, msg_xho & vbCrLf & ex.Message)
            Return False
        End Try
        For Each itm As String In lst
            If itm = "*.*" OrElse itm = "*" Then
                MbxErr(ttl_xhe, msg_xhe)
                Return False
            End If
        Next
        Return True
    End Function
    Private Const ttl_xho As String = "例外リストの変換に失敗"
    Private Const msg_xho As String = "リスト文字列の変換に失敗しました。エラー内容を確認の上修正願います。"

    Private Const ttl_xhe As String = "登録内容を修正してください。"
    Private Const msg_xhe As String = "「*.*」「*」はすべてを排除してしまう為、登録出来ません。"

    ''' <summary>
    ''' 入力内容を保存します
    ''' </summary>
    ''' <returns>保存失敗時False</returns>
    ''' <remarks></remarks>
    Friend Function CSave() As Boolean
        ' Relies on CCheck having passed first, because the CInt conversions assume numeric text.
        ' S is changed and saved before Ac. An early False leaves Ac untouched and mf still set.
        With S
            ' On a changed target whose file system did not fail, the old path's marker is removed
            ' and its result ignored. A marker is created on the new path if auth is checked, and
            ' if that fails the method returns before S changes. Otherwise the target is replaced,
            ' LUDate is cleared and smf is set. A failed file system skips the target change.
            If Not .Btp.Match(C0.Btp.Pas) Then
                If C0.Btp.Fsys <> FsysType.fail Then
                    BF.RmvFriend(.Btp.Pas)
                    If C0.BFACbx.Checked Then
                        If Not BF.SetFriendc(C0.Btp.Pas) Then Return False
                    End If
                    .Btp = C0.Btp
                    .Btp.BFAuth = C0.BFACbx.Checked
                    .LUDate = Nothing
                    smf = True
                End If
            Else

                ' For the same target, only a change to the auth box acts. On to off removes the
                ' marker, off to on creates it. A failure warns and returns before BFAuth is
                ' updated, so the stored flag still matches the disk.
                If C0.BFACbx.Checked <> .Btp.BFAuth Then
                    If .Btp.BFAuth Then
                        If Not BF.RmvFriend(.Btp.Pas) Then
                            MbxWar("Friend.ky 削除に失敗", "不要になったBackTrunkFriend.ky を削除しようとしましたが失敗しました。" & vbCrLf & _
                                   Cmb(.Btp.Pas, "BacktrunkFriend.ky") & " を手動で削除してください。")
                            Return False
                        End If
                    Else
                        If Not BF.SetFriendc(.Btp.Pas) Then
                            MbxWar("Friend.ky 作成に失敗", "新たにBackTrunkFriend.ky を作成しようとしましたが失敗しました。" & vbCrLf & _
                                   Cmb(.Btp.Pas, "BacktrunkFriend.ky") & " が存在する場合は削除してください。")
                            Return False
                        End If
                    End If
                    .Btp.BFAuth = C0.BFACbx.Checked
                End If
            End If
            ' Each value is copied only when it differs. The same pattern repeats for the rest of
            ' S and Ac.
            If C0.AutoCBx.Checked <> .auto Then
                .auto = C0.AutoCBx.Checked
            End If
            If C0.MBCBx.Checked <> .MB Then
                .MB = C0.MBCBx.Checked
            End If
            If C1.EFCCBx.Checked <> .EFCopy Then
                .EFCopy = C1.EFCCBx.Checked
            End If
            If C1.BfTbx.Text <> .Tmp.Pas Then
                .Tmp.Pas = C1.BfTbx.Text
            End If
            If CInt(C1.EmpTbx.Text) <> .Btp.Emp Then
                .Btp.Emp = CInt(C1.EmpTbx.Text)
            End If
            ' Requires at least one list item. Item 0's DE, SK and SKTrsh go to S.DDE, DSKc and
            ' DSKtr, but only if that item was modified.
            With DirectCast(C2.LV.Items(0), LVitm)
                If .Mdf Then
                    If S.DDE <> .sf.DE Then S.DDE = .sf.DE
                    If S.DSKc <> .sf.SK Then S.DSKc = .sf.SK
                    If S.DSKtr <> .sf.SKTrsh Then S.DSKtr = .sf.SKTrsh
                End If
            End With
            ' ArRm lists the paths already saved, and ar starts with the saved IDs. Each list item
            ' from index 1 is synced, and its ID is struck from ar. IDs left in ar are entries no
            ' longer listed: their markers are removed and they are deleted. Example: saved IDs
            ' {1,2,3}, items sync to 1 and 3, so ID 2 loses its marker and ALstDel([2]) runs.
            If C2.Mdf Then
                Dim ArRm As New List(Of String)
                For Each sf In .ALst
                    ArRm.Add(sf.Btp.Pas)
                Next
                Dim ar As List(Of Integer) = .ALstID
                With C2
                    For i = 1 To .LV.Items.Count - 1
                        With DirectCast(.LV.Items(i), LVitm)
                            .TChngMV()
                            ' List.IndexOf uses ordinal string equality, which ignores Option
                            ' Compare Text. Paths not found among the saved ones receive a fixed
                            ' early LUDate.
                            If Not ArRm.IndexOf(.sf.Btp.Pas) >= 0 Then
                                .sf.LUDate = #1/1/1900#
                            End If

                            ' Each item's marker is brought in line with its BFAuth. Any failure
                            ' aborts with False before S.SV, so nothing is saved.
                            If .sf.Btp.BFAuth Then
                                If Not BF.SetFriendc(.sf.Btp.Pas) Then Return False
                            Else
                                If Not BF.RmvFriend(.sf.Btp.Pas) Then Return False
                            End If
                            ' Remove deletes the first matching ID and does nothing when the ID is
                            ' absent.
                            ar.Remove(S.ALstSync(.sfSV))
                        End With
                    Next
                    ' For each leftover ID, every matching saved entry has its marker removed
                    ' before ALstDel drops them.
                    For Each ar_n In ar
                        For Each sf As SFinfo In S.ALst
                            If sf.ID = ar_n Then
                                If Not BF.RmvFriend(sf.Btp.Pas) Then Return False
                            End If
                        Next
                    Next
                    S.ALstDel(ar)
                    smf = True
                End With
            End If
            ' A failed save returns False before any Ac value is written.
            If Not S.SV() Then Return False
        End With
        With Ac
            If C0.ABootCBx.Checked <> .ABoot Then
                .ABoot = C0.ABootCBx.Checked
                ' The auto-start setting is applied only when its value changes, not on every
                ' save.
                AStrtSet(C0.ABootCBx.Checked)
            End If
            If C0.dbgCbx.Checked <> .DbgMode Then
                .DbgMode = C0.dbgCbx.Checked
            End If
            If C1.DDCBx.Checked <> .Ddc Then
                .Ddc = C1.DDCBx.Checked
            End If
            If C1.RAutoCBx.Checked <> .RAuto Then
                .RAuto = C1.RAutoCBx.Checked
            End If
            ' Compared as text, so "05" against 5 counts as a change, yet it converts back to the
            ' same 5.
            If C1.RMinTBx.Text <> CStr(.RMin) Then
                .RMin = CInt(C1.RMinTBx.Text)
            End If
            If C1.FLCbx.Checked <> .Full Then
                .Full = C1.FLCbx.Checked
            End If
            If C1.SKCTbx.Text <> .SKC Then
                .SKC = C1.SKCTbx.Text
            End If
            If C3.AHCbx.Checked <> .AH Then
                .AH = C3.AHCbx.Checked
            End If
            If C3.AEXTbx.Text <> .Aex Then
                .Aex = C3.AEXTbx.Text
            End If
            If C3.AFCTbx.Text <> .AFC Then
                .AFC = C3.AFCTbx.Text
            End If
            If C3.ALPTbx.Text <> .ALP Then
                .ALP = C3.ALPTbx.Text
            End If
            If C3.EndMode <> .EndMode Then
                .EndMode = C3.EndMode
            End If
            If C4.icn7Rbtn.Checked <> .Icn7 Then
                .Icn7 = C4.icn7Rbtn.Checked
            End If
            If C4.IcnMVCBx.Checked <> .IcnMV Then
                .IcnMV = C4.IcnMVCBx.Checked
            End If
            If C4.Micn.Mode <> .IcnM Then
                .IcnM = C4.Micn.Mode
            End If
            If C4.Micn.Inval <> .IcnIvlM Then
                .IcnIvlM = C4.Micn.Inval
            End If
            ' Micn and Aicn are saved on every call, whether or not their Mode or Inval changed.
            C4.Micn.SV()
            If C4.Aicn.Mode <> .IcnA Then
                .IcnA = C4.Aicn.Mode
            End If
            If C4.Aicn.Inval <> .IcnIvlA Then
                .IcnIvlA = C4.Aicn.Inval
            End If
            C4.Aicn.SV()
            If C4.BaloonCBx.Checked <> .Bloon Then
                .Bloon = C4.BaloonCBx.Checked
            End If
            If C4.BlonWCbx.Checked <> .BlonW Then
                .BlonW = C4.BlonWCbx.Checked
            End If
            If C4.BlonWCCbx.Checked <> .BlonWC Then
                .BlonWC = C4.BlonWCCbx.Checked
            End If
            If C4.ErrCBx.Checked <> .ErrB Then
                .ErrB = C4.ErrCBx.Checked
            End If
            If C5.BCBx.Checked <> .BM Then
                .BM = C5.BCBx.Checked
            End If
            If C5.BSCBx.Checked <> .Bsm Then
                .Bsm = C5.BSCBx.Checked
            End If
            If C5.BZCBx.Checked <> .Bzm Then
                .Bzm = C5.BZCBx.Checked
            End If
            If C5.BLCBx.Checked <> .Blm Then
                .Blm = C5.BLCBx.Checked
            End If
            If C5.BRCBx.Checked <> .Brm Then
                .Brm = C5.BRCBx.Checked
            End If
            If C5.MofCBx.Checked <> .Mof Then
                .Mof = C5.MofCBx.Checked
            End If
            If C5.BMofCBx.Checked <> .BMof Then
                .BMof = C5.BMofCBx.Checked
            End If
            If C5.BQryCBx.Checked <> .BQry Then
                .BQry = C5.BQryCBx.Checked
            End If
            If C6.DCM <> .Dcm Then
                .Dcm = C6.DCM
            End If
            If C7.BlogCbx.Checked <> .BLog Then
                .BLog = C7.BlogCbx.Checked
            End If
            If C7.BlogDayTbx.Text <> CStr(.BLogDay) Then
                .BLogDay = CInt(C7.BlogDayTbx.Text)
            End If
            If C7.BlogFnCbx.Checked <> .BLogFN Then
                .BLogFN = C7.BlogFnCbx.Checked
            End If
            If C7.BlogSnCbx.Checked <> .BLogSN Then
                .BLogSN = C7.BlogSnCbx.Checked
            End If
            If C7.ElogDay <> .ELogDay Then
                .ELogDay = C7.ElogDay
            End If
            If C7.ElogSndCbx.Checked <> .ELogSnd Then
                .ELogSnd = C7.ElogSndCbx.Checked
            End If
            If C7.WTErCbx.Checked <> .WTEr Then
                .WTEr = C7.WTErCbx.Checked
            End If
        End With
        ' mf is cleared only after both S and Ac have been written.
        AcnfSV()
        mf = False
        Return True
    End Function
    ''' <summary>
    ''' デバイス・認証情報を確認
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DVBFChk()
        ' Both links are hidden first, then shown again as needed. The saved target is checked
        ' only when its path is non-empty and matches the typed path. ACTV 0 looks up the auth
        ' status, ACTV 1 shows nothing, and any other ACTV shows the device link.
        With C0
            .DVLnk.Hide()
            .BFLnk.Hide()
            If Not IsNull(S.Btp.Pas) AndAlso Match(S.Btp.Pas, .bTbx.Text) Then
                Select Case S.Btp.ACTV
                    Case 0
                        Select Case BF(S.Btp.Pas)
                            Case BFStat.Actv
                            Case BFStat.UnMach_Usr
                                .BFLnk.Text = "ユーザー不一致(認証不可)"
                                .BFLnk.Show()
                            ' A status other than Actv or UnMach_Usr shows the auth-update link
                            ' only while the auth box is checked.
                            Case Else
                                If .BFACbx.Checked Then
                                    .BFLnk.Text = "認証更新"
                                    .BFLnk.Show()
                                End If
                        End Select
                    Case 1
                    Case Else
                        .DVLnk.Text = "デバイス更新"
                        .DVLnk.Show()
                End Select
            End If
            ' Saved entries use the "(保存対象)" texts only when the link is not yet visible, so the
            ' target's own text takes priority. UnMach_Usr still overwrites the text in every
            ' case.
            For Each sf In S.ALst
                Select Case sf.Btp.ACTV
                    Case 0
                        Select Case BF(sf.Btp.Pas)
                            Case BFStat.Actv
                            Case BFStat.UnMach_Usr
                                .BFLnk.Text = "ユーザー不一致(認証不可)"
                                .BFLnk.Show()
                            Case Else
                                If sf.Btp.BFAuth Then
                                    If Not .BFLnk.Visible Then
                                        .BFLnk.Text = "認証更新(保存対象)"
                                        .BFLnk.Show()
                                    End If
                                End If
                        End Select
                    Case 1
                    Case Else
                        If Not .DVLnk.Visible Then
                            .DVLnk.Text = "デバイス更新(保存対象)"
                            .DVLnk.Show()
                        End If
                End Select
            Next
            ' With both links showing, only the device link stays, because device update comes
            ' first. DVLnk_LinkClicked then tells the user to continue with the auth update.
            If .BFLnk.Visible AndAlso .DVLnk.Visible Then
                .BFLnk.Hide()
            End If
        End With
    End Sub
    ''' <summary>
    ''' デバイス更新リンクをクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DVLnk_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' The target goes first. ACTV 0 needs nothing. ACTV 1 reports an error and exits, skipping
        ' every saved entry. Any other ACTV runs Ksn, saves S and sets DSync.
        Select Case S.Btp.ACTV
            Case 0
            Case 1
                MbxErr(ttl_SNC, "保存先" & msg_SNC)
                Exit Sub
            Case Else
                S.Btp.Ksn()
                S.SV()
                MbxInfo(ttl_SNS, "保存先" & msg_SNS)
                DSync = True
        End Select
        ' For saved entries, ACTV 1 reports an error but the loop continues. S is saved after each
        ' successful Ksn, so earlier successes persist even if a later entry fails.
        For i = 0 To S.ALst.Count - 1
            Dim sf As SFinfo = S.ALst(i)
            Select Case sf.Btp.ACTV
                Case 0
                    Continue For
                Case 1
                    MbxErr(ttl_SNC, sf.Btp.Pas & " " & msg_SNC)
                    Continue For
                Case Else
                    sf.Btp.Ksn()
                    S.SV()
                    MbxInfo(ttl_SNS, sf.Btp.Pas & " " & msg_SNS)
                    DSync = True
            End Select
        Next
        ' Links are recomputed after the updates. A still-visible auth link means another step is
        ' needed, so DSync is reset.
        DVBFChk()
        If C0.BFLnk.Visible Then
            MbxWar(ttl_dsu, msg_dsu)
            DSync = False
        End If
    End Sub
    Private Const ttl_SNC As String = "デバイス更新　失敗"
    Private Const msg_SNC As String = "に接続できません。状態を確認して再処理してください。"
    Private Const ttl_SNS As String = "デバイス更新　成功"
    Private Const msg_SNS As String = "のドライブ情報を更新しました。"

    Private Const ttl_dsu As String = "次は認証更新です"
    Private Const msg_dsu As String = "引き続き「認証更新」を実施してください。"

    ''' <summary>
    ''' 認証更新リンクをクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BFLnk_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' Same order as the device handler: target first, then saved entries. Here a target with
        ' ACTV 1 or a device update still pending reports an error and moves on to the entries,
        ' while UnMach_Usr or a failed SetFriend exits the whole handler and skips the final
        ' DVBFChk.
        Dim strt As String
        Select Case S.Btp.ACTV
            Case 0
                Select Case BF(S.Btp.Pas)
                    Case BFStat.UnMach_Root
                        If S.Btp.BFAuth Then
                            ' The old contents are read before SetFriend replaces them. The
                            ' success message shows them as the old root when non-empty.
                            strt = BTFrend.ReadFriend(S.Btp.Pas)
                            If Not BF.SetFriend(S.Btp.Pas) Then
                                MbxWar(ttl_bcf, msg_bcf & vbCrLf & Cmb(S.Btp.Pas, FrdKyNm) & msg_bcf2)
                                Exit Sub
                            End If
                            If strt = "" Then
                                MbxInfo(ttl_bcs, msg_bcs)
                            Else
                                MbxInfo(ttl_bcs, msg_bcsP & strt & "）")
                            End If
                            DSync = True
                        End If
                    ' With no marker present and auth on, one is created. With auth off, nothing
                    ' happens.
                    Case BFStat.Non
                        If S.Btp.BFAuth Then
                            If Not BF.SetFriend(S.Btp.Pas) Then
                                MbxWar(ttl_bcf, msg_bcf & vbCrLf & Cmb(S.Btp.Pas, FrdKyNm) & msg_bcf2)
                                Exit Sub
                            End If
                            MbxInfo(ttl_bcs, msg_bcs)
                            DSync = True
                        End If
                    ' A marker belonging to another user is never overwritten. The message text
                    ' depends on whether auth is on.
                    Case BFStat.UnMach_Usr
                        If S.Btp.BFAuth Then
                            MbxErr(ttl_bcf, Cmb(S.Btp.Pas, FrdKyNm) & msg_bfawnU)
                        Else
                            MbxErr(ttl_bcf, Cmb(S.Btp.Pas, FrdKyNm) & msg_bfawnU2)
                        End If
                        Exit Sub
                End Select
            Case 1
                MbxErr(ttl_bcf, "保存先" & msg_bcf3)
            Case Else
                MbxErr(ttl_bcf, msg_bcf4)
        End Select
        ' Entries follow the target's pattern, with each path added to its message. The first
        ' UnMach_Usr or failed SetFriend stops the loop, leaving later entries untouched.
        For i = 0 To S.ALst.Count - 1
            Dim sf As SFinfo = S.ALst(i)
            Select Case sf.Btp.ACTV
                Case 0
                    Select Case BF(sf.Btp.Pas)
                        Case BFStat.UnMach_Root
                            If sf.Btp.BFAuth Then
                                strt = BTFrend.ReadFriend(sf.Btp.Pas)
                                If Not BF.SetFriend(sf.Btp.Pas) Then
                                    MbxWar(ttl_bcf, msg_bcf & vbCrLf & Cmb(sf.Btp.Pas, FrdKyNm) & msg_bcf2)
                                    Exit Sub
                                End If
                                If strt = "" Then
                                    MbxInfo(ttl_bcs, sf.Btp.Pas & msg_bcsP2)
                                Else
                                    MbxInfo(ttl_bcs, sf.Btp.Pas & msg_bcsP3 & strt & "）")
                                End If
                                DSync = True
                            End If
                        Case BFStat.Non
                            If sf.Btp.BFAuth Then
                                If Not BF.SetFriend(sf.Btp.Pas) Then
                                    MbxWar(ttl_bcf, msg_bcf & vbCrLf & Cmb(sf.Btp.Pas, FrdKyNm) & msg_bcf2)
                                    Exit Sub
                                End If
                                MbxInfo(ttl_bcs, sf.Btp.Pas & msg_bcsP2)
                                DSync = True
                            End If
                        Case BFStat.UnMach_Usr
                            If sf.Btp.BFAuth Then
                                MbxErr(ttl_bcf, Cmb(sf.Btp.Pas, FrdKyNm) & msg_bfawnU)
                            Else
                                MbxErr(ttl_bcf, Cmb(sf.Btp.Pas, FrdKyNm) & msg_bfawnU2)
                            End If
                            Exit Sub
                    End Select
                Case 1
                    MbxErr(ttl_bcf, sf.Btp.Pas & " " & msg_bcf3)
                Case Else
                    MbxErr(ttl_bcf, msg_bcfw & sf.Btp.Pas & msg_bcfw2)
            End Select
        Next
        ' Reached only when no path exited early. The link visibility then reflects the new
        ' markers.
        DVBFChk()
    End Sub
    Private Const FrdKyNm As String = "BackTrunkFriend.ky"
    Private Const ttl_bcf As String = "認証更新　失敗"
    Private Const msg_bcf As String = "保存先の認証情報作成に失敗しました。"
    Private Const msg_bcf2 As String = " が使用中か利用できない可能性があります。"
    Private Const msg_bcf3 As String = "に接続できません。状態を確認して再処理してください。"
    Private Const msg_bcf4 As String = "先に保存先のドライブ更新が必要です。"
    Private Const msg_bcfw As String = "先に "
    Private Const msg_bcfw2 As String = " のドライブ更新が必要です。"
    Private Const msg_bfawnU As String = " のユーザーが一致しません。" & vbCrLf & _
            "所有者に確認の上「BackTrunkFriend.ky」を削除後「認証更新」してください。" & vbCrLf & _
            "共有する場合は「認証実施」(すべての利用者)のチェックを外します。"
    Private Const msg_bfawnU2 As String = " のユーザーが一致しません。" & vbCrLf & _
            "所有者に確認の上「BackTrunkFriend.ky」を削除後「認証更新」してください。"
    Private Const ttl_bcs As String = "認証更新　成功"
    Private Const msg_bcs As String = "保存先の認証情報を作成しました。"
    Private Const msg_bcsP As String = "保存先の認証情報を再作成しました。（旧ルート："
    Private Const msg_bcsP2 As String = " の認証情報を作成しました。"
    Private Const msg_bcsP3 As String = " の認証情報を再作成しました。（旧ルート："


    ''' <summary>
    ''' 各種入力で更新通知を行う
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Cnf_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Shared by all wired inputs. The sender is ignored, and any change counts as an edit.
        mf = True
    End Sub

    Private Sub ETCLnk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Depends on the designer's tree having a second root node with at least one child.
        TV.SelectedNode = TV.Nodes(1).Nodes(0)
    End Sub

    ''' <summary>
    ''' ツリービューのノードを選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TV_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterSelect
        ' Every selection goes through Actv, including the ones CCheck makes through TV_select.
        Actv(e.Node)
    End Sub
    ''' <summary>
    ''' ノードが選択された場合に右枠に該当コントロールを表示する
    ''' </summary>
    ''' <param name="n">選択されたノード</param>
    ''' <remarks></remarks>
    Private Sub Actv(ByRef n As TreeNode)
        ' Each panel's visibility is set from a name comparison, so exactly one panel shows for a
        ' known name and none for an unknown name.
        With n
            C0.Visible = .Name = "Base"
            C1.Visible = .Name = "Bup"
            C2.Visible = .Name = "SFCnf"
            C3.Visible = .Name = "AB"
            C4.Visible = .Name = "Ntfy"
            C5.Visible = .Name = "TMenu"
            C6.Visible = .Name = "DCMenu"
            C7.Visible = .Name = "Log"
            C8.Visible = .Name = "ky"

        End With
        ' Base recomputes the update links, and SFCnf resets FixHDD from the current target path
        ' before showing the list. Every case raises TLblChng with the node text and a
        ' description.
        Select Case n.Name
            Case "Base"
                DVBFChk()
                RaiseEvent TLblChng(New nnEvntArgs(n.Text, "基本的な設定を行います。" & vbCrLf & _
                                                           "左側のツリーをクリックすると内容が切り替わります。"))
            Case "Bup"
                RaiseEvent TLblChng(New nnEvntArgs(n.Text, "バックアップの詳細（オプション）を設定します。"))
            Case "SFCnf"
                C2.FixHDD = LSIO.IsFixHDD(C0.bTbx.Text)
                RaiseEvent TLblChng(New nnEvntArgs(n.Text, "バックアップ対象の設定を行います。" & vbCrLf & _
                                                           "ここで指定したファイル・フォルダを対象にします"))
            Case "AB"
                RaiseEvent TLblChng(New nnEvntArgs(n.Text, "自動バックアップ時の動作を設定します。"))
            Case "Ntfy"
                RaiseEvent TLblChng(New nnEvntArgs(n.Text, "タスクトレイの動作について設定します。"))
            Case "TMenu"
                RaiseEvent TLblChng(New nnEvntArgs(n.Text, "タスクトレイメニューに表示するコマンドを選択します。"))
            Case "DCMenu"
                RaiseEvent TLblChng(New nnEvntArgs(n.Text, "タスクトレイアイコンをダブルクリックした時の動作を選択します。"))
            Case "Log"
                RaiseEvent TLblChng(New nnEvntArgs(n.Text, "ログ取得の詳細を設定します。"))
            Case "ky"
                RaiseEvent TLblChng(New nnEvntArgs(n.Text, "ライセンス情報を確認できます。"))
        End Select
    End Sub
    ''' <summary>
    ''' 左ツリーの該当ノードを選択状態にする
    ''' </summary>
    ''' <param name="nm">ノード名</param>
    ''' <remarks></remarks>
    Private Sub TV_select(ByVal nm As String)
        ' Searches the whole tree by node name and selects the first match. With no match, the
        ' selection and visible page stay as they were.
        Dim nodes As TreeNode() = Me.TV.Nodes.Find(nm, True)
        For Each node As TreeNode In nodes
            TV.SelectedNode = node
            Exit Sub
        Next
    End Sub

    ''' <summary>
    ''' シェル拡張機能の起動状態が変更された
    ''' </summary>
    ''' <param name="usr">ユーザーが有効にした場合true</param>
    ''' <remarks></remarks>
    Friend Event shChng(ByVal usr As Boolean)
    ''' <summary>
    ''' Relays C8's flag unchanged to this control's subscribers.
    ''' </summary>
    Private Sub OnShChnged(ByVal usr As Boolean)
        RaiseEvent shChng(usr)
    End Sub
    ''' <summary>
    ''' Signature for TLblChng, which Actv raises with the selected node's text and a description.
    ''' </summary>
    Friend Delegate Sub TLEvnthndlr(ByVal e As nnEvntArgs)
    ''' <summary>
    ''' 説明用テキストラベルを送信
    ''' </summary>
    ''' <remarks></remarks>
    Friend Event TLblChng As TLEvnthndlr
End Class
