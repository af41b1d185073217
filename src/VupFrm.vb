' Converts old-version settings, logs and backup folders to the current layout, and logs each step
' in a dialog. ShowDialog compares the stored and running versions and moves newer-format files
' aside on a downgrade; the start button runs MainJob on the worker BW. MainJob backs up old
' files, sets V and loads S_o. It then sizes the progress bar from the c functions and runs j1 to
' j20, each acting only below its version threshold; a failure or cancel ends the chain. Steps log
' into lgs through SJ, AJ, SAJ, EnJ and ErJ, and RunWorkerCompleted turns the last status into
' messages, saved settings and a log file.
Option Compare Text

Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization
Imports BackTrunk.BaseM
Imports BackTrunk.NativeMethods

Partial Public Class VupFrm

    Private V As Integer
    ''' <summary>
    ''' Upgrade log with one VrLgItm per step. SJ appends a new entry, and AJ, SAJ, EnJ and ErJ all
    ''' write to the last one, so the list must hold an entry before those run. ShowDialog creates
    ''' it, vLogSV serializes it, and the status of its last entry becomes MainJob's result.
    ''' </summary>
    Private lgs As List(Of VrLgItm)
    ''' <summary>
    ''' Set once the reset button has moved the old settings aside; FormClosing then returns No
    ''' whatever the log status is.
    ''' </summary>
    Private rst As Boolean = False
    ''' <summary>
    ''' mls holds the ALst indexes from the shortest path to the longest; c5_BopCnv fills it.
    ''' </summary>
    Private mls As List(Of Integer)
    ''' <summary>
    ''' Copied from the CheckMbx Nxt flag after the generation-overflow prompt in mvskF. Once it is
    ''' True, the prompt is not shown again and the stored answer yn is reused for later files.
    ''' </summary>
    Private nx As Boolean = False
    ''' <summary>
    ''' Answer from that prompt. True lets mvskF shift generations and drop the oldest; False makes
    ''' mvskF return False so the caller files the item by date instead.
    ''' </summary>
    Private yn As Boolean = False
    ''' <summary>
    ''' Progress units per counted step: 100 divided by the sum of all c functions. Each Rep(p, …)
    ''' therefore advances the bar by one counted unit, and a run whose steps report what they
    ''' counted ends near 100.
    ''' </summary>
    Private p As Double

    ''' <summary>
    ''' Replaces the designer font with bt_fnt at the same size only when the names differ, and
    ''' gives the title label a fixed 12 pt size.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        If Me.Font.Name <> bt_fnt Then
            Me.Font = New Font(bt_fnt, Me.Font.Size)
        End If
        tLbl.Font = New Font(bt_fnt, 12.0!)
    End Sub

    ''' <summary>
    ''' Prepares the log and the first prompt before the form appears. On a downgrade it returns No
    ''' without ever showing the form; otherwise the modal result is set later in FormClosing.
    ''' </summary>
    Friend Overloads Function ShowDialog() As DialogResult
        lgs = New List(Of VrLgItm)
        Dim nvr As String = Application.ProductVersion
        SJ("バージョン変換処理の開始", "バージョンアップに伴う変更を順番に適用します。")
        ' An empty stored version means settings from before versions were recorded. V = 0 makes
        ' every step run, and the reset button is not enabled in this branch.
        If IsNull(Ac.Vrsn) Then
            V = 0
            EnJ(Windows.Forms.DialogResult.None, "バージョンアップの作業を開始します。" & vbCrLf & _
                "よろしければ「開始」ボタンをクリックしてください。" & vbCrLf & _
                "バージョン 1.0.0.6以前　→　" & nvr & "へ変換します。" & vbCrLf)
        Else
            Dim nv As Integer = Vtoi(nvr)
            V = Vtoi(Ac.Vrsn)
            If V >= nv Then
                Dim msg As String = "インストールされているバージョンより新しい設定を検知しました。" & vbCrLf & _
                                    "旧バージョンへ戻す場合、設定を初期化する必要があります。" & vbCrLf
                ' Downgrade: newer-format files are moved to a folder named after V so the
                ' installed version starts from empty settings. Whether or not the move works, the
                ' result is No.
                If VDwnBup() Then
                    MbxErr("バージョンダウンが行われました", msg & "（現在インストールされたものより新しいタイプの設定は退避しました。）" & vbCrLf & "BackTrunkを再起動し初期設定を行ってください。")
                Else
                    MbxErr("バージョンダウンエラー", msg & "設定を退避する工程で例外が発生しました。処理を中断します。")
                End If
                Return Windows.Forms.DialogResult.No
            End If
            ' Resetting instead of converting is only offered when there is a recorded version to
            ' carry over.
            Btn_Rst.Enabled = True
            EnJ(Windows.Forms.DialogResult.None, "バージョンアップの作業を開始します。" & vbCrLf & _
                "よろしければ「開始」ボタンをクリックしてください。" & vbCrLf & _
                "バージョン " & Ac.Vrsn & "　→　" & nvr & "へ変換します。" & vbCrLf & _
                "＊設定を引き継ぎたくない場合は「初期化」をクリックしてください。")
        End If
        ' The extra line is appended to the opening log entry that EnJ just closed, telling the
        ' user that declining ends the application.
        AJ("行わない場合はアプリケーションを終了します。" & vbCrLf & "（次回起動時にバージョンアップ変換を実施してください）")
        Return MyBase.ShowDialog()
    End Function

    Private Shared Function Vtoi(ByVal v As String) As Integer
        Dim s() As String = Split(v, ".")
        If s.Length <> 4 Then Return CInt(v.Replace(".", Nothing))
        If CInt(s(3)) < 10 Then Return CInt(v.Replace(".", Nothing)) * 10
        Return CInt(v.Replace(".", Nothing))
    End Function

    ''' <summary>
    ''' Runs on the background worker. The Do … Loop While False is a single pass, and each Exit Do
    ''' stops at the first failing or cancelled step. The result is the status of the last log
    ''' entry, or None when no entry was added after the opening one.
    ''' </summary>
    Private Function MainJob() As DialogResult
        Do
            ' The backup runs first, so every later step changes files that already have a copy; a
            ' False here ends the job before V is even recomputed.
            If Not Bup() Then Exit Do
            SJ("旧バージョンの確認", "使用されていたバージョンを確認します。")
            Select Case Ac.Vrsn
                Case Nothing, ""
                    V = 0
                Case Else
                    If IsNumeric(Ac.Vrsn.Replace(".", Nothing)) Then
                        V = CInt(Ac.Vrsn.Replace(".", Nothing))
                    Else
                        ErJ("対象バージョンの算出に失敗しました。")
                        Exit Do
                    End If
            End Select
            ' S_o, the old settings shape, is loaded here and read by JobCounter (c5) and the
            ' steps up to j17. j17 turns it into S.
            If V < 1050 Then S_o = xload(GetType(SaokCnf_o1040), Scfil)
            ' JobCounter only affects the wording of this entry; in both branches the steps still
            ' run.
            If JobCounter() Then
                EnJ(Windows.Forms.DialogResult.Yes, "作業内容と処理ステップの計算が終了しました。")
            Else
                EnJ(Windows.Forms.DialogResult.Yes, "処理ステップの計算に失敗しました。" & vbCrLf & "処理進捗の表示が正常に行えませんが処理自体は続行可能なため続行します。")
            End If

            ' Steps run in version order, and each j function returns True at once when V is past
            ' its threshold. Later steps rely on earlier ones: j5 uses the titles set by j4 and
            ' the order mls from c5, and j19 and j20 read S, which j17 builds.
            If Not j1_elgCnv() Then Exit Do
            If Not j2_DrvCnv() Then Exit Do
            If Not j3_AFltrCnv() Then Exit Do
            If Not j4_SFCnv() Then Exit Do
            If Not j5_BopCnv() Then Exit Do
            If Not j6_MiCnv() Then Exit Do
            If Not j7_LogCnv() Then Exit Do
            If Not j8_AppCnv() Then Exit Do
            If Not j9_BFCnv() Then Exit Do
            If Not j10_LgCLean() Then Exit Do
            If Not j11_CnfChange() Then Exit Do
            If Not j12_btbufclean() Then Exit Do
            If Not j13_CnfChange() Then Exit Do
            If Not j14_SKDChange() Then Exit Do
            If Not j15_DrAtt() Then Exit Do
            If Not j16_CnfChange() Then Exit Do
            If Not j17_CnfPathChange() Then Exit Do
            If Not j18_AppCnfAdd() Then Exit Do
            If Not j19_BTFriendClr() Then Exit Do
            If Not j20_RECYCLEClr() Then Exit Do
        Loop While False

        ' One entry means nothing beyond the opening entry was logged, and the caller treats None
        ' as "no work done".
        If lgs.Count <= 1 Then Return Windows.Forms.DialogResult.None
        Return lgs.Last.status
    End Function

    ''' <summary>
    ''' Sums the progress units each step will report and derives p from them. A c function should
    ''' return the units its j function passes to Rep, otherwise the bar overshoots or stops short.
    ''' c5 also fills mls, so this must run before j5.
    ''' </summary>
    Private Function JobCounter() As Boolean
        Dim mxc As Integer
        mxc += c1_elgCnv()
        mxc += c2_DrvCnv()
        mxc += c3_AFltrCnv()
        mxc += c4_SFCnv()
        mxc += c5_BopCnv()
        mxc += c6_MiCnv()
        mxc += c7_LogCnv()
        mxc += c8_AppCnv()
        mxc += c9_BFCnv()
        mxc += c10_LgCLean()
        mxc += c11_CnfChange()
        mxc += c12_btbufclean()
        mxc += c13_CnfChange()
        mxc += c14_SKDChange()
        mxc += c15_DrAtt()
        mxc += c16_CnfChange()
        mxc += c17_CnfPathChange()
        mxc += c18_AppCnfAdd()
        mxc += c19_BTFriendClr()
        mxc += c20_RECYCLEClr()

        ' For example, a total of 50 units gives p = 2, so each Rep(p, …) moves the bar two
        ' percent.
        p = 100 / mxc
        Return True
    End Function

#Region "手動バックアップ（ファイル変更のため複製）"
    ''' <summary>
    ''' Copies the matching files into a fresh backup folder before any conversion. The folder is
    ''' named after the stored version without dots, or a fixed label when there is none. Returns
    ''' False on cancellation or any I/O failure, which ends MainJob before any step runs.
    ''' </summary>
    Private Function Bup() As Boolean
        SJ("設定ファイルバックアップ", "旧設定ファイルのバックアップを実行します。")

        ' bps keeps the unsuffixed base name because Bup works on the copy bpsb. j10 later uses
        ' bps itself as its move target.
        bps = If(Ac.Vrsn Is Nothing OrElse Ac.Vrsn = "", Cmb(LPas, "1006以前"), Cmb(LPas, Ac.Vrsn.Replace(".", Nothing)))

        If BW_c() Then Return False

        Dim bpsb As String = bps
        Dim ic As Integer
        ' Finds an unused name. For example, if "1024" exists, it tries "1024(1)", then "1024(2)",
        ' because ic.ToString("(#)") renders 1 as "(1)".
        While Dexst(bpsb)
            ic += 1
            bpsb = bps & ic.ToString("(#)")
            If BW_c() Then Return False
        End While

        Try
            BMD(bpsb)
        Catch ex As Exception
            ErJ("[ " & bpsb & " ]の" & vbCrLf & "作成に失敗しました。" & vbCrLf & ex.ToString)
            Return False
        End Try

        If BW_c() Then Return False

        Try
            For Each f As String In GetFiles(LPas, "BackTrunk_*.*")
                If BW_c() Then Return False
                ' Earlier upgrade logs, whose names contain "UpLg_", are moved rather than copied,
                ' so they leave the folder. All other matching files are copied and stay in place
                ' for the steps to read.
                If f Like "*UpLg_*" Then
                    Try
                        LMove(f, CD(f, LPas, bpsb))
                    Catch ex As Exception
                        ErJ("[ " & f & " ]を" & vbCrLf & "[ " & bpsb & " ]へ" & vbCrLf & "バックアップ（移動）で失敗しました。" & vbCrLf & ex.ToString)
                        Return False
                    End Try

                Else
                    Try
                        LCopy(f, CD(f, LPas, bpsb))
                    Catch ex As Exception
                        ErJ("[ " & f & " ]を" & vbCrLf & "[ " & bpsb & " ]へ" & vbCrLf & "バックアップで失敗しました。" & vbCrLf & ex.ToString)
                        Return False
                    End Try
                End If
            Next
        Finally

        End Try

        EnJ(Windows.Forms.DialogResult.Yes, "[ " & bpsb & " ]へ" & vbCrLf & "バックアップしました。")
        Return True
    End Function

    ''' <summary>
    ''' Clears newer-format files out of the way after a downgrade. The folder is named after V (the
    ''' Vtoi value), with "_01", "_02" … added while that name exists; e.g. V = 10800 gives "10800",
    ''' then "10800_01". Matching files and FileLog_*.txt files are moved, not copied. Errors go to
    ''' message boxes because the form is not showing yet.
    ''' </summary>
    Private Function VDwnBup() As Boolean
        Dim bpsb As String = Cmb(LPas, V.ToString)
        Dim ic As Integer
        While Dexst(bpsb)
            ic += 1
            bpsb = Cmb(LPas, V.ToString) & ic.ToString("_00")
        End While

        Try
            BMD(bpsb)
        Catch ex As Exception
            MbxErr("バージョンダウン", "バージョン確認中（バージョンダウン）に例外が発生しました。" & vbCrLf & "[ " & bpsb & " ]の" & vbCrLf & "作成に失敗しました。" & vbCrLf & ex.ToString)
            Return False
        End Try

        Try
            For Each f As String In GetFiles(LPas, "*")
                Dim nm As String = BaseM.nm(f)
                If nm Like "BackTrunk_*.*" OrElse nm Like "FileLog_*.txt" Then
                    Try
                        LMove(f, CD(f, LPas, bpsb))
                    Catch ex As Exception
                        MbxErr("バージョンダウン", "バージョン確認中（バージョンダウン）に例外が発生しました。" & vbCrLf & "[ " & f & " ]を" & vbCrLf & "[ " & bpsb & " ]へ" & vbCrLf & "バックアップ（移動）で失敗しました。" & vbCrLf & ex.ToString)
                        Return False
                    End Try
                End If
            Next
        Finally

        End Try

        Return True
    End Function

    ''' <summary>
    ''' Used by the reset button, with the same folder naming as Bup. Here bps is overwritten with
    ''' the suffixed folder, so the message in Btn_Rst_Click names the real location. Files are
    ''' moved rather than copied, FileLog_*.txt files go too, and there are no cancellation checks
    ''' because this runs on the UI thread.
    ''' </summary>
    Private Function RstBup() As Boolean
        bps = If(Ac.Vrsn Is Nothing OrElse Ac.Vrsn = "", Cmb(LPas, "1006以前"), Cmb(LPas, Ac.Vrsn.Replace(".", Nothing)))

        Dim bpsb As String = bps
        Dim ic As Integer
        While Dexst(bpsb)
            ic += 1
            bpsb = bps & ic.ToString("(#)")
        End While
        bps = bpsb
        Try
            BMD(bpsb)
        Catch ex As Exception
            ErJ("[ " & bpsb & " ]の" & vbCrLf & "作成に失敗しました。" & vbCrLf & ex.ToString)
            Return False
        End Try


        Try
            Dim f As String
            For Each f In GetFiles(LPas, "BackTrunk_*.*")
                Try
                    LMove(f, CD(f, LPas, bpsb))
                Catch ex As Exception
                    ErJ("[ " & f & " ]を" & vbCrLf & "[ " & bpsb & " ]へ" & vbCrLf & "s初期化（移動）で失敗しました。" & vbCrLf & ex.ToString)
                    Return False
                End Try
            Next
        Finally

        End Try

        Try
            Dim f As String
            For Each f In GetFiles(LPas, "FileLog_*.txt")
                Try
                    LMove(f, CD(f, LPas, bpsb))
                Catch ex As Exception
                    ErJ("[ " & f & " ]を" & vbCrLf & "[ " & bpsb & " ]へ" & vbCrLf & "s初期化（移動）で失敗しました。" & vbCrLf & ex.ToString)
                    Return False
                End Try
            Next

        Finally

        End Try

        Return True
    End Function
#End Region

#Region "1002->1003　エラーログ：バックアップ退避"
    ''' <summary>
    ''' One progress unit only when V is 0, the same rule j1 uses to run.
    ''' </summary>
    Private Function c1_elgCnv() As Integer
        Return If(V > 0, 0, 1)
    End Function
    ''' <summary>
    ''' Merges the old error log into the log file. Each ERRLog becomes a BTLog with the flag False,
    ''' and entries already in the target file are appended after them unless lmach finds a match.
    ''' The merged list is then written back. A missing or empty source file ends as Ignore, not as
    ''' a failure.
    ''' </summary>
    Private Function j1_elgCnv() As Boolean
        If V > 0 Then Return True

        SJ("エラーログ退避", "旧バージョンのエラーログを変換します。")

        Dim tlst As List(Of BTLog)
        Dim pas As String = Cmb(LPas, "BackTrunk_Err.xml")
        If Not Fexst(pas) Then EnJ(Windows.Forms.DialogResult.Ignore, "ログはありませんでした。") : Return True
        If BW_c() Then Return False
        AJ("BackTrunk_Err.xml　の読み込み")
        Dim lst As List(Of ERRLog)
        Try
            lst = xload(GetType(List(Of ERRLog)), pas)
        Catch ex As Exception
            ErJ("ログの読み込みに失敗しました。" & vbCrLf & ex.ToString)
            Return False
        End Try
        If lst Is Nothing OrElse lst.Count = 0 Then EnJ(Windows.Forms.DialogResult.Ignore, "ログはありませんでした。") : Return True

        AJ("変換開始")
        tlst = New List(Of BTLog)
        For Each e As ERRLog In lst
            If BW_c() Then Return False
            tlst.Add(New BTLog(False, e.EDate, e.ETitle, e.Msg, e.EData, e.Trace, e.EType))
        Next

        AJ("ログ保存")
        Dim sv As String = Cmb(LPas, "BackTrunk_Log.xml")
        Try
            ' The existing file's entries are added only when the load yields a list, so a Nothing
            ' result leaves just the converted entries.
            Dim x As List(Of BTLog) = xload(GetType(List(Of BTLog)), sv)
            If x IsNot Nothing Then
                For Each e As BTLog In x
                    If Not lmach(e, tlst) Then tlst.Add(e)
                Next
            End If
        Catch ex As Exception
            ErJ("[ " & sv & " ]" & vbCrLf & "ログの読み込みに失敗しました。" & vbCrLf & ex.ToString)
            Return False
        End Try
        Try
            xsave(tlst, GetType(List(Of BTLog)), sv)
        Catch ex As Exception
            ErJ("[ " & sv & " ]" & vbCrLf & "ログの書き込みに失敗しました。" & vbCrLf & ex.ToString)
            Return False
        End Try
        Rep(p, "ログ変換の終了")
        EnJ(Windows.Forms.DialogResult.Yes, "旧エラーログを変換しました。")

        Return True
    End Function
    ''' <summary>
    ''' Duplicate test for j1: two entries match when EData and ETitle are equal, compared as text
    ''' under Option Compare Text so case is ignored. Date and message are not compared.
    ''' </summary>
    Private Shared Function lmach(ByVal b As BTLog, ByVal blst As List(Of BTLog)) As Boolean
        For Each bx As BTLog In blst
            If b.EData = bx.EData AndAlso b.ETitle = bx.ETitle Then Return True
        Next
        Return False
    End Function

#End Region

#Region "1003->1004　認証ファイル：FZF_认证 を追加"
    ''' <summary>
    ''' Same rule as c1: one unit only for an unversioned start.
    ''' </summary>
    Private Function c2_DrvCnv() As Integer
        Return If(V > 0, 0, 1)
    End Function
    ''' <summary>
    ''' For unversioned settings, fills root values (VCnv) on the destination and each target, then
    ''' places the key file through BF.SetFriend at each path. Only failures on targets are logged,
    ''' and those leave the step's result at Yes.
    ''' </summary>
    Private Function j2_DrvCnv() As Boolean
        If V > 0 Then Return True

        SJ("認証ファイル機能の追加", "保存先・保存対象 ともに認証ファイルを追加します。" & vbCrLf & _
                                      "これはリムーバブルメディア対応によって追加された機能です。")

        ' VCnv only acts while Ac.Vrsn is empty, so this must run before j3 writes the version
        ' field.
        S_o.BOp.VCnv()
        BF.SetFriend(S_o.BOp.Pas)
        For i As Integer = 0 To S_o.ALst.Count - 1
            If BW_c() Then Return False
            Dim sf As SFinfo_o1040 = S_o.ALst(i)
            AJ(sf.pas)
            sf.VCnv()
            If Not BF.SetFriend(sf.pas) Then
                AJ("認証ファイルの設置に失敗しました。変換終了後、接続状態を確認の上、設定画面から更新してください。")
            End If
        Next
        Rep(p, "認証ファイルセット完了")

        EnJ(Windows.Forms.DialogResult.Yes, "認証ファイルの設定が正常に終了しました。")

        Return True
    End Function
#End Region

#Region "1003->1004　監視フィルタの仕様変更"
    Private Function c3_AFltrCnv() As Integer
        Return If(V > 0, 0, 1)
    End Function
    ''' <summary>
    ''' Rewrites the "|"-separated exclusion list Ac.Aex for wildcard matching. ".tmp" and ".temp"
    ''' become "*.tmp" and "*.temp", and empty items are dropped. Items that already hold "*" are
    ''' kept as they are, and every other item is shown in an InputBox so the user can add
    ''' wildcards. For example, ".tmp||abc" → "*.tmp|" followed by the user's answer for "abc".
    ''' </summary>
    Private Function j3_AFltrCnv() As Boolean
        If V > 0 Then Return True

        SJ("自動バックアップ＿対象外フィルタの変更", "フィルタの指定方法が変更になりました。（*指定が可能）" & vbCrLf & _
                                                 "この変更で今までのフィルタと結果が異なるため、フィルタの状態を変更します。")

        Dim l() As String = Split(Ac.Aex, "|")
        Ac.Aex = ""
        For i As Integer = 0 To l.Count - 1
            If BW_c() Then Return False
            Select Case l(i)
                Case ".tmp", ".temp"
                    If Ac.Aex <> "" Then Ac.Aex &= "|"
                    Ac.Aex &= "*" & l(i)
                Case ""
                Case Else
                    Dim t As String = l(i)
                    ' IndexOf with an ignore-case comparison only looks for the "*" character, so
                    ' any item that already has a wildcard skips the question.
                    If t.IndexOf("*", StringComparison.CurrentCultureIgnoreCase) < 0 Then
                        AJ("[ " & t & " ]の修正確認")
                        t = InputBox("登録されている[ " & t & " ]は完全一致のフィルタでしょうか？" & vbCrLf & _
                               "完全一致でよい場合はそのまま「OK」をクリックしてください。" & vbCrLf & _
                               "部分一致のフィルタの場合、""*"" を必要な場所に追加してください。", _
                               "自動バックアップのフィルタを修正してください。", t)
                        AJ("結果：[ " & t & " ]")
                    End If
                    If Ac.Aex <> "" Then Ac.Aex &= "|"
                    Ac.Aex &= t
            End Select
        Next
        ' The version field is written as empty and saved together with the rewritten list at
        ' once. A run interrupted after this point still gets V = 0 in MainJob.
        Ac.Vrsn = ""
        AcnfSV()
        Rep(p, "バックアップフィルタ変換完了")
        EnJ(Windows.Forms.DialogResult.Yes, "自動バックアップフィルタの変換が正常に終了しました。")

        Return True
    End Function
#End Region

#Region "1007->1008　保存タイプの新オプション移行(世代管理・削除分・log番号)"
    ''' <summary>
    ''' One unit for settings at 1007 or below; j4 splits that unit over the targets and the
    ''' drag-and-drop entry.
    ''' </summary>
    Private Function c4_SFCnv() As Integer
        Return If(V > 1007, 0, 1)
    End Function
    ''' <summary>
    ''' Adds new per-target fields. Each target gets a title from sfTitleSet and SubF from the old
    ''' Fop search option, including every exclusion entry. The deleted-file keep days come from
    ''' Ac.DELday, and the generation count is 10 when BOp.Cmv was set, else 0. The drag-and-drop
    ''' defaults DDE and DSKc get the same two values.
    ''' </summary>
    Private Function j4_SFCnv() As Boolean
        If V > 1007 Then Return True

        SJ("保存方法の変更", "保存対象ごとに「タイトル」「削除分保存期間」「世代管理数」を追加します。")

        ' Splits p into ALst.Count + 1 equal shares. For example, 3 targets give p/4 each, so the
        ' four Rep calls together add exactly p.
        Dim p1 As Double = p / (S_o.ALst.Count + 1)
        For Each sf As SFinfo_o1040 In S_o.ALst
            If BW_c() Then Return False
            AJ("[ " & sf.pas & " ]")
            ' A target whose root is unavailable still gets a title, only without the volume name,
            ' so the loop continues.
            If Not sfTitleSet(sf) Then
                AJ("[ " & sf.root & " ]は現在利用できないため、タイトルにボリューム名が追加できませんでした。")
            End If
            'サブフォルダ指定
            sf.SubF = If(sf.Fop = SearchOption.AllDirectories, True, False)

            For Each s As SFinfo_o1040 In sf.Exlst
                s.SubF = If(s.Fop = SearchOption.AllDirectories, True, False)
            Next


            ' Every target takes the same global day count here; per-target values can only differ
            ' after this conversion.
            sf.DE = Ac.DELday
            sf.SK = If(S_o.BOp.Cmv = True, 10, 0)
            Rep(p1, sf.Title & " 設定変換完了")
            AJ("変換後[ " & sf.Title & " ] [削除分保存日数 " & sf.DE & " 日]　 [世代管理 " & If(sf.SK > 0, sf.SK & "世代", "なし") & " ]")
        Next
        If BW_c() Then Return False
        AJ("ドラッグ＆ドロップ時の「削除分保存期間」「世代管理数」を追加します。")
        S_o.DDE = Ac.DELday
        S_o.DSKc = If(S_o.BOp.Cmv = True, 10, 0)
        Rep(p1, "ドラッグ＆ドロップ 設定変換完了")

        EnJ(Windows.Forms.DialogResult.Yes, "保存先設定の変更が正常に終了しました。" & vbCrLf & _
            "（保存対象のタイトルは設定画面で修正できます。）")

        Return True
    End Function
    ''' <summary>
    ''' Builds a readable title for a target. Known shell folders get fixed names, compared
    ''' case-insensitively under Option Compare Text. A root path gets a name built from its first
    ''' character, and any other folder uses nm of its path, while a file uses nmo. DChk then makes
    ''' the title unique.
    ''' </summary>
    Private Function sfTitleSet(ByRef sf As SFinfo_o1040) As Boolean
        Dim rt As Boolean = True
        Dim t As String
        If sf.Fol Then
            Select Case sf.pas
                Case Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
                    t = "デスクトップ"
                Case Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                    t = "マイドキュメント"
                Case Environment.GetFolderPath(Environment.SpecialFolder.MyMusic)
                    t = "マイミュージック"
                Case Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
                    t = "マイピクチャ"
                Case Environment.GetFolderPath(Environment.SpecialFolder.Favorites)
                    t = "お気に入り"
                ' Root case: a share path has its "\\" handed to BaseM.Rep with "NC_". An
                ' available drive gives its letter plus "_" plus GetDrvNm, and an unavailable one
                ' gives its letter plus "_drive" and a False result. For example, "D:\" offline →
                ' "D_drive".
                Case sf.root
                    If sf.pas.StartsWith("\\") Then
                        t = BaseM.Rep(sf.pas, "\\", "NC_")
                    ElseIf Dexst(sf.root) Then
                        t = sf.pas.Substring(0, 1) & "_" & GetDrvNm(sf.root)
                    Else
                        t = sf.pas.Substring(0, 1) & "_drive"
                        rt = False
                    End If
                Case Else
                    t = nm(sf.pas)
            End Select
        Else
            t = nmo(sf.pas)
        End If
        sf.Title = DChk(sf, t)
        Return rt
    End Function
    ''' <summary>
    ''' Adds "_(1)", "_(2)" … until no entry of S_o.ALst other than sf holds the title. The scan
    ''' restarts after any hit because the new candidate could clash with an entry already passed.
    ''' For example, "Docs" with "Docs" and "Docs_(1)" taken gives "Docs_(2)". Entries still without
    ''' a title are ignored, so titles set earlier in j4's loop keep their names.
    ''' </summary>
    Private Function DChk(ByRef sf As SFinfo_o1040, ByRef t As String) As String
        Dim c As Integer = 1
        Dim nt As String = t
        Dim rt As Boolean
        Do
            rt = False
            For Each si As SFinfo_o1040 In S_o.ALst
                If Not sf.Equals(si) AndAlso Not si.Title Is Nothing AndAlso si.Title = nt Then
                    nt = t & "_(" & c & ")"
                    c += 1
                    rt = True
                End If
            Next
        Loop While rt
        Return nt
    End Function

#End Region

#Region "1007->1008　対象外一覧の移行"
    Private S_o As SaokCnf_o1040
    ''' <summary>
    ''' Backup folder name set by Bup or RstBup; j10 moves unlinked detail logs there, and
    ''' Btn_Rst_Click shows it to the user.
    ''' </summary>
    Private bps As String
    ''' <summary>
    ''' Weight: ten units per target (8 from MVTar plus 2 from MVDL), ten for the drag-and-drop pass
    ''' (8 from MVDD plus 2 from MVDDDL), and one more. For example, 3 targets → (3 + 1) × 10 + 1 =
    ''' 41.
    ''' </summary>
    Private Function c5_BopCnv() As Integer
        If V > 1007 Then Return 0

        ' Ordered by path length so that j5 can walk from the longest path to the shortest;
        ' equal lengths are all kept.
        mls = Enumerable.Range(0, S_o.ALst.Count).OrderBy(Function(i) S_o.ALst(i).pas.Length).ToList
        Return CInt((mls.Count + 1) * 10 + 1)
    End Function
    ''' <summary>
    ''' Moves backup data from the old single tree into one folder per target title under the
    ''' destination, then handles data no target claims. It refuses to start unless the destination
    ''' exists and BF reports BFStat.Actv. Targets go from the longest source path to the shortest,
    ''' so a nested target's data is taken out before its parent's mirrored folder is moved as a
    ''' whole.
    ''' </summary>
    Private Function j5_BopCnv() As Boolean
        If V > 1007 Then Return True

        SJ("バックアップ先の構成変更", "バックアップ先のフォルダ配置を「保存対象」ごとに振り分けます。" & vbCrLf & _
                                    "この処理はちょっと時間が掛かります。中断する場合は「キャンセル」をクリックしてください。")

        If Not Dexst(S_o.BOp.Pas) OrElse BF(S_o.BOp.Pas) <> BFStat.Actv Then ErJ("保存先が現在利用できません。接続を確認し再実行してください。") : Return False

        For i As Integer = mls.Count - 1 To 0 Step -1
            If BW_c() Then Return False
            AJ("[ " & S_o.ALst(mls(i)).Title & " ]の移動")
            If Not sfBopCnv(S_o.ALst(mls(i))) Then Return False
        Next
        If BW_c() Then Return False
        AJ("設定外保存ファイルの移動")
        If Not DDBopCnv() Then Return False
        EnJ(Windows.Forms.DialogResult.Yes, "バックアップ先のフォルダ構成変更が正常に終了しました。")
        Return True
    End Function

    ''' <summary>
    ''' Works in three stages per target. MkTar rewrites t through ByRef to
    ''' &lt;destination&gt;\&lt;title&gt;, so the later Cmb(t, …) gets the full path. Then the
    ''' mirrored source tree moves into its "バックアップ(BT)" subfolder, and the target's entries are
    ''' taken from the shared deleted-data folder. Any False aborts j5.
    ''' </summary>
    Private Function sfBopCnv(ByVal sf As SFinfo_o1040) As Boolean
        AJ("①" & sf.Title & "sfごとのフォルダを作成")
        Dim t As String = sf.Title
        If Not MkTar(t) Then Return False

        If BW_c() Then Return False

        Rep(0, sf.Title & "の移動準備処理")

        Dim m As String = MkPas(sf)

        If BW_c() Then Return False
        AJ("②保存データの移動")
        If Not MVTar(sf, Cmb(S_o.BOp.Pas, m), Cmb(t, "バックアップ(BT)")) Then Return False

        If BW_c() Then Return False

        AJ("③削除データの移動")
        If Not MVDL(sf, m) Then Return False

        AJ("設定[ " & sf.Title & " ]処理正常終了")
        Return True
    End Function

    ''' <summary>
    ''' Turns t into &lt;destination&gt;\t through ByRef. An existing folder needs the user's OK to
    ''' merge into it. On refusal the folder is opened through the shell for inspection and False
    ''' ends j5; otherwise the folder is created.
    ''' </summary>
    Private Function MkTar(ByRef t As String) As Boolean
        t = Cmb(S_o.BOp.Pas, t)
        Try

            If Dexst(t) Then
                If Not MbxWoc("保存先名変換　重複", "新しい保存先[ " & t & " ]はすでに存在します。上書きしますか？" & vbCrLf & _
                                                     "[OK] で上書きします（統合されます） " & vbCrLf & _
                                                     "[キャンセル] でフォルダの中身を確認してからやり直します。") Then
                    ErJ("[ " & t & " ]への移動をキャンセルしました。" & vbCrLf & "フォルダの内容を確認後再度処理してください。" & vbCrLf)
                    ' Any error while opening the folder is swallowed, because the step has
                    ' already been marked failed and the user only needs the hint.
                    Using ps As New Process
                        Try
                            With ps
                                .StartInfo.UseShellExecute = True
                                .StartInfo.ErrorDialog = True
                                .StartInfo.FileName = t
                                .Start()
                            End With
                        Catch ex As Exception

                        End Try
                    End Using
                    Return False
                End If
            Else
                Try
                    BMD(t)
                Catch ex As Exception
                    ErJ("[ " & t & " ]の作成に失敗しました。" & vbCrLf & ex.ToString)
                    Return False
                End Try
            End If
        Catch ex As Exception
            ErJ(vbCrLf & "[ " & t & " ]の作成で例外が発生しました。" & vbCrLf & ex.ToString)
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Gives the relative path of a target's data inside the old destination tree. A share path has
    ''' "\\" handed to BaseM.Rep with "NC_". A drive path has ":" handed over with "_drive", or with
    ''' "_drive_" plus GetDrvNm when Ac.Dnm is set. For example, "D:\Work" → "D_drive\Work".
    ''' </summary>
    Private Shared Function MkPas(ByRef sf As SFinfo_o1040) As String
        If sf.pas.StartsWith("\\") Then Return BaseM.Rep(sf.pas, "\\", "NC_")
        Return If(Ac.Dnm = True, BaseM.Rep(sf.pas, ":", "_drive_" & GetDrvNm(sf.root)), BaseM.Rep(sf.pas, ":", "_drive"))
    End Function

    ''' <summary>
    ''' For a folder target, the whole mirrored folder m is moved to t. For a file target, the
    ''' single file goes into t under nm of the target path, and a missing source is only logged.
    ''' When m\バックアップ(BT) already exists and equals t, nothing is moved.
    ''' </summary>
    Private Function MVTar(ByRef sf As SFinfo_o1040, ByVal m As String, ByVal t As String) As Boolean
        Try
            If BW_c() Then Return False
            Rep(0, "[ " & m & " ]移動中")
            If sf.Fol AndAlso Dexst(m) Then
                Dim dbf As String = Cmb(m, "バックアップ(BT)")

                If Dexst(dbf) AndAlso dbf = t Then AJ("対象[ " & m & " ]はすでに移動済みです。") : Return True
                Try
                    ' Attributes are cleared first, so a read-only or system folder can be moved.
                    SetAt(m, 0)
                    ' When t starts with m, m would have to move into its own subtree. It is
                    ' therefore renamed to m_old first, with any trailing "\" removed, and m_old
                    ' is moved instead. For example, m = "X\Docs" and t = "X\Docs\…" →
                    ' "X\Docs_old" is what gets moved.
                    If t.IndexOf(m, StringComparison.CurrentCultureIgnoreCase) = 0 Then
                        If m.Last = "\" Then m = m.Substring(0, m.Length - 1)
                        LMove(m, m & "_old")
                        m &= "_old"
                    End If
                    LMove(m, t)
                Catch ex As Exception
                    ErJ("[ " & m & " ]の移動に失敗しました。" & vbCrLf & ex.ToString)
                    Return False
                End Try
                AJ("移動[ " & m & " ] " & vbCrLf & "　先[ " & t & " ]")
            ElseIf Fexst(m) Then
                Dim dbf As String = Cmb(t, nm(sf.pas))
                Try
                    LMove(m, dbf)
                Catch ex As Exception
                    ErJ("[ " & m & " ]の移動に失敗しました。" & vbCrLf & ex.ToString)
                    Return False
                End Try
                AJ("移動[ " & m & " ] " & vbCrLf & "　先[ " & dbf & " ]")
            Else
                AJ("対象[ " & m & " ]は存在しませんでした。")
            End If
            ' Eight of the ten units c5 counts per target.
            Rep(p * 8, "[ " & m & " ]移動完了")
        Catch ex As Exception
            ErJ("[ " & m & " ]の移動で例外が発生しました。" & vbCrLf & ex.ToString)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Pulls this target's share out of the old shared deleted-data folder. Each entry of the
    ''' second list GetFObjs fills is joined with m, and when that path exists as a folder it moves
    ''' to the place CD gives under &lt;title&gt;\削除データ(BT). The parent is created first, so the
    ''' move has a destination folder.
    ''' </summary>
    Private Function MVDL(ByRef sf As SFinfo_o1040, ByVal m As String) As Boolean
        Try
            If BW_c() Then Return False
            Rep(0, "[ " & m & " ]削除分移動中")
            Dim dlt As String = Cmb(S_o.BOp.Pas, "削除データ(BT)")
            If Not Dexst(dlt) Then AJ("削除分データなし") : Return True

            Dim fl As New List(Of String)
            Dim dr As New List(Of String)
            If BW_c() Then Return False
            If Not GetFObjs(dlt, dr, fl) Then ErJ("削除データの取得に失敗しました。") : Return False

            If fl.Count = 0 Then AJ("削除分データなし") : Return True

            Dim bpath As String = Cmb(S_o.BOp.Pas, Cmb(sf.Title, "削除データ(BT)"))

            If BW_c() Then Return False
            For Each f As String In fl
                If BW_c() Then Return False
                Dim spas As String = Cmb(f, m)
                If Not Dexst(spas) Then Continue For
                Dim bpas As String = CD(f, dlt, bpath)
                Try
                    BMD(BaseM.dr(bpas))
                Catch ex As Exception
                    ErJ(vbCrLf & "削除データ[ " & f & " ]の移動先フォルダの作成に失敗しました。" & vbCrLf & ex.ToString)
                    Return False
                End Try
                Try
                    LMove(spas, bpas)
                Catch ex As Exception
                    ErJ(vbCrLf & "削除データ[ " & f & " ]の移動に失敗しました。" & vbCrLf & ex.ToString)
                    Return False
                End Try
                AJ("削除データの移動[ " & spas & " ]" & vbCrLf & "　先[ " & bpas & " ]")
            Next
            ' The remaining two of the target's ten units.
            Rep(p * 2, "[ " & m & " ]削除分の移動完了")
        Catch ex As Exception
            ErJ("[ " & sf.Title & " ]の削除分移動で例外が発生しました。" & vbCrLf & ex.ToString)
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Handles what no target claims. Leftover folders and files at the destination root go under
    ''' ドラッグ＆ドロップ\バックアップ(BT), and what remains of the shared deleted-data folder goes under
    ''' ドラッグ＆ドロップ\削除データ(BT). It must run after every sfBopCnv, because DDtrChk treats any folder not
    ''' yet named after a title as unclaimed.
    ''' </summary>
    Private Function DDBopCnv() As Boolean
        AJ("①ドラッグ＆ドロップのフォルダを作成")
        Dim t As String = Cmb("ドラッグ＆ドロップ", "バックアップ(BT)")
        If Not MkTar(t) Then Return False
        AJ("②未設定分データの移動")
        If Not MVDD(t) Then Return False
        AJ("③未設定分削除データの移動")
        If Not MVDDDL() Then Return False
        AJ("ドラッグ＆ドロップ移動処理正常終了")
        Return True
    End Function

    ''' <summary>
    ''' Top-level folders must pass DDtrChk; empty ones, for which GetFexst is False, are deleted
    ''' rather than moved. Root files are moved except the .ky key file, which is matched by name
    ''' and left at the root.
    ''' </summary>
    Private Function MVDD(ByVal t As String) As Boolean
        Try
            If BW_c() Then Return False
            Rep(0, "未設定分データの取得開始")
            Dim dirs As New List(Of String)
            Dim fils As New List(Of String)
            If Not GetFObjs(S_o.BOp.Pas, fils, dirs) Then ErJ("保存データ[ " & S_o.BOp.Pas & " ]の取得に失敗しました。") : Return False
            Rep(p, "対象データの移動を開始")


            For Each dir As String In dirs
                If Not DDtrChk(dir) Then Continue For
                If Not GetFexst(dir) Then
                    Try
                        DelD(dir)
                    Catch ex As Exception
                        ErJ("空フォルダ[ " & dir & " ]の削除に失敗しました。" & vbCrLf & ex.ToString)
                        Return False
                    End Try
                Else
                    Dim dbf As String = CD(dir, S_o.BOp.Pas, t)
                    Try
                        LMove(dir, dbf)
                    Catch ex As Exception
                        ErJ("[ " & dir & " ]の移動に失敗しました。" & vbCrLf & ex.ToString)
                        Return False
                    End Try
                    AJ("移動[ " & dir & " ]" & vbCrLf & "　先[ " & dbf & " ]")
                End If
            Next
            Rep(p * 5, "ファイル分の確認を開始")
            For Each fil As String In fils
                If nm(fil) = "BackTrunkFriend.ky" Then Continue For
                Dim dbf As String = CD(fil, S_o.BOp.Pas, t)
                Try
                    LMove(fil, dbf)
                Catch ex As Exception
                    ErJ("[ " & fil & " ]の移動に失敗しました。" & vbCrLf & ex.ToString)
                    Return False
                End Try
                AJ("移動[ " & fil & " ]" & vbCrLf & "　先[ " & dbf & " ]")
            Next
            Rep(p * 2, "未設定分データの移動完了")
        Catch ex As Exception
            ErJ("設定外保存データ移動で例外が発生しました。" & vbCrLf & ex.ToString)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Returns False for the reserved folder names and for folders already named after a target
    ''' title, so only leftovers of the old layout are moved. Comparisons are case-insensitive under
    ''' Option Compare Text.
    ''' </summary>
    Private Function DDtrChk(ByVal ps As String) As Boolean
        Dim t As String = nm(ps)
        Select Case t
            Case "ドラッグ＆ドロップ", "削除データ(BT)", "世代管理(BT)"
                Return False
        End Select
        For Each sf As SFinfo_o1040 In S_o.ALst
            If t = sf.Title Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Moves whatever MVDL left in the shared deleted-data folder into the drag-and-drop area,
    ''' deleting empty subfolders instead of moving them. The old shared folder is then deleted,
    ''' even when nothing was left in it.
    ''' </summary>
    Private Function MVDDDL() As Boolean
        Try
            If BW_c() Then Return False
            Rep(0, "削除分データの検証中")
            Dim dlt As String = Cmb(S_o.BOp.Pas, "削除データ(BT)")
            If Not Dexst(dlt) Then AJ("削除分データなし") : Return True

            If BW_c() Then Return False
            Dim fl As New List(Of String)
            Dim dr As New List(Of String)

            If Not GetFObjs(dlt, fl, dr) Then ErJ("[ " & dlt & " ]の情報取得に失敗しました。") : Return False

            Rep(p, "削除データの移動中")

            If BW_c() Then Return False
            If dr.Count > 0 OrElse fl.Count > 0 Then
                Dim bpath As String = Cmb(S_o.BOp.Pas, Cmb("ドラッグ＆ドロップ", "削除データ(BT)"))
                Try
                    BMD(bpath)
                Catch ex As Exception
                    ErJ("[ " & bpath & " ]の作成に失敗しました。" & vbCrLf & ex.ToString)
                    Return False
                End Try
                Rep(0, "フォルダ検証の開始")
                For Each f As String In dr
                    If BW_c() Then Return False
                    If Not GetFexst(f) Then
                        Try
                            DelD(f)
                        Catch ex As Exception
                            ErJ("[ " & f & " ]の削除に失敗しました。" & vbCrLf & ex.ToString)
                            Return False
                        End Try
                    Else
                        Dim dbf As String = CD(f, dlt, bpath)
                        Try
                            LMove(f, dbf)
                        Catch ex As Exception
                            ErJ("[ " & f & " ]→[ " & dbf & " ]に失敗しました。" & vbCrLf & ex.ToString)
                            Return False
                        End Try
                        AJ("移動[ " & f & " ]" & vbCrLf & "　先[ " & dbf & " ]")
                    End If
                Next
                Rep(0, "ファイル検証の開始")
                For Each f As String In fl

                    If BW_c() Then Return False
                    Dim dbf As String = CD(f, dlt, bpath)
                    Try
                        LMove(f, dbf)
                    Catch ex As Exception
                        ErJ("[ " & f & " ]→[ " & dbf & " ]に失敗しました。" & vbCrLf & ex.ToString)
                        Return False
                    End Try
                    AJ("移動[ " & f & " ]" & vbCrLf & "　先[ " & dbf & " ]")
                Next
            End If
            If BW_c() Then Return False
            Rep(0, "旧削除データフォルダの削除")
            Try
                LSIO.DelD(dlt)
            Catch ex As Exception
                ErJ("[ " & dlt & " ]の削除に失敗しました。" & vbCrLf & ex.ToString)
                Return False
            End Try
            Rep(p, "削除データ移動の完了")

        Catch ex As Exception
            ErJ("削除分残の移動で例外が発生しました。" & vbCrLf & ex.ToString)
            Return False
        End Try
        Return True
    End Function
#End Region

#Region "1007->1008　未処理の移行"
    ''' <summary>
    ''' One unit while V is 1008 or below; the same threshold gates j6, j7 and j8.
    ''' </summary>
    Private Function c6_MiCnv() As Integer
        Return If(V > 1008, 0, 1)
    End Function
    ''' <summary>
    ''' Converts the old pending list into the current format. Inside this class the bare name MiLst
    ''' is the nested old type, and the namespace-qualified one is the current type. Old MLst
    ''' entries go to WLst and old BLst entries to BFLst through MtoW. Entries from an existing
    ''' current file are merged, and the old file is deleted only after the new one is saved.
    ''' </summary>
    Private Function j6_MiCnv() As Boolean
        If V > 1008 Then Return True

        SJ("未処理リスト変換", "未処理リストを新形式に変換します。")

        AJ("未処理の存在確認")
        Dim sv As String = Cmb(LPas, "BackTrunk_Mlst.xml")
        If Not Fexst(sv) Then EnJ(Windows.Forms.DialogResult.Yes, "旧未処理は存在しませんでした。") : Rep(p, "未処理リストなし") : Return True

        If BW_c() Then Return False

        AJ("旧リスト読み込み")
        Dim ml As MiLst
        Try
            ml = xload(GetType(MiLst), sv)
            ' AndAlso binds tighter than OrElse, so this reads: nothing was loaded, or both lists
            ' are empty.
            If ml Is Nothing OrElse ml.BLst.Count = 0 AndAlso ml.MLst.Count = 0 Then EnJ(Windows.Forms.DialogResult.Yes, "旧未処理は存在しませんでした。") : Return True
        Catch ex As Exception
            ErJ("[ " & sv & " ]の読み込みに失敗しました。" & vbCrLf & ex.ToString)
            Return False
        End Try

        If BW_c() Then Return False

        AJ("リスト変換")
        Dim nml As New BackTrunk.MiLst(True)
        With ml
            If .MLst IsNot Nothing Then
                For Each m As MItem In .MLst
                    MtoW(nml.WLst, m)
                Next
            End If
            If .BLst IsNot Nothing Then
                For Each m As MItem In .BLst
                    MtoW(nml.BFLst, m)
                Next
            End If
        End With

        Dim mlp As String = Cmb(LPas, "BackTrunk_Mls.xml")
        Try
            Dim ma As BackTrunk.MiLst = xload(GetType(BackTrunk.MiLst), mlp)
            If ma IsNot Nothing Then
                AJ("[ " & mlp & " ]分の追加")
                With ma
                    ' The existing current file's BFLst is handed to SetBlst, while its WLst items
                    ' are added one by one, only when no Equals1 match is already in the converted
                    ' list.
                    If .BFLst.Count > 0 Then nml.SetBlst(.BFLst)
                    If .WLst.Count > 0 Then
                        For Each n As Wcmd In .WLst
                            Dim f As Boolean = False
                            For Each m As Wcmd In nml.WLst
                                If n.Equals1(m) Then f = True : Exit For
                            Next
                            If Not f Then nml.WLst.Add(n)
                        Next
                    End If

                End With
            End If

        Catch ex As Exception
            ErJ("読み込みに失敗しました。" & vbCrLf & ex.ToString)
            Return False
        End Try
        If BW_c() Then Return False

        AJ("リスト書き出し")
        Try
            xsave(nml, GetType(BackTrunk.MiLst), mlp)
        Catch ex As Exception
            ErJ("未処理リストの保存に失敗しました。")
            Return False
        End Try

        AJ("[ " & sv & " ]の削除")
        Try
            ' A failed delete only downgrades the step to Ignore, because the converted list is
            ' already saved.
            LSIO.DelF(sv)
            EnJ(Windows.Forms.DialogResult.Yes, "未処理リスト変換が正常に終了しました。")
        Catch ex As Exception
            EnJ(Windows.Forms.DialogResult.Ignore, "削除に失敗しました。" & vbCrLf & _
                                                "（そのままでも問題はありません。気になるようでしたら手動で削除してください）")
        End Try
        Rep(p, "未処理リスト変換完了")
        Return True
    End Function
    ''' <summary>
    ''' Maps one old command to a Wcmd. Copy and move keep Sid, Bps and Aps. DD keeps only Aps and
    ''' skips entries whose Aps is "Add", and Auto is parsed by MAutoW. Any other type adds nothing.
    ''' </summary>
    Private Shared Sub MtoW(ByRef lst As List(Of Wcmd), ByRef m As MItem)
        Select Case m.T
            Case MType.Copy
                lst.Add(New Wcmd(m.Sk, Faction.MCpy, m.Bps, m.Aps))
            Case MType.Move
                lst.Add(New Wcmd(m.Sk, Faction.MMov, m.Bps, m.Aps))
            Case MType.DD
                If m.Aps <> "Add" Then lst.Add(New Wcmd(m.Sk, Faction.DD, m.Aps, ""))
            Case MType.Auto
                lst.Add(MAutoW(m))
        End Select
    End Sub
    ''' <summary>
    ''' Aps holds "&lt;id&gt;,&lt;encoded path&gt;". ":&lt;:" marks CR, and a "&gt;" anywhere splits
    ''' "old&gt;new" for RN, with the new name first in the Wcmd. ":::" marks Del and "::" marks
    ''' Mdf; ":::" is tested first because it also starts with "::". For example, "5,::C:\a.txt" →
    ''' Wcmd(5, Mdf, "C:\a.txt", ""). A non-numeric id or no match gives id −1 with Del.
    ''' </summary>
    Private Shared Function MAutoW(ByRef m As MItem) As Wcmd
        Dim s() As String = Split(m.Aps, ",")
        If IsNumeric(s(0)) Then
            Dim id As Integer = CInt(s(0))
            Select Case True
                Case s(1).StartsWith(":<:", StringComparison.CurrentCulture)
                    Return New Wcmd(id, Faction.CR, s(1).Remove(0, 3), "")
                Case s(1).IndexOf(">", StringComparison.CurrentCultureIgnoreCase) >= 0
                    Dim ns() As String = Split(s(1), ">")
                    Return New Wcmd(id, Faction.RN, ns(1), ns(0))
                Case s(1).StartsWith(":::", StringComparison.CurrentCulture)
                    Return New Wcmd(id, Faction.Del, "", s(1).Remove(0, 3))
                Case s(1).StartsWith("::", StringComparison.CurrentCulture)
                    Return New Wcmd(id, Faction.Mdf, s(1).Remove(0, 2), "")
            End Select
        End If

        Return New Wcmd(-1, Faction.Del, "", "")
    End Function

#End Region

#Region "1007->1008　新エラーログの変換"
    Private Function c7_LogCnv() As Integer
        Return If(V > 1008, 0, 1)
    End Function
    ''' <summary>
    ''' Appends every entry of the intermediate log file to LgLst as a LogItm, saves with LogSV and
    ''' deletes the old file. It runs after j1, so the entries j1 merged are included.
    ''' </summary>
    Private Function j7_LogCnv() As Boolean
        If V > 1008 Then Return True
        If BW_c() Then Return False

        SJ("新ログへ変換", "ログを新形式に変換します。")
        Dim sv As String = Cmb(LPas, "BackTrunk_Log.xml")
        If Not Fexst(sv) Then EnJ(Windows.Forms.DialogResult.Yes, "旧ログが存在しませんでした。") : Rep(p, "旧ログは存在しませんでした。") : Return True
        AJ("[ " & sv & " ]の読み込み")

        If BW_c() Then Return False

        Try
            Dim btl As List(Of BTLog) = xload(GetType(List(Of BTLog)), sv)
            If btl IsNot Nothing Then
                AJ("変換開始")
                ' LgLst is created on demand so the converted entries have a list to join.
                If LgLst Is Nothing Then LgLst = New List(Of LogItm)
                For Each e As BTLog In btl
                    If BW_c() Then Return False
                    LgLst.Add(nLogItm(e))
                Next
            End If
        Catch ex As Exception
            ErJ("旧リストの読み込みに失敗しました。" & vbCrLf & ex.ToString)
            Return False
        End Try
        If LgLst IsNot Nothing Then LogSV()

        AJ("[ " & sv & " ]の削除")
        If Not LSIO.DelF(sv) Then
            EnJ(Windows.Forms.DialogResult.Ignore, "削除に失敗しました。" & vbCrLf & "（そのままでも問題はありません。気になるようでしたら手動で削除してください）")
        Else
            EnJ(Windows.Forms.DialogResult.Yes, "ログ変換に成功しました。")
        End If
        Rep(p, "ログ変換完了")
        Return True
    End Function
    ''' <summary>
    ''' A log flag of True maps to Err2 and False to End1, so entries converted by j1 (flag False)
    ''' become End1. Each non-empty text field becomes a labelled row, ECode only when it is not
    ''' zero, and the old Jobs rows are appended last.
    ''' </summary>
    Private Shared Function nLogItm(ByVal e As BackTrunk.VupFrm.BTLog) As LogItm
        Dim rt As New LogItm
        With rt
            .Status = If(e.log, Jstatus.Err2, Jstatus.End1)
            .SDate = e.EDate
            .Job = e.Btype
            .Jobs = New List(Of LJitm)
            If Not IsNull(e.ETitle) Then .RwADD("タイトル", e.ETitle)
            If Not IsNull(e.EData) Then .RwADD("データ", e.EData)
            If Not IsNull(e.EMsg) Then .RwADD("メッセージ", e.EMsg)
            If Not IsNull(e.ETrace) Then .RwADD("場所", e.ETrace)
            If Not IsNull(e.EType) Then .RwADD("エラータイプ", e.EType)
            If e.ECode <> 0 Then .RwADD("エラーコード", CStr(e.ECode))
            If Not IsNull(e.Mi) Then .RwADD("前回未処理", e.Mi)
            If Not IsNull(e.Main) Then .RwADD("メイン処理", e.Main)
            If Not IsNull(e.Nx) Then .RwADD("処理中追加", e.Nx)
            If Not IsNull(e.Del) Then .RwADD("削除分移動", e.Del)
            If Not IsNull(e.Mib) Then .RwADD("今回未処理", e.Mib)
            .Jobs.AddRange(e.Jobs)
        End With
        Return rt
    End Function
#End Region

#Region "1007->1008　AppCnv：アプリケーション設定の変換"
    ''' <summary>
    ''' One unit while V is 1008 or below.
    ''' </summary>
    Private Function c8_AppCnv() As Integer
        Return If(V > 1008, 0, 1)
    End Function
    ''' <summary>
    ''' Sets fixed tray-icon defaults: Icn7 on and both intervals set to 178. Both icon modes switch
    ''' to Color unless DncIcn is set. ALstCnv then normalises target filters and assigns missing
    ''' IDs before the settings are saved.
    ''' </summary>
    Private Function j8_AppCnv() As Boolean
        If V > 1008 Then Return True

        SJ("アプリケーション設定変換", "タスクトレイアイコンの設定を変換します。")

        Ac.Icn7 = True
        Ac.IcnIvlM = 178
        Ac.IcnIvlA = 178

        If Not Ac.DncIcn Then
            Ac.IcnM = IcnMv.Color
            Ac.IcnA = IcnMv.Color
        End If
        S_o.ALstCnv()

        AcnfSV()
        EnJ(Windows.Forms.DialogResult.Yes, "アプリケーション設定の変更が正常に終了しました。" & vbCrLf & _
                                            "（動作は設定画面で修正できます。）")
        Rep(p, "タスクトレイアイコン設定変換完了")
        Return True
    End Function
#End Region

#Region "バージョン不整合がある認証ファイル：BackTrunkFriend.ky を更新する"
    ''' <summary>
    ''' One unit while V is 1014 or below.
    ''' </summary>
    Private Function c9_BFCnv() As Integer
        Return If(V > 1014, 0, 1)
    End Function
    ''' <summary>
    ''' Checks the key file at the destination and at every folder target through BF. A missing or
    ''' root-mismatched file is placed again, a file from another user is left alone and reported,
    ''' and any other status counts as fine. Failed placements are only logged, and the step still
    ''' reports Yes.
    ''' </summary>
    Private Function j9_BFCnv() As Boolean
        If V > 1014 Then Return True

        SJ("認証ファイル更新", "不整合のある認証ファイルを更新します。")

        Select Case BF(S_o.BOp.Pas)
            Case BFStat.Non, BFStat.UnMach_Root
                If BF.SetFriend(S_o.BOp.Pas) Then
                    AJ(S_o.BOp.Pas & "に「BackTrunkFriend.ky」を配置しました。")
                Else
                    AJ("× " & S_o.BOp.Pas & "に「BackTrunkFriend.ky」を配置出来ませんでした。")
                End If
            Case BFStat.UnMach_Usr
                AJ(S_o.BOp.Pas & "にある「BackTrunkFriend.ky」はユーザー名が違うため更新できません。利用先として問題がない場合、削除後設定画面で「認証更新」を実行してください。")
            Case Else
                AJ(S_o.BOp.Pas & "の「BackTrunkFriend.ky」は問題ありません。")
        End Select
        For Each sf As SFinfo_o1040 In S_o.ALst
            If sf.Fol Then
                Select Case BF(sf.pas)
                    Case BFStat.Non, BFStat.UnMach_Root
                        If BF.SetFriend(sf.pas) Then
                            AJ(sf.pas & "に「BackTrunkFriend.ky」を配置しました。")
                        Else
                            AJ("× " & sf.pas & "に「BackTrunkFriend.ky」を配置出来ませんでした。")
                        End If
                    Case BFStat.UnMach_Usr
                        AJ(sf.pas & "にある「BackTrunkFriend.ky」はユーザー名が違うため更新できません。利用先として問題がない場合、削除後設定画面で「認証更新」を実行してください。")
                    Case Else
                        AJ(sf.pas & "の「BackTrunkFriend.ky」は問題ありません。")
                End Select
            End If
        Next
        EnJ(Windows.Forms.DialogResult.Yes, "認証ファイルの変換が正常に終了しました。")
        Rep(p, "認証ファイル更新完了")

        Return True
    End Function
#End Region

#Region "不整合ログ：バックアップ退避"
    ''' <summary>
    ''' One unit while V is 1024 or below.
    ''' </summary>
    Private Function c10_LgCLean() As Integer
        Return If(V > 1024, 0, 1)
    End Function
    ''' <summary>
    ''' Finds FileLog_*.txt detail files no log entry refers to. Starting from every file GetFiles
    ''' lists, the FName of each entry with FNActve set is removed, and what remains is moved to
    ''' bps. If the log file yields Nothing, every detail file counts as unreferenced.
    ''' </summary>
    Private Function j10_LgCLean() As Boolean
        If V > 1024 Then Return True
        SJ("ログ詳細の調整", "ログ履歴の無くなった詳細ファイルを削除します。")
        Dim lgp As String = Cmb(LPas, "BackTrunk_Lg.xml")
        Dim lg As List(Of String) = GetFiles(LPas, "FileLog_*.txt")
        Try
            Dim llst As List(Of BackTrunk.LogItm) = xload(GetType(List(Of BackTrunk.LogItm)), lgp)
            If llst IsNot Nothing Then
                For Each l As BackTrunk.LogItm In llst
                    ' List.Remove uses String.Equals, so this match is case-sensitive even under
                    ' Option Compare Text.
                    If l.FNActve Then lg.Remove(l.FName)
                Next
            End If
        Catch ex As Exception
            ErJ("ログファイル読み込み（詳細txtの調整用）で例外が発生しました。" & vbCrLf & ex.ToString)
            Return False
        End Try
        If lg.Count = 0 Then
            AJ("ログは問題ありません。（調整なし）")

        Else
            AJ("以下のファイルは[ " & bps & " ]フォルダに移動しました" & vbCrLf & _
                        "不要な場合は削除願います")
            For Each f As String In lg
                AJ(f & " は、ログとのリンクが切れています")
                LMove(f, Cmb(bps, nm(f)))
            Next
            AJ(lg.Count & "件のファイルを移動しました")
        End If

        EnJ(Windows.Forms.DialogResult.Yes, "ログ詳細の調整が正常に終了しました。")
        Rep(p, "ログ詳細の調整完了")
        Return True
    End Function
#End Region

#Region "設定変更"
    ''' <summary>
    ''' One unit while V is 1020 or below.
    ''' </summary>
    Private Function c11_CnfChange() As Integer
        Return If(V > 1020, 0, 1)
    End Function
    ''' <summary>
    ''' Adds the defaults introduced around 1.0.19 and 1.0.20. VCnv1019 sets the warning percentage
    ''' to 5 and the temp folder to the system temp directory. Then a fresh current pending list is
    ''' created and cleared when it reports Actv.
    ''' </summary>
    Private Function j11_CnfChange() As Boolean
        If V > 1020 Then Return True
        SJ("設定変更に伴う初期値追加", "設定変更に伴い、初期値の追加を行います")
        Try
            S_o.BOp.VCnv1019()

        Catch ex As Exception
            ErJ("NTFS ドライブテストでエラーが発生しました。" & vbCrLf & ex.ToString)
            Return False
        End Try
        Try
            BaseM.Mi = New BackTrunk.MiLst(True)
            If BaseM.Mi.Actv Then BaseM.Mi.Clear()
        Catch ex As Exception
            ErJ("未処理リストクリアに失敗しました。" & vbCrLf & ex.ToString)
            Return False
        End Try


        EnJ(Windows.Forms.DialogResult.Yes, "設定変更に伴い初期値の追加を行いました。")
        Rep(p, "設定変更に伴う初期値追加")

        Return True
    End Function

#End Region

#Region "世代管理　属性付き　取得"
    ''' <summary>
    ''' One unit while V is 1022 or below.
    ''' </summary>
    Private Function c12_btbufclean() As Integer
        Return If(V > 1022, 0, 1)
    End Function
    ''' <summary>
    ''' Folder name for the cleanup, fixed once per run from the current time, so every file
    ''' BtbufCut moves lands under one name inside each reserved folder.
    ''' </summary>
    Private ddr12 As String
    ''' <summary>
    ''' Moves leftover *.btBuf temporary files out of the destination tree. BtbufCut walks the tree
    ''' recursively and counts the moves in ic; a count of zero logs nothing beyond the standard
    ''' lines.
    ''' </summary>
    Private Function j12_btbufclean() As Boolean
        If V > 1022 Then Return True
        SJ("一時ファイル　クリーニング", "文字数オーバーなどで一時退避に失敗したファイルを移動します")
        ddr12 = "ver1023_一時ファイル_" & Now.ToString("yyyyMMdd_HHmmss")
        Rep(p, "一時ファイルのクリーニング")
        Dim ic As Integer
        If Not BtbufCut(S_o.BOp.Pas, ic) Then Return False
        If ic > 0 Then
            AJ(ic.ToString & " 件のファイルを移動しました。")
            AJ("移動先：各設定ごとの「" & ddr12 & "」")
        End If


        Rep(p, "一時ファイルのクリーニングが完了しました。")
        EnJ(Windows.Forms.DialogResult.Yes, "一時ファイルのクリーニングが完了しました。")
        Return True
    End Function
    ''' <summary>
    ''' For each GetLLobjs pair, the key with ".btBuf" removed decides the new place by the reserved
    ''' folder it contains. Under 世代管理(BT) the generation prefix is also cut from the name, e.g.
    ''' "…\世代管理(BT)\＜BT002＞a.txt" → "…\世代管理(BT)\a.txt". CD then swaps that folder segment for ddr12
    ''' plus the same folder, and the value is the file that is moved.
    ''' </summary>
    Private Function BtbufCut(ByVal ps As String, ByRef lc As Integer) As Boolean
        Dim dirs As New List(Of String)
        Dim fils As New Dictionary(Of String, String)
        Rep(0, nm(ps) & "を確認中")
        If GetLLobjs(ps, "*.btBuf", fils, dirs) Then
            For Each f As KeyValuePair(Of String, String) In fils
                Dim t As String = BaseM.Rep(f.Key, ".btBuf", Nothing)
                If t.IndexOf("世代管理(BT)") > 0 Then
                    Dim dr As String = BaseM.dr(t)
                    Dim nam As String = nm(t)
                    Dim ix As Integer = GetSK(nam)
                    If ix > 0 Then
                        nam = CutSK(nam)
                    End If
                    t = Cmb(dr, nam)
                    t = CD(t, "世代管理(BT)", Cmb(ddr12, "世代管理(BT)"))
                ElseIf t.IndexOf("バックアップ(BT)") > 0 Then
                    t = CD(t, "バックアップ(BT)", Cmb(ddr12, "バックアップ(BT)"))
                ElseIf t.IndexOf("削除データ(BT)") > 0 Then
                    t = CD(t, "削除データ(BT)", Cmb(ddr12, "削除データ(BT)"))
                End If
                Try
                    ' An LMove returning False stops the whole walk, while an exception only logs
                    ' and continues with the next file.
                    If Not LMove(f.Value, t) Then Return False
                    lc += 1
                    SAJ(lc.ToString("(00)") & "移動しました。" & t)
                Catch ex As Exception
                    ErJ("移動の失敗：" & f.Value & " → " & t)
                    InErr(ex)
                End Try
            Next
            fils.Clear()
            fils = Nothing
        End If

        ' Recurses into every subfolder GetLLobjs reported, carrying the running count lc through
        ' ByRef.
        For Each d As String In dirs
            If Not BtbufCut(d, lc) Then Return False
        Next
        dirs.Clear()
        dirs = Nothing

        Return True
    End Function
    ''' <summary>
    ''' Logs the exception and then each inner exception in turn, outermost first, as separate error
    ''' lines.
    ''' </summary>
    Private Sub InErr(ByVal ex As Exception)
        ErJ(ex.ToString)
        If ex.InnerException IsNot Nothing Then InErr(ex.InnerException)
    End Sub
#End Region

#Region "設定変更"
    ''' <summary>
    ''' One unit while V is 1022 or below, the same threshold as c12.
    ''' </summary>
    Private Function c13_CnfChange() As Integer
        Return If(V > 1022, 0, 1)
    End Function
    ''' <summary>
    ''' When the destination is not a fixed disk (IsFixHDD), turns off the move to the recycle bin
    ''' after generation overflow. This applies to drag-and-drop and to every target, and each
    ''' change is logged. It also sets the pattern Ac.ALP to "*.ts" when it is empty and saves the
    ''' settings.
    ''' </summary>
    Private Function j13_CnfChange() As Boolean
        If V > 1022 Then Return True
        SJ("設定変更に伴う初期値追加", "設定変更に伴い、初期値の追加を行います")


        '世代管理ゴミ箱移動の修正（固定ドライブ以外OFF）
        Dim fix As Boolean = IsFixHDD(S_o.BOp.Pas)
        If S_o.DSKtr AndAlso Not fix Then S_o.DSKtr = False : AJ("＝設定確認＝保存先が固定ディスクではない為、ドラッグ＆ドロップ の世代管理ゴミ箱移動を解除しました。")

        For i As Integer = 0 To S_o.ALst.Count - 1
            ' VCnv1023 returns True only when it actually switched the option off, so only real
            ' changes are logged.
            If S_o.ALst(i).VCnv1023(fix) Then AJ("＝設定確認＝保存先が固定ディスクではない為、" & S_o.ALst(i).Title & " の世代管理ゴミ箱移動を解除しました。")
        Next

        If IsNull(Ac.ALP) Then
            Ac.ALP = "*.ts"
            AcnfSV()
            AJ("＝設定追加＝　自動監視 遅延解除指定追加に伴う初期値の追加")
        End If


        EnJ(Windows.Forms.DialogResult.Yes, "設定変更に伴い初期値の追加を行いました。")
        Rep(p, "設定変更に伴う初期値追加")

        Return True
    End Function
#End Region

#Region "世代管理の名称変更"
    ''' <summary>
    ''' Fifty units: 5 for the search in s1_Exist, 44 spread over the groups converted, and 1 at the
    ''' end; the branch with nothing to convert reports the 44 at once.
    ''' </summary>
    Private Function c14_SKDChange() As Integer
        Return If(V > 1024, 0, 50)
    End Function
    ''' <summary>
    ''' Renames generation files from the old layout, where a "＜BTn＞" prefix sits on the name in one
    ''' folder, to per-generation subfolders named by SetSKC that hold the original name. s1_Exist
    ''' groups the files and s2_Cnvrt converts the groups whose numbering is consistent. Leftover
    ''' groups go to the user: Yes renumbers them by date, No opens the folders and cancels, and
    ''' Cancel stops.
    ''' </summary>
    Private Function j14_SKDChange() As Boolean
        If V > 1024 Then Return True
        SJ("世代管理ファイル名の変更", "世代管理保存ファイル名の洗い替え処理を開始します。")
        Dim nmlst As New List(Of List(Of BItem))

        If s1_Exist(S_o.BOp.Pas, nmlst) Then
            Dim j As Integer
            SAJ("世代管理ファイル名変換　対象一覧")
            Dim nmc As Integer = 0
            ' Each group that is removed adds pc, so 44 units are shared among the groups found.
            ' For example, p = 1 with 4 groups gives 11 per group.
            Dim pc As Double = p * 44 / nmlst.Count
            For Each l As List(Of BItem) In nmlst
                j += l.Count
            Next
            AJ("要確認 " & nmlst.Count.ToString & " 種類(" & j.ToString & "件)")
            j = 0
            ' s2_Cnvrt returns True while groups remain, so the user is asked about the leftovers.
            ' After s4_ReRn succeeds the list is empty, and the next s2_Cnvrt call returns False,
            ' which ends the loop.
            Do While s2_Cnvrt(nmlst, pc, j)
                Select Case s3_DiaLo(nmlst)
                    Case MsgBoxResult.Yes
                        SAJ("世代管理ファイル名変換　不整合ファイル日付連番のやり直し")
                        If s4_ReRn(nmlst, pc, nmc) Then
                            AJ(nmc.ToString & " 件の不整合ファイル名を変換しました。")
                        Else
                            ErJ("世代管理ファイル名の変更に失敗しました。")
                            Return False
                        End If

                    Case MsgBoxResult.No
                        Using ps As New Process

                            ' Works from the last group to the first. It opens the folder of each
                            ' group's first file and then asks through s3_loop whether to
                            ' continue; i is how many groups remain after this one.
                            For i As Integer = nmlst.Count - 1 To 0 Step -1

                                With ps
                                    .StartInfo.UseShellExecute = True
                                    .StartInfo.ErrorDialog = True
                                    .StartInfo.FileName = dr(nmlst(i)(0).Pas)
                                    .Start()
                                End With

                                If Not s3_loop(nmlst(i)(0), i) Then Exit For
                            Next
                        End Using
                        ErJ("世代管理ファイル名の変更をキャンセルしました。")
                        Return False
                    Case Else
                        ErJ("世代管理ファイル名の変更をキャンセルしました。")
                        Return False
                End Select
            Loop
            ' A group left in nmlst without a cancel is one whose folder or move failed.
            If nmlst.Count > 0 AndAlso Not BW_c() Then ErJ("世代管理ファイル名の変更に失敗しました。") : Return False
            If j > 0 Then AJ(j.ToString & " 件のファイルを変換しました。")
        Else
            Rep(p * 44, "変換対象なし")
            AJ("変換対象はありませんでした。")
        End If

        If BW_c() Then Return False
        EnJ(Windows.Forms.DialogResult.Yes, "世代管理保存ファイル名の洗い替え処理が完了しました。")
        Rep(p, "世代管理ファイル名の変換 終了")

        Return True
    End Function
    ''' <summary>
    ''' Reads the number from a "＜BTn＞name" file name, e.g. "＜BT03＞a.txt" → 3 (the digits sit
    ''' between index 3 and the closing bracket). Returns 0 when the prefix or the closing bracket
    ''' is missing, or when the text between them is not numeric.
    ''' </summary>
    Friend Shared Function GetSK(ByVal fn As String) As Integer
        If Not fn.StartsWith("＜BT", StringComparison.CurrentCultureIgnoreCase) Then Return 0
        Dim si As Integer = fn.IndexOf("＞")
        If si < 0 Then Return 0

        Dim t As String = fn.Substring(3, si - 3)
        If Not IsNumeric(t) Then Return 0
        Return CInt(t)
    End Function
    ''' <summary>
    ''' Drops the "＜BTn＞" prefix, e.g. "＜BT03＞a.txt" → "a.txt". Names without the prefix or the
    ''' closing bracket come back unchanged.
    ''' </summary>
    Private Shared Function CutSK(ByVal fn As String) As String
        If Not fn.StartsWith("＜BT", StringComparison.CurrentCultureIgnoreCase) Then Return fn
        Dim si As Integer = fn.IndexOf("＞")
        If si < 0 Then Return fn
        Return fn.Substring(si + 1)
    End Function
    ''' <summary>
    ''' Looks for 世代管理(BT) directly under each destination folder (one per target after j5) and
    ''' collects prefixed files from each, recursively. Returns True when at least one group was
    ''' found, and reports 5 units either way unless cancelled.
    ''' </summary>
    Private Function s1_Exist(ByVal ps As String, ByRef nmlst As List(Of List(Of BItem))) As Boolean
        Rep(0, "変換対象を検索しています。")
        Dim ds As List(Of String) = GetDirs(ps)
        Dim s As New List(Of String)
        For Each d As String In ds
            Dim t As String = Cmb(d, "世代管理(BT)")
            If Dexst(t) Then s.Add(t)
        Next
        ds.Clear() : ds = Nothing

        For Each d As String In s
            If BW_c() Then Return False
            s1_OExist(d, nmlst)
        Next
        Rep(p * 5, "世代管理変換対象の取得終了")
        Return If(nmlst.Count > 0, True, False)
    End Function
    ''' <summary>
    ''' Files are handled before subfolders, so each folder's groups are complete before the walk
    ''' descends. Only BItem entries matching "＜BT*＞*" are taken, and a cancel leaves nmlst partly
    ''' filled.
    ''' </summary>
    Private Sub s1_OExist(ByVal sps As String, ByRef nmlst As List(Of List(Of BItem)))

        Dim bsi As List(Of wItem) = GetBObjs(sps)
        For Each bi As wItem In bsi
            If BW_c() Then Exit Sub
            If bi.GetType Is GetType(BItem) AndAlso bi.nm Like "＜BT*＞*" Then
                s1_AddLst(bi, nmlst)
            End If
        Next
        For Each bi As wItem In bsi
            If BW_c() Then Exit Sub
            If bi.GetType Is GetType(BdItem) Then s1_OExist(bi.Pas, nmlst)
        Next


    End Sub
    ''' <summary>
    ''' Puts a file into the group whose first member has the same ps and the same unprefixed name,
    ''' or starts a new group. For example, "＜BT01＞a.txt" and "＜BT02＞a.txt" in one folder share a
    ''' group, while "＜BT01＞b.txt" opens another.
    ''' </summary>
    Private Shared Sub s1_AddLst(ByVal si As BItem, ByRef nmlst As List(Of List(Of BItem)))
        Dim fn As String = CutSK(si.nm)
        For i As Integer = 0 To nmlst.Count - 1
            If s1_nmAdd(fn, si, nmlst(i)) Then Exit Sub
        Next
        Dim lb As New List(Of BItem)
        lb.Add(si)
        nmlst.Add(lb)
    End Sub
    ''' <summary>
    ''' A file whose full name already occurs in the group is not added a second time, but True
    ''' still tells the caller it has been placed.
    ''' </summary>
    Private Shared Function s1_nmAdd(ByVal fn As String, ByVal si As BItem, ByRef lst As List(Of BItem)) As Boolean
        If si.ps <> lst(0).ps Then Return False
        If fn <> CutSK(lst(0).nm) Then Return False
        For i As Integer = 0 To lst.Count - 1
            If si.nm = lst(i).nm Then Return True
        Next
        lst.Add(si)
        Return True
    End Function
    ''' <summary>
    ''' Walks the groups from the end, so RemoveAt(i) does not shift the ones still to visit. A
    ''' group flagged by s2_nmCnv (e = True) is kept for the user, and a move failure returns False
    ''' with groups still listed.
    ''' </summary>
    Private Function s2_Cnvrt(ByRef nmlst As List(Of List(Of BItem)), ByVal pc As Double, ByRef nmc As Integer) As Boolean
        For i As Integer = nmlst.Count - 1 To 0 Step -1
            If BW_c() Then Return False
            Dim e As Boolean = False
            If Not s2_nmCnv(nmlst(i), nmc, e) Then Return False
            If Not e Then Rep(pc, nmlst(i)(0).nm & " 変換") : nmlst.RemoveAt(i)
        Next
        Return If(nmlst.Count > 0, True, False)
    End Function
    ''' <summary>
    ''' A group holding both two-digit ("＜BT##＞") and three-digit ("＜BT###＞") prefixes has mixed
    ''' numbering, so it is left for the user (ex = True, nothing moved). Otherwise each file moves
    ''' into the SetSKC folder for its GetSKC number and keeps its unprefixed name, e.g.
    ''' "＜BT002＞a.txt" → &lt;folder&gt;\&lt;SetSKC(2)&gt;\a.txt.
    ''' </summary>
    Private Function s2_nmCnv(ByRef lst As List(Of BItem), ByRef nmc As Integer, ByRef ex As Boolean) As Boolean
        Dim flg As Boolean = False
        Dim flgg As Boolean = False
        For Each b As BItem In lst
            If b.nm Like "＜BT###＞*" Then flgg = True

            If b.nm Like "＜BT##＞*" Then flg = True  '１世代にファイル名変換前のものが存在している
        Next
        If flg Then
            If flgg Then
                ex = True
                Return True
            End If
        End If
        For Each b As BItem In lst
            Dim skc As Integer = NativeMethods.GetSKC(b.nm)
            Dim dbf As String = Cmb(b.ps, NativeMethods.SetSKC(skc))
            If Not Dexst(dbf) AndAlso Not MD("", dbf) Then Return False
            Dim d As String = Cmb(dbf, CutSK(b.nm))
            If Not LMove(b.Pas, d) Then Return False
            SAJ(b.Pas & " → " & d) : nmc += 1
        Next
        Return True
    End Function
    ''' <summary>
    ''' Counts groups and files for the prompt and returns the Yes, No or Cancel answer that j14
    ''' acts on.
    ''' </summary>
    Private Shared Function s3_DiaLo(ByRef nmlst As List(Of List(Of BItem))) As MsgBoxResult
        Dim c As Integer
        For Each l As List(Of BItem) In nmlst
            c += l.Count
        Next

        Dim t As String = "世代管理の名称不整合が " & nmlst.Count.ToString("0種類") & _
                       c.ToString("（0件）") & "発生しました。以下から対応方法をご検討ください。" & vbCrLf & _
                       "[ はい ]: 番号を順番に振り直します。（標準）" & vbCrLf & _
                       "[ いいえ ]: 対象のファイルを確認し問題のファイルを移動します。" & vbCrLf & _
                       "　　　　＊エクスプローラーが起動し、変換処理はキャンセルします。" & vbCrLf & _
                       "　　　　　(対象を更新している時はこちらを選択してください。)" & vbCrLf & _
                       "[ キャンセル ]: 今はやめておきます。（終了します）"
        Return MbxWync("不整合ファイル調整の開始", t)
    End Function
    ''' <summary>
    ''' With groups still left, the message adds how many remain. The OK/Cancel answer decides
    ''' whether j14 opens the next folder.
    ''' </summary>
    Private Shared Function s3_loop(ByRef f As BItem, ByVal i As Integer) As Boolean
        If i > 0 Then
            Return MbxWoc("世代管理シフト", "[ フォルダ ] " & f.ps & vbCrLf & _
                       "[ ファイル ] " & f.nm & vbCrLf & _
                       "上記ファイルにて不整合が発生しています。同じ番号のファイルが存在する場合は、名前を変更するか別の場所に移動してください。" & vbCrLf & _
                       "(あと" & i.ToString("0件)") & "の不整合が存在します。続行する場合はOKをクリックしてください。")
        Else
            Return MbxWoc("世代管理シフト", "[ フォルダ ] " & f.ps & vbCrLf & _
                       "[ ファイル ] " & f.nm & vbCrLf & _
                       "上記ファイルにて不整合が発生しています。同じ番号のファイルが存在する場合は、名前を変更するか別の場所に移動してください。")
        End If
    End Function
    ''' <summary>
    ''' Renumbers every remaining group and removes each group that succeeds. Returns True only when
    ''' no group is left, so a single failure makes j14 report the step as failed.
    ''' </summary>
    Private Function s4_ReRn(ByRef nmlst As List(Of List(Of BItem)), ByVal pc As Double, ByRef exc As Integer) As Boolean
        For i As Integer = nmlst.Count - 1 To 0 Step -1
            If BW_c() Then Return False
            If s4_nmRn(nmlst(i), exc) Then
                Rep(pc, nmlst(i)(0).nm & " 変換")
                nmlst.RemoveAt(i)
            End If
        Next
        Return If(nmlst.Count = 0, True, False)
    End Function
    ''' <summary>
    ''' Sorts by lwd with the newest first (cmpr compares y to x) and numbers from 1. For example,
    ''' lwd values 30, 10 and 20 become generations 1 (30), 2 (20) and 3 (10).
    ''' </summary>
    Private Function s4_nmRn(ByRef lst As List(Of BItem), ByRef exc As Integer) As Boolean
        lst.Sort(AddressOf cmpr)
        Dim ic As Integer = 1
        For Each b As BItem In lst
            Dim dr As String = Cmb(b.ps, NativeMethods.SetSKC(ic))
            If Not Dexst(dr) AndAlso Not MD("", dr) Then Return False
            Dim d As String = Cmb(dr, CutSK(b.nm))
            If Not LMove(b.Pas, d) Then Return False

            SAJ(b.Pas & " → " & d) : exc += 1
            ic += 1
        Next
        Return True
    End Function
    Private Function cmpr(ByVal x As BItem, ByVal y As BItem) As Integer
        Return y.lwd.CompareTo(x.lwd)
    End Function

#End Region

#Region "世代管理　属性付き　取得"
    ''' <summary>
    ''' One unit while V is 1024 or below.
    ''' </summary>
    Private Function c15_DrAtt() As Integer
        Return If(V > 1024, 0, 1)
    End Function
    ''' <summary>
    ''' Clears System, Hidden or ReadOnly attributes from each target's three reserved folders and
    ''' from the first-level subfolders of its deleted-data folder. The same set is then handled for
    ''' drag-and-drop. Missing folders are skipped, and the first failure stops the step.
    ''' </summary>
    Private Function j15_DrAtt() As Boolean
        If V > 1024 Then Return True
        SJ("保存フォルダの属性確認", "保存先フォルダにシステム属性が付加されていないか確認します")
        For Each sf As SFinfo_o1040 In S_o.ALst
            If BW_c() Then Return False
            If Not AttSysCut(Cmb(S_o.BOp.Pas, Cmb(sf.Title, "バックアップ(BT)"))) Then Return False
            If Not AttSysCut(Cmb(S_o.BOp.Pas, Cmb(sf.Title, "世代管理(BT)"))) Then Return False
            Dim dlt As String = Cmb(S_o.BOp.Pas, Cmb(sf.Title, "削除データ(BT)"))
            If Not AttSysCut(dlt) Then Return False
            For Each dirs As String In GetDirs(dlt)
                If Not AttSysCut(dirs) Then Return False
            Next
        Next

        If Not AttSysCut(Cmb(S_o.BOp.Pas, Cmb("ドラッグ＆ドロップ", "バックアップ(BT)"))) Then Return False
        If Not AttSysCut(Cmb(S_o.BOp.Pas, Cmb("ドラッグ＆ドロップ", "世代管理(BT)"))) Then Return False
        Dim ddlt As String = Cmb(S_o.BOp.Pas, Cmb("ドラッグ＆ドロップ", "削除データ(BT)"))
        If Not AttSysCut(ddlt) Then Return False
        For Each dirs As String In GetDirs(ddlt)
            If Not AttSysCut(dirs) Then Return False
        Next

        Rep(p, "保存フォルダの属性確認が完了しました。")
        EnJ(Windows.Forms.DialogResult.Yes, "保存フォルダの属性確認が完了しました。")

        Return True
    End Function
    ''' <summary>
    ''' When any of System, Hidden or ReadOnly is set, all attributes are cleared with SetAt(ps, 0);
    ''' folders without them are left untouched. A missing path counts as success.
    ''' </summary>
    Private Function AttSysCut(ByVal ps As String) As Boolean
        Rep(0, ps & " の属性確認")
        If Not Dexst(ps) Then Return True
        Dim at As IO.FileAttributes = GetAt(ps)
        Select Case True
            Case (at And IO.FileAttributes.System) = IO.FileAttributes.System, (at And IO.FileAttributes.Hidden) = IO.FileAttributes.Hidden, (at And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly
                Try
                    SetAt(ps, 0)
                    SAJ(ps & " のシステム属性を解除しました。")
                Catch ex As Exception
                    ErJ("[ " & ps & " ] の属性設定に失敗しました。" & vbCrLf & ex.ToString)
                    Return False
                End Try

        End Select
        Return True
    End Function

#End Region

#Region "設定変更"
    ''' <summary>
    ''' One unit while V is 1024 or below.
    ''' </summary>
    Private Function c16_CnfChange() As Integer
        Return If(V > 1024, 0, 1)
    End Function
    ''' <summary>
    ''' Marks the key file as enabled (BFActv) on every folder target through VCnv1024 and on the
    ''' destination options. Any exception stops the step as a failure.
    ''' </summary>
    Private Function j16_CnfChange() As Boolean
        If V > 1024 Then Return True
        SJ("設定変更（ドライブ情報）追加", "設定変更（ドライブ情報）に伴い、初期値の追加を行います")


        For i As Integer = 0 To S_o.ALst.Count - 1
            Try
                S_o.ALst(i).VCnv1024()
            Catch ex As Exception
                ErJ(ex.ToString)
                Return False
            End Try

        Next

        Try
            S_o.BOp.VCnv1024()
        Catch ex As Exception
            ErJ(ex.ToString)
            Return False
        End Try

        EnJ(Windows.Forms.DialogResult.Yes, "設定変更（ドライブ情報）に伴い初期値の追加を行いました。")
        Rep(p, "設定変更（ドライブ情報）追加")

        Return True
    End Function
#End Region


#Region "設定変更（nas 対応： パスを共有名パスに統一）"
    ''' <summary>
    ''' One unit below 1042; c18 uses the same bound.
    ''' </summary>
    Private Function c17_CnfPathChange() As Integer
        Return If(V >= 1042, 0, 1)

    End Function
    ''' <summary>
    ''' Builds the new settings S from S_o through nCnf. A destination whose file system comes back
    ''' as fail is kept, but the step is flagged Ignore so the user sets the destination again. From
    ''' here on j19 and j20 work on S rather than S_o.
    ''' </summary>
    Private Function j17_CnfPathChange() As Boolean
        If V >= 1042 Then Return True
        SJ("設定変更（NAS対応）変更", "設定変更（NAS対応）に伴い、パス情報の保存方法を変更します")


        Try
            S = S_o.nCnf
            If S.Btp.Fsys = FsysType.fail Then
                AJ("保存先のファイルシステム取得に失敗しました。" & vbCrLf & "ファイルシステムが正常に判定出来ていない可能性があります。" & vbCrLf & _
                   "設定ー「全般」で保存先を再設定してください。")
                EnJ(Windows.Forms.DialogResult.Ignore, "保存先の再設定が必用です。（起動後確認が必用です）")
            Else
                EnJ(Windows.Forms.DialogResult.Yes, "設定変更（NAS対応）に伴い、パス情報の保存方法を変更しました。")
            End If
            Rep(p, "設定変更（NAS対応）変更")

            Return True
        Catch ex As Exception
            ErJ(ex.ToString)
            Return False
        End Try


    End Function
#End Region

#Region "設定変更（自動更新追加）"
    Private Function c18_AppCnfAdd() As Integer
        Return If(V >= 1042, 0, 1)

    End Function
    ''' <summary>
    ''' Adds "*.xlsx" to Ac.AFC when it is not already there. A "|" separator is added unless the
    ''' list is empty or already ends with one, e.g. "*.docx" → "*.docx|*.xlsx". Contains is a plain
    ''' substring test.
    ''' </summary>
    Private Function j18_AppCnfAdd() As Boolean
        If V >= 1042 Then Return True
        SJ("設定変更　自動更新追加", "自動更新機能変更に伴う特定アプリケーションの追加")


        Try
            If Not Ac.AFC.Contains("*.xlsx") Then
                If IsNull(Ac.AFC) Then
                    Ac.AFC = "*.xlsx"
                Else
                    If Ac.AFC.EndsWith("|") Then
                        Ac.AFC &= "*.xlsx"
                    Else
                        Ac.AFC &= "|*.xlsx"
                    End If
                End If
                AJ("自動バックアップ即時コピーにエクセル（*.xlsx）を追加しました。")
            End If

            EnJ(Windows.Forms.DialogResult.Yes, "自動更新機能変更に伴う特定アプリケーションの拡張子を追加しました。")
            Rep(p, "設定変更　自動更新追加")

            Return True
        Catch ex As Exception
            ErJ(ex.ToString)
            Return False
        End Try


    End Function
#End Region

#Region "認証ファイルの整理"
    ''' <summary>
    ''' One unit below 1070.
    ''' </summary>
    Private Function c19_BTFriendClr() As Integer
        Return If(V >= 1070, 0, 1)
    End Function
    ''' <summary>
    ''' For the destination and every target whose BFAuth is off, removes the key file with
    ''' BF.RmvFriend. A failed removal only downgrades the result to Ignore, so the chain continues.
    ''' </summary>
    Private Function j19_BTFriendClr() As Boolean
        If V >= 1070 Then Return True
        SJ("認証ファイルの整理", "認証設定にあわせて「BackTrunkFriend.ky」を整理します。")


        Try

            Dim r As DialogResult = Windows.Forms.DialogResult.Yes
            If Not S.Btp.BFAuth Then
                If BF.RmvFriend(S.Btp.Pas) Then
                    SAJ(S.Btp.Pas & " の「BackTrunkFriend.ky」を整理しました。")
                Else
                    r = Windows.Forms.DialogResult.Ignore
                    AJ(S.Btp.Pas & " の「BackTrunkFriend.ky」の整理に失敗しました。" & vbCrLf & "認証ファイルのユーザーが一致しません。")
                End If

            End If
            For Each sf As SFinfo In S.ALst
                If Not sf.Btp.BFAuth Then
                    If BF.RmvFriend(sf.Btp.Pas) Then
                        SAJ(sf.Btp.Pas & " の「BackTrunkFriend.ky」を整理しました。")
                    Else
                        r = Windows.Forms.DialogResult.Ignore
                        AJ(sf.Btp.Pas & " の「BackTrunkFriend.ky」の整理に失敗しました。" & vbCrLf & "認証ファイルのユーザーが一致しません。")
                    End If

                End If
            Next
            EnJ(r, "認証ファイルの整理を実施しました。" & If(r = Windows.Forms.DialogResult.Ignore, vbCrLf & "一部整理できないファイルが存在しました。起動後メッセージが表示されます。", ""))
            Rep(p, "認証ファイルの整理")

            Return True
        Catch ex As Exception
            ErJ(ex.ToString)
            Return False
        End Try


    End Function
#End Region

#Region "ごみ箱移動問題解決：データクリア"
    ''' <summary>
    ''' Weight is LSIO.GetDC of the destination with "*". RcyCln reports p once per target and once
    ''' per destination folder that no target claims.
    ''' </summary>
    Private Function c20_RECYCLEClr() As Integer
        Return If(V >= 1080, 0, LSIO.GetDC(S.Btp.Pas, "*"))
    End Function
    ''' <summary>
    ''' Calls Ksn on the path object of every folder target, the destination and the temp path, then
    ''' cleans up recycle-bin copies through RcyCln.
    ''' </summary>
    Private Function j20_RECYCLEClr() As Boolean
        If V >= 1080 Then Return True
        SJ("バックアップデータの整理", "誤って作成されたゴミ箱情報を整理します。")

        For i As Integer = 0 To S.ALst.Count - 1
            With S.ALst(i)
                If .Dir Then .Btp.Ksn()
            End With
        Next
        S.Btp.Ksn()
        S.Tmp.Ksn()
        SAJ("設定にOS別対象外データを追加しました。")

        If Not RcyCln() Then Return False

        EnJ(Windows.Forms.DialogResult.Yes, "ごみ箱関連の設定及びデータを整理しました。")

        Return True
    End Function

    ''' <summary>
    ''' Needs an available destination (ACTV() = 0). It converts recycle-bin copies inside the
    ''' backup and generation folders of targets whose path is a drive root, then of destination
    ''' folders no target claims. System Volume Information copies are moved aside by Mvss. The
    ''' three flags record what happened, for the note file and the warning at the end.
    ''' </summary>
    Private Function RcyCln() As Boolean
        Try
            If S.Btp.ACTV() <> 0 Then
                ErJ("保存先[" & S.Btp.Pas & "]は、現在利用できません。" & vbCrLf & "接続を確認してから再度実行してください。")
                Return False
            End If
            ' OS major version below 6 uses the older bin layout "RECYCLER"; later versions use
            ' "$RECYCLE.BIN" with $I/$R pairs, and each layout gets its own converter.
            Dim xp As Boolean = Environment.OSVersion.Version.Major < 6
            Dim rcn As String = If(xp, "RECYCLER", "$RECYCLE.BIN")
            Dim svi As Boolean = False
            Dim rcy As Boolean = False
            Dim skm As Boolean = False
            Dim dbf As String = Cmb(S.Btp.Pas, "自動更新不整合データ")
            Dim c As Integer = 1
            ' Finds a fresh folder for unresolved data. For example, when the base name and "(1)"
            ' both exist, "(2)" is used.
            While Dexst(dbf)
                dbf = Cmb(S.Btp.Pas, "自動更新不整合データ(" & c & ")")
                c += 1
            End While

            For Each sf As SFinfo In S.ALst
                If IsRoot(sf.Btp.Pas) Then
                    Dim bdr As String = Cmb(Cmb(S.Btp.Pas, sf.Title, "バックアップ(BT)"), rcn)
                    Dim sdr As String = Cmb(Cmb(S.Btp.Pas, sf.Title, "世代管理(BT)"), rcn)
                    If Dexst(bdr) Then
                        For Each d As String In GetDirs(bdr)
                            If xp Then
                                CnvRcycXP(skm, rcy, sf, d, dbf)
                            Else
                                CnvRcycV7(skm, rcy, sf, d, dbf)
                            End If
                        Next
                        ' Once its contents are converted, the bin-copy folder itself is passed to
                        ' Trash.
                        Trash(bdr, False)
                    End If
                    If Dexst(sdr) Then
                        For Each d As String In GetDirs(sdr)
                            If xp Then
                                CnvSKRcycXP(skm, rcy, sf, d, dbf)
                            Else
                                CnvSKRcycV7(skm, rcy, sf, d, dbf)
                            End If
                        Next
                        Trash(sdr, False)
                    End If
                    If Not Mvss(svi, Cmb(S.Btp.Pas, sf.Title, "バックアップ(BT)"), Cmb(dbf, sf.Title, "バックアップ(BT)")) Then Return False
                    If Not Mvss(svi, Cmb(S.Btp.Pas, sf.Title, "世代管理(BT)"), Cmb(dbf, sf.Title, "世代管理(BT)")) Then Return False
                End If
                Rep(p, sf.Title & " 不整合データの確認")
            Next

            For Each ds As String In GetDirs(S.Btp.Pas)
                Dim sfx As SFinfo = Nothing
                ' Folders for which S.GetSFt returns False get the same cleanup through the
                ' overloads without a target, so none of their items are put back into a
                ' generation history.
                If Not S.GetSFt(nm(ds), sfx) Then
                    Dim bdr As String = Cmb(ds, "バックアップ(BT)", rcn)
                    Dim sdr As String = Cmb(ds, "世代管理(BT)", rcn)
                    If Dexst(bdr) Then
                        For Each d As String In GetDirs(bdr)
                            If xp Then
                                CnvRcycXP(rcy, d, Cmb(dbf, nm(ds)))
                            Else
                                CnvRcycV7(rcy, d, Cmb(dbf, nm(ds)))
                            End If
                        Next
                        Trash(bdr, False)
                    End If
                    If Dexst(sdr) Then
                        For Each d As String In GetDirs(sdr)
                            If xp Then
                                CnvSKRcycXP(rcy, d, Cmb(dbf, nm(ds)))
                            Else
                                CnvSKRcycV7(rcy, d, Cmb(dbf, nm(ds)))
                            End If
                        Next
                        Trash(sdr, False)
                    End If
                    If Not Mvss(svi, Cmb(ds, "バックアップ(BT)"), Cmb(dbf, nm(ds), "バックアップ(BT)")) Then Return False
                    If Not Mvss(svi, Cmb(ds, "世代管理(BT)"), Cmb(dbf, nm(ds), "世代管理(BT)")) Then Return False
                    Rep(p, nm(ds) & " 不整合データの確認")
                End If
            Next

            ' The folder exists only if some item was moved there, so the note is written and the
            ' folder opened only when there is something to review.
            If Dexst(dbf) Then
                IO.File.WriteAllText(Cmb(dbf, "このフォルダについて.txt"), If(rcy, Rcyc(), "") & If(svi, Svinfo(), "") & "お手数をお掛けして申し訳ありません。" & vbCrLf & "quadero　2012/3/17")
                Shexec(dbf, "")
            End If
            ' The warning names only what happened: skm means items went back into generations,
            ' and rcy or svi means data was left in the unresolved folder.
            If skm OrElse rcy OrElse svi Then
                MbxWar("自動更新不整合データ", "御迷惑をお掛けしております。" & vbCrLf & "自動更新時の不整合データを検知しました。" & vbCrLf & _
                       If(skm, "判定可能なデータは世代管理に移動しました。" & vbCrLf, "") & _
                       If(rcy OrElse svi, dbf & " に解決出来なかったデータを移動しました。" & vbCrLf & "該当する問題点は " & dbf & "\このフォルダについて.txt に詳細と対応方法を記入しました。ご確認の上対応願います。" & vbCrLf, "") & _
                       "対象ファイルについては、バージョンアップログをご確認願います。")
            End If
            Return True
        Catch ex As Exception
            ErJ(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Explanation text written into the note when rcy is set, describing the recycle-bin copies.
    ''' </summary>
    Private Shared Function Rcyc() As String
        Return "御迷惑をお掛けして申し訳ありません。Ver 1.0.7.0 以前のバージョンで発生していた問題になります。" & vbCrLf & vbCrLf & _
               "＜自動バックアップで「ゴミ箱に移動したデータが削除扱いとならない問題」＞" & vbCrLf & vbCrLf & _
               vbTab & "設定条件：保存対象にルートディレクトリ（d:\ など）を指定している場合に発生します。" & vbCrLf & vbCrLf & _
               vbTab & "発生状況：自動バックアップでゴミ箱への移動を検知したとき" & vbCrLf & vbCrLf & _
               vbTab & "現象：保存先に「＄RECYCLE.BIN（XP=RECYCLER）」フォルダが作成され、ゴミ箱の内部構成が再現されます。（以下ゴミ箱のコピーと呼称）" & vbCrLf & vbCrLf & _
               vbTab & "影響：世代管理を利用中の場合＝　最終世代がゴミ箱のコピーにある状態になります。" & vbCrLf & vbCrLf & _
               vbTab & vbTab & "　削除移動フォルダ指定時＝　削除フォルダに移動しない為、期限が来てもゴミ箱のコピーにデータが残ります。" & vbCrLf & vbCrLf & _
               vbTab & vbTab & "　削除移動なし(直接削除)時＝　ゴミ箱のコピーにデータが残り続けます。" & vbCrLf & vbCrLf & _
               vbTab & "お願い：存在するファイルをご確認いただき、不要であると認められた場合はフォルダごと削除願います。" & vbCrLf & vbCrLf & vbCrLf & vbCrLf
    End Function

    ''' <summary>
    ''' Explanation text written into the note when svi is set, describing System Volume Information
    ''' copies.
    ''' </summary>
    Private Shared Function Svinfo() As String
        Return "御迷惑をお掛けして申し訳ありません。Ver 1.0.7.0 以前のバージョンで発生していた問題になります。" & vbCrLf & vbCrLf & _
               "＜世代管理で「System Volume Information」が対象になってしまう問題＞" & vbCrLf & vbCrLf & _
               vbTab & "設定条件：保存対象にルートディレクトリ（d:\ など）を指定している場合に発生します。" & vbCrLf & vbCrLf & _
               vbTab & "発生状況：System Volume Information の更新を検知した場合" & vbCrLf & vbCrLf & _
               vbTab & "現象：保存先に「System Volume Information」フォルダが作成され、一部構成が再現されます。" & vbCrLf & vbCrLf & _
               vbTab & "影響：世代管理を利用中の場合＝　更新が頻繁に発生する可能性があります。" & vbCrLf & vbCrLf & _
               vbTab & vbTab & "　削除移動フォルダ指定時＝　発生しません。" & vbCrLf & vbCrLf & _
               vbTab & vbTab & "　削除移動なし(直接削除)時＝　発生しません。" & vbCrLf & vbCrLf & _
               vbTab & "お願い：存在するファイルをご確認いただき、ご自身で作成したファイルが含まれない場合はフォルダごと削除願います。" & vbCrLf & vbCrLf & vbCrLf & vbCrLf
    End Function

    Private Sub CnvRcycV7(ByRef rcy As Boolean, ByVal sdr As String, ByVal dbf As String)
        dbf = Cmb(dbf, "バックアップ(BT)")
        Using trs As New TRSearch
            trs.Load(nm(sdr))
            Dim bl As List(Of wItem) = GetBObjs(sdr)
            For i As Integer = bl.Count - 1 To 0 Step -1
                If bl(i).nm Like "$I*" AndAlso trs.Add(bl(i).Pas) Then bl.RemoveAt(i)
            Next
            For Each w As wItem In bl
                If w.nm Like "$R*" Then
                    Dim ti As TRDicItem = trs(w.nm)
                    If Not IsNothing(ti) Then
                        rcy = True
                        MvDT(w, ti.ps, ti.dd, dbf)
                        Continue For
                    End If
                ElseIf Match(w.nm, "desktop.ini") OrElse Match(w.nm, "thumbs.db") Then
                    Continue For
                End If
                rcy = True
                MvNn(w, dbf)
            Next
        End Using
    End Sub

    Private Sub CnvRcycXP(ByRef rcy As Boolean, ByVal sdr As String, ByVal dbf As String)
        dbf = Cmb(dbf, "バックアップ(BT)")
        Using trs As New TRSearch
            trs.Load(nm(sdr))
            Dim bl As List(Of wItem) = GetBObjs(sdr)
            For Each w As wItem In bl
                Dim ti As TRDicItem = trs(w.nm)
                If Not IsNothing(ti) Then
                    MvDT(w, ti.ps, ti.dd, dbf)
                    rcy = True
                ElseIf Not (Match(w.nm, "desktop.ini") OrElse Match(w.nm, "thumbs.db")) Then
                    MvNn(w, dbf)
                    rcy = True
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Same as CnvRcycV7, but for a generation folder: only the "＜BT001＞" subfolder of the bin copy
    ''' is read, and the results go under 世代管理(BT).
    ''' </summary>
    Private Sub CnvSKRcycV7(ByRef rcy As Boolean, ByVal sdr As String, ByVal dbf As String)
        dbf = Cmb(dbf, "世代管理(BT)")
        Using trs As New TRSearch
            trs.Load(nm(sdr))
            Dim bl As List(Of wItem) = GetBObjs(Cmb(sdr, "＜BT001＞"))
            For i As Integer = bl.Count - 1 To 0 Step -1
                If bl(i).nm Like "$I*" AndAlso trs.Add(bl(i).Pas) Then bl.RemoveAt(i)
            Next
            For Each w As wItem In bl
                If w.nm Like "$R*" Then
                    Dim ti As TRDicItem = trs(w.nm)
                    If Not IsNothing(ti) Then
                        rcy = True
                        MvDT(w, ti.ps, ti.dd, dbf)
                        Continue For
                    End If
                ElseIf Match(w.nm, "desktop.ini") OrElse Match(w.nm, "thumbs.db") Then
                    Continue For
                End If
                rcy = True
                MvNn(w, dbf)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' XP variant for generations. Entries without a record are moved by name into a no-info
    ''' folder, and the explanatory text file is written when that folder is first created.
    ''' </summary>
    Private Sub CnvSKRcycXP(ByRef rcy As Boolean, ByVal sdr As String, ByVal dbf As String)
        dbf = Cmb(dbf, "世代管理(BT)")
        Using trs As New TRSearch
            trs.Load(nm(sdr))
            Dim bl As List(Of wItem) = GetBObjs(Cmb(sdr, "＜BT001＞"))
            For Each w As wItem In bl
                Dim ti As TRDicItem = trs(w.nm)
                If Not IsNothing(ti) Then
                    rcy = True
                    MvDT(w, ti.ps, ti.dd, dbf)
                ElseIf Not (Match(w.nm, "desktop.ini") OrElse Match(w.nm, "thumbs.db")) Then
                    rcy = True
                    Dim d As String = Cmb(dbf, "ゴミ箱情報の取得が出来ませんでした")
                    Dim tx As String = Cmb(d, "このフォルダにあるファイルについて")
                    If Not Fexst(d) Then
                        BMD(d)
                        IO.File.WriteAllText(tx, "このフォルダにあるファイルはゴミ箱情報が存在しなかったファイルです。" & vbCrLf & "内容ご確認いただき、不要な場合削除してください。")
                    End If
                    LMove(w.Pas, Cmb(d, w.nm))
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' With a target, trs is loaded with the target's root. When the target keeps generations (SK
    ''' &gt; 0), a recovered item is first offered to MvSK, which puts it back into the real history
    ''' and sets skm. If MvSK returns False, the item is filed by date like in the overloads without
    ''' a target.
    ''' </summary>
    Private Sub CnvRcycV7(ByRef skm As Boolean, ByRef rcy As Boolean, ByVal sf As SFinfo, ByVal sdr As String, ByVal dbf As String)
        dbf = Cmb(dbf, sf.Title, "バックアップ(BT)")
        Using trs As New TRSearch
            trs.Load(sf.Btp.Root, nm(sdr))
            Dim bl As List(Of wItem) = GetBObjs(sdr)
            For i As Integer = bl.Count - 1 To 0 Step -1
                If bl(i).nm Like "$I*" AndAlso trs.Add(bl(i).Pas) Then bl.RemoveAt(i)
            Next
            For Each w As wItem In bl
                If w.nm Like "$R*" Then
                    Dim ti As TRDicItem = trs(w.nm)
                    If Not IsNothing(ti) Then
                        If sf.SK > 0 AndAlso MvSK(sf, w, ti, dbf) Then
                            skm = True
                        Else
                            MvDT(w, ti.ps, ti.dd, dbf)
                            rcy = True
                        End If
                        Continue For
                    End If
                ElseIf Match(w.nm, "desktop.ini") OrElse Match(w.nm, "thumbs.db") Then
                    Continue For
                End If
                MvNn(w, dbf)
                rcy = True
            Next
        End Using
    End Sub

    Private Sub CnvRcycXP(ByRef skm As Boolean, ByRef rcy As Boolean, ByVal sf As SFinfo, ByVal sdr As String, ByVal dbf As String)
        dbf = Cmb(dbf, sf.Title, "バックアップ(BT)")
        Using trs As New TRSearch
            trs.Load(sf.Btp.Root, nm(sdr))
            Dim bl As List(Of wItem) = GetBObjs(sdr)
            For Each w As wItem In bl
                Dim ti As TRDicItem = trs(w.nm)
                If Not IsNothing(ti) Then
                    If sf.SK > 0 AndAlso MvSK(sf, w, ti, dbf) Then
                        skm = True
                    Else
                        MvDT(w, ti.ps, ti.dd, dbf)
                        rcy = True
                    End If
                ElseIf Not (Match(w.nm, "desktop.ini") OrElse Match(w.nm, "thumbs.db")) Then
                    rcy = True
                    Dim d As String = Cmb(dbf, "ゴミ箱情報の取得が出来ませんでした")
                    Dim tx As String = Cmb(d, "このフォルダにあるファイルについて")
                    If Not Fexst(d) Then
                        BMD(d)
                        IO.File.WriteAllText(tx, "このフォルダにあるファイルはゴミ箱情報が存在しなかったファイルです。" & vbCrLf & "（サブフォルダの場合は中に元のファイル名で保管されています）" & vbCrLf & "内容ご確認いただき、不要な場合削除してください。")
                    End If
                    LMove(w.Pas, Cmb(d, w.nm))
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Generation-folder counterpart of the V7 target overload; only "＜BT001＞" of the bin copy is
    ''' read.
    ''' </summary>
    Private Sub CnvSKRcycV7(ByRef skm As Boolean, ByRef rcy As Boolean, ByVal sf As SFinfo, ByVal sdr As String, ByVal dbf As String)
        dbf = Cmb(dbf, sf.Title, "世代管理(BT)")
        Using trs As New TRSearch
            trs.Load(sf.Btp.Root, nm(sdr))
            Dim bl As List(Of wItem) = GetBObjs(Cmb(sdr, "＜BT001＞"))
            For i As Integer = bl.Count - 1 To 0 Step -1
                If bl(i).nm Like "$I*" AndAlso trs.Add(bl(i).Pas) Then bl.RemoveAt(i)
            Next
            For Each w As wItem In bl
                If w.nm Like "$R*" Then
                    Dim ti As TRDicItem = trs(w.nm)
                    If Not IsNothing(ti) Then
                        If sf.SK > 0 AndAlso MvSK(sf, w, ti, dbf) Then
                            skm = True
                        Else
                            MvDT(w, ti.ps, ti.dd, dbf)
                            rcy = True
                        End If
                        Continue For
                    End If
                ElseIf Match(w.nm, "desktop.ini") OrElse Match(w.nm, "thumbs.db") Then
                    Continue For
                End If
                MvNn(w, dbf)
                rcy = True
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Generation-folder counterpart of the XP target overload; only "＜BT001＞" of the bin copy is
    ''' read.
    ''' </summary>
    Private Sub CnvSKRcycXP(ByRef skm As Boolean, ByRef rcy As Boolean, ByVal sf As SFinfo, ByVal sdr As String, ByVal dbf As String)
        dbf = Cmb(dbf, sf.Title, "世代管理(BT)")
        Using trs As New TRSearch
            trs.Load(sf.Btp.Root, nm(sdr))
            Dim bl As List(Of wItem) = GetBObjs(Cmb(sdr, "＜BT001＞"))
            For Each w As wItem In bl
                Dim ti As TRDicItem = trs(w.nm)
                If Not IsNothing(ti) Then
                    If sf.SK > 0 AndAlso MvSK(sf, w, ti, dbf) Then
                        skm = True
                    Else
                        MvDT(w, ti.ps, ti.dd, dbf)
                        rcy = True
                    End If
                ElseIf Not (Match(w.nm, "desktop.ini") OrElse Match(w.nm, "thumbs.db")) Then
                    rcy = True
                    Dim d As String = Cmb(dbf, "ゴミ箱情報の取得が出来ませんでした")
                    Dim tx As String = Cmb(d, "このフォルダにあるファイルについて")
                    If Not Fexst(d) Then
                        BMD(d)
                        IO.File.WriteAllText(tx, "このフォルダにあるファイルはゴミ箱情報が存在しなかったファイルです。" & vbCrLf & "（サブフォルダの場合は中に元のファイル名で保管されています）" & vbCrLf & "内容ご確認いただき、不要な場合削除してください。")
                    End If
                    LMove(w.Pas, Cmb(d, w.nm))
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Moves a copied System Volume Information folder from tr into dbf. A tr that IsRoot accepts
    ''' is skipped. Attributes are reset to Normal recursively so the move can succeed, and a note
    ''' is written inside first. svi is set as soon as the folder exists; the result is False only
    ''' when the move fails.
    ''' </summary>
    Private Function Mvss(ByRef svi As Boolean, ByVal tr As String, ByVal dbf As String) As Boolean
        If IsRoot(tr) Then Return True
        tr = Cmb(tr, "System Volume Information")
        If Not Dexst(tr) Then Return True
        svi = True
        SetAtr(tr)
        Dim tx As String = Cmb(tr, "このフォルダにあるファイルについて.txt")
        If Not Fexst(tx) Then
            IO.File.WriteAllText(tx, "このフォルダにあるファイル(フォルダ)は誤ってコピーされたました。" & vbCrLf & "ご自身で追加したファイルが存在しない場合はフォルダごと削除してください。")
        End If
        If LMove(tr, Cmb(dbf, "System Volume Information")) Then
            SAJ(tr & " を整理移動しました。")
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Sets Normal on the folder, its files and, recursively, its subfolders; if the listing fails,
    ''' only the folder itself is changed.
    ''' </summary>
    Private Sub SetAtr(ByVal tr As String)
        SetAt(tr, IO.FileAttributes.Normal)
        Dim fls As New List(Of String)
        Dim drs As New List(Of String)
        If Not GetFObjs(tr, fls, drs) Then Exit Sub
        For Each f As String In fls
            SetAt(f, IO.FileAttributes.Normal)
        Next
        For Each d As String In drs
            SetAtr(d)
        Next
    End Sub

    ''' <summary>
    ''' Files a recovered item under &lt;dbf&gt;\&lt;name&gt;\&lt;deletion time&gt;\&lt;name&gt;. A
    ''' note holding the original path is written when the name folder is first created. dd is a
    ''' Windows file time, so two deletions of "a.txt" at different times end up side by side in two
    ''' timestamp folders.
    ''' </summary>
    Private Function MvDT(ByVal r As wItem, ByVal tps As String, ByVal dd As Long, ByVal dbf As String) As Boolean
        Dim b As String = Cmb(dbf, nm(tps))
        Dim tx As String = Cmb(b, nm(tps) & "のパス情報.txt")
        If Not Fexst(tx) Then
            BMD(b)
            IO.File.WriteAllText(tx, "このフォルダにあるサブフォルダは削除した時刻ごとにファイルを格納しています。" & vbCrLf & "内容ご確認いただき、不要な場合削除してください。" & vbCrLf & vbCrLf & "ファイルの元あった場所：" & tps)
        End If
        b = Cmb(b, Date.FromFileTime(dd).ToString("yyyy年MM月dd日HH時mm分ss秒"))
        If LMove(r.Pas, Cmb(b, nm(tps))) Then
            SAJ(r.nm & " → " & b & " へ移動しました。")
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Files an item without recycle-bin info under the no-info folder, keeping its own name; the
    ''' note is written once.
    ''' </summary>
    Private Shared Function MvNn(ByVal r As wItem, ByVal dbf As String) As Boolean
        Dim b As String = Cmb(dbf, "ゴミ箱情報の取得が出来ませんでした")
        Dim tx As String = Cmb(b, "このフォルダにあるファイル(サブフォルダ)について.txt")
        If Not Fexst(tx) Then
            BMD(b)
            IO.File.WriteAllText(tx, "このフォルダにあるファイル(サブフォルダ)はゴミ箱情報が存在しませんでした。" & vbCrLf & "内容ご確認いただき、不要な場合削除してください。")
        End If
        Return LMove(r.Pas, Cmb(b, r.nm))
    End Function

    ''' <summary>
    ''' Dispatches on the entry type: a BItem is a single file, and anything else is treated as a
    ''' BdItem folder and walked recursively.
    ''' </summary>
    Private Function MvSK(ByVal sf As SFinfo, ByVal r As wItem, ByVal ti As TRDicItem, ByVal dbf As String) As Boolean
        If r.GetType Is GetType(BItem) Then Return mvskF(sf, CType(r, BItem), ti.ps, ti.dd, dbf)
        Return mvskD(sf, CType(r, BdItem), ti.ps, ti.dd, dbf)
    End Function

    ''' <summary>
    ''' Hands CD the source path, the base it is relative to (the target path itself for a folder
    ''' target, or dr of it for a file target) and &lt;destination&gt;\&lt;title&gt;\&lt;pt&gt;.
    ''' </summary>
    Private Shared Function Psmk(ByVal sf As SFinfo, ByVal ps As String, ByVal pt As String) As String
        Dim a As String = If(sf.Dir, sf.Btp.Pas, dr(sf.Btp.Pas))
        Dim b As String = Cmb(S.Btp.Pas, sf.Title, pt)
        Return CD(ps, a, b)
    End Function

    ''' <summary>
    ''' Places a recovered file into the generation history of its folder. With no existing
    ''' generation, it goes to generation 1. The same time and size on NTFS count as already saved.
    ''' Otherwise it goes right after the last generation that is not older, and the older ones move
    ''' up one. When the history is full and every kept generation is as new or newer, the file is
    ''' treated as expired and not restored.
    ''' </summary>
    Private Function mvskF(ByVal sf As SFinfo, ByVal b As BItem, ByVal tps As String, ByVal dd As Long, ByVal dbf As String) As Boolean
        Dim tar As String = Psmk(sf, dr(tps), "世代管理(BT)")
        Dim sl As List(Of SItem) = BTFO.GetSKDrs(tar, nm(tps))
        ' No existing generation: the file becomes generation 1.
        If sl.Count = 0 Then Return LMove(b.Pas, Cmb(tar, SetSKC(1), nm(tps)))
        Dim sc As Integer = 1
        ' sc ends one past the generation number of the last entry that is not older than b. For
        ' example, generations 1 and 2 newer and generation 3 older give sc = 3.
        For Each si As SItem In sl
            ' Same lwd and size only count as "already saved" on NTFS.
            If b.lwd = si.lwd AndAlso S.Btp.Fsys = FsysType.NTFS AndAlso b.sz = si.sz Then
                SAJ(tps & "(" & ToStrDt(b.lwd) & ") はすでに保存されていました。")
                Return True
            End If
            If b.lwd > si.lwd Then Exit For
            sc = si.sc + 1
        Next
        ' For example, with SK = 3 and three newer generations, sc = 4 > 3, so the file is
        ' reported as expired and not restored.
        If sc > sf.SK Then
            SAJ(tps & "(" & ToStrDt(b.lwd) & ") は保存期間を終了したデータです。")
            Return False
        End If
        ' The history is full, so the shift will drop the oldest generation. The user is asked
        ' before that, once or until Nxt is ticked.
        If sl.Count >= sf.SK Then
            If Not nx Then
                Using cm As New CheckMbx("「ゴミ箱に移動したデータが削除扱いとならない問題」で" & vbCrLf & "御迷惑をお掛けして申し訳ありません。" & vbCrLf & vbCrLf & _
                                         ToStrDt(dd) & " に削除した「" & tps & "」を本来の場所に移動します。" & vbCrLf & vbCrLf & _
                                         " この処理によって一番古い世代があふれるために削除されます。" & vbCrLf & _
                                         " 通常と同じ動作ですが、タイミングを異している為の確認です。" & vbCrLf & _
                                         " 本来の世代位置に移動してもよろしいですか？" & vbCrLf & vbCrLf & _
                                         "　[はい] 本来の世代位置に移動します。 " & vbCrLf & _
                                         "　[いいえ] 不整合データフォルダに日付別に保存します。", "自動更新不整合データの調整を行います。")
                    cm.Icon = My.Resources.Resources.sk
                    yn = cm.ShowDialog = Windows.Forms.DialogResult.Yes
                    nx = cm.Nxt
                End Using
            End If
            If Not yn Then Return False
        End If
        ' Shifts from the oldest down to position sc, so each move frees the slot below it. For
        ' example, with 3 entries and sc = 2, sl(2) moves first and then sl(1), leaving generation
        ' 2 free.
        For i As Integer = sl.Count - 1 To sc - 1 Step -1
            If Not shftF(tar, sl(i), sf) Then Return False
        Next
        sl.Clear()
        sl = Nothing
        If LMove(b.Pas, Cmb(tar, SetSKC(sc), nm(tps))) Then
            SAJ(b.Pas & " → " & Cmb(tar, SetSKC(sc), nm(tps)) & " へ移動しました。")
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' An entry at the last kept generation (sc ≥ SK) is removed. It goes to the recycle bin when
    ''' SKTrsh is set, and is deleted otherwise or when that fails. Any other entry moves to
    ''' generation sc + 1, whose folder is created first.
    ''' </summary>
    Private Function shftF(ByVal tar As String, ByRef si As SItem, ByRef sf As SFinfo) As Boolean
        If si.sc >= sf.SK Then
            If sf.SKTrsh Then
                If Trash(si.Pas, True) Then Return True
                SAJ(si.ps & "はゴミ箱移動できずに削除しました。")
            End If
            Return LSIO.DelF(si.Pas)
        End If
        Dim nc As Integer = si.sc + 1
        Dim ns As New SItem(Cmb(tar, SetSKC(nc)), nc, si.nm)
        If Not BMD(ns.ps) Then Return False
        Return LMove(si.Pas, ns.Pas)
    End Function

    ''' <summary>
    ''' Restores each file of a recovered folder under tps joined with its name, recursing into
    ''' subfolders. The first failure stops the walk, and files already moved stay where they were
    ''' put.
    ''' </summary>
    Private Function mvskD(ByVal sf As SFinfo, ByVal b As BdItem, ByVal tps As String, ByVal dd As Long, ByVal dbf As String) As Boolean
        b.Items = GetBObjs(b.Pas)
        For Each w As wItem In b.Items
            If w.GetType Is GetType(BItem) Then
                If Not mvskF(sf, CType(w, BItem), Cmb(tps, w.nm), dd, dbf) Then Return False
            Else
                If Not mvskD(sf, CType(w, BdItem), Cmb(tps, w.nm), dd, dbf) Then Return False
            End If
        Next
        SAJ(b.Pas & " → " & tps & " として世代管理を実行しました。")
        Return True
    End Function

#End Region

#Region "画面"
    ''' <summary>
    ''' lgs and the list rows share indexes because SJ always adds to both together. The detail hint
    ''' points to the log file only after the worker has finished.
    ''' </summary>
    Private Sub LV_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LV.SelectedIndexChanged
        If LV.SelectedIndices.Count = 0 Then Exit Sub
        With lgs(LV.SelectedIndices(0))
            tLbl.Text = .title
            RpLbl.Text = .rprt
            If .rLst IsNot Nothing Then
                RpLbl.Text &= vbCrLf & "詳細情報が " & .rLst.Count.ToString & "行あります。"
                If Not BW.IsBusy Then RpLbl.Text &= "バージョンアップログで詳細を確認できます。"
            End If
        End With
    End Sub

    Private Sub ClsBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClsBtn.Click
        Close()
    End Sub

    ''' <summary>
    ''' Maps the form's state to the dialog result the caller sees. A running job is cancelled after
    ''' confirmation and gives Cancel. A last entry with None (never started) or a completed reset
    ''' gives No, and anything else gives the last log status.
    ''' </summary>
    Private Sub VupFrm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If BW.IsBusy Then
            If Not MbxWyn("作業中　終了確認", "バージョンアップ作業は終了していません。キャンセルしてBackTrunkを終了します。よろしいですか？") Then
                e.Cancel = True
                Exit Sub
            End If
            BW.CancelAsync()
            DialogResult = Windows.Forms.DialogResult.Cancel
        ElseIf lgs.Last.status = Windows.Forms.DialogResult.None Then
            DialogResult = Windows.Forms.DialogResult.No
        ElseIf rst Then
            DialogResult = Windows.Forms.DialogResult.No
        Else
            DialogResult = lgs.Last.status
        End If
    End Sub

    ''' <summary>
    ''' One button starts the worker and then acts as cancel, decided by its caption. Cancel only
    ''' requests it; the steps notice through BW_c.
    ''' </summary>
    Private Sub JobBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles JobBtn.Click
        If JobBtn.Text = "開始" Then
            Btn_Rst.Enabled = False
            JobBtn.Text = "キャンセル"
            BW.RunWorkerAsync()
        Else
            JobBtn.Enabled = False
            If BW.IsBusy Then BW.CancelAsync()
        End If
    End Sub

    Private Sub HlpPbx_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HlpPbx.Click
        HlpShow("12_vup", "")
    End Sub

    Private Sub SKFrm_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyData = Keys.F1 Then
            HlpShow("12_vup", "")
        End If
    End Sub

    ''' <summary>
    ''' Starts a new log entry and list row. Calls from the worker are passed to the UI thread with
    ''' Invoke, which waits until the call has run, so the entry exists before the next AJ.
    ''' </summary>
    Private Sub SJ(ByVal t As String, ByVal rp As String)
        If Me.InvokeRequired Then
            Me.Invoke(New Ldlg(AddressOf SJ), New Object() {t, rp})
        Else
            lgs.Add(New VrLgItm(t, rp, lgs.Count))
            lgs(lgs.Count - 1).rprt &= vbCrLf & "-----------------------------------------------------------------   "
            LV.Items.Add(New LItm(lgs(lgs.Count - 1)))
        End If
    End Sub

    ''' <summary>
    ''' Appends a line to the current entry. While the worker runs, the text also goes to the
    ''' progress label with a zero increment.
    ''' </summary>
    Private Sub AJ(ByVal rp As String)
        If BW.IsBusy Then Rep(0, rp)
        If Me.InvokeRequired Then
            Me.Invoke(New Adlg(AddressOf AJ), New Object() {rp})
        Else
            lgs(lgs.Count - 1).AJ(rp)
            LV.Items(LV.Items.Count - 1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Adds a detail line to the current entry without touching the progress label, for lists of
    ''' individual moves.
    ''' </summary>
    Private Sub SAJ(ByVal rp As String)
        If Me.InvokeRequired Then
            Me.Invoke(New Adlg(AddressOf SAJ), New Object() {rp})
        Else
            lgs(lgs.Count - 1).SAdd(rp)
            LV.Items(LV.Items.Count - 1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Closes the current entry with a status and marks its row. Later AJ calls still write into
    ''' this entry until the next SJ.
    ''' </summary>
    Private Sub EnJ(ByVal st As DialogResult, ByVal rp As String)
        If BW.IsBusy Then Rep(0, rp)
        If Me.InvokeRequired Then
            Me.Invoke(New stDlg(AddressOf EnJ), New Object() {st, rp})
        Else
            lgs(lgs.Count - 1).EJ(st, rp)
            With CType(LV.Items(LV.Items.Count - 1), LItm)
                .status = st
                .Selected = True
            End With
        End If
    End Sub

    ''' <summary>
    ''' Marks the current entry as No with an error header line; this is the status MainJob returns
    ''' when a step stops.
    ''' </summary>
    Private Sub ErJ(ByVal emsg As String)
        If Me.InvokeRequired Then
            Me.Invoke(New Adlg(AddressOf ErJ), New Object() {emsg})
        Else
            emsg = vbCrLf & "[エラー発生]" & vbCrLf & emsg
            If BW.IsBusy Then Rep(0, emsg)
            lgs(lgs.Count - 1).EJ(Windows.Forms.DialogResult.No, emsg)
            With CType(LV.Items(LV.Items.Count - 1), LItm)
                .status = Windows.Forms.DialogResult.No
                .Selected = True
            End With
        End If
    End Sub

    ''' <summary>
    ''' bk is Static, so it keeps the running total across every call for this form instance, and pi
    ''' = 0 only updates the label. For example, p = 2 and three Rep(p, …) calls report 6.
    ''' </summary>
    Private Sub Rep(ByVal pi As Double, ByVal r As String)
        Static bk As Double = 0
        bk += pi
        BW.ReportProgress(CInt(bk), r)
    End Sub

    ''' <summary>
    ''' Writes the whole log to a file named with V as four digits and the start time of the first
    ''' entry, e.g. V = 1024 → "…V1024UpLg_&lt;yyMMdd_HHmmss&gt;.xml". The link appears only after a
    ''' successful save. The "UpLg_" part is what Bup moves aside on the next upgrade.
    ''' </summary>
    Private Sub vLogSV()
        If lgs.Count = 0 Then Exit Sub
        Dim lp As String = Cmb(LPas, "BackTrunk_V" & V.ToString("0000") & "UpLg_" & lgs(0).dt.ToString("yyMMdd_HHmmss") & ".xml")
        Try
            xsave(lgs, GetType(List(Of VrLgItm)), lp)
            Plbl.Hide()
            LgLnk.Tag = lp
            LgLnk.Visible = True
            LgLnk.BringToFront()
        Catch ex As Exception
            MbxErr("ログ保存　失敗", "バージョンアップログの保存に失敗しました。 " & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The Tag holds the saved log path; it is empty until vLogSV succeeds.
    ''' </summary>
    Private Sub LgLnk_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LgLnk.LinkClicked
        If LgLnk.Tag Is Nothing Then Exit Sub
        Using ps As New Process
            ps.StartInfo.FileName = CStr(LgLnk.Tag)
            ps.Start()
        End Using
    End Sub

    ''' <summary>
    ''' Cancellation check placed between units of work. The Cancel status is logged once per entry,
    ''' so repeated checks add no lines. True makes the caller return False, which MainJob turns
    ''' into Exit Do.
    ''' </summary>
    Private Function BW_c() As Boolean
        If BW.CancellationPending Then
            If lgs(lgs.Count - 1).status <> Windows.Forms.DialogResult.Cancel Then EnJ(Windows.Forms.DialogResult.Cancel, "キャンセルします。")
            Return True
        End If
        Return False
    End Function

    Private Sub BW_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles BW.DoWork
        e.Result = MainJob()
    End Sub

    ''' <summary>
    ''' Values outside 1 to 99 show a full bar, e.g. both 0 and 150 give 100, which also keeps
    ''' Pbr.Value in range when bk overshoots.
    ''' </summary>
    Private Sub BW_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles BW.ProgressChanged
        If e.UserState IsNot Nothing Then Plbl.Text = CStr(e.UserState)
        If e.ProgressPercentage > 0 AndAlso e.ProgressPercentage < 100 Then
            Pbr.Value = e.ProgressPercentage
        Else
            Pbr.Value = 100
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread and adds a final entry describing the outcome. On Yes or Ignore it
    ''' lists steps that did not end Yes as warnings, may start a full sync, and writes the new
    ''' version before saving S and the settings. The log file is written in every case.
    ''' </summary>
    Private Sub BW_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles BW.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            SJ("エラーが発生しました。", "例外により異常終了しました。")
            ErJ(e.Error.ToString)
        ElseIf e.Cancelled Then
            SJ("キャンセルされました。", "キャンセルにより中止しました。")
            EnJ(Windows.Forms.DialogResult.Cancel, "「終了」をクリックしてBackTrunkを終了してください。")
        ElseIf TypeOf e.Result Is DialogResult Then
            Select Case CType(e.Result, DialogResult)
                Case Windows.Forms.DialogResult.Cancel
                    SJ("キャンセルされました。", "キャンセルにより中止しました。")
                    EnJ(Windows.Forms.DialogResult.Cancel, "「終了」をクリックしてBackTrunkを終了してください。")
                Case Windows.Forms.DialogResult.No
                    SJ("問題が発生しました。", "問題発生により中止しました。")
                    ErJ("結果欄に""×""がある作業で問題が発生しています。" & vbCrLf & "対象の行をクリックすると詳細情報が表示されます。" & vbCrLf & "確認後再処理をしてください。")
                Case Windows.Forms.DialogResult.Ignore, Windows.Forms.DialogResult.Yes
                    SJ("正常終了", "すべての作業が正常に終了しました。")
                    ' Starts at 1 to skip the opening entry. The final entry just added is
                    ' excluded by its title.
                    For i As Integer = 1 To LV.Items.Count - 1
                        With lgs(i)
                            If .title <> "正常終了" AndAlso .status <> Windows.Forms.DialogResult.Yes Then
                                AJ(.title & "で警告が発生しています（対象をクリックすると詳細を表示）")
                            End If
                        End With
                    Next
                    AJ("詳細は下の「バージョンアップログファイルを確認する」をクリックすると確認出来ます。")
                    If V = 0 Then
                        If MbxWyn("完全同期　開始確認", "バージョンアップの準備が整いました。これから「完全同期」を実行します。" & vbCrLf & vbCrLf & _
                                  "＊バックアップ保存先フォルダは最新の状態に完全同期されます。" & vbCrLf & _
                                  "＊注意：前バージョンのチェックが含まれますので必ず実行してください。" & vbCrLf & vbCrLf & _
                                  "開始してよろしいですか？" & vbCrLf & vbCrLf & _
                                  "[はい] 続行します。" & vbCrLf & _
                                  "[いいえ] 今は都合が悪いので後で実行します。") Then
                            EnJ(Windows.Forms.DialogResult.OK, "バージョンアップ変換が完了しました。" & vbCrLf & "これからバックアップデータ不整合検証のため、完全同期を開始します。")
                        Else
                            ErJ("バージョンアップ変換が完了しました。" & vbCrLf & "完全同期が終了するまで使用開始することができません。" & vbCrLf & "時間に都合が付いた時、完全同期を実行してください。")
                            ' If the full sync is postponed after an unversioned start, the stored
                            ' version becomes "1003" instead of the running version.
                            Ac.Vrsn = "1003"
                        End If
                    ElseIf V = 1014 Then
                        If MbxWyn("完全同期　開始確認", "現在保存されているバックアップデータの「作成日時」を元ファイルの日時に変更するため、完全同期を実行します。よろしいですか？" & vbCrLf & _
                                  "(後から「完全同期を行う」設定にしてからバックアップを行うこともできます。)") Then
                            EnJ(Windows.Forms.DialogResult.OK, "バージョンアップ変換が完了しました。これより完全同期を開始します。" & vbCrLf & "「終了」をクリックするとバックアップを開始します。")
                        Else
                            EnJ(Windows.Forms.DialogResult.Yes, "バージョンアップ変換が完了しました。" & vbCrLf & "「終了」をクリックするとBackTrunkを開始します。")
                        End If
                        Ac.Vrsn = Application.ProductVersion
                    Else
                        EnJ(Windows.Forms.DialogResult.Yes, "バージョンアップ変換が完了しました。" & vbCrLf & "「終了」をクリックするとBackTrunkを開始します。")
                        Ac.Vrsn = Application.ProductVersion
                    End If
                    S.SV()
                    AcnfSV()
                Case Windows.Forms.DialogResult.None
                    SJ("処理は行われませんでした。", "変換処理を行う必要があります。")
                    ErJ("処理は行われませんでした。" & vbCrLf & "後で再処理をしてください。")
                Case Else
                    SJ("処理は行われませんでした。", "例外により開始できなかった可能性があります。")
                    ErJ("開始することができませんでした。" & vbCrLf & "確認後再処理をしてください。")
            End Select
        Else
            SJ("処理は行われませんでした。", "例外により開始できなかった可能性があります。")
            ErJ("開始することができませんでした。" & vbCrLf & "確認後再処理をしてください。")
        End If
        JobBtn.Hide()
        vLogSV()
    End Sub

    ''' <summary>
    ''' Brings the dialog to the front whenever it is shown and lets pending messages run.
    ''' </summary>
    Private Sub VupFrm_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Activate()
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' After confirmation, RstBup moves the old settings aside, auto start is turned off and rst
    ''' makes FormClosing return No. If RstBup fails, the button stays disabled and the error is
    ''' shown in the log.
    ''' </summary>
    Private Sub Btn_Rst_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Rst.Click
        If Not MbxWoc("BackTrunk設定の初期化", "旧バージョンの設定を引き継がず新たに設定を行います。" & vbCrLf & vbCrLf & _
                      "＊旧設定は待避保存します。" & vbCrLf & "＊自動起動していた場合は解除されます。") Then Exit Sub
        Btn_Rst.Enabled = False
        If RstBup() Then
            rst = True
            AStrtSet(False)
            MbxInfo("BackTrunk設定の初期化", "旧バージョンの設定はフォルダ「" & bps & "」へ待避しました。この画面を終了し、再度BackTrunkを起動してください。")
            Close()
        End If
    End Sub

    ''' <summary>
    ''' List row for a log entry, with columns for title, status mark, time and entry number. The
    ''' status setter maps Yes to ○, No to ×, Cancel to ■, Ignore to △ and None to -; any other
    ''' value leaves the mark unchanged.
    ''' </summary>
    Private Class LItm
        Inherits ListViewItem
        Public Sub New(ByVal vl As VrLgItm)
            MyBase.New(vl.title)
            With vl
                ToolTipText = .rprt
                SubItems.Add("")
                SubItems.Add(.dt.ToString("yyyy/MM/dd HH:mm:ss"))
                SubItems.Add(.No.ToString("00"))
            End With
        End Sub
        Public WriteOnly Property status() As DialogResult
            Set(ByVal value As DialogResult)
                Select Case value
                    Case DialogResult.None
                        SubItems(1).Text = "-"
                    Case DialogResult.No
                        SubItems(1).Text = "×"
                    Case DialogResult.Yes
                        SubItems(1).Text = "○"
                    Case DialogResult.Cancel
                        SubItems(1).Text = "■"
                    Case DialogResult.Ignore
                        SubItems(1).Text = "△"
                End Select
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Delegate signatures used by Invoke to run SJ, AJ, SAJ, ErJ and EnJ on the UI thread.
    ''' </summary>
    Private Delegate Sub Adlg(ByVal rp As String)
    Private Delegate Sub Ldlg(ByVal t As String, ByVal rp As String)
    Private Delegate Sub stDlg(ByVal st As DialogResult, ByVal rp As String)
#End Region

#Region "旧設定クラス"
    ''' <summary>1.0.26 以前 SaokCnf</summary>
    <XmlRoot("SaokCnf")> _
    Public Class SaokCnf_o1040
        ''' <summary>
        ''' These defaults apply when the old file lacks the element; XmlRoot keeps the old root
        ''' name so the old file maps onto this type.
        ''' </summary>
        <XmlElement("タイトル")> Public Title As String = "BackTrunk"
        <XmlElement("自動開始")> Public auto As Boolean
        <XmlElement("自動検知")> Public MB As Boolean
        <XmlElement("対象リスト")> Public ALst As New List(Of SFinfo_o1040)
        <XmlElement("保存先")> Public BOp As New BOptn_o1040
        <XmlElement("前回作業日時")> Public LUDate As Date
        <XmlElement("DD用削除分保存日数")> Public DDE As Integer = 40
        <XmlElement("DD用世代管理数")> Public DSKc As Integer
        <XmlElement("DD用世代管理後ゴミ箱移動")> Public DSKtr As Boolean
        <XmlElement("設定連番カウント")> Public SCID As Integer
        ''' <summary>
        ''' Turns "*.*" filters into "*" and gives each target with ID 0 a new ID from the SCID
        ''' counter. For example, SCID 4 with two zero IDs → IDs 5 and 6, leaving SCID at 6. Returns
        ''' True when any ID was assigned.
        ''' </summary>
        Friend Function ALstCnv() As Boolean
            Dim rt As Boolean
            For i As Integer = 0 To ALst.Count - 1
                If ALst(i).Filtr = "*.*" Then ALst(i).Filtr = "*"
                If ALst(i).ID = 0 Then ALst(i).ID = NewID() : rt = True
            Next
            Return rt
        End Function
        Private Function NewID() As Integer
            SCID += 1
            Return SCID
        End Function

        ''' <summary>
        ''' Builds the current settings object. Top-level values are copied, the destination becomes
        ''' a path object via nBtp and the temp folder is wrapped in a BTPath. Each target is
        ''' converted in order through nSfi, keeping its ID and title.
        ''' </summary>
        Public Function nCnf() As SaokCnf
            Dim s As New SaokCnf
            With s
                .Title = Title
                .auto = auto
                .MB = MB
                .LUDate = LUDate
                .DDE = DDE
                .DSKc = DSKc
                .DSKtr = DSKtr
                .SCID = SCID

                .Btp = BOp.nBtp
                .EFCopy = BOp.EFCopy
                .Tmp = New BTPath(BOp.Buf)
                .ALst = New List(Of SFinfo)
                For Each sf As SFinfo_o1040 In ALst
                    .ALst.Add(sf.nSfi)
                Next
            End With
            Return s
        End Function
    End Class

    ''' <summary>1.0.26 以前 SFinfo</summary>
    Public Class SFinfo_o1040
        <XmlElement("ID")> Public ID As Integer
        <XmlElement("タイトル")> Public Title As String
        <XmlElement("タイプ")> Public Fol As Boolean
        <XmlElement("フルパス")> Public pas As String
        <XmlElement("ルート")> Public root As String
        Private _DType As IO.DriveType
        Private _DSrial As UInt32
        Private _DFS As String

        <XmlElement("フォーマット")> Public NTFS As Boolean
        <XmlElement("認証有効")> Public BFActv As Boolean
        <XmlElement("フィルタ")> Public Filtr As String
        <XmlElement("サブフォルダ")> Public SubF As Boolean
        <XmlElement("対象外フィルタ")> Public exFltrs As New List(Of String)
        <XmlElement("自動対象外フィルタ")> Public AexFltrs As New List(Of String)
        <XmlElement("対象外リスト")> Public Exlst As New List(Of SFinfo_o1040)
        <XmlElement("システムファイル")> Public SysF As Boolean
        <XmlElement("隠し属性")> Public HidF As Boolean = True
        <XmlElement("前回作業日時")> Public LUDate As Date
        <XmlElement("世代管理数")> Public SK As Integer

        <XmlElement("世代管理後ゴミ箱移動")> Public SKTrsh As Boolean

        <XmlElement("削除分保存日数")> Public DE As Integer = 40
        <XmlElement("概算ファイル数")> Public Cnt As Integer

        ''' <summary>
        ''' Old subfolder setting; j4 turns AllDirectories into SubF = True.
        ''' </summary>
        <XmlElement("サブフォルダ指定")> Public Fop As SearchOption

        <XmlElement("ファイル追加時の対応")> Public Amd As AddMD_o1040

        <XmlElement("ドライブタイプ")> Public Property DType() As IO.DriveType
            Get
                Return _DType
            End Get
            Set(ByVal value As IO.DriveType)
                _DType = value
            End Set
        End Property
        <XmlElement("ドライブID")> Public Property DSrial() As UInt32
            Get
                Return _DSrial
            End Get
            Set(ByVal value As UInt32)
                _DSrial = value
            End Set
        End Property
        <XmlElement("ファイルシステム")> Public Property DFS() As String
            Get
                Return _DFS
            End Get
            Set(ByVal value As String)
                _DFS = value
            End Set
        End Property

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Fills root on this entry and on each exclusion entry, but only while the stored version
        ''' is empty; with a version set it does nothing.
        ''' </summary>
        Friend Sub VCnv()
            Select Case Ac.Vrsn
                Case Nothing, ""
                    root = rt(pas)
                    If Exlst.Count = 0 Then Exit Sub
                    For i As Integer = 0 To Exlst.Count - 1
                        Exlst(i).root = root
                    Next
            End Select
        End Sub

        ''' <summary>
        ''' Returns True only when it actually turned SKTrsh off, which j13 logs.
        ''' </summary>
        Friend Function VCnv1023(ByVal fix As Boolean) As Boolean
            If SKTrsh AndAlso Not fix Then SKTrsh = False : Return True
            Return False
        End Function

        Friend Function VCnv1024() As Boolean
            'ディスクドライブ情報の追加（初期登録および、クリーン表示）
            If Fol Then BFActv = True
        End Function

        ''' <summary>
        ''' The old drive type, serial and file system are used only when the new path object is not
        ''' a Windows server type or cannot tell its drive type itself. Exclusions keep only their
        ''' path and folder flag, and BFAuth takes BFActv.
        ''' </summary>
        Function nSfi() As SFinfo
            Dim sf As New SFinfo(pas)
            With sf
                .ID = ID
                .Title = Title
                .Dir = Fol
                .Filtr = Filtr
                .SubF = SubF
                .SysF = SysF
                .HidF = HidF
                .LUDate = LUDate
                .SK = SK
                .SKTrsh = SKTrsh
                .DE = DE
                .Cnt = Cnt

                .exFltrs.AddRange(exFltrs.ToArray)
                .AexFltrs.AddRange(AexFltrs.ToArray)
                For Each x As SFinfo_o1040 In Exlst
                    .Exlst.Add(New BTFobj With {.Pas = x.pas, .Dir = x.Fol})
                Next
                .Btp = New BTPath(pas)
                If .Btp.Svr <> SvrType.Windows OrElse .Btp.DType = IO.DriveType.Unknown Then
                    .Btp.DType = DType
                    .Btp.DSrial = DSrial
                    .Btp.Fsys = GetFsys(DFS)
                End If
                .Btp.BFAuth = BFActv
            End With
            Return sf
        End Function
    End Class

    ''' <summary>1.0.26 以前 BOptn</summary>
    Public Class BOptn_o1040
        <XmlElement("認証有効")> Public BFActv As Boolean = True
        <XmlElement("保存先")> Public Property Pas() As String

        <XmlElement("ルート")> Public Property Root() As String
        <XmlElement("フォーマット")> Public Property Ntfs() As Boolean

        <XmlElement("ドライブタイプ")> Public Property DType() As IO.DriveType
        <XmlElement("ドライブID")> Public Property DSrial() As UInt32
        <XmlElement("ファイルシステム")> Public Property DFS() As String

        <XmlElement("空フォルダコピー")> Public Property EFCopy() As Boolean

        <XmlElement("上書きせずに削除フォルダに移動する")> Public Property Cmv() As Boolean

        <XmlElement("空容量")> Public Property Free() As Long
        <XmlElement("一時保存先")> Public Property Buf() As String

        <XmlElement("警告パーセント")> Public Property Emp() As Integer = 5

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Computes root and free space only while the stored version is empty.
        ''' </summary>
        Friend Sub VCnv()
            Select Case Ac.Vrsn
                Case Nothing, ""
                    _Root = rt(_Pas)
                    'フリースペースチェック
                    _Free = RFree(Pas)
            End Select
        End Sub

        ''' <summary>1.0.19 変更点　VupChk</summary>
        Friend Sub VCnv1019()
            ' Fixed defaults: a warning at 5 percent, and the temp folder set to the system temp
            ' directory.
            _Emp = 5
            _Buf = My.Computer.FileSystem.SpecialDirectories.Temp
        End Sub
        ''' <summary>1.0.24 変更点　VupChk</summary>
        Friend Sub VCnv1024()
            'ディスクドライブ情報の追加（初期登録および、クリーン表示）
            BFActv = True
        End Sub
        ''' <summary>
        ''' Carries over only the warning percentage and the key-file flag; the other values come
        ''' from the path object built from Pas.
        ''' </summary>
        Public Function nBtp() As BTPath
            Dim btp As New BTPath(Pas)
            With btp
                .Emp = Emp
                .BFAuth = BFActv
            End With
            Return btp
        End Function
    End Class

    ''' <summary>1.0.26 以前 AddMD</summary>
    Public Enum AddMD_o1040
        ''' <summary>自動追加</summary>
        Add
        ''' <summary>全て上書き</summary>
        Non
        ''' <summary>都度変更</summary>
        Qry
    End Enum

#End Region

#Region "マイグレートファイル（未処理）"
    ''' <summary>未処理ファイルコマンドファイル</summary>
    Public Class MiLst
        ''' <summary>未処理 待機ファイルリスト</summary>
        <XmlElement("未処理ファイルリスト")> Public MLst As List(Of MItem)
        ''' <summary>
        ''' Old buffered pending commands; j6 moves them into BFLst of the current list.
        ''' </summary>
        <XmlElement("未処理ファイルリストバッファ")> Public BLst As List(Of MItem)
    End Class
    ''' <summary>未処理ファイルコマンド</summary>
    Public Class MItem
        ''' <summary>コピー/移動元パス</summary>
        <XmlElement("対象元")> Public Aps As String
        ''' <summary>コピー先/移動先パス</summary>
        <XmlElement("先")> Public Bps As String
        ''' <summary>処理タイプ</summary>
        <XmlElement("タイプ")> Public T As MType
        ''' <summary>設定ID 変換元 ｔｙｐｅ 1->2ではすでに欠落</summary>

        <XmlElement("設定ID")> Public Sid As Integer

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Sid exposed under the name the conversion in MtoW reads.
        ''' </summary>
        Public ReadOnly Property Sk() As Integer
            Get
                Return Sid
            End Get
        End Property
    End Class

    ''' <summary>1.0.26 以前 MTyp</summary>
    Public Enum MType
        ''' <summary>コピー</summary>
        Copy
        ''' <summary>移動</summary>
        Move
        ''' <summary>ドラッグアンドドロップ</summary>
        DD
        ''' <summary>自動バックアップ</summary>
        Auto
    End Enum
#End Region

    ''' <summary>
    ''' Old error-log entry read by j1; the element names follow the old file.
    ''' </summary>
    Public Class ERRLog
        <XmlElement("発生日時")> Public EDate As DateTime
        <XmlElement("発生JOB")> Public ETitle As String
        <XmlElement("メッセージ")> Public Msg As String
        <XmlElement("対象")> Public EData As String
        <XmlElement("発生場所")> Public Trace As String
        <XmlElement("エラー種別")> Public EType As String
    End Class
    ''' <summary>
    ''' Entry of the intermediate log that j1 writes and j7 reads. j1 fills only the basic fields
    ''' and sets the log flag to False.
    ''' </summary>
    Public Class BTLog
        <XmlElement("発生日時")> Public EDate As DateTime
        <XmlElement("発生JOB")> Public ETitle As String
        <XmlElement("メッセージ")> Public EMsg As String
        <XmlElement("対象")> Public EData As String
        <XmlElement("発生場所")> Public ETrace As String
        <XmlElement("エラー種別")> Public EType As String
        <XmlElement("エラーコード")> Public ECode As Integer
        <XmlElement("ログ種別")> Public log As Boolean

        <XmlElement("前回未処理")> Public Mi As String
        <XmlElement("処理中発生分")> Public Nx As String
        <XmlElement("削除移動")> Public Del As String
        <XmlElement("メイン処理")> Public Main As String
        <XmlElement("今回発生した未処理")> Public Mib As String
        <XmlElement("バックアップタイプ")> Public Btype As String
        <XmlElement("作業報告")> Public Jobs As List(Of LJitm)

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Jobs starts as an empty list, so nLogItm's AddRange has something to add for entries
        ''' built here.
        ''' </summary>
        Public Sub New(ByVal lg As Boolean, ByVal dt As DateTime, ByVal Title As String, ByVal Msg As String, ByVal ed As String, ByVal Tr As String, ByVal Tp As String)
            log = lg
            EDate = dt
            ETitle = Title
            EMsg = Msg
            EData = ed
            ETrace = Tr
            EType = Tp
            Jobs = New List(Of LJitm)
        End Sub
    End Class

End Class
