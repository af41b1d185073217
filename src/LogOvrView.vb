' Shows log text in a dialog: constructors set icon and font, then load text from a string or a
' log item's file; a menu copies it, and a double click closes it.
Option Compare Text
Friend Class LogOvrView
    Public Sub New(icn As System.Drawing.Icon)
        InitializeComponent()
        If Me.Font.Name <> bt_fnt Then Me.Font = New Font(bt_fnt, Me.Font.Size)
        Me.Icon = icn
    End Sub

    Public Sub New(icn As System.Drawing.Icon, title As String, cntnt As String)
        ' Chaining runs InitializeComponent first, so RTbx exists before text is appended.
        Me.New(icn)
        Me.Text = title
        RTbx.AppendText(cntnt)
    End Sub

    Public Sub New(icn As System.Drawing.Icon, lg As LogItm)
        Me.New(icn)
        Me.Text = lg.Title + " 実作業詳細"
        ' A missing file shows a message naming its path instead.
        If Fexst(lg.FName) Then
            RTbx.AppendText(IO.File.ReadAllText(lg.FName))
        Else
            RTbx.AppendText("ファイルログ[ " + lg.FName + " ]は存在しませんでした。(表示できません)")
        End If
    End Sub

    Private Sub CpyMenu_Click(sender As System.Object, e As System.EventArgs) Handles CpyMenu.Click
        System.Windows.Forms.Clipboard.SetText(RTbx.Text) '----クリップボードへコピー
    End Sub

    Private Sub LogOvrView_DoubleClick(sender As Object, e As System.EventArgs) Handles RTbx.DoubleClick, Me.DoubleClick
        Me.Close()
    End Sub
End Class
