' Shows whether the application is licensed or still on trial, and accepts a license key file
' (.ky) chosen through a dialog or dropped onto the form. A chosen file is checked by Sr.serMach;
' on a match it is copied into LPas, Sr is rebuilt as a new ShrLogic, and VMk redraws the form.
' Option Compare Text makes the ".ky" extension checks case-insensitive, so "KEY.KY" is accepted
' too.
Option Compare Text

Friend Class Cnf8_shky
    Private shky As shkyPnl
    Friend shr As Boolean

    Private slmt As Boolean


    ''' <summary>
    ''' lmt is kept in slmt and later decides whether ending the trial calls AcnfLD first. The form
    ''' starts hidden after its first VMk pass.
    ''' </summary>
    Sub New(ByVal lmt As Boolean)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        slmt = lmt
        shky = New shkyPnl
        shky.Location = New Point(33, 42)
        Me.Controls.Add(shky)
        VMk()
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Switches between two layouts on Sr.User: licensed shows serial and issue date and hides the
    ''' buy and license groups; unlicensed shows them, with CDay = 0 giving the expired text and,
    ''' for example, CDay = 5 giving a five-days-left text.
    ''' </summary>
    Private Sub VMk()
        Label1.Font = New Font(bt_fnt, 9, FontStyle.Bold)
        With Sr
            If .User Then
                TLbl.Text = "ライセンス認証は正常に完了しています。" & ControlChars.CrLf & _
                "No." & .Serial & " 発効日：" & .SerDate.ToShortDateString
                shPnl.BackgroundImage = My.Resources.Resources.shrThnks
                BuyGBx.Hide()
                LicGBx.Hide()
                LSBuyp.Show()
            Else
                LSBuyp.Hide()
                shPnl.BackgroundImage = Nothing
                BuyGBx.Show()
                LicGBx.Show()
                If .CDay = 0 Then
                    TLbl.Text = "試用期間は終了してしまいました。" & ControlChars.CrLf & _
                    "購入後 ライセンスの登録を行うと使用できます"
                Else
                    TLbl.Text = "試用期間はあと" & .CDay & "日で終了します。" & ControlChars.CrLf & _
                "購入は「1. ライセンスの購入」からどうぞ"
                End If
            End If
            ' Raised on every refresh, including the one in the constructor, where no outside
            ' handler can be attached yet.
            RaiseEvent shChng(.User)
        End With
        ' Runs after the labels and event so the embedded panel refreshes with each VMk call.
        shky.Change()
    End Sub

    Private Sub KyBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KyBtn.Click
        Using fdlg As New OpenFileDialog
            With fdlg
                .Multiselect = False
                .Title = "ライセンスキーの選択"
                .Filter = "ライセンスキー|*.ky"
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    KyTBx.Text = .FileName
                End If
            End With
        End Using
    End Sub

    Private Sub OKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBtn.Click
        If IO.File.Exists(KyTBx.Text) Then
            Kychk(KyTBx.Text)
        Else
            MbxErr("キーファイルがありません", "ご指定のファイルが存在しません。再度選択してください。")
        End If
    End Sub

    ''' <summary>
    ''' Called by OKBtn after its existence check and by drag-drop without one. An existing copy
    ''' with the same file name in LPas is overwritten, and VMk only runs after Sr has been
    ''' replaced.
    ''' </summary>
    Private Sub Kychk(ByVal kyfl As String)
        With Sr
            If .serMach(kyfl) Then
                SyncLock New Object
                    IO.File.Copy(kyfl, IO.Path.Combine(LPas, IO.Path.GetFileName(kyfl)), True)
                End SyncLock
                Sr = New ShrLogic
                VMk()
                MbxInfo("ライセンス認証　成功", "ライセンスキーの認証処理が正常に終了しました。そのままご利用いただけます")
            Else
                MbxErr("ライセンス認証　失敗", "ご指定頂いたファイルは「" & Application.ProductName & "」のキーファイルではありません。" & ControlChars.CrLf & _
                       "別のキーファイルをご指定願います")
            End If
        End With
    End Sub

    Friend Event shChng(ByVal usr As Boolean)

    ''' <summary>
    ''' Only the first dropped path decides the cursor effect; any further files are ignored.
    ''' </summary>
    Private Sub SHForm_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim fn As String() = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
            If System.IO.Path.GetExtension(fn(0)) = ".ky" Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub SHForm_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim fn As String() = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
            ' Puts the path into KyTBx so it stays visible, then validates straight away instead
            ' of waiting for OKBtn.
            If IO.Path.GetExtension(fn(0)) = ".ky" Then
                KyTBx.Text = fn(0)
                Kychk(fn(0))
            End If
        End If
        e.Effect = DragDropEffects.None
    End Sub


    ''' <summary>
    ''' Handles both the text link and the LSBuyp click. ErrorDialog lets the shell report a failed
    ''' launch, and any exception is swallowed.
    ''' </summary>
    Private Sub SHBuyLnk_LinkClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles SHBuyLnk.LinkClicked, LSBuyp.Click


        Using p As New Process
            Try
                With p
                    .StartInfo.UseShellExecute = True
                    .StartInfo.ErrorDialog = True
                    .StartInfo.FileName = "http://shop.example/tabid/61/itmid/5/default.aspx"
                    .Start()
                End With
            Catch ex As Exception
            End Try
        End Using
    End Sub

    Private Sub SHVctrLnk_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SHVctrLnk.LinkClicked
    End Sub

    Private Sub SHEndLnk_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SHEndLnk.LinkClicked
        ' Runs only after confirmation. AcnfLD runs only when slmt was set, and the auto-start
        ' setting is cleared, saved and unregistered only if it was on.
        If MbxIyn("お試し利用の終了", "設定登録されている自動起動などの情報を解除します。" & ControlChars.CrLf & _
            "処理を続行しますか？") = True Then
            If slmt Then AcnfLD()
            If Ac.ABoot Then
                Ac.ABoot = False
                AcnfSV()
                AStrtSet(False)
            End If
            ' Set before the exit so code reacting to shutdown can tell the trial was ended.
            shr = True
            MbxInfo("ご利用ありがとうございました。", "設定情報を解除しました。" & ControlChars.CrLf & _
                    "「OK」を押すとBackTrunk を終了します。" & ControlChars.CrLf & _
                    "その後 「BackTrunk」をアンインストールしてください。" & ControlChars.CrLf & _
                    "お試しいただきありがとうございました。")
            Application.Exit()
        End If
    End Sub


End Class
