Option Compare Text
Imports System.Runtime.CompilerServices
Imports System.Xml.Serialization

''' <summary>
''' 共通モジュール：アプリ全体で共有する設定・ログと、パス・表示・ファイルの補助手続き
''' </summary>
Public Module BaseM

#Region "グローバル"
    ''' <summary>バックアップ設定（Scfil）</summary>
    Public S As SaokCnf
    ''' <summary>アプリ設定（BackTrunk_App.xml）</summary>
    Public Ac As AppCnf
    ''' <summary>ライセンス状態</summary>
    Friend Sr As ShrLogic
    ''' <summary>未処理リスト（BackTrunk_Mls.xml）</summary>
    Public Mi As MiLst
    ''' <summary>保存先の利用者認証</summary>
    Friend BF As BTFrend
    ''' <summary>ログ（新しいものが先頭、BackTrunk_Lg.xml）</summary>
    Public LgLst As List(Of LogItm)
    ''' <summary>設定保存フォルダ（Installer1と同じ場所）</summary>
    Public LPas As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "evlaren")
    ''' <summary>画面のフォント名</summary>
    Public bt_fnt As String = SystemFonts.MessageBoxFont.Name

    ''' <summary>バックアップ設定ファイル</summary>
    Public ReadOnly Property Scfil As String
        Get
            Return Cmb(LPas, "BackTrunk_Bup.xml")
        End Get
    End Property

    ' LgLst is added to and saved from the worker and watcher threads as well as the UI.
    Private ReadOnly LgSLO As New Object
#End Region

#Region "パス"
    ' Windows rules: "\" separates and case is ignored. "/" counts as a separator too, so the
    ' /-rooted paths of a Unix host ("/tmp/a") work with the same helpers; joins always add "\".
    Private ReadOnly Seps As Char() = {"\"c, "/"c}

    Private Function IsSep(ByVal c As Char) As Boolean
        Return c = "\"c OrElse c = "/"c
    End Function

    ''' <summary>比較用：区切りを "\" に揃え、末尾の区切りを外す</summary>
    Private Function Nrm(ByVal ps As String) As String
        Return If(ps, "").Replace("/"c, "\"c).TrimEnd("\"c)
    End Function

    ''' <summary>
    ''' パスを結合する。Cmb("C:", "x") = "C:\x"、Cmb("C:\a\", "\b") = "C:\a\b"。空の部分は飛ばす。
    ''' </summary>
    Public Function Cmb(ByVal ParamArray ps() As String) As String
        Dim r As String = ""
        For Each p In ps
            If IsNull(p) Then Continue For
            If r = "" Then
                r = p
            Else
                p = p.TrimStart(Seps)
                r = If(IsSep(r(r.Length - 1)), r & p, r & "\" & p)
            End If
        Next
        Return r
    End Function

    ''' <summary>
    ''' ps の中で最初に見つかった a を b に置き換える。a が無ければ ps をそのまま返す。
    ''' </summary>
    Public Function CD(ByVal ps As String, ByVal a As String, ByVal b As String) As String
        If IsNull(ps) OrElse IsNull(a) Then Return ps
        Dim i As Integer = ps.Replace("/"c, "\"c).IndexOf(a.Replace("/"c, "\"c), StringComparison.OrdinalIgnoreCase)
        If i < 0 Then Return ps
        Return ps.Substring(0, i) & b & ps.Substring(i + a.Length)
    End Function

    ''' <summary>
    ''' 親フォルダ。"C:\a\b" → "C:\a"、"C:\a" → "C:\"、"/tmp" → "/"。親が無ければ ""。
    ''' </summary>
    Public Function dr(ByVal ps As String) As String
        If IsNull(ps) Then Return ""
        Dim s As String = TrimSep(ps)
        Dim i As Integer = s.LastIndexOfAny(Seps)
        If i < 0 OrElse s.Length = 1 Then Return ""
        If i = 0 Then Return s.Substring(0, 1)
        If s(i - 1) = ":"c Then Return s.Substring(0, i + 1)
        Return s.Substring(0, i)
    End Function

    ''' <summary>末尾の区切りを外す（"/" だけは残す）</summary>
    Private Function TrimSep(ByVal ps As String) As String
        Dim s As String = ps.TrimEnd(Seps)
        Return If(s = "", ps.Substring(0, 1), s)
    End Function

    ''' <summary>
    ''' 最後の名前。末尾の区切りは無視する。ドライブと "/" は ""、"\\srv\share\" は "share"。
    ''' </summary>
    Public Function nm(ByVal ps As String) As String
        If IsNull(ps) Then Return ""
        Dim s As String = TrimSep(ps)
        If (s.Length = 1 AndAlso IsSep(s(0))) OrElse s.EndsWith(":") Then Return ""
        Return s.Substring(s.LastIndexOfAny(Seps) + 1)
    End Function

    ''' <summary>拡張子を除いた名前</summary>
    Public Function nmo(ByVal ps As String) As String
        Dim n As String = nm(ps)
        Dim i As Integer = n.LastIndexOf("."c)
        Return If(i > 0, n.Substring(0, i), n)
    End Function

    ''' <summary>"." 付きの拡張子。無ければ ""。</summary>
    Public Function ext(ByVal ps As String) As String
        Dim n As String = nm(ps)
        Dim i As Integer = n.LastIndexOf("."c)
        Return If(i >= 0 AndAlso i < n.Length - 1, n.Substring(i), "")
    End Function

    ''' <summary>
    ''' ルート（末尾の "\" なし）。"C:\x" → "C:"、"\\srv\share\x" → "\\srv\share"、"\\?\C:\x" → "\\?\C:"、
    ''' "/tmp/x" → "/"。相対パスは ""。
    ''' </summary>
    Public Function rt(ByVal ps As String) As String
        If IsNull(ps) Then Return ""
        Dim p As String = ps.Replace("/"c, "\"c)
        Dim n As Integer   'ルートの長さ
        If p.StartsWith("\\?\UNC\", StringComparison.OrdinalIgnoreCase) Then
            n = UncEnd(p, 8)
        ElseIf p.StartsWith("\\?\") Then
            n = If(p.Length >= 6 AndAlso p(5) = ":"c, 6, 4)
        ElseIf p.StartsWith("\\") Then
            n = UncEnd(p, 2)
        ElseIf p.Length >= 2 AndAlso p(1) = ":"c Then
            n = 2
        ElseIf p.StartsWith("\") Then
            ' A path of this machine: its volume is the mount point that holds it.
            n = If(ps.StartsWith("/"), MntLen(p), 1)
        End If
        Return ps.Substring(0, n)
    End Function

    ''' <summary>"\" 区切りにしたパスを含む、最も長いマウント先（/proc/mounts）の長さ</summary>
    Private Function MntLen(ByVal p As String) As Integer
        Dim n As Integer = 1
        If Not IO.File.Exists("/proc/mounts") Then Return n
        For Each l As String In IO.File.ReadAllLines("/proc/mounts")
            Dim m As String = l.Split(" "c)(1).Replace("/"c, "\"c)
            If m.Length > n AndAlso (p.Equals(m, StringComparison.Ordinal) OrElse p.StartsWith(m & "\", StringComparison.Ordinal)) Then n = m.Length
        Next
        Return n
    End Function

    ''' <summary>st から始まる "server\share" の終わり</summary>
    Private Function UncEnd(ByVal p As String, ByVal st As Integer) As Integer
        Dim i As Integer = p.IndexOf("\"c, st)
        If i < 0 Then Return p.Length
        i = p.IndexOf("\"c, i + 1)
        Return If(i < 0, p.Length, i)
    End Function

    Public Function IsNull(ByVal s As String) As Boolean
        Return String.IsNullOrEmpty(s)
    End Function

    ''' <summary>ルートそのもの（"C:"、"C:\"、"\\srv\share\"、"/"）か</summary>
    Public Function IsRoot(ByVal ps As String) As Boolean
        Dim r As String = rt(ps)
        If r = "" Then Return False
        Return ps.Length = r.Length OrElse (ps.Length = r.Length + 1 AndAlso IsSep(ps(r.Length)))
    End Function

    ''' <summary>同じパスか（大文字小文字と末尾の "\" を無視）</summary>
    Public Function Match(ByVal a As String, ByVal b As String) As Boolean
        Return String.Equals(Nrm(a), Nrm(b), StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>b が a の下にあるか（同じパスは含まない）</summary>
    Private Function Under(ByVal a As String, ByVal b As String) As Boolean
        If IsNull(a) OrElse IsNull(b) Then Return False
        Return b.Replace("/"c, "\"c).StartsWith(Nrm(a) & "\", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>b が a と同じか a の下にあるか</summary>
    Public Function Contain(ByVal a As String, ByVal b As String) As Boolean
        Return Match(a, b) OrElse Under(a, b)
    End Function

    ''' <summary>Contain と同じ。ただし a が空なら False（監視の相対パス用）</summary>
    Public Function ContainW(ByVal a As String, ByVal b As String) As Boolean
        If IsNull(a) Then Return False
        Return Contain(a, b)
    End Function

    ''' <summary>b が a の下にあるか（a 自身は False）</summary>
    Public Function ContainWX(ByVal a As String, ByVal b As String) As Boolean
        Return Under(a, b)
    End Function

    ''' <summary>文字列置換（すべて、大文字小文字を無視）</summary>
    Public Function Rep(ByVal s As String, ByVal f As String, ByVal r As String) As String
        If IsNull(s) OrElse IsNull(f) Then Return s
        Return Replace(s, f, r, 1, -1, CompareMethod.Text)
    End Function

    ''' <summary>末尾に "\" を付ける</summary>
    Public Function ED(ByVal ps As String) As String
        If Not IsNull(ps) AndAlso IsSep(ps(ps.Length - 1)) Then Return ps
        Return ps & "\"
    End Function

    ''' <summary>末尾の "\" を外す（"/" だけは残す）</summary>
    Public Function EC(ByVal ps As String) As String
        If IsNull(ps) Then Return ps
        Return TrimSep(ps)
    End Function
#End Region

#Region "表示文字列"
    ''' <summary>サイズ表示。1023 → "1,023 バイト"、4294967296 → "4 GB"</summary>
    Public Function ToStrSz(ByVal sz As Long) As String
        Dim u() As String = {"バイト", "KB", "MB", "GB", "TB"}
        Dim d As Double = sz
        Dim i As Integer = 0
        While d >= 1024 AndAlso i < u.Length - 1
            d /= 1024
            i += 1
        End While
        Return If(i = 0, sz.ToString("#,0"), d.ToString("#,0.##")) & " " & u(i)
    End Function

    ''' <summary>FILETIME の日時表示（ローカル時刻）</summary>
    Public Function ToStrDt(ByVal ft As Long) As String
        Return DateTime.FromFileTime(ft).ToString("yyyy/MM/dd HH:mm:ss")
    End Function

    ''' <summary>監視コマンドの種別</summary>
    <Extension>
    Public Function ToStrEx(ByVal f As Faction) As String
        Select Case f
            Case Faction.All : Return "全件確認"
            Case Faction.MV : Return "移動"
            Case Faction.Del : Return "削除"
            Case Faction.Mdf : Return "更新"
            Case Faction.CR : Return "作成"
            Case Faction.RN : Return "名前変更"
            Case Faction.DD : Return "ドラッグ＆ドロップ"
            Case Faction.MCpy : Return "未処理コピー"
            Case Faction.MMov : Return "未処理移動"
            Case Faction.MRen : Return "未処理名前変更"
            Case Faction.GB : Return "ゴミ箱移動"
            Case Faction.AX : Return "自動対象外"
            Case Else : Return f.ToString
        End Select
    End Function

    ''' <summary>作業セットの種類（ログの発生作業）</summary>
    <Extension>
    Public Function ToStrEx(ByVal k As BWKinds) As String
        Select Case k
            Case BWKinds.Manual : Return "手動バックアップ"
            Case BWKinds.Sbn : Return "同期バックアップ"
            Case BWKinds.DD : Return "ドラッグ＆ドロップ バックアップ"
            Case BWKinds.Auto : Return "自動バックアップ"
            Case BWKinds.MI : Return "未処理の再処理"
            Case BWKinds.DV : Return "ドライブ接続時バックアップ"
            Case BWKinds.Full : Return "完全同期バックアップ"
            Case BWKinds.Cnf : Return "設定変更後バックアップ"
            Case BWKinds.Boot : Return "起動時の準備"
            Case Else : Return k.ToString
        End Select
    End Function

    ''' <summary>コマンド種別（preCmd の注記どおり）</summary>
    <Extension>
    Friend Function ToStrEx(ByVal c As cmdbase.cmd) As String
        Select Case c
            Case cmdbase.cmd.md : Return "未確定移動"
            Case cmdbase.cmd.att : Return "属性コピー"
            Case cmdbase.cmd.cpy : Return "確定コピー"
            Case cmdbase.cmd.cpy_a : Return "確定上書コピー"
            Case cmdbase.cmd.cr_a : Return "新規作成"
            Case cmdbase.cmd.mv : Return "移動"
            Case cmdbase.cmd.rn : Return "名前変更"
            Case cmdbase.cmd.del : Return "削除"
            Case cmdbase.cmd.JS : Return "制御：ジョブ開始"
            Case cmdbase.cmd.JE : Return "制御：ジョブ終了"
            Case Else : Return c.ToString
        End Select
    End Function

    ''' <summary>作業工程（BTPre の CStrt と同じ名前）</summary>
    <Extension>
    Friend Function ToStrEx(ByVal p As BWPhase) As String
        Select Case p
            Case BWPhase.ABoot : Return "自動(開始)"
            Case BWPhase.DD : Return "ドラッグ＆ドロップ"
            Case BWPhase.Auto : Return "自動"
            Case BWPhase.Full : Return "完全"
            Case BWPhase.Ma : Return "手動"
            Case BWPhase.DV : Return "同期"
            Case BWPhase.DE : Return "削除分整理"
            Case BWPhase.Mi_pre : Return "前回未処理"
            Case BWPhase.Mi_nx : Return "処理中追加"
            Case Else : Return p.ToString
        End Select
    End Function

    ''' <summary>進捗の状態</summary>
    <Extension>
    Friend Function ToStrEx(ByVal s As WCStat) As String
        Select Case s
            Case WCStat.non : Return "なし"
            Case WCStat.Pre : Return "準備"
            Case WCStat.chk : Return "確認"
            Case WCStat.Cr : Return "作成"
            Case WCStat.cpy : Return "コピー"
            Case WCStat.Mv : Return "移動"
            Case WCStat.Rn : Return "名前変更"
            Case WCStat.del : Return "削除"
            Case WCStat.Err : Return "エラー"
            Case WCStat.War : Return "警告"
            Case WCStat.info : Return "情報"
            Case Else : Return s.ToString
        End Select
    End Function

    ''' <summary>ファイルシステム名から種別（"NTFS"、"FAT"/"FAT32"）</summary>
    Public Function GetFsys(ByVal fs As String) As FsysType
        If IsNull(fs) Then Return FsysType.unknown
        If fs = "NTFS" Then Return FsysType.NTFS
        If fs.StartsWith("FAT", StringComparison.OrdinalIgnoreCase) Then Return FsysType.FAT
        Return FsysType.unknown
    End Function
#End Region

#Region "メッセージボックス（タイトル, メッセージ）"
    Public Sub MbxErr(ByVal t As String, ByVal m As String)
        MessageBox.Show(m, t, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    Public Sub MbxWar(ByVal t As String, ByVal m As String)
        MessageBox.Show(m, t, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub
    Public Sub MbxInfo(ByVal t As String, ByVal m As String)
        MessageBox.Show(m, t, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>警告・はい/いいえ：はいでTrue</summary>
    Public Function MbxWyn(ByVal t As String, ByVal m As String) As Boolean
        Return MessageBox.Show(m, t, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes
    End Function
    ''' <summary>警告・OK/キャンセル：OKでTrue</summary>
    Public Function MbxWoc(ByVal t As String, ByVal m As String) As Boolean
        Return MessageBox.Show(m, t, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.OK
    End Function
    ''' <summary>情報・はい/いいえ：はいでTrue</summary>
    Public Function MbxIyn(ByVal t As String, ByVal m As String) As Boolean
        Return MessageBox.Show(m, t, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes
    End Function
    ''' <summary>エラー・はい/いいえ：はいでTrue</summary>
    Public Function MbxEyn(ByVal t As String, ByVal m As String) As Boolean
        Return MessageBox.Show(m, t, MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes
    End Function
    ''' <summary>情報・OK/キャンセル：OKでTrue</summary>
    Public Function MbxIoc(ByVal t As String, ByVal m As String) As Boolean
        Return MessageBox.Show(m, t, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK
    End Function
    ''' <summary>警告・はい/いいえ/キャンセル</summary>
    Public Function MbxWync(ByVal t As String, ByVal m As String) As MsgBoxResult
        Return MsgBox(m, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Exclamation, t)
    End Function
#End Region

#Region "ファイル・ログ"
    ''' <summary>XMLから読み込む。ファイルが無ければ Nothing。</summary>
    Public Function xload(ByVal t As Type, ByVal ps As String) As Object
        If Not IO.File.Exists(ps) Then Return Nothing
        Using fs As New IO.FileStream(ps, IO.FileMode.Open, IO.FileAccess.Read)
            Return New XmlSerializer(t).Deserialize(fs)
        End Using
    End Function

    ''' <summary>XMLに保存する。失敗は例外で返す（書き込み前に失敗すれば元のファイルは残る）。</summary>
    Public Sub xsave(ByVal o As Object, ByVal t As Type, ByVal ps As String)
        Using ms As New IO.MemoryStream
            Dim x As New XmlSerializer(t)
            x.Serialize(ms, o)
            IO.File.WriteAllBytes(ps, ms.ToArray)
        End Using
    End Sub

    Private Function AcFil() As String
        Return Cmb(LPas, "BackTrunk_App.xml")
    End Function

    ''' <summary>アプリ設定を読み込む（無ければ初期値）</summary>
    Public Sub AcnfLD()
        Ac = xload(GetType(AppCnf), AcFil)
        If Ac Is Nothing Then Ac = New AppCnf
    End Sub

    ''' <summary>アプリ設定を保存する。失敗はエラーログへ。</summary>
    Public Sub AcnfSV()
        Try
            xsave(Ac, GetType(AppCnf), AcFil)
        Catch ex As Exception
            ELgADD(New LogItm(ex, "設定ファイルの保存", "設定ファイル[ " & AcFil() & " ] の保存に失敗しました。", "", ""))
        End Try
    End Sub

    ''' <summary>未処理リストを保存する。失敗はエラーログへ。</summary>
    Public Sub MiLstSV()
        Dim ps As String = Cmb(LPas, "BackTrunk_Mls.xml")
        Try
            xsave(Mi, GetType(MiLst), ps)
        Catch ex As Exception
            ELgADD(New LogItm(ex, "未処理リストの保存", "未処理リスト[ " & ps & " ] の保存に失敗しました。", "", ""))
        End Try
    End Sub

    ''' <summary>
    ''' 作業ログを追加して保存する。ログ取得(BLog)がオフなら記録しない。エラー以外は「正常終了のログは
    ''' 保存しない」(BLogSN)なら成功分を記録しない。
    ''' </summary>
    Public Sub LogADD(ByVal lg As LogItm)
        If lg.Status <> Jstatus.Err Then
            If Not Ac.BLog Then Return
            If Ac.BLogSN AndAlso lg.Status = Jstatus.Suc Then Return
        End If
        LgIns(lg)
    End Sub

    ''' <summary>エラーログを追加して保存する（設定に関係なく記録）</summary>
    Public Sub ELgADD(ByVal lg As LogItm)
        LgIns(lg)
    End Sub

    ''' <summary>
    ''' 先頭に入れ、保存期間を過ぎたものを外して保存する。エラーは ELogDay 日（0は削除しない）、
    ''' それ以外は BLogDay 日。外したログの詳細ファイル(FileLog_*.txt)も削除する。
    ''' </summary>
    Private Sub LgIns(ByVal lg As LogItm)
        SyncLock LgSLO
            ' Before the start has loaded the log (an error of the start itself), the saved one is read first.
            If LgLst Is Nothing Then LgLst = If(xload(GetType(List(Of LogItm)), Cmb(LPas, "BackTrunk_Lg.xml")), New List(Of LogItm))
            LgLst.Insert(0, lg)
            For i As Integer = LgLst.Count - 1 To 0 Step -1
                Dim l As LogItm = LgLst(i)
                Dim d As Integer = If(Ac Is Nothing, 0, If(l.Status = Jstatus.Err OrElse l.Status = Jstatus.Err2, Ac.ELogDay, Ac.BLogDay))
                If d > 0 AndAlso l.SDate < Now.AddDays(-d) Then
                    LgLst.RemoveAt(i)
                    If l.FNActve Then IO.File.Delete(l.FName)
                End If
            Next
            Try
                LogSV()
            Catch ex As Exception
                ' A log that cannot be saved has nowhere else to be reported; it stays in LgLst.
            End Try
        End SyncLock
    End Sub

    ''' <summary>ログを保存する</summary>
    Public Sub LogSV()
        SyncLock LgSLO
            xsave(LgLst, GetType(List(Of LogItm)), Cmb(LPas, "BackTrunk_Lg.xml"))
        End SyncLock
    End Sub

    ''' <summary>最新のエラーログを表示する</summary>
    Public Sub ELgView()
        Call New LogItmView().ShowErrLog(False)
    End Sub

    ''' <summary>ヘルプ表示（HlpFrm は自分で表示する）</summary>
    ''' <param name="k">hlp フォルダのページ名</param>
    ''' <param name="tar">ページ内の目次ターゲット</param>
    Public Sub HlpShow(ByVal k As String, ByVal tar As String)
        Dim f As New HlpFrm(k, tar)
    End Sub

    ''' <summary>ログオン時の自動起動（HKCU Run の値 "BackTrunk"）を設定・解除する</summary>
    Public Sub AStrtSet(ByVal b As Boolean)
        Using Rkx As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
            If b Then
                Rkx.SetValue("BackTrunk", """" & Application.ExecutablePath & """")
            Else
                Rkx.DeleteValue("BackTrunk", False)
            End If
        End Using
    End Sub
#End Region

#Region "起動"
    Friend NI As ntfyIcon, WP As WprFrm, BWc As BTWchr, BW As BWrkr
    ''' <summary>終了後の処理（電源操作・アプリ終了）</summary>
    Private BEj As Bend = Bend.non
    ''' <summary>実行中に届いた作業。終了後に順に実行する。</summary>
    Private Wq As New Queue(Of BWSet)
    ''' <summary>未処理の自動再処理（Ac.RMin 分後）</summary>
    Private WithEvents RTmr As New Windows.Forms.Timer

    <STAThread()>
    Public Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        ' A second instance hands its arguments to the first one and ends here.
        If Not New WStrtLk(args).Start() Then Exit Sub
        IO.Directory.CreateDirectory(LPas)
        Sr = New ShrLogic
        AcnfLD()
        ' The trial has ended: only the licence page is offered, and without a key the program ends.
        If Not Sr.User AndAlso Sr.CDay = 0 Then
            Using f As New CFrom(True) : f.ShwShr() : End Using
            Sr = New ShrLogic
            If Not Sr.User Then Exit Sub
        End If
        Dim full As Boolean
        If Ac.Vrsn <> Application.ProductVersion Then
            ' The conversion steps read S and BF, and the newer ones save S as it is.
            Try
                S = xload(GetType(SaokCnf), Scfil)
            Catch ex As InvalidOperationException
                ' An older shape that does not read: the conversion builds S from the old file.
            End Try
            If S Is Nothing Then S = New SaokCnf
            BF = New BTFrend(Environment.UserName)
            Using v As New VupFrm
                Select Case v.ShowDialog()
                    Case DialogResult.OK : full = True
                    Case DialogResult.Yes
                    Case Else : Exit Sub
                End Select
            End Using
        End If
        Strt(full)
        DDRun(args)
        Application.Run()
        ' The tray icon is taken down here, not left to its finalizer.
        NI.Close() : WP.Dispose()
    End Sub

    ''' <summary>
    ''' Loads the settings, the pending list and the log, shows the splash, and creates and joins the
    ''' tray icon, the device window, the watcher and the first run (full after an upgrade, else the
    ''' start-up run when automatic backup is on).
    ''' </summary>
    Friend Sub Strt(ByVal full As Boolean)
        S = xload(GetType(SaokCnf), Scfil) : If S Is Nothing Then S = New SaokCnf
        Mi = xload(GetType(MiLst), Cmb(LPas, "BackTrunk_Mls.xml")) : If Mi Is Nothing Then Mi = New MiLst(True)
        If LgLst Is Nothing Then LgLst = xload(GetType(List(Of LogItm)), Cmb(LPas, "BackTrunk_Lg.xml")) : If LgLst Is Nothing Then LgLst = New List(Of LogItm)
        BF = New BTFrend(Environment.UserName)
        Call New INForm().SPLShow()
        WP = New WprFrm : WP.WTStart()
        NI = New ntfyIcon
        With NI
            .Setup() : .CnfCheng(IsNull(S.Btp.Pas), Ac, S) : .Show()
            .MiActved(Mi.Actv)
            AddHandler .BSTart, AddressOf BStart
            AddHandler .EJCheng, Sub(ej) BEj = ej
            AddHandler .Moff, AddressOf MonOff
            AddHandler .CnfShow, AddressOf CnfShow
            AddHandler .BSTop, Sub() If BW IsNot Nothing AndAlso BW.IsBusy Then BW.Cancel()
            AddHandler .AppEnd, AddressOf AppEnd
            AddHandler .MiShow, Sub() BRun(BWKinds.MI, Bend.non, New Phase(BWPhase.Mi_pre))
            AddHandler .CWChnged, AddressOf CWChnged
            AddHandler .BWActve, Sub() RTmr.Enabled = RTmr.Enabled AndAlso Not NI.BWORKER
        End With
        BWc = New BTWchr
        AddHandler BWc.BStart, Sub(p) BRun(BWKinds.Auto, Bend.non, p)
        AddHandler BWc.Warning, Sub(t, m) WP.BeginInvoke(New Action(Sub() NI.War(t, m)))
        AddHandler BWc.Wachnged, AddressOf NI.CWChng
        AddHandler WSEvntCtrlr.GI.WSEvnt, Sub(sn, e) DDRun(e.Args)
        ' The start-up run also clears deleted data past its days (DE).
        If full Then
            BRun(BWKinds.Full, Bend.non, New Phase(BWPhase.Full), New Phase(BWPhase.DE))
        ElseIf S.auto AndAlso Not IsNull(S.Btp.Pas) Then
            BRun(BWKinds.Boot, Bend.non, New Phase(BWPhase.ABoot), New Phase(BWPhase.DE))
        End If
    End Sub

    ''' <summary>
    ''' Runs one backup set on BWrkr. Called from any thread; the run starts on the UI thread so that
    ''' the worker reports there. While a run is busy, watched changes and dropped paths join it
    ''' through Mi (its Mi_nx phase), and other sets wait in Wq.
    ''' </summary>
    Friend Sub BRun(ByVal k As BWKinds, ByVal ej As Bend, ByVal ParamArray jobs() As Phase)
        If WP.InvokeRequired Then WP.BeginInvoke(New Action(Of BWKinds, Bend, Phase())(AddressOf BRun), k, ej, jobs) : Exit Sub
        ' Mi_nx always ends the set: BWrkr starts its second pass there (items added meanwhile).
        Dim a As New BWSet(k, jobs) : a.jobs.Add(New Phase(BWPhase.Mi_nx))
        If BW IsNot Nothing AndAlso BW.IsBusy Then
            If k = BWKinds.Auto OrElse k = BWKinds.DD Then
                Mi.SetBlst(jobs(0))
            Else
                Wq.Enqueue(a)
            End If
            Exit Sub
        End If
        BEj = ej
        BW = New BWrkr
        AddHandler BW.ProgressChanged, AddressOf BWPrg
        ' Warnings come from the worker's thread; the tray shows them on its own.
        AddHandler BW.WarMess, Sub(m) WP.BeginInvoke(New Action(Sub() NI.BWRes(m)))
        AddHandler BW.ErrMess, Sub(m, lg) ELgADD(lg)
        AddHandler BW.RunWorkerCompleted, AddressOf BWEnd
        NI.WrkChng(True)
        BW.RunWorkerAsync(a)
    End Sub

    Private Sub BWPrg(ByVal sender As Object, ByVal e As ComponentModel.ProgressChangedEventArgs)
        ' Percentage 9 hands over a target's Wex, which starts (or renews) its watch.
        If e.ProgressPercentage = 9 Then BWc.Start(CType(e.UserState, Wex))
        NI.BWPrgress(sender, e)
    End Sub

    Private Sub BWEnd(ByVal sender As Object, ByVal e As ComponentModel.RunWorkerCompletedEventArgs)
        NI.WrkChng(False)
        If e.Error IsNot Nothing Then
            ELgADD(New LogItm(e.Error, "バックアップ作業で例外", "バックアップ作業中に例外が発生しました。", "", "BWrkr"))
        Else
            Dim r As BWResault = CType(e.Result, BWResault)
            LogADD(r.lg)
            NI.BWRes(r)
            If r.st = BWStat.Suc Then NI.SucEnd()
            ' An upgrade that asked for a full sync is done once that sync has succeeded.
            If r.st = BWStat.Suc AndAlso r.lg.BJ = BWKinds.Full AndAlso Ac.Vrsn <> Application.ProductVersion Then Ac.Vrsn = Application.ProductVersion : AcnfSV()
        End If
        NI.MiActved(Mi.Actv)
        If Ac.RAuto AndAlso Mi.MiActv Then RTmr.Interval = Ac.RMin * 60000 : RTmr.Start()
        Dim ej As Bend = BEj : BEj = Bend.non
        Select Case ej
            Case Bend.sleep : PowerCtl.Sleep()
            Case Bend.shutdown : PowerCtl.Shutdown()
            Case Bend.reboot : PowerCtl.Reboot()
            Case Bend.logoff : PowerCtl.Logoff()
            Case Bend.AppEnd : AppQuit() : Exit Sub
        End Select
        If Wq.Count > 0 Then
            Dim a As BWSet = Wq.Dequeue
            BRun(a.BJ, Bend.non, a.jobs.Take(a.jobs.Count - 1).ToArray)
        End If
    End Sub

    Private Sub RTmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles RTmr.Tick
        RTmr.Stop()
        If Mi.Actv Then BRun(BWKinds.MI, Bend.non, New Phase(BWPhase.Mi_pre))
    End Sub

    Private Sub BStart(ByVal ej As Bend)
        ' A backup by hand also clears deleted data past its days (DE).
        If Ac.Full Then BRun(BWKinds.Full, ej, New Phase(BWPhase.Full), New Phase(BWPhase.DE)) Else BRun(BWKinds.Manual, ej, New Phase(BWPhase.Ma), New Phase(BWPhase.DE))
    End Sub

    Private Sub MonOff(ByVal bm As Boolean)
        WP.Moff()
        If bm Then BStart(Bend.non)
    End Sub

    Private Sub CnfShow()
        NI.DlgView(True)
        Try
            Using f As New CFrom
                Select Case f.ShwDlg("")
                    Case DialogResult.OK
                        NI.CnfCheng(IsNull(S.Btp.Pas), Ac, S)
                        ' Changed targets take effect through a new start-up run, which renews the watches.
                        If BWc.Enabled Then BWc.WStop(Ac.EndMode)
                        If S.auto Then BRun(BWKinds.Cnf, Bend.non, New Phase(BWPhase.ABoot))
                    Case DialogResult.Yes
                        If S.auto Then BRun(BWKinds.Cnf, Bend.non, New Phase(BWPhase.ABoot))
                End Select
            End Using
        Finally
            NI.DlgView(False)
        End Try
    End Sub

    Private Sub CWChnged(ByVal actv As Boolean, ByVal usr As Boolean)
        If actv Then
            BWc.WStop(Ac.EndMode)
        Else
            BRun(BWKinds.Boot, Bend.non, New Phase(BWPhase.ABoot))
        End If
    End Sub

    ''' <summary>
    ''' Waiting changes follow Ac.EndMode; when they are backed up the program ends after that run.
    ''' </summary>
    Private Sub AppEnd()
        If BW IsNot Nothing AndAlso BW.IsBusy Then BEj = Bend.AppEnd : BW.Cancel() : Exit Sub
        If BWc.WStop(Ac.EndMode) Then BEj = Bend.AppEnd : Exit Sub
        AppQuit()
    End Sub

    Private Sub AppQuit()
        RTmr.Stop()
        WP.WTStop()
        LogSV()
        NI.ApExit()
    End Sub

    ''' <summary>Paths handed to the program become one drag-and-drop job.</summary>
    Private Sub DDRun(ByVal ags() As String)
        If ags Is Nothing OrElse ags.Length = 0 Then Exit Sub
        Dim p As New Phase(S.AFChk(ags(0)), ags(0))
        For i = 1 To ags.Length - 1 : p.Add(S.AFChk(ags(i)), ags(i)) : Next
        BRun(BWKinds.DD, Bend.non, p)
    End Sub

    ''' <summary>A connected destination (-1) or target runs its device job, which renews its watch.</summary>
    Friend Sub DevStart(ByVal id As Integer)
        BRun(BWKinds.DV, Bend.non, New Phase(BWPhase.DV, id))
    End Sub

    ''' <summary>A removed destination stops every watch; a removed target stops its own.</summary>
    Friend Sub DevStop(ByVal id As Integer, ByVal root As String)
        BWc.DVStop(id)
    End Sub

    ''' <summary>
    ''' Another user took the console (True): watching pauses, keeping what is pending. Back at the
    ''' console (False): a start-up run catches up and renews the watches.
    ''' </summary>
    Friend Sub UsrChange(ByVal away As Boolean)
        If away Then
            BWc.Pause()
        ElseIf S.auto Then
            BRun(BWKinds.Boot, Bend.non, New Phase(BWPhase.ABoot))
        End If
    End Sub
#End Region

End Module
