Option Compare Text

Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' The target page of the settings (Cnf2_SFcnf), the log list (LogFrm), CheckMbx and the progress
''' pictures of the status window (O_fpr, O_prg).
''' </summary>
Public Class FormsTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance has its own temp folder. tarA is the only target, and tmp\dest is the
    ''' destination.
    ''' </summary>
    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "bt_forms_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly tarA As String = Path.Combine(tmp, "src", "docs")

    Public Sub New()
        BaseM.bt_fnt = Control.DefaultFont.Name
        BaseM.LPas = Path.Combine(tmp, "cnf")
        Directory.CreateDirectory(BaseM.LPas)
        Directory.CreateDirectory(tarA)
        Directory.CreateDirectory(Path.Combine(tmp, "dest"))
        BaseM.Ac = New AppCnf
        BaseM.LgLst = New List(Of LogItm)
        ' S holds DDE 12 and DSKc 3, which the settings page shows in row 0 as columns 8 and 7.
        BaseM.BF = New BTFrend(Environment.UserName)
        BaseM.S = New SaokCnf With {.Btp = New BTPath(Path.Combine(tmp, "dest")), .DDE = 12, .DSKc = 3}
        ' With tarA as the only target, the page lists two rows: row 0 for drag-and-drop defaults
        ' and row 1 for tarA.
        BaseM.S.ALstSync(New SFinfo(tarA))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("BT_VOLUMES", Nothing)
        Directory.Delete(tmp, True)
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal c As Control) As T
        ' Depth-first search: each child is checked, then its descendants, before the next
        ' sibling. The first control of type T wins, and Nothing is returned when there is none.
        For Each ch As Control In c.Controls
            If TypeOf ch Is T Then Return DirectCast(ch, T)
            Dim r As T = Find(Of T)(ch)
            If r IsNot Nothing Then Return r
        Next
        Return Nothing
    End Function

    ''' <summary>The settings window on screen with its target page selected.</summary>
    Private Shared Function OpenPage(ByVal f As CFrom) As Cnf2_SFcnf
        f.Show()
        Dim c As Cnf = Find(Of Cnf)(f)
        ' The page is found only after the "SFCnf" node, searched through all levels of the tree,
        ' is selected.
        c.TV.SelectedNode = c.TV.Nodes.Find("SFCnf", True)(0)
        Return Find(Of Cnf2_SFcnf)(f)
    End Function

    <Fact>
    Public Sub SettingsWindowListsDragDropDefaultsThenTargets()
        Using f As New CFrom(BaseM.Ac, BaseM.S)
            Dim p As Cnf2_SFcnf = OpenPage(f)
            Assert.True(p.Visible)
            Assert.Equal(2, p.LV.Items.Count)
            ' Row 0: drag-and-drop generations (column 7) and days kept (column 8) from S.
            Assert.Equal("3", p.LV.Items(0).SubItems(7).Text)
            Assert.Equal("12", p.LV.Items(0).SubItems(8).Text)
            Assert.Equal(S.ALst(0).Btp.Pas, p.LV.Items(1).Text)
            Assert.Equal("2", p.LV.Items(1).SubItems(9).Text)
            ' Only loading and showing the page leaves Mdf False.
            Assert.False(p.Mdf)
        End Using
    End Sub

    <Fact>
    Public Sub RemovedTargetIsSavedToS()
        Using f As New CFrom(BaseM.Ac, BaseM.S)
            Dim p As Cnf2_SFcnf = OpenPage(f)
            ' Removing row 1 leaves only row 0. CSave then writes the change both to S and to the
            ' file at Scfil, so both target lists end empty.
            p.LV.Items(1).Selected = True
            p.RmvBtn.PerformClick()
            Assert.Equal(1, p.LV.Items.Count)
            Assert.True(p.Mdf)
            Assert.True(Find(Of Cnf)(f).CSave())
        End Using
        Assert.Empty(S.ALst)
        Assert.Empty(DirectCast(xload(GetType(SaokCnf), Scfil), SaokCnf).ALst)
    End Sub

    <Fact>
    Public Sub EditedTargetIsSavedToS()
        Using f As New CFrom(BaseM.Ac, BaseM.S)
            Dim p As Cnf2_SFcnf = OpenPage(f)
            p.LV.Items(1).Selected = True
            ' Clearing SubF turns column 2 into " " and sets Mdf. CSave clears Mdf and stores SubF
            ' False and DE 7.
            p.SubFCbx.Checked = False
            p.DENud.Value = 7
            Assert.Equal(" ", p.LV.Items(1).SubItems(2).Text)
            Assert.True(p.Mdf)
            Assert.True(Find(Of Cnf)(f).CSave())
            Assert.False(p.Mdf)
        End Using
        Assert.False(S.ALst(0).SubF)
        Dim sv As SaokCnf = xload(GetType(SaokCnf), Scfil)
        Assert.False(sv.ALst(0).SubF)
        Assert.Equal(7, sv.ALst(0).DE)
    End Sub

    ' F1 released in the target list reaches the window first (KeyPreview), then the list itself.
    <Fact>
    Public Sub F1InTheTargetListOpensOneHelpWindow()
        Using f As New CFrom(BaseM.Ac, BaseM.S)
            Dim p As Cnf2_SFcnf = OpenPage(f)
            ' &H101 is the key-up message with F1 in wParam. It is passed to Control.WndProc by
            ' reflection so it reaches the list directly. All help windows are closed before the
            ' count is asserted, so a failure leaves none open.
            Dim m As Message = Message.Create(p.LV.Handle, &H101, New IntPtr(Keys.F1), IntPtr.Zero)
            GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(p.LV, New Object() {m})
            Dim h As List(Of HlpFrm) = Application.OpenForms.OfType(Of HlpFrm).ToList
            h.ForEach(Sub(w) w.Close())
            Assert.Equal(1, h.Count)
        End Using
    End Sub

    ' A new destination on removable volume E: passes the window's checks and OK saves it.
    <Fact>
    Public Sub NewDestinationIsSavedByOK()
        ' With BT_VOLUMES at tmp\vols and an E\bk folder under it, "E:\bk" exists as a
        ' destination; Dispose clears the variable.
        Environment.SetEnvironmentVariable("BT_VOLUMES", Path.Combine(tmp, "vols"))
        Directory.CreateDirectory(Path.Combine(tmp, "vols", "E", "bk"))
        S.Tmp = New BTPath("/dev/shm") : S.auto = False
        Using f As New CFrom(BaseM.Ac, BaseM.S)
            f.Show()
            f.Controls.Find("bTbx", True).First.Text = "E:\bk"
            ' Answer closes any message box and returns its title, so an empty list means OK
            ' passed its checks without a warning. The path is saved with a trailing backslash.
            Assert.Empty(BackgroundTests.Answer(Sub() CType(f.Controls.Find("OKBtn", True).First, Button).PerformClick()))
        End Using
        Assert.Equal("E:\bk\", S.Btp.Pas)
        Assert.Equal("E:\bk\", DirectCast(xload(GetType(SaokCnf), Scfil), SaokCnf).Btp.Pas)
    End Sub

    <Fact>
    Public Sub DestinationInsideOrAroundATargetIsRefused()
        ' The page is used without a window: LoadLst fills its list, and Chk is called directly.
        Using p As New Cnf2_SFcnf
            p.LoadLst()
            p.FixHDD = True
            Dim r As Boolean
            ' A destination inside a target (tarA\bk) or one holding a target (tmp\src) is refused
            ' with one message; tmp\dest passes with none.
            Assert.Single(BackgroundTests.Answer(Sub() r = p.Chk(Path.Combine(tarA, "bk"))))
            Assert.False(r)
            Assert.Single(BackgroundTests.Answer(Sub() r = p.Chk(Path.Combine(tmp, "src"))))
            Assert.False(r)
            Assert.Empty(BackgroundTests.Answer(Sub() r = p.Chk(Path.Combine(tmp, "dest"))))
            Assert.True(r)
        End Using
    End Sub

    <Fact>
    Public Sub TemporaryFolderOverlappingATargetIsRefused()
        Using p As New Cnf2_SFcnf
            p.LoadLst()
            Dim r As Boolean
            Assert.Equal("一時退避する場所　不整合", Assert.Single(BackgroundTests.Answer(Sub() r = p.Schk(Path.Combine(tarA, "t"), "一時退避する場所"))))
            Assert.False(r)
            Assert.Single(BackgroundTests.Answer(Sub() r = p.Schk(tmp, "一時退避する場所")))
            Assert.False(r)
            ' Called without Answer, so any message box here would block the test.
            Assert.True(p.Schk(Path.Combine(tmp, "t"), "一時退避する場所"))
        End Using
    End Sub

    <Fact>
    Public Sub TwoTargetsWithOneTitleAreRefused()
        ' The second target's folder is also named "docs", as tarA's is.
        Dim other As String = Path.Combine(tmp, "other", "docs")
        Directory.CreateDirectory(other)
        S.ALstSync(New SFinfo(other))
        Using p As New Cnf2_SFcnf
            p.LoadLst()
            Dim r As Boolean
            Assert.Equal("タイトル　重複", Assert.Single(BackgroundTests.Answer(Sub() r = p.Chk(Path.Combine(tmp, "dest")))))
            Assert.False(r)
            ' Chk refuses the pair and selects row 2, the second target.
            Assert.True(p.LV.Items(2).Selected)
        End Using
    End Sub

    <Fact>
    Public Sub RecycleBinGenerationsAreTurnedOffOffAFixedDisk()
        ' With DSKtr on and FixHDD False, Chk shows one message but still returns True. It turns
        ' off row 0's SKTrsh and marks the row modified.
        S.DSKtr = True
        Using p As New Cnf2_SFcnf
            p.LoadLst()
            p.FixHDD = False
            Dim r As Boolean
            Assert.Single(BackgroundTests.Answer(Sub() r = p.Chk(Path.Combine(tmp, "dest"))))
            Assert.True(r)
            With DirectCast(p.LV.Items(0), LVitm)
                Assert.False(.sf.SKTrsh)
                Assert.True(.Mdf)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub LogListShowsEachEntryWithItsStatusImage()
        ' The string-built entry shows as Err. Rows show SDate as "yyyy/MM/dd HH:mm:ss" and the
        ' message in column 2, and each image index equals the Jstatus value, with an image
        ' present for it.
        LgLst.Add(New LogItm("コピー", "失敗しました", "", "", "") With {.SDate = #2024-05-01 10:00:00#})
        LgLst.Add(New LogItm(#2024-04-30 09:00:00#, BWKinds.Manual) With {.Status = Jstatus.Can})
        Using f As New LogFrm
            f.Show()
            Assert.Equal(2, f.LV.Items.Count)
            Assert.Equal("2024/05/01 10:00:00", f.LV.Items(0).Text)
            Assert.Equal("失敗しました", f.LV.Items(0).SubItems(2).Text)
            Assert.Equal(CInt(Jstatus.Err), f.LV.Items(0).ImageIndex)
            Assert.Equal(CInt(Jstatus.Can), f.LV.Items(1).ImageIndex)
            Assert.All(f.LV.Items.Cast(Of ListViewItem), Sub(i) Assert.NotNull(f.LV.SmallImageList.Images(i.ImageIndex)))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CheckMbxAnswersYesOrNo()
        ' AcceptButton answers Yes and CancelButton No; Nxt stays False.
        Using m As New CheckMbx("移動しますか？", "確認")
            m.Icon = Global.BackTrunk.My.Resources.Resources.sk
            m.Show()
            Assert.Equal("確認", m.Text)
            m.AcceptButton.PerformClick()
            Assert.Equal(DialogResult.Yes, m.DialogResult)
            m.CancelButton.PerformClick()
            Assert.Equal(DialogResult.No, m.DialogResult)
            Assert.False(m.Nxt)
        End Using
    End Sub

    <Fact>
    Public Sub ProgressPicturesPaint()
        Using f As New Form, fp As New O_fpr, pg As New O_prg, bmp As New Bitmap(80, 100)
            f.Controls.Add(fp) : f.Controls.Add(pg)
            f.Show()
            fp.R(30, 120)
            pg.R(New BWPrgre)
            ' The total size is written at the top of the file picture.
            fp.DrawToBitmap(bmp, New Rectangle(0, 0, 80, 100))
            ' Of the top 25 rows of the 80-pixel-wide picture (2000 pixels), at least one must
            ' have nonzero alpha. The progress picture only has to paint without throwing.
            Assert.Contains(Enumerable.Range(0, 80 * 25).Select(Function(i) bmp.GetPixel(i Mod 80, i \ 80).A), Function(a) a > 0)
            pg.DrawToBitmap(bmp, New Rectangle(0, 0, 80, 12))
        End Using
    End Sub

End Class
