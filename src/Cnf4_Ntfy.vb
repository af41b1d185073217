' Keeps the Enble flags of Micn and Aicn and the panel controls in step with the check boxes, the
' selected tab and the form's visibility.
Option Compare Text

Partial Friend Class Cnf4_Ntfy

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Micn.Seticn7(icn7Rbtn)
        Aicn.Seticn7(icn7Rbtn)
        ' Hiding the form raises VisibleChanged, which clears both Enble flags.
        Me.Visible = False
    End Sub

    Private Sub IcnMVCBx_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IcnMVCBx.CheckedChanged
        ITabs.Visible = IcnMVCBx.Checked
        Micn.Enble = IcnMVCBx.Checked
        Aicn.Enble = IcnMVCBx.Checked
    End Sub

    Private Sub ITabs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ITabs.SelectedIndexChanged
        ' Index 0 enables only Micn, index 1 only Aicn, and any other index disables both.
        Micn.Enble = ITabs.SelectedIndex = 0
        Aicn.Enble = ITabs.SelectedIndex = 1
    End Sub

    Private Sub Cnf4_Ntfy_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' This ignores IcnMVCBx and the selected tab, so showing the form enables both.
        Micn.Enble = Me.Visible
        Aicn.Enble = Me.Visible
    End Sub

    Private Sub BaloonCBx_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BaloonCBx.CheckedChanged
        BlonWCbx.Enabled = BaloonCBx.Checked
    End Sub
End Class
