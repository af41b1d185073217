Option Compare Text

Imports System.Xml.Serialization

''' <summary>
''' Module BaseM: the path rules, settings saved and read back, the log file; and AppCnf's XML.
''' </summary>
Public Class BaseMTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder under the system temp path, named with a fresh GUID
    ''' in "N" form, so settings and log files never carry over between tests; Dispose deletes it
    ''' recursively.
    ''' </summary>
    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "bt_basem_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        ' LPas decides where Scfil and BackTrunk_Lg.xml are written, as the save-failure and log
        ' tests below show, so it must point into tmp before anything is saved.
        BaseM.LPas = Path.Combine(tmp, "cnf")
        Directory.CreateDirectory(BaseM.LPas)
        ' A new AppCnf and an empty log list give each test the defaults; the LogADD tests count
        ' entries from zero.
        BaseM.Ac = New AppCnf
        BaseM.LgLst = New List(Of LogItm)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(tmp, True)
    End Sub

    ''' <summary>A backup store and one source folder, as the settings hold them.</summary>
    Private Function Store(ByVal bk As String, ByVal src As String) As SaokCnf
        ' The working area is moved under tmp: GetTps first replaces the working area's path
        ' wherever it occurs, and the default one (the system temp folder) contains tmp.
        Dim s As New SaokCnf With {.Tmp = New BTPath(Path.Combine(tmp, "work"))}
        ' Both paths are set through Btp.Pas with a trailing separator, and the title "Docs" is
        ' the folder name expected under the backup root ("E:\bk\Docs\バックアップ(BT)\...").
        s.Btp.Pas = bk
        Dim sf As New SFinfo With {.Title = "Docs", .Dir = True}
        sf.Btp.Pas = src
        s.ALst.Add(sf)
        Return s
    End Function

    <Fact>
    Public Sub PathRules_WindowsStyle()
        ' Cmb joins with one backslash even when parts already carry one: "C:\bk\" and "\a.txt"
        ' give no doubled separators. dr drops the last component and nm returns the last name,
        ' ignoring a trailing backslash, so a drive root gives "".
        Assert.Equal("C:\x", Cmb("C:", "x"))
        Assert.Equal("C:\bk\Docs\バックアップ(BT)\a.txt", Cmb("C:\bk\", "Docs", "バックアップ(BT)", "\a.txt"))
        Assert.Equal("C:\a", dr("C:\a\b"))
        Assert.Equal("C:\", dr("C:\a"))
        Assert.Equal("\\srv", dr("\\srv\share\"))
        Assert.Equal("share", nm("\\srv\share\"))
        Assert.Equal("Docs", nm("C:\Docs\"))
        Assert.Equal("", nm("C:\"))
        ' Comparisons ignore case and respect folder boundaries: "C:\Docs" does not contain
        ' "C:\Docs2\a.txt".
        Assert.True(Match("c:\DOCS\", "C:\docs"))
        Assert.True(Contain("C:\Docs\", "c:\docs\a.txt"))
        Assert.False(Contain("C:\Docs", "C:\Docs2\a.txt"))
        ' ContainW holds for equal paths and ContainWX only for a strict child; an empty parent
        ' contains nothing.
        Assert.False(ContainW("", "a"))
        Assert.True(ContainW("a", "a"))
        Assert.False(ContainWX("a", "a"))
        Assert.True(ContainWX("a", "A\b"))
        ' CD moves a path from one root to another: "C:\Work\a.txt" under "c:\work" becomes
        ' "X:\bk\a.txt". A path outside the old root comes back unchanged.
        Assert.Equal("X:\bk\a.txt", CD("C:\Work\a.txt", "c:\work", "X:\bk"))
        Assert.Equal("C:\Other\a.txt", CD("C:\Other\a.txt", "C:\Work", "X:\bk"))

        ' The store maps its files back to their sources with these rules (SaokCnf.GetTps).
        Dim s As SaokCnf = Store("E:\bk\", "C:\Work\")
        Dim tps As String = Nothing
        ' GetTps appends what follows "Docs\バックアップ(BT)" to the source "C:\Work\". In the
        ' generations folder, the "＜BT002＞" folder is dropped, so both store paths map to
        ' "C:\Work\a\b.txt".
        Assert.True(s.GetTps("E:\bk\Docs\バックアップ(BT)\a\b.txt", tps))
        Assert.Equal("C:\Work\a\b.txt", tps)
        Assert.True(s.GetTps("E:\bk\Docs\世代管理(BT)\a\＜BT002＞\b.txt", tps))
        Assert.Equal("C:\Work\a\b.txt", tps)
    End Sub

    <Fact>
    Public Sub PathRules_ThisMachine()
        Dim src As String = Path.Combine(tmp, "src")
        ' On this machine the same helpers take "\" and give paths that File I/O accepts; dr(f) &
        ' "\" still lets nm return "sub".
        Dim f As String = Cmb(src, "sub", "a.txt")
        Directory.CreateDirectory(dr(f))
        File.WriteAllText(f, "x")
        Assert.True(File.Exists(Path.Combine(src, "sub", "a.txt")))
        Assert.Equal("a.txt", nm(f))
        Assert.Equal("sub", nm(dr(f) & "\"))
        Assert.True(Match(dr(dr(f)), src & "/"))
        ' A local path's root is "/", dr climbs to it from "/tmp", and IsRoot is true for "/" but
        ' not for a folder.
        Assert.Equal("/", rt(src))
        Assert.Equal("/", dr("/tmp"))
        Assert.True(IsRoot("/"))
        Assert.False(IsRoot(src))
        Assert.True(Contain(src, f))
        Assert.False(Contain(f, src))
        Assert.False(Contain(src, src & "2/a.txt"))
        Assert.True(ContainWX("/", src))
        Assert.Equal(Cmb(tmp, "bk", "a.txt"), CD(f, Cmb(src, "sub"), Cmb(tmp, "bk")))

        ' Backslash-terminated local paths are stored, and GetTps returns a path that Match
        ' equates with the real file, which exists.
        Dim s As SaokCnf = Store(Path.Combine(tmp, "bk") & "\", src & "\")
        Dim tps As String = Nothing
        Assert.True(s.GetTps(Cmb(s.Btp.Pas, "Docs", "バックアップ(BT)", "sub", "a.txt"), tps))
        Assert.True(Match(tps, Path.Combine(src, "sub", "a.txt")))
        Assert.True(File.Exists(tps))
    End Sub

    <Fact>
    Public Sub AppSettings_SavedAndLoadedBack()
        ' With no saved file, AcnfLD gives the default RMin of 5. After AcnfSV and clearing Ac,
        ' reloading brings back 17, the filter and the end mode from the file.
        AcnfLD()
        Assert.Equal(5, Ac.RMin)
        Ac.RMin = 17
        Ac.Aex = "*.x|*.y"
        Ac.EndMode = WendMode.log
        AcnfSV()
        Ac = Nothing
        AcnfLD()
        Assert.Equal(17, Ac.RMin)
        Assert.Equal("*.x|*.y", Ac.Aex)
        Assert.Equal(WendMode.log, Ac.EndMode)
    End Sub

    <Fact>
    Public Sub BackupSettings_SavedAndLoadedBack()
        ' The fresh cnf folder has no settings file yet, and xload returns Nothing for it rather
        ' than throwing.
        Assert.Null(xload(GetType(SaokCnf), Scfil))
        Dim bk As String = Path.Combine(tmp, "bk")
        Directory.CreateDirectory(bk)
        S = New SaokCnf With {.Btp = New BTPath(bk), .DDE = 12}
        S.ALstSync(New SFinfo(tmp))
        Assert.True(S.SV())
        Dim r As SaokCnf = xload(GetType(SaokCnf), Scfil)
        Assert.Equal(12, r.DDE)
        Assert.True(Match(bk, r.Btp.Pas))
        Assert.Equal(S.ALst(0).ID, r.ALst(0).ID)
        Assert.True(Match(tmp, r.ALst(0).Btp.Pas))
    End Sub

    <Fact>
    Public Sub BackupSettings_SaveFailure_GoesToErrorLog()
        ' With LPas pointing at a missing folder, xsave throws DirectoryNotFoundException. S.SV
        ' instead returns False and records an Err entry whose message names the file.
        LPas = Path.Combine(tmp, "missing")
        S = New SaokCnf With {.Btp = New BTPath(tmp)}
        Assert.Throws(Of DirectoryNotFoundException)(Sub() xsave(S, GetType(SaokCnf), Scfil))
        Assert.False(S.SV())
        Assert.Equal(Jstatus.Err, LgLst(0).Status)
        Assert.Contains(Scfil, LgLst(0).Msg)
    End Sub

    <Fact>
    Public Sub LogADD_NewestFirst_AndSaved()
        ' LogADD inserts at the front and writes the whole list, newest first, to BackTrunk_Lg.xml
        ' in LPas.
        LogADD(New LogItm(Now.AddMinutes(-1), BWKinds.Auto))
        Dim lg As New LogItm(Now, BWKinds.Manual)
        LogADD(lg)
        Assert.Same(lg, LgLst(0))
        Dim f As List(Of LogItm) = xload(GetType(List(Of LogItm)), Cmb(LPas, "BackTrunk_Lg.xml"))
        Assert.Equal(2, f.Count)
        Assert.Equal(lg.Job, f(0).Job)
        Assert.Equal(BWKinds.Manual, f(0).BJ)
    End Sub

    <Fact>
    Public Sub LogADD_FollowsLogSettings()
        ' Two entries are four days old: a success and an entry built from strings, which the
        ' later checks treat as an error.
        Dim old As New LogItm(Now.AddDays(-4), BWKinds.Auto) With {.Status = Jstatus.Suc}
        Dim oldErr As New LogItm("E", "m", "", "", "") With {.SDate = Now.AddDays(-4)}
        LgLst.AddRange({old, oldErr})
        ' Work logs are kept BLogDay (3) days, errors until ELogDay, which 0 leaves unlimited.
        LogADD(New LogItm(Now, BWKinds.Manual) With {.Status = Jstatus.Wrr})
        ' Adding one entry prunes the old success (older than BLogDay) but keeps the old error,
        ' leaving 2.
        Assert.Equal(2, LgLst.Count)
        Assert.Contains(oldErr, LgLst)
        ' Successes are skipped with BLogSN, and with BLog off only errors are recorded.
        Ac.BLogSN = True
        LogADD(New LogItm(Now, BWKinds.Manual) With {.Status = Jstatus.Suc})
        Ac.BLog = False
        LogADD(New LogItm(Now, BWKinds.Manual) With {.Status = Jstatus.Wrr})
        ' Neither the success nor the warning was added. The string-built error still goes in
        ' front even with BLog off.
        Assert.Equal(2, LgLst.Count)
        LogADD(New LogItm("E2", "m", "", "", ""))
        Assert.Equal("E2", LgLst(0).Job)
    End Sub

    ''' <summary>
    ''' The saved file keeps AppCnf's Japanese element names. Mono writes the names holding
    ''' full-width punctuation (＆・。（）) in the _xFF08_ escape form, which reads back to the same name.
    ''' </summary>
    <Fact>
    Public Sub AppCnf_Xml_KeepsJapaneseElementNames()
        ' RMin and Bloon are set away from their defaults so that the read-back proves they were
        ' deserialized.
        Dim a As New AppCnf With {.RMin = 9, .Bloon = False}
        Dim x As New XmlSerializer(GetType(AppCnf))
        Dim sw As New StringWriter
        x.Serialize(sw, a)
        Dim t As String = sw.ToString
        Assert.Contains("<再処理自動開始>true</再処理自動開始>", t)
        ' DecodeName turns escaped names back into their characters, so the checks pass whether or
        ' not the serializer escaped the full-width punctuation.
        Dim nms = XDocument.Parse(t).Root.Elements.Select(Function(e) Xml.XmlConvert.DecodeName(e.Name.LocalName)).ToList
        Assert.Contains("再処理再開時間（分）", nms)
        Assert.Contains("通知領域のバルーン表示をしない。（クリックで表示）", nms)
        Dim r As AppCnf = x.Deserialize(New StringReader(t))
        Assert.Equal(9, r.RMin)
        Assert.False(r.Bloon)
    End Sub

End Class
