' Runs one form in two roles: a splash screen that fades out, and a backup progress window that
' later fades out the same way. SPLShow hides the buttons, paints a generated background and
' starts a 27 ms timer whose ticks lower the opacity through OPChng until the form closes.
' Show(True), or the first progress report through Prg, adds a Trnk_O child control that receives
' the later reports. ProgEnd hides that control, redraws the static background and starts a 20 ms
' fade. The cancel button, wired only by Show, raises Canceled after a confirmation.
Option Compare Text

Friend Class INForm
    ''' <summary>
    ''' Lets OPChng call itself again on the UI thread and hand back its Boolean result.
    ''' </summary>
    Private Delegate Function OPDlg() As Boolean
    Public Sub New()
        InitializeComponent()
        ' Replaces the designer font only when its family differs from bt_fnt, and keeps the
        ' current point size.
        If Me.Font.Name <> bt_fnt Then
            Me.Font = New Font(bt_fnt, Me.Font.Size)
        End If
        ' Built once here so Prg can marshal each report to Prgress without making a new delegate
        ' per call.
        PD = New pdgt(AddressOf Prgress)
        Me.SuspendLayout()
        '初期化処理
        Me.Icon = My.Resources.icn
        Me.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Created only by SetBTO; it stays Nothing on the splash path, so code that uses it depends on
    ''' SetBTO having run.
    ''' </summary>
    Private BTO As Trnk_O
    ''' <summary>
    ''' Holds only the splash fade timer, which eStop and eRstart act on; the timer started by
    ''' ProgEnd is not kept here.
    ''' </summary>
    Private spt As Timer
    Public Sub SPLShow()
        Me.HlpPbx.Hide()
        Me.LSLnk.Hide()
        Me.CanBtn.Hide()
        Me.BackgroundImage = bgi()
        AddHandler Me.Paint, AddressOf INForm_Paint
        Me.Show()
        Me.Activate()
        spt = New Timer()
        With spt
            ' Each tick removes 0.02 opacity, so from full opacity the form closes after 50 ticks,
            ' about 1.35 s at this interval.
            .Interval = 27
            AddHandler .Tick, AddressOf tmr_tick
            .Start()   'タイマー処理を開始する
        End With
    End Sub
    Private Sub INForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub
    ''' <summary>
    ''' Renders a form-sized bitmap with the logo, images, version digits and a badge that depends
    ''' on Sr.User; the caller owns the returned bitmap, and SetBT disposes the one it replaces.
    ''' </summary>
    Private Function bgi() As Image
        Dim OImg As Bitmap
        OImg = New Bitmap(Width, Height)
        Using GR As Graphics = Graphics.FromImage(OImg)
            With GR
                .TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
                .DrawImage(My.Resources.LS_logo, 70, 8)
                .DrawImage(My.Resources.BT, 21, 40)
                .DrawImage(My.Resources.Vr, 310, 319)
                Using fn As System.Drawing.Font = New Font(bt_fnt, 11.25F, FontStyle.Bold)
                    .DrawString(Application.ProductVersion.Replace(".", Nothing), fn, Brushes.White, 313, 321)
                End Using
                If Sr.User Then
                    .DrawImage(My.Resources.shKy, 188, 376)
                Else
                    ' When Sr.User is false, a red box with a trial-version label is drawn, with a
                    ' line below it that is derived from Sr.CDay.
                    Dim sf As New StringFormat
                    With sf
                        .Alignment = StringAlignment.Center
                        .LineAlignment = StringAlignment.Center
                    End With
                    .FillRectangle(Brushes.Red, 188, 376, 70, 28)
                    Using fn As System.Drawing.Font = New Font(bt_fnt, 14, FontStyle.Bold)
                        .DrawString("試用版", fn, Brushes.White, New RectangleF(188, 377, 70, 28), sf)
                    End Using
                    ' Zero needs its own branch because the # placeholder prints nothing for zero;
                    ' otherwise the number replaces #, so 5 gives あと5日.
                    If Sr.CDay = 0 Then
                        Using fn As System.Drawing.Font = New Font(bt_fnt, 10, FontStyle.Bold)
                            .DrawString("終了", fn, Brushes.Red, New RectangleF(188, 406, 70, 21), sf)
                        End Using
                    Else
                        Using fn As System.Drawing.Font = New Font(bt_fnt, 10)
                            .DrawString(Sr.CDay.ToString("あと#日", System.Globalization.CultureInfo.CurrentCulture), fn, Brushes.Black, New RectangleF(188, 406, 70, 21), sf)
                        End Using
                    End If
                End If
                ' The bitmap is returned before Using disposes the Graphics, so the drawing is
                ' complete when the caller receives it.
                .Save()
                Return OImg
            End With
        End Using
    End Function
    ''' <summary>
    ''' Shared by the splash and ProgEnd timers: once the fade finishes, it stops and disposes
    ''' whichever timer fired, and it clears spt only when that timer was the splash one.
    ''' </summary>
    Private Sub tmr_tick(ByVal sender As System.Object, ByVal e As System.EventArgs) '処理を行う場所　↑必ずSender As Object, E As EventArgs でないとエラーが発生するので注意
        If OPChng() Then
            Dim t As Timer = CType(sender, Timer)
            t.Stop()
            t.Dispose()
            If t Is spt Then spt = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Returns True only on the tick that closes the form; on every other tick it falls through to
    ''' the default False, so the timer keeps running.
    ''' </summary>
    Private Function OPChng() As Boolean
        If Me.InvokeRequired Then
            Dim ddl As New OPDlg(AddressOf OPChng)
            Return CType(Me.Invoke(ddl), Boolean)
        End If
        Me.Opacity = Me.Opacity - 0.02
        If Me.Opacity <= 0 Then
            Me.Close()
            Return True
        End If
    End Function
    ''' <summary>
    ''' Pauses the splash fade; DoEvents first lets queued window messages run before the timer
    ''' stops.
    ''' </summary>
    Friend Sub eStop()
        If Me.InvokeRequired Then
            Dim dlg As MethodInvoker = AddressOf eStop
            Me.Invoke(dlg)
        Else
            Application.DoEvents()
            If spt IsNot Nothing Then
                spt.Stop()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Resumes the splash fade from the current opacity; does nothing after the fade has finished
    ''' and spt has been cleared.
    ''' </summary>
    Friend Sub eRstart()
        If Me.InvokeRequired Then
            Dim dlg As MethodInvoker = AddressOf eRstart
            Me.Invoke(dlg)
        Else
            If spt IsNot Nothing Then
                spt.Start()
            End If
        End If
    End Sub
    Private wrkr As Boolean = False
    ''' <summary>
    ''' True starts the window with the progress control in place; False shows the static background
    ''' and leaves the control to be created by the first Prg report.
    ''' </summary>
    Public Overloads Sub Show(ByVal value As Boolean)
        wrkr = value
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.ShowInTaskbar = True
        ' These handlers are attached here and removed only in CanBtn_Click.
        AddHandler CanBtn.MouseDown, AddressOf CanBtn_MouseDown
        AddHandler CanBtn.MouseUp, AddressOf CanBtn_MouseUp
        AddHandler CanBtn.Click, AddressOf CanBtn_Click
        If wrkr Then
            SetBTO()
        Else
            SetBT()
        End If
        MyBase.Show()
        Me.Activate()
    End Sub
    Private Sub SetBT()
        Me.SuspendLayout()
        Me.CanBtn.Hide()
        Dim oldBg As Image = Me.BackgroundImage
        Me.BackgroundImage = bgi()
        ' The old background is disposed only after the new one is assigned, so the form never
        ' holds a disposed image.
        If oldBg IsNot Nothing Then oldBg.Dispose()
        Me.ResumeLayout()
    End Sub
    Private Sub SetBTO()
        Me.SuspendLayout()
        Me.CanBtn.Show()
        Me.BTO = New Trnk_O()
        With Me.BTO
            ' Placed where bgi draws the BT image and sent behind the other controls;
            ' double-clicking it closes the form, just as double-clicking the form does.
            .Location = New Point(21, 40)
            AddHandler .DoubleClick, AddressOf INForm_DoubleClick
            Me.Controls.Add(Me.BTO)
            .SendToBack()
        End With
        Me.ResumeLayout()
    End Sub
    Private Delegate Sub pdgt(ByVal e As System.ComponentModel.ProgressChangedEventArgs)
    Private PD As pdgt
    ''' <summary>
    ''' Can be called from any thread. Off the UI thread it blocks on Invoke until Prgress has run,
    ''' and any exception is discarded, so a report never fails the caller.
    ''' </summary>
    Friend Sub Prg(ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(Me.PD, New Object() {e})
            Else
                Prgress(e)
            End If
        Catch
        End Try
    End Sub
    Private Sub Prgress(ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        ' While wrkr is False, the first report only builds the progress control and is not
        ' forwarded; later reports go to BTO.
        If wrkr = False Then
            SetBTO()
            wrkr = True
        Else
            BTO.Prgress(e)
        End If
    End Sub
    ''' <summary>
    ''' Ends the progress display: hides BTO if it exists, restores the static background and starts
    ''' a 20 ms fade (50 ticks, about 1 s) that closes the form through tmr_tick.
    ''' </summary>
    Friend Sub ProgEnd()
        If BTO IsNot Nothing Then BTO.Hide()
        SetBT()
        Dim tmr As New Timer()
        With tmr
            .Interval = 20
            AddHandler .Tick, AddressOf tmr_tick
            .Start()   'タイマー処理を開始する
        End With
    End Sub
    Private Sub CanBtn_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        CanBtn.Image = My.Resources.CanBtn_p
    End Sub
    Private Sub CanBtn_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        CanBtn.Image = My.Resources.CanBtn
    End Sub
    Friend Event Canceled()
    Private Sub CanBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' If the user declines the confirmation, the method returns with the button still active.
        If MbxWyn("バックアップの中止", "バックアップを中止します。よろしいですか？") = False Then Exit Sub
        ' Unhooking the handlers prevents a second cancel and leaves the button drawn pressed; BTO
        ' exists here because only SetBTO, which creates it, makes the button visible.
        RemoveHandler CanBtn.MouseDown, AddressOf CanBtn_MouseDown
        RemoveHandler CanBtn.MouseUp, AddressOf CanBtn_MouseUp
        RemoveHandler CanBtn.Click, AddressOf CanBtn_Click
        CanBtn.Image = My.Resources.CanBtn_p
        BTO.Tmr_Stop()
        RaiseEvent Canceled()
    End Sub
    Private Sub LSLnk_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LSLnk.Click
        ' Opens the address through the shell's default handler; ErrorDialog lets Windows report a
        ' launch failure, and any other exception is ignored.
        Using p As New Process
            Try
                With p
                    With .StartInfo
                        .UseShellExecute = True
                        .ErrorDialog = True
                        .FileName = "http://www.vendor.example"
                    End With
                    .Start()
                End With
            Catch ex As Exception
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Also receives double-clicks from BTO, which SetBTO wires to this handler.
    ''' </summary>
    Private Sub INForm_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        Me.Close()
    End Sub
    Private Sub HlpPbx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HlpPbx.Click
        HlpShow("00_readme", "")
    End Sub
    Private Sub F1_Press(ByVal s As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' KeyData includes modifier keys, so only a bare F1 opens help.
        If e.KeyData = Keys.F1 Then
            HlpShow("00_readme", "")
        End If
    End Sub
End Class
