' Lets the user choose how the notification icon animates (dance, color or a custom icon file) and
' how fast, and previews the animation. The radio buttons, path box and slider update private
' state, and each change raises Chenged for the host. For a preview, PreBtn stops any running
' timer and loads icons through icnset. A Timers.Timer then repaints PrePnl, and PPaint draws the
' next frame on each repaint. Seticn7 must be called before icnset runs in a non-custom mode,
' because icnset reads i7.Checked.
Option Compare Text
Option Strict On
Option Explicit On
Option Infer On
Partial Friend Class Cnf4_NtfyCnf_icn
    Friend Event Chenged(ByVal s As Object, ByVal e As System.EventArgs)
    ''' <summary>通知時のアイコンの動作</summary>
    Public Property Mode As IcnMv
        Get
            Return Me.Icnv
        End Get
        Set(value As IcnMv)
            ' An unchanged value returns early. Otherwise the matching radio button is checked,
            ' and its CheckedChanged handler stores Icnv and raises Chenged. Custum and any other
            ' value fall to Case Else.
            If Me.Icnv = value Then Return
            Select Case value
                Case IcnMv.Dance
                    Me.DanceRbtn.Checked = True
                Case IcnMv.Color
                    Me.ColorRbtn.Checked = True
                Case Else 'Custom
                    Me.CustumRBtn.Checked = True
            End Select
        End Set
    End Property
    ''' <summary>アイコンが変更される時間間隔（ミリ秒）</summary>
    Public Property Inval As Integer
        Get
            Return Me.ivl
        End Get
        Set(value As Integer)
            ' The slider runs inverted: interval 178 puts it at 32. ivl is updated by VlBr_Scroll
            ' through ValueChanged, not here.
            Me.VlBr.Value = 210 - value
        End Set
    End Property
    ''' <summary>アニメーションの間隔</summary>
    Private ivl As Integer = 178
    Private tmr As Timers.Timer
    Private Icnv As IcnMv
    Private icns As List(Of Icon)
    Private icnt As Integer
    ''' <summary>ファイル自動判定に設定</summary>
    Public Property Auto As Boolean
        Get
            Return Me._A
        End Get
        Set(value As Boolean)
            Me._A = value
        End Set
    End Property
    Private _A As Boolean
    ''' <summary>カスタムアイコンの操作可否</summary>
    Public WriteOnly Property Enble As Boolean
        Set(v As Boolean)
            ' Only a False value with a live timer stops the preview. True does nothing.
            If Me.tmr Is Nothing = False AndAlso v = False Then
                Me.tmr.Stop()
                RemoveHandler Me.tmr.Elapsed, AddressOf Me.Tmr_Tick
                Me.tmr.Dispose()

                Me.cLbl.Text = ""
            End If
        End Set
    End Property
    ''' <summary>要素が正常に設定されているか確認する</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function CHK() As Boolean
        ' Only custom mode is checked, by actually loading its icons. The other modes always pass.
        If Me.Icnv = IcnMv.Custum Then
            Return Me.icnset()
        Else
            Return True
        End If
    End Function
    ''' <summary>設定を保存する</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function SV() As Boolean
        ' Destination path for the saved custom icon file.
        Dim opt As String = IcnLst.Cps(Auto)
        ' Without an existing source file nothing is written and True is returned. With one, the
        ' old copy is replaced, and any delete or copy exception gives False.
        If LSIO.Fexst(Me.CstmTbx.Text) = True Then
            Try
                If LSIO.Fexst(opt) = True Then LSIO.DelF(opt)
                LSIO.LCopy(Me.CstmTbx.Text, opt)
            Catch
                Return False
            End Try
            Return LSIO.SetAt(opt, 2)
        End If
        Return True
    End Function

    Private i7 As RadioButton
    ''' <summary>
    ''' The Checked state of this button is passed to GetNtfyIcns for the Dance and Color modes.
    ''' </summary>
    Friend Sub Seticn7(ByRef icn7 As RadioButton)
        Me.i7 = icn7
    End Sub
    Private Sub CstmTbx_TextChanged(sender As System.Object, e As System.EventArgs) Handles CstmTbx.TextChanged
        Me.OnChenged()
    End Sub
    ''' <summary>
    ''' On a switch both buttons fire, and only the newly checked one sets Icnv, but Chenged is
    ''' raised each time.
    ''' </summary>
    Private Sub CheckedChanged(sender As Object, e As EventArgs) Handles ColorRbtn.CheckedChanged, DanceRbtn.CheckedChanged
        If Me.DanceRbtn.Checked = True Then
            Me.Icnv = IcnMv.Dance
        End If
        If Me.ColorRbtn.Checked = True Then
            Me.Icnv = IcnMv.Color
        End If
        Me.OnChenged()
    End Sub
    Private Sub Cstm_Chenged(s As Object, e As EventArgs) Handles CustumRBtn.CheckedChanged
        If Me.CustumRBtn.Checked = True Then
            Me.Icnv = IcnMv.Custum
        End If
        ' The path box and browse button are usable only in custom mode.
        Me.CstmTbx.Enabled = Me.CustumRBtn.Checked
        Me.CstmBtn.Enabled = Me.CustumRBtn.Checked
        Me.OnChenged()
    End Sub
    Private Sub VlBr_Scroll(sender As System.Object, e As System.EventArgs) Handles VlBr.ValueChanged
        ' Slider 110 gives 100 ms. A running preview picks up the new interval immediately.
        Me.ivl = 210 - Me.VlBr.Value
        If Me.tmr Is Nothing = False Then Me.tmr.Interval = Me.ivl
        Me.OnChenged()
    End Sub
    Private Sub OnChenged()
        RaiseEvent Chenged(Me, New EventArgs)
    End Sub
    ''' <summary>アイコンを登録</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function icnset() As Boolean
        ' In custom mode the typed path is tried first, then the previously saved file at
        ' Cps(Auto). With neither, an error is shown and the list is left empty.
        If Me.Icnv = IcnMv.Custum Then
            If IsNull(Me.CstmTbx.Text) = False Then
                Me.icns = IcnLst.GetNtfyIcns(Me.CstmTbx.Text)
                If Me.icns.Count = 0 Then MbxErr("アイコン取得　失敗", Me.CstmTbx.Text & "からアイコンが取得できません。修正してください。")
            ElseIf LSIO.Fexst(IcnLst.Cps(Me.Auto)) = True Then
                Me.icns = IcnLst.GetNtfyIcns(Me.Auto)
            Else
                MbxErr("アイコンファイル　未指定", "アイコンファイルを指定してください。")
                Me.icns = New List(Of Icon)
            End If
        Else
            Me.icns = IcnLst.GetNtfyIcns(Me.Icnv, Me.Auto, Me.i7.Checked)
        End If
        ' The count is cached for PPaint and shown in the label. The result is True only if at
        ' least one icon loaded.
        Me.icnt = Me.icns.Count
        Me.cLbl.Text = Me.icnt.ToString("#個", Globalization.CultureInfo.CurrentCulture)
        Return (Me.icnt > 0)
    End Function
    Private Sub PreBtn_Click(sender As Object, e As EventArgs) Handles PreBtn.Click
        ' Tearing down the old timer first keeps repeated clicks from stacking timers.
        Me.Enble = False
        If Me.icnset = False Then Return

        Me.tmr = New Timers.Timer()
        Me.tmr.AutoReset = True
        Me.tmr.Interval = Me.ivl

        AddHandler Me.tmr.Elapsed, AddressOf Me.Tmr_Tick
        Me.tmr.Start()
    End Sub
    Private Sub Tmr_Tick(s As Object, e As Timers.ElapsedEventArgs)
        ' Elapsed runs on a thread-pool thread, so a disposing control stops the timer instead of
        ' touching controls.
        If Me.Disposing Then
            Me.Enble = False
            Return
        End If

        ' Refresh must run on the UI thread. Invoke marshals it there and waits.
        If Me.PrePnl.InvokeRequired Then
            Dim vb As New MethodInvoker(AddressOf Me.PrePnl.Refresh)
            Me.PrePnl.Invoke(vb)
        Else
            Me.PrePnl.Refresh()
        End If
    End Sub
    Private Sub PPaint(s As Object, e As PaintEventArgs) Handles PrePnl.Paint
        If Me.icns Is Nothing = False Then
            If Me.icns.Count = 0 Then Return
            ' h survives between paints and wraps at icnt, so with 3 icons the frames go 0,1,2,0.
            ' Any repaint advances the frame.
            Static h As Integer = 0
            If h >= Me.icnt Then h = 0
            e.Graphics.DrawIcon(Me.icns(h), 22, 22)
            h += 1
        End If
    End Sub
    Private Sub PStpBtn_Click(sender As Object, e As EventArgs) Handles PStpBtn.Click
        Me.Enble = False
    End Sub

    Private Sub CstmBtn_Click(sender As Object, e As EventArgs) Handles CstmBtn.Click
        Using c As New OpenFileDialog()
            c.Multiselect = False
            c.Title = "カスタムアイコンファイルの参照"
            c.Filter = "アイコンライブラリ|*.icl;*.exe;*.dll|すべて|*.*"
            ' Pre-fills the dialog with the current path.
            If IsNull(Me.CstmTbx.Text) = False Then c.FileName = Me.CstmTbx.Text

            If c.ShowDialog() <> DialogResult.OK Then Return

            ' Setting the text fires TextChanged, which raises Chenged.
            Me.CstmTbx.Text = c.FileName
        End Using
    End Sub
End Class
