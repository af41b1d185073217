Option Compare Text

Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' The program's images, icons and help pages: My.Resources, the forms' resources, hlp\*.htm.
''' </summary>
Public Class ResourceTests

    Public Sub New()
        ' Every form's constructor swaps its font for bt_fnt, as the program's start sets it.
        BaseM.bt_fnt = Control.DefaultFont.Name
    End Sub

    <Fact>
    Public Sub EveryMyResourceLoadsWithItsType()
        Dim n As Integer = 0
        For Each p In GetType(Global.BackTrunk.My.Resources.Resources).GetProperties(BindingFlags.Static Or BindingFlags.NonPublic)
            If p.PropertyType IsNot GetType(Bitmap) AndAlso p.PropertyType IsNot GetType(Icon) Then Continue For
            ' A missing name gives Nothing, a wrong type makes the getter's CType throw.
            Dim v As Object = p.GetValue(Nothing)
            Assert.True(v IsNot Nothing, p.Name & " is missing")
            n += 1
        Next
        Assert.Equal(219, n)
    End Sub

    <Fact>
    Public Sub FormsReadTheirDesignerResources()
        Using c As New Cnf4_Ntfy, n As New ntfyIcon, v As New VupFrm
            Assert.NotNull(c.icn7Rbtn.Image)
            Assert.NotNull(c.oldRBtn.Image)
            Assert.NotNull(n.rogo.BackgroundImage)
        End Using
    End Sub

    <Fact>
    Public Sub HlpFrmOpensEachTopicPage()
        For Each t In {"00_readme", "06_01_all", "06_02_01_bup", "06_02_02_tar", "06_02_03_ext", "06_02_04_auto",
                       "06_03_01_try", "06_03_02_menu", "06_03_03_icn", "06_04_lg", "06_05_lic", "07_01_delf",
                       "07_02_sk", "08_02_itm", "12_vup"}
            Using f As New HlpFrm(t, "")
                ' The constructor shows the form and navigates to StartupPath\hlp\<topic>.htm. Mono's
                ' WebBrowser has no engine here, and under the test host StartupPath is the host's
                ' folder, so the page is checked beside BackTrunk.exe (CodeBase: xunit shadow-copies it).
                Assert.True(f.Visible)
                Dim ps As String = Path.Combine(Path.GetDirectoryName(New Uri(GetType(HlpFrm).Assembly.CodeBase).LocalPath), "hlp", t & ".htm")
                Assert.True(File.Exists(ps), ps)
                Assert.Matches("<title>[^<]+</title>", File.ReadAllText(ps))
            End Using
        Next
    End Sub

End Class
