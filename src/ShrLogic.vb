Option Compare Text
Option Explicit On

Option Infer Off
Imports Microsoft.Win32
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Decides at construction whether the program runs licensed or in a 40-day trial. Mkmyky first
''' derives the numeric key Myky. SerCHK then looks for a license file whose decrypted text agrees
''' with its file name and, if one is found, records the serial and date in the registry. Otherwise
''' chkReg reads trial markers from the registry and counts CDwn down; if none exist, ShRegSet
''' writes fresh markers. The read-only properties expose the result: licensed flag, days left,
''' serial and license date.
''' </summary>
Friend Class ShrLogic
#Region "Varient"
    Private Myky As Long
    Private Usr As Boolean
    Private CDwn As Integer = 40
    Private CRDate As Date
    Private SerNo As Integer
#End Region
#Region "Shareing"
    Public ReadOnly Property User() As Boolean
        Get
            Return Usr
        End Get
    End Property
    Public ReadOnly Property CDay() As Integer
        Get
            Return CDwn
        End Get
    End Property
    Public ReadOnly Property SerDate() As Date
        Get
            Return CRDate
        End Get
    End Property
    Public ReadOnly Property Serial() As Integer
        Get
            Return SerNo
        End Get
    End Property
#End Region
    Public Sub New()
        Mkmyky()
        If SerCHK() Then Usr = True : Return
        If chkReg() Then Return
        ShRegSet()
    End Sub

#Region "Make myky"
    Private Sub Mkmyky()
        Myky = CInt(Replace(Application.ProductVersion, ".", Nothing))
        Dim b As Byte
        For Each b In Encoding.UTF8.GetBytes(Application.ProductName)
            Myky += b
        Next
        Dim s As Integer, t As String : t = "" : s = 0
        Dim a As [Assembly] = [Assembly].GetExecutingAssembly()
        Dim g As New Guid(CType([Attribute].GetCustomAttribute(a, GetType(GuidAttribute)), GuidAttribute).Value)
        For Each b In g.ToByteArray
            ' GUID bytes are joined as decimal text in runs of five. The byte that triggers the
            ' flush is added to the key as part of the run, not appended itself. For example,
            ' bytes 12, 3, 255, 0, 7 give "12325507", which is added as 12325507.
            If s = 5 Then Myky += CLng(t) : t = "" : s = 0 Else t &= b : s += 1

        Next
        ' With 16 bytes, bytes 5 and 11 trigger flushes, so the last four bytes remain here and
        ' are added.
        If t <> "" Then Myky += CLng(t)
    End Sub
#End Region
#Region "License key file"
    ''' <summary>
    ''' The first matching .ky file in LPas wins; a missing folder means no license.
    ''' </summary>
    Private Function SerCHK() As Boolean
        If Directory.Exists(LPas) Then
            Dim fn As String
            For Each fn In Directory.GetFiles(LPas, "*.ky")
                If serMach(fn) Then Return True
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' The decrypted text must split into exactly three parts: product name, numeric serial and
    ''' date. The file name, after nmo and Rep with "s", must be numeric. Its first digit must be
    ''' DayOfWeek + 1, followed by two digits each for hour, minute and second. For example,
    ''' Wednesday 14:05:09 requires "4140509". Any other case falls through to False.
    ''' </summary>
    Friend Function serMach(ByVal f As String) As Boolean
        Dim ptr() As String = Split(BinLD(f), ":::")
        If ptr IsNot Nothing AndAlso ptr.Length = 3 Then
            If Not IsNumeric(ptr(1)) Then Return False
            If Not IsDate(ptr(2)) Then Return False
            f = Rep(nmo(f), "s", Nothing)
            If Not IsNumeric(f) Then Return False
            Dim d As Date = CType(ptr(2), Date)
            If CInt(f.Substring(0, 1)) - d.DayOfWeek <> 1 Then Return False
            If CInt(f.Substring(1, 2)) - d.Hour <> 0 Then Return False
            If CInt(f.Substring(3, 2)) - d.Minute <> 0 Then Return False
            If CInt(f.Substring(5, 2)) - d.Second <> 0 Then Return False
            ' Under Option Compare Text this product-name check ignores case.
            If Application.ProductName = ptr(0) Then
                SerNo = CInt(ptr(1))
                CRDate = CType(ptr(2), Date)
                SerRegSet()
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Reads the whole file and decrypts it. Errors are logged and give an empty result, which
    ''' serMach rejects because it does not split into three parts.
    ''' </summary>
    Public Shared Function BinLD(ByVal cfl As String) As String
        Try
            Using bjs As New BinaryReader(File.Open(cfl, FileMode.Open))
                Return LSKey.DecryptB(bjs.ReadBytes(CInt(bjs.BaseStream.Length)))
            End Using
        Catch ex As Exception
            ELgADD(New LogItm(ex, "ライセンスファイル読み込み", "ライセンスファイルの読み込みに失敗しました。", cfl, "BinLD"))
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Decrypts license files with DES, using a key and IV that are both derived from the same
    ''' constant bytes.
    ''' </summary>
    Private Class LSKey
        Private Sub New() : End Sub
        Private Const key As String = "YOUR_LICENSE_FILE_KEY", Head As String = "EvlaRen"
        Friend Shared Function DecryptB(ByVal bytesIn As Byte()) As String
            ''暗号化アルゴリズムDESオブジェクトを生成
            ' かぎと同じビット数のIVを作成する 
            '元となるバイト配列
            '入力ストリームを作成
            '暗号化されたデータを復号化するためのICryptoTransformを取得
            '暗号化されたデータを復号化する
            '復号化されたデータを文字列に変換する
            '閉じる
            Dim des As New DESCryptoServiceProvider
            Dim bs As Byte() = Encoding.UTF8.GetBytes(key)
            des.Key = ResizeBytesArray(bs, des.Key.Length)
            des.IV = ResizeBytesArray(bs, des.IV.Length)
            Try
                Dim msOut As New MemoryStream(bytesIn)
                Dim encryptor As ICryptoTransform = des.CreateDecryptor()
                Dim csOut As New CryptoStream(msOut, encryptor, CryptoStreamMode.Read)
                Dim text As String
                Dim reader As StreamReader = New StreamReader(csOut, Encoding.UTF8)
                text = reader.ReadToEnd()
                reader.Close()
                csOut.Close()
                msOut.Close()
                ' Only text starting with Head is accepted, with the prefix removed. Any other
                ' text is replaced by a message containing no ":::", so serMach rejects it.
                If Head = Left(text, Len(Head)) Then
                    text = Mid(text, Len(Head) + 1)
                Else
                    text = "このファイルは暗号化されていない為読み込みに失敗しました。"
                End If
                Return text
            Catch ex As Exception
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Shorter input is zero-padded. Longer input is folded in cyclically by XOR; for example,
        ''' 10 bytes into 8 makes byte 0 b0 Xor b8, byte 1 b1 Xor b9, and leaves the rest unchanged.
        ''' </summary>
        Private Shared Function ResizeBytesArray(ByVal bytes As Byte(), ByVal newSize As Integer) As Byte()
            Dim newBytes(newSize - 1) As Byte
            Dim i As Integer, j As Integer, ni As Integer
            If bytes.Length <= newSize Then
                '拡張する場合は、後ろに0を追加
                For i = 0 To bytes.Length - 1
                    newBytes(i) = bytes(i)
                Next
            Else
                '縮小する場合は、排他的論理和をとる
                ni = 0
                For j = 0 To bytes.Length - 1
                    newBytes(ni) = newBytes(ni) Xor bytes(j)
                    ni = ni + 1
                    If ni >= newBytes.Length Then ni = 0
                Next
            End If
            Return newBytes
        End Function
    End Class
#End Region

#Region "Register check"
    ''' <summary>
    ''' Each value is written only while it is still 0, so the first license recorded is kept.
    ''' </summary>
    Private Sub SerRegSet()
        Dim rsh As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\EvlaRen\BackTrunk")
        With rsh
            If CInt(.GetValue("t1Set", 0)) = 0 Then .SetValue("t1Set", SerNo, RegistryValueKind.DWord)
            If CLng(.GetValue("t2Set", 0)) = 0 Then .SetValue("t2Set", CRDate.ToBinary, RegistryValueKind.QWord)
            .Close()
        End With
    End Sub
    ''' <summary>
    ''' A Local-kind date stored through ToBinary is a negative Long, so a negative value means a
    ''' marker exists and the default 0 means none. The marker named by Myky under Software is
    ''' checked first. For example, with a marker date one day after the first run and a check ten
    ''' days after it, DateDiff gives 9, so CDwn becomes 31.
    ''' </summary>
    Private Function chkReg() As Boolean
        Dim cdt As Date, cky As Long
        Dim dt As Date = Now
        Dim rsh As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\")
        Dim ushv As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\EvlaRen\")
        If rsh IsNot Nothing Then
            cky = CLng(rsh.GetValue(Myky.ToString(Globalization.CultureInfo.CurrentCulture), 0))
            If 0 > cky Then
                cdt = Date.FromBinary(cky)
                CDwn -= CInt(DateDiff(DateInterval.Day, cdt, dt))
                If CDwn < 0 Then CDwn = 0
                rsh.Close()
                If ushv IsNot Nothing Then ushv.Close()
                Return True
            ElseIf ushv IsNot Nothing Then
                If CLng(ushv.GetValue("mtls", 0)) < 0 Then
                    VerRegSet()
                    rsh.Close() : ushv.Close()
                    Return True
                End If
            End If
            rsh.Close()
        End If
        ' This countdown from mtls decides the result only when the Software key could not be
        ' opened.
        If ushv IsNot Nothing Then
            cky = CLng(ushv.GetValue("mtls", 0))
            If 0 > cky Then
                cdt = Date.FromBinary(cky)
                CDwn -= CInt(DateDiff(DateInterval.Day, cdt, dt))
                If CDwn < 0 Then CDwn = 0
                ushv.Close() : Return True
            Else
                ushv.Close()
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Stores midnight of the next day in both places, so the first run's own day is not counted
    ''' against the trial.
    ''' </summary>
    Private Sub ShRegSet()
        Dim dt As Date = DateAdd(DateInterval.Day, 1, Now)
        Dim ct As Long = dt.Date.ToBinary
        Dim ushv As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\EvlaRen\")
        ushv.SetValue("mtls", ct, RegistryValueKind.QWord)
        ushv.Close()
        Dim rsh As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\", True)
        rsh.SetValue(Myky.ToString(Globalization.CultureInfo.CurrentCulture), ct, RegistryValueKind.QWord)
        rsh.Close()
    End Sub
    ''' <summary>
    ''' Restores only the marker under Software, again dated midnight of the next day.
    ''' </summary>
    Private Sub VerRegSet()
        Dim dt As Date = DateAdd(DateInterval.Day, 1, Now)
        Dim ct As Long = dt.Date.ToBinary
        Dim rsh As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\", True)
        rsh.SetValue(Myky.ToString(Globalization.CultureInfo.CurrentCulture), ct, RegistryValueKind.QWord)
        rsh.Close()
    End Sub
#End Region

End Class
