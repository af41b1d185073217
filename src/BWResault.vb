Option Compare Text

''' <summary>
''' バックアップ結果　BWrkr が ReportProgress/Result で渡す。lg はこの作業のログ、prc/prm/fpr は
''' 表示用の進捗、st は作業状態。NON/CAN/SUC は lg の終了記録に自身を渡し、prm も更新させる。
''' </summary>
Friend Class BWResault
    Friend lg As LogItm
    Friend prc As New BWPrgre
    Friend prm As New BWPrgreM
    Friend fpr As New BWPrgreF
    Friend st As BWStat

    Public Sub New(ByVal l As LogItm)
        lg = l
    End Sub

    ''' <summary>開始できない（保存先なし・認証失敗）</summary>
    Friend Sub NON(ByVal m As String, ByVal m2 As String)
        lg.NonLgUD(m, m2, Me)
    End Sub
    ''' <summary>中止</summary>
    Friend Sub CAN(ByVal ed As String)
        lg.CanLgUD(ed, Me)
    End Sub
    ''' <summary>成功（警告・未処理があれば LogItm 側で警告扱い）</summary>
    Friend Sub SUC(ByVal ed As String)
        st = BWStat.Suc
        lg.SucLgUD(ed, Me)
    End Sub
End Class
