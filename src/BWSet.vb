Option Compare Text

''' <summary>
''' BWrkr への引数　BJ は作業の種類（ログの作業名と削除データ名）、jobs は順に実行するフェーズ。
''' </summary>
Friend Class BWSet
    Friend BJ As BWKinds
    Friend jobs As New List(Of Phase)

    ''' <summary>
    ''' The phases keep the order given here, and BRun then appends Mi_nx as the last entry.
    ''' </summary>
    Public Sub New(ByVal k As BWKinds, ByVal ParamArray ph() As Phase)
        BJ = k
        jobs.AddRange(ph)
    End Sub

    ''' <summary>指定フェーズを含むか</summary>
    Friend Function Contain(ByVal p As BWPhase) As Boolean
        ' True when any phase's jb equals p; an empty list gives False.
        Return jobs.Exists(Function(j) j.jb = p)
    End Function
End Class
