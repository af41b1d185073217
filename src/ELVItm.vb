Option Compare Text

Friend Class ELVItm
    Inherits ListViewItem
    Friend EL As LogItm
    Friend ID As Integer
    Sub New(ByRef errlog As LogItm, i As Integer)
        MyBase.New(errlog.SDate.ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.CultureInfo.CurrentCulture))
        ID = i
        EL = errlog
        ' The image index is the numeric Jstatus value, so the image list order must follow the
        ' enum order. Records converted from old logs take the error and info images.
        Me.ImageIndex = CInt(If(errlog.Status = Jstatus.Err2, Jstatus.Err, If(errlog.Status = Jstatus.End1, Jstatus.Info, errlog.Status)))
        Me.SubItems.Add(Rep(EL.Job, "バックアップ", " "))
        Dim v As String = EL.GetValue("処理結果")
        ' Records without a result row show their message instead.
        If v = "" Then v = EL.Msg
        Me.SubItems.Add(v)
    End Sub
End Class
