' Draws one string across the control with a brush and StringFormat set by the caller. R stores
' new text and repaints only when the text differs, compared case-sensitively because of Option
' Compare Binary.
Option Compare Binary

Public Class O_str
    Public Sub New()
        '初期化処理
        InitializeComponent()
        MyBase.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
    End Sub
    Friend Sub R(ByVal t As String)
        Try
            If tx = t Then Exit Sub
            tx = t
            Me.Refresh()
        Catch
        End Try
    End Sub
    Private tx As String
    Friend Property br As Brush
    Friend Property sf As StringFormat
    Private Sub Str_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        If MyBase.DesignMode Then Exit Sub
        With e.Graphics
            .TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
            .DrawString(tx, Me.Font, br, DisplayRectangle, sf)
        End With
    End Sub
End Class
