' Keeps one 16x16, 32-bit ImageList of file-system icons and hands out string keys into it, and
' also builds the animated icon frame lists used for the notification area. The indexer maps a
' path to a key: drives, plain folders and ordinary files by extension share one key, while custom
' folders, .lnk and .exe files get a key suffixed with the current image count. The icon is loaded
' through LSIO.GetIcn only when that key is not yet in the list, and callers read icons through
' Lst with those keys. The shared GetNtfyIcns overloads and GetSucIcns build fresh Icon lists from
' embedded resources or from a custom file under BaseM.LPas, and Dispose releases the ImageList.
Option Compare Text
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO

''' <summary>
''' アイコン管理クラス
''' </summary>
Friend Class IcnLst
    Implements IDisposable

#Region "Declarations"
    ''' <summary>
    ''' Owned by this instance and disposed in Dispose; keys produced by IcnKeyGet are looked up in
    ''' it and added to it.
    ''' </summary>
    Private Imglst As ImageList
#End Region

    ''' <summary>
    ''' Exposes the list so a control can use it as its image source and select entries by the keys
    ''' the indexer returns; disposing this object disposes that list too.
    ''' </summary>
    Public ReadOnly Property Lst As ImageList
        Get
            Return Imglst
        End Get
    End Property

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Friend Sub New()
        MyBase.New()
        ' The transparent color and 32-bit depth keep alpha-blended icons, and each image is
        ' scaled to 16x16 when it is inserted.
        Imglst = New ImageList With {.ImageSize = New Size(16, 16),
                                     .ColorDepth = ColorDepth.Depth32Bit,
                                     .TransparentColor = Color.Transparent}
        ' Registering the Noic key up front means a missing path resolves to this image without
        ' any load attempt, because IcnKeyGet skips LSIO.GetIcn when the key already exists.
        Imglst.Images.Add("Noic", My.Resources.Noicn)
        ' The returned key is discarded; the call only preloads the icon for BaseM.LPas into the
        ' list.
        IcnKeyGet(BaseM.LPas)
    End Sub

    ''' <summary>
    ''' Default member, so an instance can be indexed directly with a path; each read may add an
    ''' image to the list as a side effect.
    ''' </summary>
    Default Public ReadOnly Property KeyGet(fl As String) As String
        Get
            Return IcnKeyGet(fl)
        End Get
    End Property
    ''' <summary>
    ''' Gives the same result as the default indexer, for callers that use the named form.
    ''' </summary>
    Public ReadOnly Property Item(fl As String) As String
        Get
            Return KeyGet(fl)
        End Get
    End Property

    ''' <summary>
    ''' KEY取得
    ''' </summary>
    ''' <param name="fl">パス再帰は自動では行わない</param>
    ''' <returns>キーを返す</returns>
    Private Function IcnKeyGet(fl As String) As String
        ' Directories are tested before files, and a path that is neither falls through to the
        ' Noic key.
        If LSIO.Dexst(fl) Then
            ' Option Compare Text makes this comparison case-insensitive; when the path equals
            ' BaseM.rt of itself plus a backslash it takes the drive key, which all such paths
            ' share.
            If BaseM.rt(fl) & "\" = fl Then
                'ドライブのみ
                IcnKeyGet = "drive"
            Else
                'フォルダーのみ
                IcnKeyGet = "fol"
                ' Only folders that contain a desktop.ini are examined further; every other folder
                ' keeps the shared fol key.
                If LSIO.Fexst(BaseM.Cmb(fl, "desktop.ini")) Then
                    'カスタムフォルダー
                    Try
                        ' A case-insensitive search for IconResource= marks a folder with its own
                        ' icon, so it gets a key suffixed with the current image count, for
                        ' example fol7 when seven images are held. Any read error is swallowed and
                        ' the key stays fol.
                        If File.ReadAllText(BaseM.Cmb(fl, "desktop.ini")).IndexOf("IconResource=", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                            'アイコンリソースが含まれるからカスタムフォルダー
                            IcnKeyGet &= Imglst.Images.Count
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        Else
            ' Files are keyed by BaseM.ext of the path, so all files that give the same value
            ' share one cached icon.
            If LSIO.Fexst(fl) Then
                IcnKeyGet = BaseM.ext(fl)
                ' .lnk and .exe files carry their own icons, so the image count is appended: with
                ' 4 images held, an .exe key becomes .exe4. Under Option Compare Text this test
                ' also ignores case.
                If IcnKeyGet = ".lnk" Or IcnKeyGet = ".exe" Then
                    IcnKeyGet &= Imglst.Images.Count
                End If
            Else
                'ファイルなし
                IcnKeyGet = "Noic"
            End If
        End If

        ' Loading happens only for unseen keys, so repeat lookups of a shared key cost nothing. A
        ' count-suffixed key is reused only when the image count has not changed since it was
        ' issued.
        If Imglst.Images.IndexOfKey(IcnKeyGet) < 0 Then
            LSIO.GetIcn(fl, IcnKeyGet, Imglst)
        End If
    End Function

    ''' <summary>
    ''' Loads the frame list from the given file through LSIO.GetIcns.
    ''' </summary>
    Friend Shared Function GetNtfyIcns(fn As String) As List(Of Icon)
        Return LSIO.GetIcns(fn)
    End Function

    ''' <summary>
    ''' Reads the custom frames from the file path that Cps builds for the given flag.
    ''' </summary>
    Friend Shared Function GetNtfyIcns(a As Boolean) As List(Of Icon)
        Return LSIO.GetIcns(Cps(a))
    End Function

    ''' <summary>
    ''' Picks the frame source. IcnMv.Custum reads the custom file, IcnMv.Color uses the Color sets,
    ''' and any other value falls back to the Dance sets. The a flag selects the _A variant, and i7
    ''' selects the Di/Ci resources over the _old_ ones.
    ''' </summary>
    Friend Shared Function GetNtfyIcns(m As IcnMv, a As Boolean, i7 As Boolean) As List(Of Icon)
        'Win7以前共通
        If m = IcnMv.Custum Then Return GetNtfyIcns(a)
        If m = IcnMv.Color Then
            If a Then
                Return ntfy_Color_A(i7)
            Else
                Return ntfy_Color(i7)
            End If
        Else
            If a Then
                Return ntfy_Dance_A(i7)
            Else
                Return ntfy_Dance(i7)
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns a new list on every call: 18 frames, Di00 to Di17, when i7 is true, otherwise 17
    ''' frames, _old_b0 to _old_b16, so the frame count depends on i7.
    ''' </summary>
    Private Shared Function ntfy_Dance(i7 As Boolean) As List(Of Icon)
        Dim l As New List(Of Icon)
        If i7 Then
            '7
            l.Add(My.Resources.Di00)
            l.Add(My.Resources.Di01)
            l.Add(My.Resources.Di02)
            l.Add(My.Resources.Di03)
            l.Add(My.Resources.Di04)
            l.Add(My.Resources.Di05)
            l.Add(My.Resources.Di06)
            l.Add(My.Resources.Di07)
            l.Add(My.Resources.Di08)
            l.Add(My.Resources.Di09)
            l.Add(My.Resources.Di10)
            l.Add(My.Resources.Di11)
            l.Add(My.Resources.Di12)
            l.Add(My.Resources.Di13)
            l.Add(My.Resources.Di14)
            l.Add(My.Resources.Di15)
            l.Add(My.Resources.Di16)
            l.Add(My.Resources.Di17)
        Else
            '新式以外
            l.Add(My.Resources._old_b0)
            l.Add(My.Resources._old_b1)
            l.Add(My.Resources._old_b2)
            l.Add(My.Resources._old_b3)
            l.Add(My.Resources._old_b4)
            l.Add(My.Resources._old_b5)
            l.Add(My.Resources._old_b6)
            l.Add(My.Resources._old_b7)
            l.Add(My.Resources._old_b8)
            l.Add(My.Resources._old_b9)
            l.Add(My.Resources._old_b10)
            l.Add(My.Resources._old_b11)
            l.Add(My.Resources._old_b12)
            l.Add(My.Resources._old_b13)
            l.Add(My.Resources._old_b14)
            l.Add(My.Resources._old_b15)
            l.Add(My.Resources._old_b16)
        End If
        Return l
    End Function

    ''' <summary>
    ''' Same layout as ntfy_Dance using the Di_A resources; in the _old_ branch only the first frame
    ''' differs, with _old_aply in place of _old_b0.
    ''' </summary>
    Private Shared Function ntfy_Dance_A(i7 As Boolean) As List(Of Icon)
        Dim l As New List(Of Icon)
        If i7 Then
            '7
            l.Add(My.Resources.Di_A00)
            l.Add(My.Resources.Di_A01)
            l.Add(My.Resources.Di_A02)
            l.Add(My.Resources.Di_A03)
            l.Add(My.Resources.Di_A04)
            l.Add(My.Resources.Di_A05)
            l.Add(My.Resources.Di_A06)
            l.Add(My.Resources.Di_A07)
            l.Add(My.Resources.Di_A08)
            l.Add(My.Resources.Di_A09)
            l.Add(My.Resources.Di_A10)
            l.Add(My.Resources.Di_A11)
            l.Add(My.Resources.Di_A12)
            l.Add(My.Resources.Di_A13)
            l.Add(My.Resources.Di_A14)
            l.Add(My.Resources.Di_A15)
            l.Add(My.Resources.Di_A16)
            l.Add(My.Resources.Di_A17)
        Else
            '新式以外
            l.Add(My.Resources._old_aply)
            l.Add(My.Resources._old_b1)
            l.Add(My.Resources._old_b2)
            l.Add(My.Resources._old_b3)
            l.Add(My.Resources._old_b4)
            l.Add(My.Resources._old_b5)
            l.Add(My.Resources._old_b6)
            l.Add(My.Resources._old_b7)
            l.Add(My.Resources._old_b8)
            l.Add(My.Resources._old_b9)
            l.Add(My.Resources._old_b10)
            l.Add(My.Resources._old_b11)
            l.Add(My.Resources._old_b12)
            l.Add(My.Resources._old_b13)
            l.Add(My.Resources._old_b14)
            l.Add(My.Resources._old_b15)
            l.Add(My.Resources._old_b16)
        End If
        Return l
    End Function

    ''' <summary>
    ''' Builds the Color frames the same way: 18 Ci frames when i7 is true, 17 _old_t frames
    ''' otherwise.
    ''' </summary>
    Private Shared Function ntfy_Color(i7 As Boolean) As List(Of Icon)
        Dim l As New List(Of Icon)
        If i7 Then
            '7
            l.Add(My.Resources.Ci00)
            l.Add(My.Resources.Ci01)
            l.Add(My.Resources.Ci02)
            l.Add(My.Resources.Ci03)
            l.Add(My.Resources.Ci04)
            l.Add(My.Resources.Ci05)
            l.Add(My.Resources.Ci06)
            l.Add(My.Resources.Ci07)
            l.Add(My.Resources.Ci08)
            l.Add(My.Resources.Ci09)
            l.Add(My.Resources.Ci10)
            l.Add(My.Resources.Ci11)
            l.Add(My.Resources.Ci12)
            l.Add(My.Resources.Ci13)
            l.Add(My.Resources.Ci14)
            l.Add(My.Resources.Ci15)
            l.Add(My.Resources.Ci16)
            l.Add(My.Resources.Ci17)
        Else
            '新式以外
            l.Add(My.Resources._old_t0)
            l.Add(My.Resources._old_t1)
            l.Add(My.Resources._old_t2)
            l.Add(My.Resources._old_t3)
            l.Add(My.Resources._old_t4)
            l.Add(My.Resources._old_t5)
            l.Add(My.Resources._old_t6)
            l.Add(My.Resources._old_t7)
            l.Add(My.Resources._old_t8)
            l.Add(My.Resources._old_t9)
            l.Add(My.Resources._old_t10)
            l.Add(My.Resources._old_t11)
            l.Add(My.Resources._old_t12)
            l.Add(My.Resources._old_t13)
            l.Add(My.Resources._old_t14)
            l.Add(My.Resources._old_t15)
            l.Add(My.Resources._old_t16)
        End If
        Return l
    End Function

    ''' <summary>
    ''' Color counterpart of ntfy_Dance_A: Ci_A frames when i7 is true, otherwise 17 _old_t frames
    ''' with _old_aply first.
    ''' </summary>
    Private Shared Function ntfy_Color_A(i7 As Boolean) As List(Of Icon)
        Dim l As New List(Of Icon)
        If i7 Then
            '7
            l.Add(My.Resources.Ci_A00)
            l.Add(My.Resources.Ci_A01)
            l.Add(My.Resources.Ci_A02)
            l.Add(My.Resources.Ci_A03)
            l.Add(My.Resources.Ci_A04)
            l.Add(My.Resources.Ci_A05)
            l.Add(My.Resources.Ci_A06)
            l.Add(My.Resources.Ci_A07)
            l.Add(My.Resources.Ci_A08)
            l.Add(My.Resources.Ci_A09)
            l.Add(My.Resources.Ci_A10)
            l.Add(My.Resources.Ci_A11)
            l.Add(My.Resources.Ci_A12)
            l.Add(My.Resources.Ci_A13)
            l.Add(My.Resources.Ci_A14)
            l.Add(My.Resources.Ci_A15)
            l.Add(My.Resources.Ci_A16)
            l.Add(My.Resources.Ci_A17)
        Else
            '新式以外
            l.Add(My.Resources._old_aply)
            l.Add(My.Resources._old_t1)
            l.Add(My.Resources._old_t2)
            l.Add(My.Resources._old_t3)
            l.Add(My.Resources._old_t4)
            l.Add(My.Resources._old_t5)
            l.Add(My.Resources._old_t6)
            l.Add(My.Resources._old_t7)
            l.Add(My.Resources._old_t8)
            l.Add(My.Resources._old_t9)
            l.Add(My.Resources._old_t10)
            l.Add(My.Resources._old_t11)
            l.Add(My.Resources._old_t12)
            l.Add(My.Resources._old_t13)
            l.Add(My.Resources._old_t14)
            l.Add(My.Resources._old_t15)
            l.Add(My.Resources._old_t16)
        End If
        Return l
    End Function

    ''' <summary>
    ''' Builds the custom frame file path under BaseM.LPas, named NtfyCust_A when a is true and
    ''' NtfyCust otherwise, so GetNtfyIcns reads from the same location for each flag.
    ''' </summary>
    Friend Shared Function Cps(a As Boolean) As String
        '共通
        Dim lg As String
        If a Then
            lg = "NtfyCust_A"
        Else
            lg = "NtfyCust"
        End If
        Return BaseM.Cmb(BaseM.LPas, lg)
    End Function

    ''' <summary>
    ''' Builds a new list of 16 frames in either branch, as00 to as15 or _old_s00 to _old_s15,
    ''' selected by i7.
    ''' </summary>
    Friend Shared Function GetSucIcns(i7 As Boolean) As List(Of Icon)
        'Win7以前共通
        Dim l As New List(Of Icon)
        If i7 Then
            '7
            l.Add(My.Resources.as00)
            l.Add(My.Resources.as01)
            l.Add(My.Resources.as02)
            l.Add(My.Resources.as03)
            l.Add(My.Resources.as04)
            l.Add(My.Resources.as05)
            l.Add(My.Resources.as06)
            l.Add(My.Resources.as07)
            l.Add(My.Resources.as08)
            l.Add(My.Resources.as09)
            l.Add(My.Resources.as10)
            l.Add(My.Resources.as11)
            l.Add(My.Resources.as12)
            l.Add(My.Resources.as13)
            l.Add(My.Resources.as14)
            l.Add(My.Resources.as15)
        Else
            '新式以外
            l.Add(My.Resources._old_s00)
            l.Add(My.Resources._old_s01)
            l.Add(My.Resources._old_s02)
            l.Add(My.Resources._old_s03)
            l.Add(My.Resources._old_s04)
            l.Add(My.Resources._old_s05)
            l.Add(My.Resources._old_s06)
            l.Add(My.Resources._old_s07)
            l.Add(My.Resources._old_s08)
            l.Add(My.Resources._old_s09)
            l.Add(My.Resources._old_s10)
            l.Add(My.Resources._old_s11)
            l.Add(My.Resources._old_s12)
            l.Add(My.Resources._old_s13)
            l.Add(My.Resources._old_s14)
            l.Add(My.Resources._old_s15)
        End If
        Return l
    End Function

#Region "IDisposable Support"
    ''' <summary>
    ''' Set after the first Dispose call so later calls do not release the list again.
    ''' </summary>
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The ImageList is released only on an explicit Dispose; with disposing False nothing is
        ' freed here.
        If Not Me.disposedValue Then
            If disposing Then
                Imglst.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        ' Tells the runtime not to run a finalizer for this object once its resources have been
        ' released.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
