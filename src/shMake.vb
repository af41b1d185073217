Option Compare Text

''' <summary>
''' ショートカット作成　WScript.Shell（Windows Script Host）でリンクファイルを作る。
''' </summary>
Friend Class shMake
    Implements IDisposable

    Private sh As Object = CreateObject("WScript.Shell")

    ''' <summary>lnk に tar を指すショートカットを保存する</summary>
    Friend Sub Save(ByVal lnk As String, ByVal tar As String)
        Dim sc As Object = sh.CreateShortcut(lnk)
        sc.TargetPath = tar
        sc.Save()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        sh = Nothing
    End Sub
End Class
