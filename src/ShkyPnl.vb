' Shows one of two looks depending on Sr.User: either the background image, or labels that count
' down Sr.CDay with a red bold text at zero. The constructor sets the first look.
Option Compare Text
Friend Class shkyPnl

    Sub New()
        InitializeComponent()

        ' Replaces the font only when its family differs from bt_fnt, keeping the size.
        If Font.Name <> bt_fnt Then Font = New Font(bt_fnt, Font.Size)
        SLbl.Font = New Font(bt_fnt, 14)
        If Sr.User Then
            BackgroundImage = My.Resources.shKy
        Else
            SLbl.Show()
            If Sr.CDay = 0 Then
                SCLbl.ForeColor = Color.Red
                SCLbl.Font = New Font(bt_fnt, 10, FontStyle.Bold)
                SCLbl.Text = "終了"
            Else
                SCLbl.Font = New Font(bt_fnt, 10)
                SCLbl.Text = Sr.CDay.ToString("あと#日")
            End If
            SCLbl.Show()
        End If
    End Sub
    ''' <summary>
    ''' Also hides the labels and clears the image, so switching either way leaves nothing behind.
    ''' </summary>
    Friend Sub Change()
        If Sr.User Then
            BackgroundImage = My.Resources.shKy
            SLbl.Hide()
            SCLbl.Hide()
        Else
            BackgroundImage = Nothing
            SLbl.Show()
            If Sr.CDay = 0 Then
                SCLbl.ForeColor = Color.Red
                SCLbl.Font = New Font(bt_fnt, 10, FontStyle.Bold)
                SCLbl.Text = "終了"
            Else
                SCLbl.Font = New Font(bt_fnt, 10)
                SCLbl.Text = Sr.CDay.ToString("あと#日")
            End If
            SCLbl.Show()
        End If
    End Sub
End Class
