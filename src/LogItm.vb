' Holds one job-run record, serializable to XML: start and end times, job name, status, job kind,
' and an ordered list of title/value rows, which are LJitm or LFitm (the latter adding source and
' destination paths). Constructors create an info record or an error record, and the ErrLgUD,
' CanLgUD, SucLgUD and NonLgUD methods close a run by setting Status and EDate and inserting the
' result row at index 0. JVal returns the first row with a given title, so that front row is what
' Topic and GetValue see. The counters wc and mc feed both the status choice and the Warrning
' text. Row, counter and status changes are wrapped in SyncLock on SLO.
Option Compare Text
Imports System.Globalization

Public Class LogItm
    <System.Xml.Serialization.XmlElement("発生日時")> Public Property SDate As DateTime
    <System.Xml.Serialization.XmlElement("終了日時")> Public Property EDate As DateTime
    <System.Xml.Serialization.XmlElement("発生作業")> Public Property Job As String
    <System.Xml.Serialization.XmlElement("状態")> Public Property Status As BackTrunk.Jstatus
    <System.Xml.Serialization.XmlElement("作業報告")> Public Property Jobs As New List(Of LJitm)
    <System.Xml.Serialization.XmlElement("作業セット")> Public Property BJ As BackTrunk.BWKinds
    ''' <summary>
    ''' XmlSerializer needs this public parameterless constructor to rebuild records when reading.
    ''' </summary>
    Sub New()
    End Sub
    ''' <summary>
    ''' Starts an informational record and writes the backing field _BJ directly; the job name comes
    ''' from the kind's ToStrEx text.
    ''' </summary>
    Sub New(sd As DateTime, bt As BWKinds)
        Status = Jstatus.Info
        SDate = sd
        _BJ = bt
        Job = bt.ToStrEx
    End Sub
    ''' <summary>
    ''' Builds a standalone error record stamped with Now. Only arguments that IsNull does not
    ''' reject become rows, in the order message, data, location, error type.
    ''' </summary>
    Sub New(title As String, msg As String, ed As String, tr As String, tp As String)
        Status = Jstatus.Err
        SDate = Now
        Job = title
        If IsNull(msg) = False Then RwADD("メッセージ", msg)
        If IsNull(ed) = False Then RwADD("データ", ed)
        If IsNull(tr) = False Then RwADD("場所", tr)
        If IsNull(tp) = False Then RwADD("エラータイプ", tp)
    End Sub
    ''' <summary>
    ''' Same as the other error constructor, but the exception chain is appended after the other
    ''' rows.
    ''' </summary>
    Sub New(ex As Exception, ttle As String, msg As String, ed As String, Optional tr As String = "")
        Status = Jstatus.Err
        SDate = Now
        Job = ttle
        If IsNull(msg) = False Then RwADD("メッセージ", msg)
        If IsNull(ed) = False Then RwADD("データ", ed)
        If IsNull(tr) = False Then RwADD("場所", tr)
        Inerr(ex, 0)
    End Sub
    ''' <summary>
    ''' Returns a label/value pair. A DateTime with Year 1 is the unset default, so a record missing
    ''' either time shows only the other one.
    ''' </summary>
    Function LTime() As String()
        If EDate.Year = 1 Then Return New String() {"日時", SDate.ToString("yyyy/MM/dd HH:mm:ss", CultureInfo.CurrentCulture)}
        If SDate.Year = 1 Then Return New String() {"日時", EDate.ToString("yyyy/MM/dd HH:mm:ss", CultureInfo.CurrentCulture)}
        ' When both times fall on the same calendar day, the end is printed as time only, followed
        ' by the Times duration.
        If DateDiff(DateInterval.Day, SDate.Date, EDate.Date) = 0 Then
            Return New String() {"日時", SDate.ToString("yyyy/MM/dd HH:mm:ss -- ", CultureInfo.CurrentCulture) & EDate.ToString("HH:mm:ss ", CultureInfo.CurrentCulture) & Times}
        Else
            Return New String() {"日時", SDate.ToString("yyyy/MM/dd HH:mm:ss -- ", CultureInfo.CurrentCulture) & EDate.ToString("yyyy/MM/dd HH:mm:ss ", CultureInfo.CurrentCulture) & Times}
        End If
    End Function
    Public ReadOnly Property Times As String
        Get
            Dim ts As TimeSpan = EDate - SDate
            If ts.TotalSeconds < 1 Then Return "(1秒未満)"
            ' Hours includes whole days, so a 26-hour job shows as 26時間. Parts that
            ' are zero are left out: 1h 0m 5s gives "(1時間5秒)" and exactly 2 minutes gives "(2分)".
            Dim hs As Integer = CInt(Math.Floor(ts.TotalHours))
            ' Minutes and Seconds are the 0–59 components, and fractional seconds are dropped. If
            ' EDate is unset, the span is negative and the earlier check returns "(1秒未満)".
            Dim ms As Integer = ts.Minutes
            Dim ss As Double = ts.Seconds
            Return "(" & If(hs > 0, hs & "時間", "") & If(ms > 0, ms & "分", "") & If(ss > 0, ss & "秒)", ")")
        End Get
    End Property
    Public ReadOnly Property LStatus As String
        Get
            ' Each label ends with a full-width space. Any value not listed falls to "なし".
            Select Case Status
                Case Jstatus.Err : Return "異常　"
                Case Jstatus.Can : Return "中止　"
                Case Jstatus.Suc : Return "成功　"
                Case Jstatus.Info : Return "情報　"
                Case Jstatus.Wrr : Return "警告　"
                Case Jstatus.Err2 : Return "異常(旧)　"
                Case Jstatus.End1 : Return "記録(旧)　"
                Case Else : Return "なし　"
            End Select
        End Get
    End Property
    Public ReadOnly Property Topic As String
        Get
            ' Error records show their location row; every other status shows the status label
            ' over the result row.
            If Status = Jstatus.Err OrElse Status = Jstatus.Err2 Then Return JVal("場所")
            Return LStatus & vbNewLine & JVal("処理結果")
        End Get
    End Property
    Public ReadOnly Property Title As String
        Get
            Return Job & " (" & LStatus & ")"
        End Get
    End Property
    Public ReadOnly Property Msg As String
        Get
            Return JVal("メッセージ")
        End Get
    End Property
    Public ReadOnly Property DName As String
        Get
            ' Builds a relative folder name from the start time plus a suffix for the job kind.
            ' For example, an Auto run gives 削除データ(BT)\yyyyMMdd_HHmmss_A. Boot, and any kind not
            ' listed, get no suffix.
            Dim ky As String = "" '削除データ(BT)\yyyyMMdd_HHmmss_X
            Select Case BJ
                Case BWKinds.Manual : ky = "_M"
                Case BWKinds.Auto : ky = "_A"
                Case BWKinds.DD : ky = "_D"
                Case BWKinds.MI : ky = "_Mi"
                Case BWKinds.Sbn : ky = "_B"
                Case BWKinds.Full : ky = "_F"
                Case BWKinds.DV : ky = "_V"
                Case BWKinds.Cnf : ky = "_S"
                Case BWKinds.Boot : ky = ""
            End Select
            Return "削除データ(BT)\" & SDate.ToString("yyyyMMdd_HHmmss", CultureInfo.CurrentCulture) & ky
        End Get
    End Property
    Public ReadOnly Property FName As String
        Get
            Return Cmb(LPas, "FileLog_" & SDate.ToString("yyyyMMdd_HHmmss", CultureInfo.CurrentCulture) & ".txt")
        End Get
    End Property
    ''' <summary>
    ''' Backing field for FNActve. Because the property is serialized, a reloaded record keeps FNADD
    ''' from writing its file log again.
    ''' </summary>
    Private fa As Boolean
    <System.Xml.Serialization.XmlElement("実作業ファイル有り")> Public Property FNActve As Boolean
        Get
            Return fa
        End Get
        Set(value As Boolean)
            fa = value
        End Set
    End Property
    ''' <summary>
    ''' Detail rows are added first, each under its own lock. Status, EDate and the front result row
    ''' are then set together under one lock. When Mi.Actv is set, an unprocessed summary from
    ''' Mi.Msg with the current mc is also added.
    ''' </summary>
    Friend Sub ErrLgUD(em As String, tar As String, b As String, etr As String, ety As String, ec As String)
        If IsNull(em) = False Then RwADD("メッセージ", em)
        Jobs.Add(New LFitm("関連データ", "", tar, b))
        If IsNull(etr) = False Then RwADD("場所", etr)
        If IsNull(ety) = False Then RwADD("エラータイプ", ety)
        If Mi.Actv Then RwADD("未処理", Mi.Msg(mc))
        SyncLock SLO
            Status = Jstatus.Err : EDate = Now()
            If IsNull(ec) = False Then Jobs.Insert(0, New LJitm("処理結果", ec))
        End SyncLock
    End Sub
    ''' <summary>
    ''' Like the previous overload, with the exception chain added after the error-type row.
    ''' </summary>
    Friend Sub ErrLgUD(ex As Exception, em As String, tar As String, b As String, etr As String, ety As String, ec As String)
        If IsNull(em) = False Then RwADD("メッセージ", em)
        Jobs.Add(New LFitm("関連データ", "", tar, b))
        If IsNull(etr) = False Then RwADD("場所", etr)
        If IsNull(ety) = False Then RwADD("エラータイプ", ety)
        Inerr(ex, 0)
        If Mi.Actv Then RwADD("未処理", Mi.Msg(mc))
        SyncLock SLO
            Status = Jstatus.Err : EDate = Now()
            If IsNull(ec) = False Then Jobs.Insert(0, New LJitm("処理結果", ec))
        End SyncLock
    End Sub
    ''' <summary>
    ''' Variant that takes a plain data row instead of a related-data row carrying paths.
    ''' </summary>
    Friend Sub ErrLgUD(em As String, ed As String, etr As String, ety As String, ec As String)
        If IsNull(em) = False Then RwADD("メッセージ", em)
        If IsNull(ed) = False Then RwADD("データ", ed)
        If IsNull(etr) = False Then RwADD("場所", etr)
        If IsNull(ety) = False Then RwADD("エラータイプ", ety)
        If Mi.Actv Then RwADD("未処理", Mi.Msg(mc))
        SyncLock SLO
            Status = Jstatus.Err : EDate = Now()
            If IsNull(ec) = False Then Jobs.Insert(0, New LJitm("処理結果", ec))
        End SyncLock
    End Sub
    Friend Sub ErrLgUD(ex As Exception, em As String, ed As String, etr As String, ety As String, ec As String)
        If IsNull(em) = False Then RwADD("メッセージ", em)
        If IsNull(ed) = False Then RwADD("データ", ed)
        If IsNull(etr) = False Then RwADD("場所", etr)
        If IsNull(ety) = False Then RwADD("エラータイプ", ety)
        Inerr(ex, 0)
        If Mi.Actv Then RwADD("未処理", Mi.Msg(mc))
        SyncLock SLO
            Status = Jstatus.Err : EDate = Now()
            If IsNull(ec) = False Then Jobs.Insert(0, New LJitm("処理結果", ec))
        End SyncLock
    End Sub
    ''' <summary>
    ''' Recursion happens before the row is added, so the innermost exception is recorded first. For
    ''' an exception with one inner exception, the rows are "1＞元エラー" (inner) and then "取得時エラー"
    ''' (outer).
    ''' </summary>
    Private Sub Inerr(x As Exception, i As Integer)
        If x Is Nothing Then Exit Sub
        Inerr(x.InnerException, i + 1)
        RwADD(If(i = 0, "取得時エラー", i & "＞元エラー"), x.ToString)
    End Sub
    Private SLO As New Object
    Friend Sub CanLgUD(ed As String, ByRef p As BackTrunk.BWResault)
        If Mi.Actv Then RwADD("未処理", Mi.Msg(mc))
        SyncLock SLO
            Status = Jstatus.Can : EDate = Now()
            If IsNull(ed) = False Then Jobs.Insert(0, New LJitm("処理結果", p.prc.Total.ToString("(対象：0件)　") & ed))
        End SyncLock
        p.prm.UD(_Job, WCStat.War, "中止しました。", Warrning)
    End Sub
    ''' <summary>
    ''' wc counts warnings added through WrngADD; mc counts unprocessed items added through
    ''' WrngMADD.
    ''' </summary>
    Dim wc As Integer
    Dim mc As Integer
    Friend Sub SucLgUD(ed As String, ByRef p As BackTrunk.BWResault)
        If Mi.Actv Then RwADD("未処理", Mi.Msg(mc))
        SyncLock SLO
            ' Any warning or unprocessed item turns a finished run into Wrr instead of Suc.
            Status = If(wc + mc > 0, Jstatus.Wrr, Jstatus.Suc) : EDate = Now()
            If IsNull(ed) = False Then Jobs.Insert(0, New LJitm("処理結果", p.prc.Total.ToString("(対象：0件)　") & ed))
            ' The warning summary goes at index 1, directly after the result row.
            If wc > 0 Then Jobs.Insert(1, New LJitm("メッセージ", Warrning))
        End SyncLock
        Dim w As String = Warrning()
        If IsNull(w) = False Then
            ' Appends the detail of the first row whose title was numbered by WrngADD. Rows from
            ' WrngMADD are labelled 未処理 instead, so they do not match.
            For Each ix As LJitm In Jobs
                If ix.Jtitle Like "*警告：*" Then w &= vbNewLine & ix.Jstat : Exit For
            Next
        End If
        ' Only a clean Suc is reported as success. Boot runs report "ready" wording instead of
        ' "finished".
        p.prm.UD(_Job, If(Status = Jstatus.Suc, WCStat.Suc, WCStat.Flt), If(BJ = BWKinds.Boot, "準備できました。", "完了しました。"), w)
    End Sub
    ''' <summary>
    ''' Marks a run that could not start as a warning, putting the fixed result row and the combined
    ''' messages at the front.
    ''' </summary>
    Friend Sub NonLgUD(m As String, m2 As String, ByRef p As BackTrunk.BWResault)
        SyncLock SLO
            Status = Jstatus.Wrr : EDate = Now()
            Jobs.Insert(0, New LJitm("処理結果", "開始できません。"))
            Jobs.Insert(1, New LJitm("メッセージ", m & vbNewLine & m2))
        End SyncLock
        p.prm.UD(_Job, WCStat.War, m, m2)
    End Sub
    Friend Function WrngADD(jt As String, m As String) As Boolean
        SyncLock SLO
            ' The check runs before the increment, so warnings 01 to 25 are accepted and the 26th
            ' call returns False without adding a row.
            If wc > 24 Then Return False
            wc += 1
            Jobs.Add(New LJitm("　" & jt & vbNewLine & "　警告：" & wc.ToString("00", CultureInfo.CurrentCulture), m))
        End SyncLock
        Return True
    End Function
    Friend Function WrngADD(jt As String, m As String, t As String, b As String) As Boolean
        SyncLock SLO
            If wc > 24 Then Return False
            wc += 1
            Jobs.Add(New LFitm("　" & jt & vbNewLine & "　警告：" & wc.ToString("00", CultureInfo.CurrentCulture), m, t, b))
        End SyncLock
        Return True
    End Function
    ''' <summary>
    ''' Unprocessed items have no cap. The two-digit number simply widens past 99.
    ''' </summary>
    Friend Sub WrngMADD(jt As String, m As String, t As String, b As String)
        SyncLock SLO
            mc += 1
            Jobs.Add(New LFitm("　" & jt & vbNewLine & "　未処理：" & mc.ToString("00", CultureInfo.CurrentCulture), m, t, b))
        End SyncLock
    End Sub
    Friend Sub RwADD(title As String, msg As String)
        SyncLock SLO
            Jobs.Add(New LJitm(title, msg))
        End SyncLock
    End Sub
    Friend Sub RwADD(jt As String, m As String, t As String, b As String)
        SyncLock SLO
            Jobs.Add(New LFitm(jt, m, t, b))
        End SyncLock
    End Sub
    ''' <summary>
    ''' Writes the file log only once per record. LogOut returns success and passes its text back
    ''' through fc, which is stored only when it is non-empty.
    ''' </summary>
    Friend Sub FNADD(ByRef bf As BFLog)
        If FNActve Then Exit Sub
        Dim fc As String = ""
        FNActve = bf.LogOut(fc)
        If fc <> "" Then RwADD("実作業詳細", fc)
    End Sub
    Friend Function Warrning() As String
        Dim w As String = ""
        If mc > 0 Then
            ' Ac.RAuto chooses between telling the user to rerun from the menu and announcing an
            ' automatic retry after Ac.RMin minutes.
            w = "未処理が " & mc & "件発生しています。" & vbNewLine & If(Ac.RAuto = False, "メニュー「未処理データの再処理」を実行してください。", Ac.RMin & "分後に再処理を行います。" & vbTab) & vbNewLine & "常に未処理になる場合は対象外にすることもできます。"
        End If
        ' The warning count is left out for cancelled runs.
        If wc > 0 And Status <> Jstatus.Can Then
            w &= If(w = "", "", vbNewLine) & "警告が " & wc & "件発生しています。"
        End If
        Return w
    End Function
    ''' <summary>
    ''' Under Option Compare Text the title match ignores case. An empty string means no row has
    ''' that title.
    ''' </summary>
    Private Function JVal(ky As String) As String
        For Each ix As LJitm In _Jobs
            If ky = ix.Jtitle Then Return ix.Jstat
        Next
        Return ""
    End Function
    Friend Function GetValue(ky As String) As String
        Return JVal(ky)
    End Function
    ''' <summary>
    ''' Overwrites the first row with this title, or appends a new row if none exists.
    ''' </summary>
    Friend Sub UDValue(ky As String, value As String)
        For i As Integer = 0 To _Jobs.Count - 1
            If _Jobs(i).Jtitle = ky Then
                _Jobs(i).Jstat = value
                Exit Sub
            End If
        Next
        _Jobs.Add(New LJitm(ky, value))
    End Sub
End Class

''' <summary>
''' XmlInclude lets the serializer write and read LFitm rows held in a List(Of LJitm).
''' </summary>
<System.Xml.Serialization.XmlInclude(GetType(LFitm))>
Public Class LJitm
    <System.Xml.Serialization.XmlElement("Job名")> Public Property Jtitle As String
    <System.Xml.Serialization.XmlElement("結果")> Public Property Jstat As String
    Sub New()
    End Sub
    Sub New(jt As String, st As String)
        Jtitle = jt
        Jstat = st
    End Sub
    ''' <summary>
    ''' Overridden in LFitm to add the source and destination paths on their own lines.
    ''' </summary>
    Friend Overridable Function STAT() As String
        Return Jstat
    End Function
End Class
Public Class LFitm
    Inherits LJitm
    <System.Xml.Serialization.XmlElement("元")> Public Property Tar As String
    <System.Xml.Serialization.XmlElement("先")> Public Property Bup As String
    Sub New()
    End Sub
    Sub New(jt As String, st As String, t As String, b As String)
        MyBase.New(jt, st)
        Tar = t
        Bup = b
    End Sub
    Friend Overrides Function STAT() As String
        Return Jstat & vbNewLine & "[元：" & Tar & "]" & vbNewLine & "[先：" & Bup & "]"
    End Function
    Public Overrides Function ToString() As String
        Return STAT()
    End Function
End Class
