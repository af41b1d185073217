''' <summary>
''' Draws a 300x12 progress strip that has two modes, and R switches between them on each report.
''' While FCount is 0, a 20-px ball moves 5 px per call and turns back at X 276 or 0. Otherwise the
''' bar width is Par*3, so Par 50 gives 150 px. The source slice is taken from the right end of the
''' bar image (X = 300 minus the width), so the image's tail appears to grow. A report with a zero
''' Total is ignored, and an unchanged width skips the repaint unless the strip has just left ball
''' mode.
''' </summary>
Public Class O_prg
    Public Sub New()
        '初期化処理
        MyBase.New()
        InitializeComponent()
        MyBase.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        ' The 300x12 bar starts empty (width 0, source slice at its right end); the 20-px ball
        ' runs while the file count is still 0.
        b = My.Resources.PrgBase
        br = My.Resources.PrgBar
        brrct = New Rectangle(0, 0, 0, 12)
        srct = New Rectangle(300, 0, 0, 12)
        bl = My.Resources.Prgboll
        blrct = New Rectangle(0, 0, 20, 12)
    End Sub
    Friend Sub R(ByVal c As BWPrgre)
        Try
            Dim wasPre As Boolean = pre
            pre = c.FCount = 0
            If pre = True Then
                If blrct.X >= 276 Then
                    dwn = True
                    blrct.X -= 5
                ElseIf blrct.X <= 0 Then
                    dwn = False
                    blrct.X += 5
                ElseIf dwn = True Then
                    blrct.X -= 5
                Else
                    blrct.X += 5
                End If
            Else
                If c.Total = 0 Then Exit Sub
                brrct.Width = c.Par * 3
                If srct.Width = brrct.Width AndAlso Not wasPre Then Exit Sub
                srct.X = 300 - brrct.Width
                srct.Width = brrct.Width
            End If

            Me.Refresh()
        Catch
        End Try
    End Sub
    Private srct As Rectangle
    Private b As Bitmap
    Private br As Bitmap
    Private brrct As Rectangle
    Private bl As Bitmap
    Private blrct As Rectangle
    Private pre As Boolean
    Private dwn As Boolean
    Private Sub O_prg_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        e.Graphics.DrawImage(b, 0, 0)
        If pre Then
            e.Graphics.DrawImage(bl, blrct)
        Else
            e.Graphics.DrawImage(br, brrct, srct, GraphicsUnit.Pixel)
        End If
        e.Graphics.Flush()
    End Sub
End Class
