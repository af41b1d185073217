''' <summary>
''' Maps a DCMenu value onto the radio buttons in GroupBox1 and back, treating each button's
''' TabIndex as the enum's numeric value. The DCM property sets a value by checking the matching
''' button, and gets one from the first checked button. Checked changes on the listed buttons raise
''' CChnged.
''' </summary>
Friend Class Cnf6_DCMenu

    Public Property DCM() As DCMenu
        Set(ByVal value As DCMenu)
            SetDCM(value)
        End Set
        Get
            Return GetDCM()
        End Get
    End Property
    Private Sub SetDCM(ByVal d As DCMenu)
        For i As Integer = 0 To Me.GroupBox1.Controls.Count - 1
            Dim rb As RadioButton = TryCast(Me.GroupBox1.Controls(i), RadioButton)
            If rb IsNot Nothing Then
                ' Assigns the comparison result, so non-matching buttons are unchecked; d = 3
                ' checks only the button with TabIndex 3.
                rb.Checked = rb.TabIndex = CInt(d)
            End If
        Next

    End Sub

    Private Function GetDCM() As DCMenu
        For Each c As Control In Me.GroupBox1.Controls
            Dim rb As RadioButton = TryCast(c, RadioButton)
            If rb IsNot Nothing Then
                If rb.Checked = True Then
                    Return CType(rb.TabIndex, DCMenu)
                End If
            End If
        Next
        ' Returned when no button is checked.
        Return DCMenu.CONF
    End Function

    Private Sub rb_Buck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_Buck.CheckedChanged, rb_Back_SL.CheckedChanged, rb_Back_SD.CheckedChanged, rb_Back_RB.CheckedChanged, rb_Back_LO.CheckedChanged, rb_ELOG.CheckedChanged, rb_INFO.CheckedChanged, rb_HELP.CheckedChanged, rb_FIN.CheckedChanged, rb_DLFr.CheckedChanged, rb_CONF.CheckedChanged, rb_BExp.CheckedChanged, rb_MOFF.CheckedChanged, rb_MOFF_BU.CheckedChanged, rb_AB.CheckedChanged, rb_SK.CheckedChanged
        ' Both the unchecked and the newly checked button fire, so one selection can raise CChnged
        ' twice.
        RaiseEvent CChnged(Me, New System.EventArgs())
    End Sub
    Friend Event CChnged(ByVal s As Object, ByVal e As System.EventArgs)
End Class
