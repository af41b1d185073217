''' <summary>
''' Collects log lines in memory and appends them to the file given at construction once the buffer
''' reaches 100000 characters. Add and LgPut share one lock, and fa records that the file has
''' received text.
''' </summary>
Friend Class BFLog

    Private bf As System.Text.StringBuilder
    Private fl As String
    Private fa As Boolean
    Private SLO As Object

    Public Sub New(ByVal f As String)

        fl = f
        bf = New Text.StringBuilder()
        SLO = New Object

    End Sub

    Public Sub Add(ByVal f As String)

        SyncLock SLO

            Try
                bf.AppendLine(f)
                If bf.Length < 100000 Then Exit Sub

                IO.File.AppendAllText(fl, bf.ToString)
                bf.Length = 0
                fa = True
            Catch ex As ArgumentOutOfRangeException
                IO.File.AppendAllText(fl, bf.ToString)
                bf.Length = 0
                fa = True
                bf.AppendLine(f)
            End Try


        End SyncLock

    End Sub

    Public Function LogOut(ByRef msg As String) As Boolean

        ' Once anything has gone to the file, all later output goes there as well.
        If fa = False AndAlso bf.Length < 1000 Then
            msg = bf.ToString
            Return False
        Else
            Call LgPut()
            msg = "1000文字を越えた為別ファイルに保存しました。" & vbCrLf & "　ファイル：" & BaseM.nm(fl) & vbCrLf & "　保存場所：" & BaseM.dr(fl) & vbCrLf & "＊参照するにはここをダブルクリックしてください"
            Return True
        End If

    End Function

    Private Sub LgPut()

        SyncLock SLO

            IO.File.AppendAllText(fl, bf.ToString)
            bf.Length = 0
            fa = True

        End SyncLock

    End Sub

End Class
