' Shows a help page from the hlp folder beside the executable in an embedded browser, with back,
' forward, close and zoom controls. The constructor navigates to the page and shows the form.
' Navigating hands any non-file, non-script URL to the shell and cancels it, and Navigated keeps
' the buttons and title in step. Each completed document and each zoom click rewrites the body's
' inline zoom style from the shared zm field, which starts at 75.
Option Compare Text

Friend Class HlpFrm

    '起動時の表示サイズ
    Private zm As Integer = 75

    ''' <summary>
    ''' ヘルプ表示
    ''' </summary>
    ''' <param name="fn">開くhtmlファイル名</param>
    ''' <param name="tar">目次ターゲット名</param>
    Sub New(ByVal fn As String, ByVal tar As String)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' Switches to the shared font only when the designer font differs, keeping the current
        ' size.
        If Me.Font.Name <> BaseM.bt_fnt Then Me.Font = New Font(BaseM.bt_fnt, Me.Font.Size)

        '外部にドロップされた文字列をナビゲートする機能を無効にする
        brwsr.AllowWebBrowserDrop = False

        Me.Icon = My.Resources.hlpi
        ' With fn "idx" and tar "a1" this opens ...\hlp\idx.htm#a1; an empty target adds no
        ' fragment.
        Me.brwsr.Navigate(Application.StartupPath & "\hlp\" & fn & ".htm" & If(tar <> "", "#" & tar, ""))

        Me.Show()
    End Sub

    ''' <summary>
    ''' ナビゲーション完了
    ''' </summary>
    Private Sub brwsr_Navigated(ByVal s As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles brwsr.Navigated
        With DirectCast(s, WebBrowser)
            Me.NvGB.Enabled = .CanGoBack
            Me.NvGF.Enabled = .CanGoForward
            Me.Mlbl.Text = .DocumentTitle
        End With
    End Sub

    ''' <summary>
    ''' ナビゲート前にURLを検査する
    ''' </summary>
    ''' <remarks>ファイルURLを検出：なにもしない/その他：外部実行</remarks>
    Private Sub brwsr_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles brwsr.Navigating
        ' Local files stay in the browser, and so do URLs containing "javascript" anywhere.
        ' Everything else is opened by the shell, and the navigation is cancelled even if that
        ' launch throws.
        If Not e.Url.IsFile AndAlso e.Url.AbsoluteUri.IndexOf("javascript", StringComparison.CurrentCultureIgnoreCase) < 0 Then
            '     "http://", "https://", "mailto://"など
            Try
                Using p As New Process
                    p.StartInfo.FileName = e.Url.AbsoluteUri
                    p.Start()
                End Using
            Catch ex As Exception

            Finally
                'ナビゲーションをキャンセルする
                e.Cancel = True
            End Try
        End If
    End Sub

    Private Sub NvGB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NvGB.Click
        Me.brwsr.GoBack()
    End Sub
    Private Sub NvGF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NvGF.Click
        Me.brwsr.GoForward()
    End Sub

    Private Sub NvCls_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NvCls.Click
        Me.Close()
    End Sub


    Private Sub zmiBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zmiBtn.Click
        '拡大（ズームイン）
        zm += 25

        Zmadd()
    End Sub

    Private Sub zmoBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zmoBtn.Click
        '縮小（ズームアウト）
        If zm > 25 Then zm -= 25

        Zmadd()
    End Sub

    ''' <summary>
    ''' 表示を拡大
    ''' </summary>
    Private Sub Zmadd()
        'ラベル設定
        zlbl.Text = zm & "%"

        ' Before a page loads only the label changes; DocumentCompleted applies the stored value
        ' later.
        If brwsr.Document Is Nothing OrElse brwsr.Document.Body Is Nothing Then Exit Sub

        Dim zstr = Split(brwsr.Document.Body.Style, ";")

        ' Splitting an empty style yields one empty string, so that case writes a fresh
        ' declaration.
        If zstr.Length = 0 OrElse (zstr.Length = 1 And zstr(0) = "") Then
            brwsr.Document.Body.Style = "zoom:" & zm & "%;"
        Else
            For Each ZB As String In zstr
                If ZB.IndexOf("zoom", StringComparison.OrdinalIgnoreCase) = 0 Then
                    ' Example: "zoom:75%;color:red" becomes "zoom:100%;color:red" after one
                    ' zoom-in.
                    brwsr.Document.Body.Style = Replace(brwsr.Document.Body.Style, ZB, "zoom:" & zm & "%")
                    Exit Sub
                End If
            Next
            ' No declaration began with "zoom", so one is prepended and the other styles are kept.
            brwsr.Document.Body.Style = brwsr.Document.Body.Style.Insert(0, "zoom:" & zm & "%;")
        End If

    End Sub

    Private Sub brwsr_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles brwsr.DocumentCompleted
        ' Reapplies zm to each newly loaded page so the zoom level carries across navigation.
        Zmadd()
    End Sub

End Class
