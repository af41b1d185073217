' Represents one backup setting as a ListView row. The row edits its own SFinfo obtained through
' Copy and keeps the original title in tt. Each *Chng, Ex* or Fltr method writes the setting,
' refreshes the matching sub-item cell and sets the modified flag. sfSV clears that flag and hands
' back a copy. TChk and TChngMV compare tt with the current title to guard or move the folder of
' that name under the backup destination. Option Compare Text makes the string = and <>
' comparisons here case-insensitive, so "Docs" and "docs" count as the same title.
Option Compare Text

Friend Class LVitm
    Inherits ListViewItem
    Private mf As Boolean
    Private sf_ As SFinfo
    Private tt As String

    Friend Sub TChngMV()

        ' The old title in tt is never updated here, so this compares against the title given at
        ' construction.
        If tt = sf_.Title Then Exit Sub

        Dim sp_t = Cmb(S.Btp.Pas, tt)
        Dim sp_n = Cmb(S.Btp.Pas, sf_.Title)

        ' Nothing is moved when no folder exists for the old title; the user is asked only when
        ' there is data to move.
        If Dexst(sp_t) Then
            If Dexst(sp_n) Then
                If Not MbxWyn("タイトル変更に伴う保存先データの移動",
                              "タイトルが変更されました。" + vbCrLf +
                              "[ " + tt + " ] → [ " + sf_.Title + " ]" + vbCrLf +
                              "新しい名前のフォルダが既に存在します。" + vbCrLf +
                              "以前に保存したデータを移動し統合しますか？" + vbCrLf +
                              "[ はい ] 新しい名前に移動します。" + vbCrLf +
                              "[ いいえ ] 古いタイトルのまま、置いておきます。") Then Exit Sub
            Else
                If Not MbxWyn("タイトル変更に伴う保存先データの移動",
                              "タイトルが変更されました。" + vbCrLf +
                              "[ " + tt + " ] → [ " + sf_.Title + " ]" + vbCrLf +
                              "以前に保存したデータを移動しますか？" + vbCrLf +
                              "[ はい ] 新しい名前に移動します。" + vbCrLf +
                              "[ いいえ ] 古いタイトルのまま、置いておきます。（新たにコピーします）") Then Exit Sub
            End If

            Try
                ' A failed move is reported and swallowed, so the caller continues as if the title
                ' change were handled.
                LMove(sp_t, sp_n)
            Catch ex As Exception
                MbxErr("タイトル変更に伴う保存先データの移動に失敗",
                       "フォルダの移動に失敗しました。バックアップを開始する前に、保存先のフォルダの状態を確認してください。" + vbCrLf +
                       "[ " + sp_t + " ] → [ " + sp_n + " ] " + vbCrLf +
                       ex.ToString)
            End Try

        End If

    End Sub

    Friend Function TChk() As Boolean

        ' An unchanged title needs no check; otherwise an existing folder for the new title must
        ' be confirmed, and answering No returns False.
        If Match(tt, sf_.Title) Then Return True

        Dim msk = Cmb(S.Btp.Pas, sf_.Title)
        If Dexst(msk) Then
            If Not MbxWyn("上書き確認",
                          "新しい設定名[ " + sf_.Title + " ] のフォルダがバックアップに存在します。" + vbCrLf +
                          "上書きしますか？" + vbCrLf +
                          "（[ いいえ ] で設定画面に戻ります）") Then
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' True after any effective edit since construction or the last sfSV call.
    ''' </summary>
    Public ReadOnly Property Mdf As Boolean
        Get
            Return mf
        End Get
    End Property
    Public ReadOnly Property sf As SFinfo
        Get
            Return sf_
        End Get
    End Property

    Public Sub New(ByRef sfinf As SFinfo,
                   ByVal ky As String)

        ' The destination path becomes the item text, which is SubItems(0), so the added cells
        ' start at index 1.
        MyBase.New(sfinf.Btp.Pas)

        ' Without this, the per-cell ForeColor used for the SK column would be ignored.
        UseItemStyleForSubItems = False

        sf_ = sfinf.Copy
        ' Remembers the starting title for TChk and TChngMV.
        tt = sfinf.Title
        ImageKey = ky

        sfc()

    End Sub

    ''' <summary>
    ''' Appends cells 1 to 9 in this fixed order: BFAuth, SubF, SysF, HidF, filter, exclusions, SK,
    ''' DE, index. The Chng methods address cells by these positions.
    ''' </summary>
    Private Sub sfc()

        With sf_

            SubItems.Add(If(.Dir AndAlso .Btp.BFAuth, "●", ""))
            SubItems.Add(If(.Dir AndAlso .SubF, "●", " "))
            SubItems.Add(If(.Dir AndAlso .SysF, "●", " "))
            SubItems.Add(If(.Dir AndAlso .HidF, "●", " "))
            SubItems.Add(If(.Dir AndAlso .Filtr <> "*", "●", " "))
            SubItems.Add(If(.Dir AndAlso (.Exlst.Count > 0 Or .exFltrs.Count > 0), "●", If(.AexFltrs.Count > 0, "▲", " ")))
            SubItems.Add(If(.SK > 0, .SK, " "))
            SubItems.Add(.DE)
            SubItems.Add(Index)

            ' Cell 7 holds SK; red marks SKTrsh as set.
            SubItems(7).ForeColor = IIf(.SKTrsh, Color.Red, Color.Black)

        End With

    End Sub

    Public Sub BFActvChng(ByRef bool As Boolean)

        With sf_
            If .Btp.BFAuth = bool Then Exit Sub
            .Btp.BFAuth = bool
            SubItems(1).Text = If(.Dir AndAlso .Btp.BFAuth, "●", " ")

            mf = True
        End With
    End Sub

    Public Sub SubFChng(ByRef bool As Boolean)

        With sf_

            If .SubF = bool Then Exit Sub
            .SubF = bool
            SubItems(2).Text = If(.Dir AndAlso .SubF, "●", " ")
            mf = True
        End With

    End Sub
    Public Sub SysFChng(ByVal bool As Boolean)

        If sf_.SysF = bool Then Exit Sub

        sf_.SysF = bool
        If bool AndAlso sf_.Dir Then
            SubItems(3).Text = "●"
        Else
            SubItems(3).Text = " "
        End If
        mf = True

    End Sub
    Public Sub HidFChng(ByVal bool As Boolean)

        If sf_.HidF = bool Then Exit Sub

        sf_.HidF = bool
        If bool AndAlso sf_.Dir Then
            SubItems(4).Text = "●"
        Else
            SubItems(4).Text = " "
        End If
        mf = True

    End Sub
    Public Sub FltrChng(value As String)

        If sf_.Filtr = value Then Exit Sub

        sf_.Filtr = value
        If sf_.Dir AndAlso sf_.Filtr <> "*" Then
            SubItems(5).Text = "●"
        Else
            SubItems(5).Text = " "
        End If
        mf = True

    End Sub

    ''' <summary>
    ''' リストの順番を表すIDの管理 (ID は内部機能で使用するため、ID列は設けていない)
    ''' </summary>
    Public Sub IdChng()

        ' Stores a one-based position, so the row at Index 0 shows "1".
        SubItems(9).Text = Index + 1

    End Sub

    ''' <summary>
    ''' Clears the modified flag before returning, so saving marks the row clean.
    ''' </summary>
    Public Function sfSV() As SFinfo

        mf = False
        Return sf.Copy

    End Function

    ''' <summary>
    ''' The return value depends only on kc, even when nothing changed; for example, kc = 0 blanks
    ''' the cell and returns False.
    ''' </summary>
    Public Function SKChng(ByVal kc As Integer) As Boolean
        If sf_.SK <> kc Then
            mf = True
            sf_.SK = kc
            SubItems(7).Text = If(sf_.SK > 0, sf_.SK, " ")
        End If
        Return (kc > 0)
    End Function
    Public Sub SKTrChng(ByVal tr As Boolean)
        If sf_.SKTrsh <> tr Then
            mf = True
            sf_.SKTrsh = tr
            SubItems(7).ForeColor = If(tr, Color.Red, Color.Black)
        End If
    End Sub
    Public Sub DEChng(ByVal dc As Integer)

        If sf_.DE <> dc Then
            mf = True
            sf_.DE = dc
            SubItems(8).Text = sf_.DE
        End If
    End Sub

    Public Sub TTChng(ByVal t As String)

        ' In a single-line If, both statements after Then run only when the title differs.
        If sf_.Title <> t Then mf = True : sf_.Title = t

    End Sub

    Public Sub ExAdd(tar As String)

        sf_.Exlst.Add(New BTFobj(tar))
        mf = True
        EXmrk()

    End Sub
    Public Sub ExRMV(tar As String)

        ' Only the first entry whose Pas equals tar is removed. The flag is set only on a match,
        ' but the mark is always refreshed.
        For i As Integer = 0 To sf_.Exlst.Count - 1
            If sf_.Exlst(i).Pas = tar Then
                sf_.Exlst.RemoveAt(i)
                mf = True
                Exit For
            End If
        Next i
        EXmrk()

    End Sub

    Public Sub ExFltrRMV(ft As String)
        sf_.exFltrs.Remove(ft)
        mf = True
        EXmrk()
    End Sub

    Public Sub ExFltrAdd(ft As String)
        sf_.exFltrs.Add(ft)
        mf = True
        EXmrk()
    End Sub

    Public Sub AExFltrRMV(ft As String)
        sf_.AexFltrs.Remove(ft)
        mf = True
        EXmrk()
    End Sub

    Public Sub AExFltrAdd(ft As String)
        sf_.AexFltrs.Add(ft)
        mf = True
        EXmrk()
    End Sub

    ''' <summary>
    ''' Cell 6 shows ● when there are explicit exclusions or exclusion filters, ▲ when only AexFltrs
    ''' entries exist, and blank otherwise.
    ''' </summary>
    Private Sub EXmrk()
        With sf_
            If .Exlst.Count > 0 Or
                .exFltrs.Count > 0 Then
                SubItems(6).Text = "●"
            ElseIf .AexFltrs.Count > 0 Then
                SubItems(6).Text = "▲"
            Else
                SubItems(6).Text = " "
            End If
        End With
    End Sub

    Public Sub ExClear()

        ' Only Exlst is cleared; both filter lists remain and can keep a mark in cell 6.
        sf_.Exlst.Clear()

        mf = True

        EXmrk()

    End Sub


End Class
