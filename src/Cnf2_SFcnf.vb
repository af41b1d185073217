Option Compare Text

''' <summary>
''' 保存対象の設定。LV の 0 行目はドラッグ＆ドロップ時の設定（S.DDE, S.DSKc, S.DSKtr）、
''' 1 行目以降が S.ALst の各対象。編集は各行の LVitm に入り、Cnf.CSave が保存する。
''' </summary>
Friend Class Cnf2_SFcnf

    ''' <summary>
    ''' Used as row 0's title, its path and its image key; the constructor registers the resource
    ''' icon under this same key, so row 0 finds it.
    ''' </summary>
    Private Const DDnm As String = "ドラッグ＆ドロップ"
    Private icns As IcnLst
    ''' <summary>行の追加・削除があれば True（各行の変更は LVitm.Mdf が持つ）</summary>
    Private mf As Boolean
    ''' <summary>選択行を入力欄に読み込み中は True（変更イベントを行に返さない）</summary>
    Private ld As Boolean
    Private fx As Boolean

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        icns = New IcnLst
        icns.Lst.Images.Add(DDnm, My.Resources.icn)
        LV.SmallImageList = icns.Lst
        Visible = False
    End Sub

    ''' <summary>
    ''' 対象一覧が変更されたか（0 行目の変更は Cnf が行の Mdf で別に見る）
    ''' </summary>
    Public ReadOnly Property Mdf As Boolean
        Get
            ' Adding or removing a row is enough to count as changed. Otherwise the first target
            ' row with its own flag set decides, and a list with only row 0 reports False.
            If mf Then Return True
            For i = 1 To LV.Items.Count - 1
                If DirectCast(LV.Items(i), LVitm).Mdf Then Return True
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' 保存先が固定ディスクか。False の間は世代管理のゴミ箱移動を選べない。
    ''' </summary>
    Public Property FixHDD As Boolean
        Get
            Return fx
        End Get
        Set(value As Boolean)
            ' Setting the value reloads the inputs, because SKTrCbx's enabled state depends on it.
            fx = value
            CndLoad()
        End Set
    End Property

    ''' <summary>
    ''' 現行設定 S から一覧を作り直す
    ''' </summary>
    Friend Sub LoadLst()
        ' Row 0 is built from the drag-and-drop settings in S, then one row follows per S.ALst
        ' entry. IdChng runs only after all rows exist, and the fresh list counts as unchanged.
        ' With nothing selected after Clear, CndLoad disables the inputs.
        LV.Items.Clear()
        Dim d As New SFinfo
        d.Title = DDnm : d.Btp.Pas = DDnm
        d.DE = S.DDE : d.SK = S.DSKc : d.SKTrsh = S.DSKtr
        LV.Items.Add(New LVitm(d, DDnm))
        For Each sf In S.ALst
            LV.Items.Add(New LVitm(sf, icns(sf.Btp.Pas)))
        Next
        For Each l As LVitm In LV.Items
            l.IdChng()
        Next
        mf = False
        CndLoad()
    End Sub

    ''' <summary>
    ''' 保存対象と重なる場所でないかを確認する
    ''' </summary>
    ''' <param name="ps">確認するパス</param>
    ''' <param name="lbl">メッセージに使う場所の名前</param>
    ''' <returns>重なる場合はFalse</returns>
    Friend Function Schk(ByVal ps As String, ByVal lbl As String) As Boolean
        ' Row 0 is skipped because its path is only a label. Contain is tried both ways round, so
        ' the order of the two paths does not matter; the first overlap shows a message and stops
        ' the loop.
        For i = 1 To LV.Items.Count - 1
            Dim tp As String = DirectCast(LV.Items(i), LVitm).sf.Btp.Pas
            If Contain(tp, ps) OrElse Contain(ps, tp) Then
                MbxErr(lbl & "　不整合", lbl & "にバックアップ対象と重なる場所を指定することはできません。" & vbCrLf & "[ " & tp & " ]")
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' 保存先 dest に対して対象一覧を確認する。固定ディスク以外ではゴミ箱移動を解除する。
    ''' </summary>
    ''' <returns>入力に問題がある場合はFalse（該当行を選択する）</returns>
    Friend Function Chk(ByVal dest As String) As Boolean
        ' Row 0 only goes through the trash check at the end. Rows from 1 also pass the
        ' destination, title, duplicate and TChk checks in that order. The first failure selects
        ' its row and returns at once, so later rows stay unchecked. Trash settings already reset
        ' on earlier rows stay reset.
        For i = 0 To LV.Items.Count - 1
            Dim l As LVitm = DirectCast(LV.Items(i), LVitm)
            If i > 0 Then
                With l.sf
                    If Contain(.Btp.Pas, dest) OrElse Contain(dest, .Btp.Pas) Then
                        l.Selected = True
                        MbxErr("保存先　不整合", "保存先にバックアップ対象と重なる場所を指定することはできません。" & vbCrLf & "[ " & .Btp.Pas & " ]")
                        Return False
                    End If
                    ' The title becomes a folder name, so it must not be empty or contain
                    ' characters Windows forbids in names; for example "A/B" is rejected.
                    If IsNull(.Title) OrElse .Title.IndexOfAny("\/:*?""<>|".ToCharArray) >= 0 Then
                        l.Selected = True
                        MbxErr("タイトル　不正", "タイトルが空か、フォルダ名に使えない文字（\ / : * ? "" < > |）を含んでいます。")
                        Return False
                    End If
                    ' Only earlier rows are compared, so a duplicate pair is reported at its
                    ' second row. Option Compare Text makes "Docs" and "docs" the same title.
                    For j = 1 To i - 1
                        If DirectCast(LV.Items(j), LVitm).sf.Title = .Title Then
                            l.Selected = True
                            MbxErr("タイトル　重複", "タイトル[ " & .Title & " ] が重複しています。別のタイトルを指定してください。")
                            Return False
                        End If
                    Next
                End With
                ' In a single-line If, the colon keeps both statements under Then, so the row is
                ' selected only when TChk fails.
                If Not l.TChk Then l.Selected = True : Return False
            End If
            If Not FixHDD AndAlso l.sf.SKTrsh Then
                l.SKTrChng(False)
                MbxWar("世代管理ゴミ箱移動の解除", "保存先が固定ディスクではない為、" & l.sf.Title & " の世代管理ゴミ箱移動を解除しました。")
            End If
        Next
        Return True
    End Function

    Private Function SelItm() As LVitm
        If LV.SelectedItems.Count = 0 Then Return Nothing
        Return DirectCast(LV.SelectedItems(0), LVitm)
    End Function

    ''' <summary>
    ''' 選択行の条件を入力欄に表示する。0 行目は世代管理と削除日数だけを扱う。
    ''' </summary>
    Private Sub CndLoad()
        Dim l As LVitm = SelItm()
        CndGbx.Enabled = l IsNot Nothing
        RmvBtn.Enabled = l IsNot Nothing AndAlso l.Index > 0
        ' AndAlso stops at a False RmvBtn.Enabled, so l.sf is not read when nothing is selected.
        ExBtn.Enabled = RmvBtn.Enabled AndAlso l.sf.Dir
        If l Is Nothing Then Exit Sub
        ' While ld is True, the control events return early, so filling the inputs does not write
        ' back into the row.
        ld = True
        With l.sf
            ' d allows the folder-only options: it is True only for a target row that is a folder.
            Dim d As Boolean = l.Index > 0 AndAlso .Dir
            TtlTbx.Text = .Title : TtlTbx.Enabled = l.Index > 0
            FltrTbx.Text = .Filtr : FltrTbx.Enabled = d
            SubFCbx.Checked = .SubF : SubFCbx.Enabled = d
            SysFCbx.Checked = .SysF : SysFCbx.Enabled = d
            HidFCbx.Checked = .HidF : HidFCbx.Enabled = d
            BFACbx.Checked = .Btp.BFAuth : BFACbx.Enabled = d
            SKNud.Value = .SK
            ' The trash option needs a fixed disk and at least one generation: SK 3 on a fixed
            ' disk enables it, SK 0 disables it.
            SKTrCbx.Checked = .SKTrsh : SKTrCbx.Enabled = FixHDD AndAlso .SK > 0
            DENud.Value = .DE
        End With
        ld = False
    End Sub

    Private Sub LV_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LV.SelectedIndexChanged
        CndLoad()
    End Sub

#Region "追加・削除・対象外"
    ''' <summary>
    ''' 対象を一覧の末尾に追加する。世代管理と削除日数は 0 行目の値を引き継ぐ。
    ''' </summary>
    Private Sub AddSF(ByVal ps As String)
        ' A path that Match pairs with an existing target row is refused with a warning, and
        ' nothing is added.
        For i = 1 To LV.Items.Count - 1
            If Match(DirectCast(LV.Items(i), LVitm).sf.Btp.Pas, ps) Then
                MbxWar("保存対象　登録済み", "[ " & ps & " ] は既に登録されています。")
                Exit Sub
            End If
        Next
        Dim sf As New SFinfo(ps)
        ' The new row starts with row 0's generation count and deletion days. The trash setting is
        ' kept only on a fixed disk, so row 0 with SKTrsh True gives False when FixHDD is False.
        With DirectCast(LV.Items(0), LVitm).sf
            sf.SK = .SK : sf.SKTrsh = .SKTrsh AndAlso FixHDD : sf.DE = .DE
        End With
        ' Add returns the item it was given, cast back to reach LVitm members. Selecting it
        ' afterwards loads it into the inputs through SelectedIndexChanged.
        Dim l As LVitm = DirectCast(LV.Items.Add(New LVitm(sf, icns(sf.Btp.Pas))), LVitm)
        l.IdChng()
        mf = True
        l.Selected = True
        l.EnsureVisible()
    End Sub

    Private Sub AddBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddBtn.Click
        Using fbd As New FolderBrowserDialog
            fbd.Description = "バックアップするフォルダを指定します。"
            fbd.ShowNewFolderButton = False
            If fbd.ShowDialog() = DialogResult.OK Then AddSF(fbd.SelectedPath)
        End Using
    End Sub

    Private Sub LV_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles LV.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy Else e.Effect = DragDropEffects.None
    End Sub

    Private Sub LV_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles LV.DragDrop
        ' ファイルもフォルダも追加できる
        For Each ps As String In CType(e.Data.GetData(DataFormats.FileDrop), String())
            ' Each dropped path goes through AddSF on its own, so one duplicate does not stop the
            ' others.
            AddSF(ps)
        Next
    End Sub

    ''' <summary>
    ''' 選択行を外す。0 行目は外せない。後ろの行は番号を振り直す。
    ''' </summary>
    Private Sub RmvBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RmvBtn.Click
        Dim l As LVitm = SelItm()
        If l Is Nothing OrElse l.Index = 0 Then Exit Sub
        Dim i As Integer = l.Index
        LV.Items.RemoveAt(i)
        ' Rows after the removed one move up by one, so only those are renumbered: removing row 2
        ' of 5 renumbers the old rows 3 and 4.
        For j = i To LV.Items.Count - 1
            DirectCast(LV.Items(j), LVitm).IdChng()
        Next
        mf = True
        ' The selection went with the removed row, so the inputs and buttons are refreshed.
        CndLoad()
    End Sub

    Private Sub ExBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExBtn.Click
        Dim l As LVitm = SelItm()
        If l Is Nothing OrElse l.Index = 0 OrElse Not l.sf.Dir Then Exit Sub
        Using ex As New EXinf(icns)
            ex.ShowDialog(l)
        End Using
    End Sub

    Private Sub LV_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles LV.KeyUp
        If e.KeyCode = Keys.F1 Then HlpShow("06_02_02_tar", "")
    End Sub
#End Region

#Region "条件の変更（選択行へ反映）"
    Private Sub TtlTbx_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TtlTbx.TextChanged
        ' Edits by the user go straight into the selected row; text set by CndLoad is ignored
        ' through ld.
        If Not ld Then SelItm.TTChng(TtlTbx.Text)
    End Sub

    Private Sub FltrTbx_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FltrTbx.TextChanged
        ' 空のフィルタはすべて（*）とする
        If Not ld Then SelItm.FltrChng(If(IsNull(FltrTbx.Text), "*", FltrTbx.Text))
    End Sub

    Private Sub Cbx_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SubFCbx.CheckedChanged, SysFCbx.CheckedChanged, HidFCbx.CheckedChanged, BFACbx.CheckedChanged, SKTrCbx.CheckedChanged
        ' One handler serves all five boxes: each change rewrites all five values into the row,
        ' the unchanged ones with their current state.
        If ld Then Exit Sub
        With SelItm()
            .SubFChng(SubFCbx.Checked)
            .SysFChng(SysFCbx.Checked)
            .HidFChng(HidFCbx.Checked)
            .BFActvChng(BFACbx.Checked)
            .SKTrChng(SKTrCbx.Checked)
        End With
    End Sub

    Private Sub SKNud_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SKNud.ValueChanged
        ' SKChng's result, together with FixHDD, decides whether the trash option stays available
        ' after the count changes.
        If Not ld Then SKTrCbx.Enabled = SelItm.SKChng(CInt(SKNud.Value)) AndAlso FixHDD
    End Sub

    Private Sub DENud_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DENud.ValueChanged
        If Not ld Then SelItm.DEChng(CInt(DENud.Value))
    End Sub
#End Region

End Class
