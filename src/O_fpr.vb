''' <summary>
''' Draws a file-shaped gauge 80 px wide, with total and done sizes as text. R turns done r over
''' total t into a percentage and fills that many of the 100 px rows from the bottom: r=25 and t=100
''' give a height of 25 at Y=75. When t is 0 the fill is empty and no total is shown. The done size
''' is shown only while r is above zero and differs from t, so it is hidden at the start and at
''' completion. Paint draws the base, the fill and then both strings.
''' </summary>
Public Class O_fpr
    Public Sub New()
        '初期化処理
        MyBase.New()
        InitializeComponent()
        MyBase.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        ' b is the empty file drawn whole; f fills frct, which R sizes from the bottom up.
        b = My.Resources.FileHide
        f = My.Resources.FilePrg
        frct = New Rectangle(0, 100, 80, 0)
        ' The total size sits at the top, the done size in the middle.
        trct = New Rectangle(0, 5, 80, 20)
        rrct = New Rectangle(0, 40, 80, 20)
        ftt = Brushes.DimGray
        ftr = Brushes.Black
        sf = New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
    End Sub
    Friend Sub R(ByVal r As Long, ByVal t As Long)
        Try
            Dim ix As Integer = 0
            If t > 0 Then ix = CInt((r / t) * 100)
            frct.Height = ix
            frct.Y = 100 - ix
            tt = If(t > 0, ToStrSz(t), "")
            tr = If(r > 0 AndAlso t <> r, ToStrSz(r), "")
            Me.Refresh()
        Catch
        End Try
    End Sub
    Private b As Bitmap
    Private f As Bitmap
    Private frct As Rectangle
    Private tt As String
    Private trct As Rectangle
    Private ftt As Brush
    Private tr As String
    Private rrct As Rectangle
    Private ftr As Brush
    Private sf As StringFormat
    Private Sub O_fpr_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        With e.Graphics
            .TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
            .DrawImage(b, 0, 0)
            .DrawImage(f, frct)
            .DrawString(tr, Font, ftr, rrct, sf)
            .DrawString(tt, Font, ftt, trct, sf)
        End With
    End Sub
End Class
