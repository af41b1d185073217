''' <summary>
''' Log settings panel: it converts the error-log retention days to and from a combo box index,
''' enables the backup-log inputs only while their checkbox is ticked, and raises CChnged whenever
''' any listed control changes.
''' </summary>
Friend Class Cnf7_Log
#Region "プロパティ"
    'エラーログの保存期間
    Public Property ElogDay() As Integer
        Set(ByVal value As Integer)
            ' Only 10 and 40 have their own entries. Any other value, such as 25, selects index 0,
            ' which Get then reads back as 0.
            Select Case value
                Case 10
                    Me.ElogDayCbx.SelectedIndex = 1
                Case 40
                    Me.ElogDayCbx.SelectedIndex = 2
                Case Else
                    Me.ElogDayCbx.SelectedIndex = 0
            End Select
        End Set
        Get
            ' Index 1 gives 10 and index 2 gives 40. Index 0, or -1 when nothing is selected,
            ' returns 0.
            Select Case Me.ElogDayCbx.SelectedIndex
                Case 1
                    Return 10
                Case 2
                    Return 40
                Case Else
                    Return 0
            End Select
        End Get
    End Property
#End Region


    Private Sub BlogCBx_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlogCbx.CheckedChanged
        ' The day box and both checkboxes stay usable only while BlogCbx is checked.
        Me.BlogDayTbx.Enabled = Me.BlogCbx.Checked
        Me.BlogFnCbx.Enabled = Me.BlogCbx.Checked
        Me.BlogSnCbx.Enabled = Me.BlogCbx.Checked
    End Sub


    '変更通知
    Private Sub Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlogCbx.CheckedChanged, BlogFnCbx.CheckedChanged, BlogDayTbx.TextChanged, ElogSndCbx.CheckedChanged, BlogSnCbx.CheckedChanged, ElogDayCbx.SelectedIndexChanged, WTErCbx.CheckedChanged
        ' This also fires when the ElogDay setter changes the selected index.
        RaiseEvent CChnged(Me, New System.EventArgs)
    End Sub
    Friend Event CChnged(ByVal s As Object, ByVal e As System.EventArgs)
End Class
