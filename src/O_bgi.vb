''' <summary>
''' Shows one of eleven preloaded bitmaps, picked by the WCStat value that R casts to an integer
''' index. R repaints only when that index changes. The list runs Cst0 to Cst9 and then repeats
''' Cst0, so index 10 draws the same picture as index 0.
''' </summary>
Public Class O_bgi
    Public Sub New()
        '初期化処理
        MyBase.New()
        InitializeComponent()
        MyBase.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        CPLst = New List(Of Bitmap)
        CPLst.Add(My.Resources.Cst0)
        CPLst.Add(My.Resources.Cst1)
        CPLst.Add(My.Resources.Cst2)
        CPLst.Add(My.Resources.Cst3)
        CPLst.Add(My.Resources.Cst4)
        CPLst.Add(My.Resources.Cst5)
        CPLst.Add(My.Resources.Cst6)
        CPLst.Add(My.Resources.Cst7)
        CPLst.Add(My.Resources.Cst8)
        CPLst.Add(My.Resources.Cst9)
        CPLst.Add(My.Resources.Cst0)
    End Sub
    Private CPLst As List(Of Bitmap)
    Private i As Integer
    Friend Sub R(ByVal w As WCStat)
        Try
            If i = CInt(w) Then Exit Sub
            i = CInt(w)
            Me.Refresh()
        Catch
        End Try
    End Sub
    Private Sub O_bgi_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        e.Graphics.DrawImage(CPLst(i), 0, 0)
    End Sub
End Class
