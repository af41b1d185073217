Option Compare Text

Imports System.Text
Imports System.Windows.Forms

''' <summary>
''' The version upgrade (VupFrm) of older settings, driven as a user does: ShowDialog, 開始, then
''' 終了 once the run has ended. The message boxes it raises are closed by a timer (see Drive).
''' </summary>
Public Class VupTests
    Implements IDisposable

    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "bt_vup_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly dst As String = Path.Combine(tmp, "dest")
    Private ReadOnly src As String = Path.Combine(tmp, "docs")
    Private ReadOnly xdg As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")

    Public Sub New()
        BaseM.bt_fnt = Control.DefaultFont.Name
        BaseM.LPas = Path.Combine(tmp, "cnf")
        For Each d In {BaseM.LPas, dst, src}
            Directory.CreateDirectory(d)
        Next
        ' The desktop trash (the recycle bin's stand-in) goes to the temp folder too.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(tmp, "share"))
        BaseM.BF = New BTFrend(Environment.UserName)
        BaseM.S = New SaokCnf
        BaseM.Mi = Nothing
        BaseM.LgLst = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", xdg)
        Environment.SetEnvironmentVariable("BT_VOLUMES", Nothing)
        Directory.Delete(tmp, True)
    End Sub

    ''' <summary>Old settings files as version vr left them, then Ac loaded as at the start.</summary>
    Private Sub WriteOld(ByVal vr As String)
        Dim so As New VupFrm.SaokCnf_o1040
        so.BOp.Pas = dst
        so.BOp.Buf = Path.GetTempPath()
        so.SCID = 1
        so.ALst.Add(New VupFrm.SFinfo_o1040 With {.ID = 1, .Title = "docs", .Fol = True, .pas = src, .root = "/", .Filtr = "*", .SubF = True, .SK = 3, .DE = 30})
        xsave(so, GetType(VupFrm.SaokCnf_o1040), Scfil)
        xsave(New AppCnf With {.Vrsn = vr, .AFC = "*.docx"}, GetType(AppCnf), Path.Combine(LPas, "BackTrunk_App.xml"))
        AcnfLD()
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal c As Control, ByVal tx As String) As T
        For Each ch As Control In c.Controls
            If TypeOf ch Is T AndAlso ch.Text = tx Then Return DirectCast(ch, T)
            Dim r As T = Find(Of T)(ch, tx)
            If r IsNot Nothing Then Return r
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' ShowDialog with a timer on this thread acting as the user: it closes every message box (on
    ''' whichever thread it was raised, MessageBox answers Cancel/No) and records its title, clicks
    ''' 開始 once the window is up and 終了 once the run has saved its log (the log link shows).
    ''' </summary>
    Private Shared Function Drive(ByVal f As VupFrm, ByVal boxes As List(Of String)) As DialogResult
        Dim started As Boolean
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each b As Form In Application.OpenForms.Cast(Of Form).ToList
                                       If b Is f OrElse boxes.Contains(b.Text & b.GetHashCode) Then Continue For
                                       boxes.Add(b.Text & b.GetHashCode)
                                       b.BeginInvoke(New Action(AddressOf b.Close))
                                   Next
                                   If Not f.Visible Then Exit Sub
                                   If Not started Then
                                       started = True
                                       Find(Of Button)(f, "開始").PerformClick()
                                   ElseIf f.LgLnk.Visible Then
                                       Find(Of Button)(f, "終了").PerformClick()
                                   End If
                               End Sub
            t.Start()
            Return f.ShowDialog()
        End Using
    End Function

    ''' <summary>A $I record of the recycle bin, version 2 layout.</summary>
    Private Shared Sub WriteI(ByVal ps As String, ByVal org As String, ByVal dd As Date)
        Using bw As New BinaryWriter(File.Create(ps))
            bw.Write(2L) : bw.Write(1L) : bw.Write(dd.ToFileTime)
            bw.Write(org.Length + 1)
            bw.Write(Encoding.Unicode.GetBytes(org & ChrW(0)))
        End Using
    End Sub

    ' 1.0.4.0 settings: the old-shape settings file becomes the current SaokCnf, the app settings
    ' get 1.0.8.0 and their new default, and a recycle-bin copy left in the destination by an old
    ' version is sorted out by its $I record: the $R file goes under its original name and its
    ' deletion time, and a message box reports it.
    <Fact>
    Public Sub Upgrade1040EndsInCurrentShapes()
        WriteOld("1.0.4.0")
        Dim rb As String = Path.Combine(dst, "old", "バックアップ(BT)", "$RECYCLE.BIN", "S-1-5-21-7")
        Directory.CreateDirectory(rb)
        Dim dd As New Date(2011, 3, 4, 5, 6, 7)
        WriteI(Path.Combine(rb, "$IK3X9Q2.txt"), "C:\Users\u\Documents\report.txt", dd)
        File.WriteAllText(Path.Combine(rb, "$RK3X9Q2.txt"), "r")

        Dim boxes As New List(Of String)
        Using f As New VupFrm
            Assert.Equal(DialogResult.Yes, Drive(f, boxes))
        End Using

        Dim sv As SaokCnf = xload(GetType(SaokCnf), Scfil)
        Assert.True(Match(dst, sv.Btp.Pas))
        Assert.Equal(1, sv.ALst.Count)
        With sv.ALst(0)
            Assert.True(Match(src, .Btp.Pas))
            Assert.Equal("docs", .Title)
            Assert.Equal(3, .SK)
            Assert.Equal(30, .DE)
            Assert.True(.Dir)
        End With
        Assert.Equal("1.0.8.0", Ac.Vrsn)
        Dim ac2 As AppCnf = xload(GetType(AppCnf), Path.Combine(LPas, "BackTrunk_App.xml"))
        Assert.Equal("1.0.8.0", ac2.Vrsn)
        Assert.Equal("*.docx|*.xlsx", ac2.AFC)
        ' The settings before the upgrade are kept in LPas\1040.
        Assert.True(File.Exists(Path.Combine(LPas, "1040", "BackTrunk_Bup.xml")))

        Dim moved As String = Path.Combine(dst, "自動更新不整合データ", "old", "バックアップ(BT)", "report.txt", dd.ToString("yyyy年MM月dd日HH時mm分ss秒"), "report.txt")
        Assert.Equal("r", File.ReadAllText(moved))
        Assert.False(Directory.Exists(Path.Combine(dst, "old", "バックアップ(BT)", "$RECYCLE.BIN")))
        Assert.Contains(boxes, Function(b) b.StartsWith("自動更新不整合データ"))
    End Sub

    ' 1.0.0.8 settings also carry the old pending list and the old log: the list becomes the
    ' current MiLst file (BackTrunk_Mls.xml) and the log entries join LgLst, saved in
    ' BackTrunk_Lg.xml, with the old-record statuses (recent ones: older than the kept days are
    ' dropped when the log is saved).
    <Fact>
    Public Sub Upgrade1008ConvertsPendingListAndLog()
        WriteOld("1.0.0.8")
        Dim om As New VupFrm.MiLst With {.MLst = New List(Of VupFrm.MItem), .BLst = New List(Of VupFrm.MItem)}
        om.MLst.Add(New VupFrm.MItem With {.Aps = Path.Combine(src, "a.txt"), .Bps = Path.Combine(dst, "a.txt"), .T = VupFrm.MType.Copy, .Sid = 1})
        xsave(om, GetType(VupFrm.MiLst), Path.Combine(LPas, "BackTrunk_Mlst.xml"))
        Dim ol As New List(Of VupFrm.BTLog) From {
            New VupFrm.BTLog(True, Now.AddDays(-2), "コピー", "失敗しました", "a.txt", "cpy", "IO"),
            New VupFrm.BTLog(False, Now.AddDays(-1), "手動", "完了", "", "", "")}
        xsave(ol, GetType(List(Of VupFrm.BTLog)), Path.Combine(LPas, "BackTrunk_Log.xml"))

        Using f As New VupFrm
            Assert.Equal(DialogResult.Yes, Drive(f, New List(Of String)))
        End Using

        Assert.False(File.Exists(Path.Combine(LPas, "BackTrunk_Mlst.xml")))
        Dim ml As MiLst = xload(GetType(MiLst), Path.Combine(LPas, "BackTrunk_Mls.xml"))
        Assert.Equal(1, ml.WLst.Count)
        Assert.Equal(Faction.MCpy, ml.WLst(0).Action)
        Assert.Equal(1, ml.WLst(0).Sid)
        Assert.Empty(ml.BFLst)

        Assert.False(File.Exists(Path.Combine(LPas, "BackTrunk_Log.xml")))
        Dim lg As List(Of LogItm) = xload(GetType(List(Of LogItm)), Path.Combine(LPas, "BackTrunk_Lg.xml"))
        ' Other entries of the run (the key file placed on the destination) come first.
        Dim e2 As LogItm = lg.Single(Function(x) x.Status = Jstatus.Err2)
        Assert.Equal("コピー", e2.GetValue("タイトル"))
        Assert.Equal("cpy", e2.Topic)
        Assert.Equal("完了", lg.Single(Function(x) x.Status = Jstatus.End1).Msg)
        Assert.Equal("1.0.8.0", Ac.Vrsn)
    End Sub

    ' 1.0.0.7 settings with two targets whose paths have the same length: the old layout
    ' dest/<path>/… moves under each target's バックアップ(BT), and what is left under
    ' ドラッグ＆ドロップ.
    <Fact>
    Public Sub Upgrade1007SortsTargetsOfEqualPathLength()
        Dim pic As String = Path.Combine(tmp, "pics")
        WriteOld("1.0.0.7")
        Dim so As VupFrm.SaokCnf_o1040 = xload(GetType(VupFrm.SaokCnf_o1040), Scfil)
        so.ALst.Add(New VupFrm.SFinfo_o1040 With {.ID = 2, .Fol = True, .pas = pic, .root = "/", .Filtr = "*", .Fop = SearchOption.AllDirectories})
        xsave(so, GetType(VupFrm.SaokCnf_o1040), Scfil)
        BF.SetFriend(dst)
        For Each d In {src, pic, "/old"}
            Directory.CreateDirectory(Path.Combine(dst, d.Substring(1)))
            File.WriteAllText(Path.Combine(dst, d.Substring(1), "a.txt"), d)
        Next

        Using f As New VupFrm
            Assert.Equal(DialogResult.Yes, Drive(f, New List(Of String)))
        End Using

        Assert.Equal(src, File.ReadAllText(Path.Combine(dst, "docs", "バックアップ(BT)", "a.txt")))
        Assert.Equal(pic, File.ReadAllText(Path.Combine(dst, "pics", "バックアップ(BT)", "a.txt")))
        Assert.Equal("/old", File.ReadAllText(Path.Combine(dst, "ドラッグ＆ドロップ", "バックアップ(BT)", "old", "a.txt")))
        Assert.Equal("1.0.8.0", Ac.Vrsn)
    End Sub

    ' 1.0.2.2 settings: a .btBuf file left in the destination by a failed temporary save is moved
    ' alone, without its suffix, under ver1023_一時ファイル_…; the files beside it stay.
    <Fact>
    Public Sub Upgrade1022MovesLeftoverBtBufAlone()
        WriteOld("1.0.2.2")
        Dim bk As String = Path.Combine(dst, "docs", "バックアップ(BT)")
        Directory.CreateDirectory(bk)
        File.WriteAllText(Path.Combine(bk, "a.txt"), "a")
        File.WriteAllText(Path.Combine(bk, "b.txt.btBuf"), "b")

        Using f As New VupFrm
            Assert.Equal(DialogResult.Yes, Drive(f, New List(Of String)))
        End Using

        Assert.Equal("a", File.ReadAllText(Path.Combine(bk, "a.txt")))
        Assert.False(File.Exists(Path.Combine(bk, "b.txt.btBuf")))
        Dim mv As String = Directory.GetDirectories(Path.Combine(dst, "docs"), "ver1023_一時ファイル_*").Single
        Assert.Equal("b", File.ReadAllText(Path.Combine(mv, "バックアップ(BT)", "b.txt")))
    End Sub

    ' A drive-root target (E:\ under BT_VOLUMES) with generations: a recycle-bin copy of a.txt,
    ' older than generation 1 and newer than generation 2, is put back between them.
    <Fact>
    Public Sub Upgrade1040PutsRecoveredFileBetweenItsGenerations()
        WriteOld("1.0.4.0")
        Environment.SetEnvironmentVariable("BT_VOLUMES", Path.Combine(tmp, "vols"))
        Directory.CreateDirectory(Path.Combine(tmp, "vols", "E"))
        Dim so As VupFrm.SaokCnf_o1040 = xload(GetType(VupFrm.SaokCnf_o1040), Scfil)
        so.ALst(0).pas = "E:\" : so.ALst(0).root = "E:\"
        xsave(so, GetType(VupFrm.SaokCnf_o1040), Scfil)
        Dim sk As String = Path.Combine(dst, "docs", "世代管理(BT)")
        For Each g In {"＜BT001＞|new|10", "＜BT002＞|old|1"}
            Dim v() As String = g.Split("|"c)
            Directory.CreateDirectory(Path.Combine(sk, v(0)))
            File.WriteAllText(Path.Combine(sk, v(0), "a.txt"), v(1))
            File.SetLastWriteTime(Path.Combine(sk, v(0), "a.txt"), New Date(2011, 3, CInt(v(2))))
        Next
        Dim rb As String = Path.Combine(dst, "docs", "バックアップ(BT)", "$RECYCLE.BIN", "S-1-5-21-7")
        Directory.CreateDirectory(rb)
        WriteI(Path.Combine(rb, "$IK3X9Q2.txt"), "E:\a.txt", New Date(2011, 3, 6))
        File.WriteAllText(Path.Combine(rb, "$RK3X9Q2.txt"), "mid")
        File.SetLastWriteTime(Path.Combine(rb, "$RK3X9Q2.txt"), New Date(2011, 3, 5))

        Using f As New VupFrm
            Assert.Equal(DialogResult.Yes, Drive(f, New List(Of String)))
        End Using

        Assert.Equal({"new", "mid", "old"}, {"＜BT001＞", "＜BT002＞", "＜BT003＞"}.Select(Function(g) File.ReadAllText(Path.Combine(sk, g, "a.txt"))))
    End Sub

    ' Settings newer than the program: nothing is converted, the files are moved aside into a
    ' folder named after the version, an error box says so, and the answer is No (the start ends).
    <Fact>
    Public Sub NewerVersionIsRefused()
        WriteOld("1.0.9.0")
        Dim boxes As New List(Of String)
        Using f As New VupFrm
            Assert.Equal(DialogResult.No, Drive(f, boxes))
            Assert.False(f.Visible)
        End Using
        Assert.False(File.Exists(Path.Combine(LPas, "BackTrunk_App.xml")))
        Assert.True(File.Exists(Path.Combine(LPas, "10900", "BackTrunk_App.xml")))
        Assert.True(File.Exists(Path.Combine(LPas, "10900", "BackTrunk_Bup.xml")))
        Assert.Contains(boxes, Function(b) b.StartsWith("バージョンダウンが行われました"))
    End Sub

End Class
