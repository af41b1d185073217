' Shows one log entry as title/value rows in DV, either the entry behind the selected item of the
' main ListView or the first error entry in LgLst, and lets the user step through neighbouring
' ListView items. Setlog turns the index ai into an entry, and nsetlg fills the rows, title and
' icon and keeps the entry in li for the double-click and mail actions. A context menu on file
' rows opens source or backup locations, or adds the path, its folder or its extension to the
' exclusions of an entry in S.ALst. Values of 1000 characters or more are cut in the grid and
' shown whole in one LogOvrView held in ab, which is closed whenever the shown entry changes or
' the form closes. Option Compare Text makes every "=" string comparison here case-insensitive.
Option Compare Text

Partial Friend Class LogItmView


    ''' <summary>
    ''' Set only by the ListView constructor; Show and Setlog read it, and the mail report uses
    ''' Nothing here to mark the window as opened for an error.
    ''' </summary>
    Private LV As ListView  'メインリストビューへの参照
    ''' <summary>
    ''' Index into LV.Items of the entry shown; Back and Next move it by one.
    ''' </summary>
    Private ai As Integer   '現在選択中
    ''' <summary>
    ''' Kept so double-click and the mail report can reach the entry after the rows are built.
    ''' </summary>
    Private li As LogItm    'セットしたログ
    ''' <summary>
    ''' At most one overview window exists at a time; only Ofview opens, replaces or closes it.
    ''' </summary>
    Dim ab As LogOvrView    'オーバービュー


    Public Sub New()
        InitializeComponent()
        ' The check ignores case, because of Option Compare Text; the size is kept.
        If Me.Font.Name <> bt_fnt Then Me.Font = New Font(bt_fnt, Font.Size)
        ' Mono's DataGridView paints with the default cell style's own font and does not fall back
        ' to the grid's font as .NET does.
        DV.DefaultCellStyle.Font = DV.Font
    End Sub

    Public Sub New(ByVal lvc As ListView)
        Me.New()
        LV = lvc
    End Sub

    ''' <summary>
    ''' If no entry has Status Err, the grid keeps its previous rows. Back and Next are hidden
    ''' because ai is not tied to this entry.
    ''' </summary>
    Friend Sub ShowErrLog(ByVal dlg As Boolean)
        Dim i As Integer
        For i = 0 To LgLst.Count - 1
            If LgLst(i).Status = Jstatus.Err Then
                nsetlg(LgLst(i))
                Exit For
            End If
        Next
        BackBtn.Visible = False : NextBtn.Visible = False
        ' True opens the form modally; otherwise both statements after Else run, so the form is
        ' shown modelessly and brought to the front.
        If dlg Then Me.ShowDialog() _
        Else MyBase.Show() : Activate()
    End Sub

    Friend Overloads Sub Show()
        ' Only the first selected item is used; with no selection the window is left as it is.
        If LV.SelectedIndices.Count = 0 Then Exit Sub
        ' Every ListView item is expected to be an ELVItm; it carries the entry in EL.
        Dim lvi As ELVItm = LV.SelectedItems(0)
        ai = lvi.Index
        Setlog()
        lvi = Nothing
        If Not Me.Visible Then MyBase.Show() : Activate()
    End Sub

    ''' <summary>
    ''' An ai past the end leaves the old rows but still updates the buttons: with 5 items, ai = 4
    ''' disables Next and ai = 0 disables Back.
    ''' </summary>
    Private Sub Setlog()
        If ai < LV.Items.Count Then nsetlg(CType(LV.Items(ai), ELVItm).EL)
        BackBtn.Enabled = ai > 0
        NextBtn.Enabled = ai < LV.Items.Count - 1
    End Sub

    ''' <summary>
    ''' Row order is fixed: LTime, then the job, then one row per Jobs item. LFitm rows store the
    ''' object itself as the cell value, which the context menu relies on.
    ''' </summary>
    Private Sub nsetlg(ByRef e As LogItm)
        li = e

        Dim jtm As LJitm : With DV.Rows
            .Clear()
            .Add(e.LTime)
            .Add(New String() {"作業内容", e.Job})
            If e.Jobs IsNot Nothing AndAlso e.Jobs.Count > 0 Then
                For Each lji As LJitm In e.Jobs
                    jtm = lji
                    If jtm.GetType Is GetType(LFitm) Then
                        .Add(jtm.Jtitle, jtm)
                        With .Item(.Count - 1).Cells(1).Style
                            .ForeColor = Color.Green : .SelectionBackColor = Color.ForestGreen
                        End With
                    Else
                        If jtm.Jtitle = "処理結果" Then
                            .Add(New String() {jtm.Jtitle, e.LStatus & jtm.Jstat})

                        ElseIf jtm.Jstat.Length < 1000 Then
                            .Add(New String() {jtm.Jtitle, jtm.Jstat})
                        Else
                            .Add(New String() {jtm.Jtitle, "[すべての情報を表示するにはダブルクリック]" & vbCrLf & jtm.Jstat.Substring(0, 1000)})
                        End If
                    End If
                Next
            End If
        End With
        ' Mono applies AutoSizeRowsMode only to rows there when the grid is shown, so these are sized here.
        DV.AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders)

        Me.Text = e.Job & e.SDate.ToString(" yyyy/MM/dd HH:mm:ss ", System.Globalization.CultureInfo.CurrentCulture) & e.LStatus
        ' Err and Err2 share the error icon; any status not listed gets the info icon and text.
        Select Case e.Status
            Case Jstatus.Err, Jstatus.Err2
                Me.Icon = My.Resources.lg_e : MLbl.Text = "エラー発生時の情報です。"
            Case Jstatus.Suc
                Me.Icon = My.Resources.lg_s : MLbl.Text = "成功で終了しました。"
            Case Jstatus.Wrr
                Me.Icon = My.Resources.lg_w : MLbl.Text = "成功で終了し警告が発生しました。"
            Case Jstatus.Can
                Me.Icon = My.Resources.lg_c : MLbl.Text = "途中で中止しました。"
            Case Else
                Me.Icon = My.Resources.lg_i : MLbl.Text = "バックアップ結果の情報です。"
        End Select
    End Sub

#Region " コンテキストメニュー "

    Private Sub CMStrp_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CMStrp.Opening
        Dim m As ContextMenuStrip = sender
        ' The menu bounds are in screen coordinates, so they are mapped to DV before the hit test;
        ' a click outside a cell cancels the menu.
        Dim p As Point = DV.PointToClient(m.Bounds.Location)
        Dim h As DataGridView.HitTestInfo = DV.HitTest(p.X, p.Y)
        If h.Type <> DataGridViewHitTestType.Cell Then e.Cancel = True : Exit Sub

        Dim c As DataGridViewCell = DV.Rows(h.RowIndex).Cells(h.ColumnIndex)
        ' A right-click on an unselected cell makes it the only selection, while an existing
        ' selection is kept, so copying can still cover several cells.
        If Not c.Selected Then DV.ClearSelection() : c.Selected = True

        ' Every optional item and the Tag are reset, so nothing from the previous opening carries
        ' over.
        m = Nothing : XMenu.Tag = Nothing
        CMspltr.Visible = False : BVwMenu.Visible = False : TVwMenu.Visible = False : XMenu.Visible = False

        ' The file items appear only when exactly one selected cell holds an LFitm.
        If DV.SelectedCells.Count <> 1 Then Exit Sub
        If DV.SelectedCells(0).Value.GetType IsNot GetType(LFitm) Then Exit Sub
        Dim l As LFitm = DV.SelectedCells(0).Value
        Dim b As Boolean = Not IsNull(l.Bup)
        Dim t As Boolean = Not IsNull(l.Tar)
        BVwMenu.Visible = b : TVwMenu.Visible = t
        CMspltr.Visible = b OrElse t
        ' For a target path starting with S.Btp.Pas, S.GetTps decides whether XMenu shows and
        ' fills the tag; any other target uses the raw path as the tag.
        If t Then
            If S Is Nothing Then Return
            If l.Tar.StartsWith(S.Btp.Pas) Then
                Dim tg As String = Nothing
                XMenu.Visible = S.GetTps(l.Tar, tg)
                XMenu.Tag = tg
            Else
                XMenu.Visible = True
                XMenu.Tag = l.Tar
            End If

        Else
            XMenu.Visible = False
        End If
        l = Nothing
    End Sub

    Private Sub CopyMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyMenu.Click
        If DV.GetCellCount(DataGridViewElementStates.Selected) > 0 Then
            Try : Clipboard.SetDataObject(DV.GetClipboardContent.GetData(DataFormats.StringFormat))
            Catch ex As Exception ':クリップボードは特殊なタイミングで例外が出たりする
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Puts the first selected cell into edit mode so part of its text can be selected and copied;
    ''' the CellLeave and Enter handlers cancel the edit, so no value is changed.
    ''' </summary>
    Private Sub CopySMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopySMenu.Click
        With DV
            If .IsCurrentCellInEditMode Then .CancelEdit()
            .CurrentCell = .SelectedCells(0) : .BeginEdit(False)
        End With
    End Sub

    Private Sub DV_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DV.CellLeave
        DV.CancelEdit()
    End Sub

    Private Sub DV_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DV.KeyPress
        If DV.IsCurrentCellInEditMode AndAlso e.KeyChar = ChrW(Keys.Enter) Then DV.CancelEdit()
    End Sub

    Private Sub TVwMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TVwMenu.Click
        Dim l As LFitm = DV.SelectedCells(0).Value
        ' A negative GetAt result is taken as a missing path; explorer is then started with
        ' /select to highlight the item.
        If LSIO.GetAt(l.Tar) >= 0 Then
            LSIO.Shexec("explorer.exe", "/select," & l.Tar)
        Else
            MbxWar("表示　失敗", l.Tar & " は存在しません")
        End If
        l = Nothing
    End Sub
    Private Sub BVwMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BVwMenu.Click
        Dim l As LFitm = DV.SelectedCells(0).Value
        If LSIO.GetAt(l.Bup) >= 0 Then
            LSIO.Shexec("explorer.exe", "/select," & l.Bup)
        Else
            MbxWar("表示　失敗", l.Bup & " は存在しません")
        End If
        l = Nothing
    End Sub

    Private Sub XAdMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XAdMenu.Click
        If XMenu.Tag Is Nothing Then Exit Sub
        Dim ps As String = XMenu.Tag
        ' A path where ext(ps) does not start with "." is registered as a folder if it no longer
        ' exists.
        SetSFex(ps, Not ext(ps).StartsWith("."))
    End Sub
    Private Sub XDAdmenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XDAdmenu.Click
        If XMenu.Tag Is Nothing Then Exit Sub
        SetSFex(dr(XMenu.Tag), True)
    End Sub

    ''' <summary>
    ''' Entries where EXChk(ps) is True are skipped; the first other entry gets the exclusion, the
    ''' settings are saved through S.SV and the loop ends. If every entry is skipped, or none
    ''' exists, the final warning is shown.
    ''' </summary>
    Private Shared Sub SetSFex(ByVal ps As String, ByVal dir As Boolean)
        Dim ok As Boolean = False
        For i As Integer = 0 To S.ALst.Count - 1
            With S.ALst(i)
                If .EXChk(ps) Then Continue For
                ' A path equal to the entry's own Btp.Pas is refused, and the whole method ends
                ' without checking further entries.
                If .Btp.Pas = ps Then MbxWar("対象外登録　失敗", ps & " は、設定されている対象そのものです。対象外にはできません。") : Exit Sub
                Dim atr As IO.FileAttributes = LSIO.GetAt(ps)
                If CInt(atr) < 0 Then
                    MbxWar("対象外登録　失敗", ps & " は既に存在しません。" & vbCrLf & _
                           "ファイル・フォルダの種類が判定出来なかった為、" & If(dir, "フォルダ", "ファイル") & "として登録します。")
                    .Exlst.Add(New BTFobj(ps, dir)) : ok = True
                Else
                    ' When the path exists, the Directory bit of its attributes decides folder or
                    ' file, and the dir flag is ignored.
                    .Exlst.Add(New BTFobj(ps, (atr And IO.FileAttributes.Directory) = IO.FileAttributes.Directory)) : ok = True
                End If
                MbxInfo("対象外登録　成功", "登録しました。" & "反映するには自動バックアップを停止/再開してください。")
            End With
            If ok Then S.SV() : Exit Sub
        Next
        MbxWar("対象外登録　失敗", ps & " は既に対象外登録済か、設定が存在しません")
    End Sub

    Private Sub XFAdMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles XFAdMenu.Click
        If XMenu.Tag Is Nothing Then Exit Sub
        SetSFexF(XMenu.Tag)
    End Sub

    Private Shared Sub SetSFexF(ByVal ps As String)
        Dim ok As Boolean = False
        For i As Integer = 0 To S.ALst.Count - 1
            With S.ALst(i)
                If .EXChk(ps) Then Continue For
                Dim sx As String = ext(ps)
                If Not sx.StartsWith(".") Then MbxWar("拡張子の対象外登録　失敗", "拡張子がありませんでした。") : Exit Sub
                ' For example ".log" becomes the filter "*.log"; a filter already present is
                ' refused.
                sx = "*" & sx
                If .exFltrs.Contains(sx) Then MbxWar("拡張子の対象外登録　失敗", sx & " は既に対象外フィルタに登録されています") : Exit Sub
                .exFltrs.Add(sx) : ok = True
                MbxInfo("拡張子の対象外登録　成功", "登録しました。" & "反映するには自動バックアップを停止/再開してください。")
            End With
            If ok Then S.SV() : Exit Sub
        Next
        MbxWar("拡張子の対象外登録　失敗", ps & " は既に対象外登録済か、設定が存在しません")
    End Sub

#End Region

#Region " ボタン類 "

    ''' <summary>
    ''' Reacts to the release of F1 while the form has the key event.
    ''' </summary>
    Private Sub ErrItmView_HelpButtonClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyData = Windows.Forms.Keys.F1 Then HlpShow("08_02_itm", "")
    End Sub

    Private Sub HlpPbx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HlpPbx.Click
        HlpShow("08_02_itm", "")
    End Sub

    Private Sub BackBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackBtn.Click
        ' Back is disabled at 0, so the check only stops an entry from reloading if ai goes below
        ' 0.
        Ofview(Nothing) : ai -= 1 : If ai >= 0 Then Setlog()
    End Sub

    Private Sub NextBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextBtn.Click
        ' No bound check here; Setlog skips the reload when ai is past the end.
        Ofview(Nothing) : ai += 1 : Setlog()
    End Sub

    Private Sub LogItmView_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Ofview(Nothing) : Dispose()
    End Sub

    ''' <summary>
    ''' Passing Nothing closes the current overview; passing a window closes the current one and
    ''' shows the new one.
    ''' </summary>
    Private Sub Ofview(ByVal lo As LogOvrView)
        If lo Is Nothing Then
            If ab Is Nothing Then Exit Sub
            ab.Close() : ab.Dispose() : ab = Nothing
        Else
            If ab IsNot Nothing Then ab.Close() : ab.Dispose() : ab = Nothing
            ab = lo : ab.Show()
        End If
    End Sub

    Private Sub DV_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DV.CellDoubleClick
        Dim c As DataGridViewCell = DV.Item(e.ColumnIndex, e.RowIndex)
        ' Only string cells react; LFitm rows are left to the context menu.
        If c.Value.GetType IsNot GetType(String) Then Exit Sub
        Dim cv As String = c.Value
        If cv.Length >= 1000 Then
            Dim ti As String = DV.Item(0, e.RowIndex).Value
            ' The first column's title is the key for li.GetValue, which supplies the full text of
            ' the cut row.
            Ofview(New LogOvrView(Icon, Me.Text & "( " & ti & " )", li.GetValue(ti)))
        ElseIf cv.StartsWith("1000文字を越えた為別ファイルに保存しました。", StringComparison.CurrentCulture) AndAlso li.FNActve Then
            Ofview(New LogOvrView(Icon, li))
        End If
        c = Nothing
    End Sub

    Private Sub LgSndLnk_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LgSndLnk.LinkClicked
        If Not MbxIyn("ログを報告します", "サポートへのメールを作成します。" & vbCrLf & _
           "メールを作成しますか？" & vbCrLf & "（メールソフトが起動します）") Then Exit Sub
        ' The body has a header, the OS version without its prefix, the culture name and a marker
        ' telling error and list views apart, then one "[title]value" block per row.
        Dim msgb As String = "発生状況などを追記頂けると助かります。" & vbCrLf & _
                          "＜使用時の状況＞" & vbCrLf & vbCrLf & _
                          "＜返信希望＞　希望する(お名前：)　／　希望しない" & vbCrLf & vbCrLf & _
                          "[OS:" & Environment.OSVersion.ToString.Replace("Microsoft Windows ", "") & _
                          "][" & Application.CurrentCulture.DisplayName & "]" & vbCrLf & _
                          IIf(LV Is Nothing, "《err》", "《log》") & vbCrLf & _
                          "＜ログ情報＞" & vbCrLf
        Dim msg As String
        For Each row As DataGridViewRow In DV.Rows
            msg = row.Cells(1).Value.ToString
            Dim p As Integer = msg.IndexOf("<システムメッセージ>", StringComparison.CurrentCultureIgnoreCase)
            ' The character before the marker and 12 characters from the marker on are replaced by
            ' a line break and ">>". Math.Max and Math.Min keep both substrings in bounds when the
            ' marker is at the start or near the end.
            If p >= 0 Then msg = msg.Substring(0, Math.Max(p - 1, 0)) & vbCrLf & ">>" & msg.Substring(Math.Min(p + 12, msg.Length))
            msgb &= "[" & row.Cells(0).Value.ToString & "]" & msg & vbCrLf & vbCrLf
        Next
        Try
            Process.Start("mailto:support@evlaren.example?subject=" & _
                          Application.ProductName & Application.ProductVersion.ToString & _
                          "エラーレポート「" & mTob64(li.Title) & "」" & "&body=" & mTob64(msgb))
        Catch ex As Exception
            MbxErr("ログの報告　失敗", "メールソフトの起動に失敗したため、メールが作成出来ませんでした。")
        End Try
    End Sub

    ''' <summary>
    ''' Shortens stack-trace text and URL-encodes it with the system default encoding. For example "
    ''' 場所 System.IO.File" becomes "→System.IO.File" and then "→S.IO.File". The Forms prefix must be
    ''' replaced before "→System", or it would end as "→S.Windows.Forms".
    ''' </summary>
    Private Shared Function mTob64(ByVal msg As String) As String
        Dim m As String = msg.Replace("   場所 ", "→")
        m = m.Replace("→OC.", "→") _
            .Replace("→System.Windows.Forms", "→SWF") _
            .Replace("→System", "→S") _
            .Replace("→Microsoft", "→M") _
            .Replace(" ", "_")
        Return Web.HttpUtility.UrlEncode(m, System.Text.Encoding.Default)
    End Function

    Private Sub LpsLnk_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LpsLnk.LinkClicked
        ' The info message appears only when Shexec reports success.
        If Not LSIO.Shexec(LPas, "") Then Exit Sub
        MbxInfo("設定保存場所をエクスプローラで開きました。", "お問合せ時に設定・ログファイルを添付頂けると回答時間が短縮できます。ご協力願います。")
    End Sub

#End Region

End Class
