Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' BackTrunk専用パス保持クラス
''' </summary>
Public Class BTPath
	''' <summary>
	''' パス
	''' </summary>
	<XmlElement("パス")> _
	Public Property Pas() As String
		Get
			Return Me._Pas
		End Get
		Set(ByVal value As String)
			Me._Pas = value
		End Set
	End Property
	''' <summary>
	''' 属性
	''' </summary>
	<XmlElement("属性")> _
	Public Property At() As Integer
		Get
			Return Me._At
		End Get
		Set(ByVal value As Integer)
			Me._At = value
		End Set
	End Property
	''' <summary>
	''' パスのルート
	''' </summary>
	<XmlElement("ルート")> _
	Public Property Root() As String
		Get
			Return Me._Root
		End Get
		Set(ByVal value As String)
			Me._Root = value
		End Set
	End Property
	''' <summary>
	''' サーバータイプ
	''' </summary>
	<XmlElement("サーバータイプ")> _
	Public Property Svr() As SvrType
		Get
			Return Me._Svr
		End Get
		Set(ByVal value As SvrType)
			Me._Svr = value
		End Set
	End Property
	''' <summary>
	''' ファイルシステム
	''' </summary>
	<XmlElement("ファイルシステム")> _
	Public Property Fsys() As FsysType
		Get
			Return Me._Fsys
		End Get
		Set(ByVal value As FsysType)
			Me._Fsys = value
		End Set
	End Property
	''' <summary>
	''' 日付丸め方法
	''' </summary>
	<XmlElement("日付丸め方法")> _
	Public Property Fdat() As FdateType
		Get
			Return Me._Fdat
		End Get
		Set(ByVal value As FdateType)
			Me._Fdat = value
		End Set
	End Property
	''' <summary>
	''' 日付丸め精度
	''' </summary>
	<XmlElement("日付丸め精度")> _
	Public Property Fuip() As Long
		Get
			Return Me._Fuip
		End Get
		Set(ByVal value As Long)
			Me._Fuip = value
		End Set
	End Property
	''' <summary>
	''' ドライブタイプ
	''' </summary>
	<XmlElement("ドライブタイプ")> _
	Public Property DType() As DriveType
		Get
			Return Me._DType
		End Get
		Set(ByVal value As DriveType)
			Me._DType = value
		End Set
	End Property
	''' <summary>
	''' ドライブID
	''' </summary>
	<XmlElement("ドライブID")> _
	Public Property DSrial() As UInt32
		Get
			Return Me._DSrial
		End Get
		Set(ByVal value As UInt32)
			Me._DSrial = value
		End Set
	End Property
	''' <summary>
	''' BF認証
	''' </summary>
	<XmlElement("BF認証")> _
	Public Property BFAuth() As Boolean
		Get
			Return Me._BFAuth
		End Get
		Set(ByVal value As Boolean)
			Me._BFAuth = value
		End Set
	End Property
	''' <summary>
	''' 空容量
	''' </summary>
	<XmlElement("空容量")> _
	Public Property Free() As Long
		Get
			Return Me._Free
		End Get
		Set(ByVal value As Long)
			Me._Free = value
		End Set
	End Property
	''' <summary>
	''' 警告パーセント
	''' </summary>
	<XmlElement("警告パーセント")> _
	Public Property Emp() As Integer
		Get
			Return Me._Emp
		End Get
		Set(ByVal value As Integer)
			Me._Emp = value
		End Set
	End Property
	''' <summary>
	''' 相手のOSが認識してはいけない理由で除外されるフォルダ
	''' </summary>
	<XmlElement("OS対象外")> _
	Public Property Oxlst() As List(Of String)
		Get
			Return Me._Oxlst
		End Get
		Set(ByVal value As List(Of String))
			Me._Oxlst = value
		End Set
	End Property
	''' <summary>
	''' パス
	''' </summary>
	Private _Pas As String
	''' <summary>
	''' 属性
	''' </summary>
	Private _At As Integer
	''' <summary>
	''' パスのルート
	''' </summary>
	Private _Root As String
	''' <summary>
	''' サーバータイプ
	''' </summary>
	Private _Svr As SvrType
	''' <summary>
	''' ファイルシステム
	''' </summary>
	Private _Fsys As FsysType
	''' <summary>
	''' 日付丸め方法
	''' </summary>
	Private _Fdat As FdateType
	''' <summary>
	''' 日付丸め精度
	''' </summary>
	Private _Fuip As Long
	''' <summary>
	''' ドライブタイプ
	''' </summary>
	Private _DType As DriveType
	''' <summary>
	''' ドライブID
	''' </summary>
	Private _DSrial As UInt32
	''' <summary>
	''' BF認証
	''' </summary>
	Private _BFAuth As Boolean
	''' <summary>
	''' 空容量
	''' </summary>
	Private _Free As Long
	''' <summary>
	''' 警告パーセント
	''' </summary>
	Private _Emp As Integer
	''' <summary>
	''' 相手のOSが認識してはいけない理由で除外されるフォルダ
	''' </summary>
	Private _Oxlst As List(Of String)
	''' <summary>
	''' 隠しコンストラクタ
	''' </summary>
	Public Sub New()
		' Used by XmlSerializer, which fills in only the elements present in the file. Oxlst
		' starts as an empty list so that entries read from XML and the root exclusions added
		' later have a list to go into.
		Me.Svr = SvrType.unknown
		Me.Fsys = FsysType.unknown
		Me.DType = DriveType.Unknown
		Me.Emp = 5
		Me.Oxlst = New List(Of String)()
	End Sub
	''' <summary>
	''' パス指定コンストラクタ
	''' </summary>
	''' <param name="ps">パス</param>
	Friend Sub New(ByVal ps As String)
		Me.Svr = SvrType.unknown
		Me.Fsys = FsysType.unknown
		Me.DType = DriveType.Unknown
		Me.Emp = 5
		Me.Oxlst = New List(Of String)()
		' Oxlst must already exist at this point, because PChng runs Ksn, which adds root
		' exclusions to it without a null check.
		Me.PChng(ps)
	End Sub
	''' <summary>
	''' ステータスをチェックする
	''' </summary>
	''' <returns>0 OK。1その他の理由で不能。2ドライブIDが異なる。3ドライブタイプが異なる。4ファイルシステムが異なる(Windowsのみ)</returns>
	Friend Function ACTV() As Integer
		' A negative attribute value is treated as an unusable path. This is checked before any
		' drive query.
		If CInt(LSIO.GetAt(Me.Pas)) < 0 Then
			Return 1
		End If
		Dim ds As UInt32
		Dim dt As DriveType
		Dim drvFsys As FsysType
		If NativeMethods.GetDrvInfo(Me.Root, ds, dt, drvFsys) Then
			' The drive ID is compared only when a file system was recorded. A path saved with
			' Fsys unknown therefore passes on any drive whose type matches.
			If Me._Fsys <> FsysType.unknown AndAlso Me._DSrial <> ds Then
				Return 2
			End If
			If Me._DType <> dt Then
				Return 3
			End If
			' File systems are compared only for Windows servers. Match ends with the same rule.
			If Me._Svr = SvrType.Windows AndAlso Me._Fsys <> drvFsys Then
				Return 4
			End If
			Return 0
		Else
			Return 1
		End If
	End Function
	' end Actv
	''' <summary>
	''' パスの意味が一致するか調べる
	''' </summary>
	''' <param name="ps">調べる相手パス</param>
	''' <returns>一致ならTRUE</returns>
	Friend Function Match(ByVal ps As String) As Boolean
		If Not BaseM.Match(ps, Me.Pas) Then
			Return False
		End If
		Dim ds As UInt32
		Dim dt As DriveType
		Dim drvFsys As FsysType
		' If the drive data cannot be read, the text match alone decides, and the path counts as
		' equal.
		If Not NativeMethods.GetDrvInfo(Me.Root, ds, dt, drvFsys) Then
			Return True
		End If
		If Me._Fsys <> FsysType.unknown AndAlso ds <> Me._DSrial Then
			Return False
		End If
		If dt <> Me._DType Then
			Return False
		End If
		Return Me._Svr <> SvrType.Windows OrElse Me._Fsys = drvFsys
	End Function
	' end Match
	''' <summary>
	''' パスを新しいパスに切り替え
	''' </summary>
	''' <param name="ps">新パス</param>
	Friend Sub PChng(ByVal ps As String)
		Me._Pas = ps
		Me.Ksn()
	End Sub
	''' <summary>
	''' 空容量取得
	''' </summary>
	Friend Sub SetFree()
		Me._Free = LSIO.RFree(Me.Pas)
	End Sub
	''' <summary>
	''' 各種プロパティを補正
	''' </summary>
	Public Sub Ksn()
		Me._At = CInt(LSIO.GetAt(Me._Pas))
		' Bit 16 is FileAttributes.Directory. Directories get a trailing backslash so that root
		' and path comparisons always see one form. A negative attribute value skips this step.
		If Me._At >= 0 AndAlso ((Me._At And 16) = 16) AndAlso Not Me._Pas.EndsWith("\") Then
			Me._Pas = Me._Pas & "\"
		End If
		Me._Root = BaseM.rt(Me._Pas)
		' When the root is missing, only Fsys changes, to fail. Server type, drive data, rounding
		' and exclusions keep their previous values.
		If Not LSIO.Dexst(Me._Root) Then
			Me._Fsys = FsysType.fail
			Return
		End If
		Me._Svr = NativeMethods.GetSvrType(Me._Pas)
		' GetDrvInfo writes the drive ID, type and file system straight into the fields. Free
		' space is refreshed only when this call succeeds.
		If NativeMethods.GetDrvInfo(Me._Root, Me._DSrial, Me._DType, Me._Fsys) Then
			Select Case Me.DType
				Case Else
					Me.SetFree()
					Exit Select
			End Select
		End If
		' FDateTestは日付丸めないでも行なわれる可能性が有るため
		If Me.Svr <> SvrType.Windows Then
			' Other servers get their rounding from a test on the path itself, not from the file
			' system type.
			LSIO.FDateTest(Me._Pas, Me._Fsys, Me._Fdat, Me._Fuip)
		Else
			If Me.Fsys = FsysType.FAT Then
				' FAT keeps modification times in two-second steps, so times are rounded up.
				' 20000000 equals two seconds when counted in 100-nanosecond DateTime ticks.
				Me._Fdat = FdateType.UP
				Me._Fuip = 20000000L
			Else
				' Fuip is not reset here and keeps whatever value it already had.
				Me._Fdat = FdateType.FLAT
			End If
		End If
		' ルートの禁止フォルダ調整
		If BaseM.IsRoot(Me._Pas) Then
			' The Contains checks stop repeated Ksn calls and deserialized lists from gaining
			' duplicates. The check is case-sensitive, so an entry that differs only in case is
			' added again.
			If Not Me.Oxlst.Contains("pagefile.sys") Then
				Me.Oxlst.Add("pagefile.sys")
			End If
			If Not Me.Oxlst.Contains("hiberfil.sys") Then
				Me.Oxlst.Add("hiberfil.sys")
			End If
			If Not Me.Oxlst.Contains("System Volume Information") Then
				Me.Oxlst.Add("System Volume Information")
			End If
			' Major version 6 and above use $RECYCLE.BIN, earlier versions use RECYCLER. A list
			' reused on another Windows generation can hold both.
			If System.Environment.OSVersion.Version.Major < 6 Then
				' xp以前
				If Not Me.Oxlst.Contains("RECYCLER") Then
					Me.Oxlst.Add("RECYCLER")
				End If
			Else
				If Not Me.Oxlst.Contains("$RECYCLE.BIN") Then
					Me.Oxlst.Add("$RECYCLE.BIN")
				End If
			End If
		End If
	End Sub
	' end Ksn
	''' <summary>
	''' パス情報を表示用に文字列化
	''' </summary>
	Public ReadOnly Property Info() As String
		Get
			' Only the first character of Fuip is shown. For example, 20000000 gives "2", and a
			' negative value gives "-".
			Return "( " & Me.Svr.ToString() & " " & Me.DType.ToString() & " " & Me.Fsys.ToString() & " " & Me.Fdat.ToString() & "=" & Me.Fuip.ToString().Substring(0, 1) & " No." & Me.DSrial & " )"
		End Get
	End Property
End Class

''' <summary>
''' バックアップ先の１フォルダが持つ。これはパスの属性や受け入れの許可フラグがある
''' </summary>
Public Class BTFobj
	''' <summary>
	''' パス
	''' </summary>
	<XmlElement("パス")> _
	Public Property Pas() As String
		Get
			Return Me._Pas
		End Get
		Set(ByVal value As String)
			Me._Pas = value
		End Set
	End Property
	''' <summary>
	''' ディレクトリ
	''' </summary>
	<XmlElement("ディレクトリ")> _
	Public Property Dir() As Boolean
		Get
			Return Me._Dir
		End Get
		Set(ByVal value As Boolean)
			Me._Dir = value
		End Set
	End Property
	''' <summary>
	''' ショートパス
	''' </summary>
	<XmlElement("ショートパス")> _
	Public Property SPas() As String
		Get
			Return Me._SPas
		End Get
		Set(ByVal value As String)
			Me._SPas = value
		End Set
	End Property
	''' <summary>
	''' パス
	''' </summary>
	Private _Pas As String
	''' <summary>
	''' ディレクトリ　ファイルならＦＡＬＳＥ
	''' </summary>
	Private _Dir As Boolean
	''' <summary>
	''' ショートパス　優先度の整合を取るときに使われる
	''' </summary>
	Private _SPas As String
	''' <summary>
	''' ディレクトリかどうかを属性から判定
	''' </summary>
	''' <param name="ps">自身のパス</param>
	Public Sub New(ByVal ps As String)
		Me._Pas = ps
		Me._SPas = NativeMethods.GetShortpas(ps)
		' A negative attribute value gives False. Otherwise only the Directory bit of the attributes decides Dir.
		Dim at As Integer = CInt(LSIO.GetAt(ps))
		Me._Dir = at >= 0 AndAlso (CType(at, FileAttributes) And FileAttributes.Directory) = FileAttributes.Directory
	End Sub
	''' <summary>
	''' ディレクトリかどうか指定
	''' </summary>
	''' <param name="ps">自身のパス</param>
	''' <param name="dir">ディレクトリのときTRUE</param>
	Public Sub New(ByVal ps As String, ByVal dir As Boolean)
		Me._Pas = ps
		Me._SPas = NativeMethods.GetShortpas(ps)
		Me._Dir = dir
	End Sub
	''' <summary>
	''' 隠しコンストラクタ
	''' </summary>
	Public Sub New()
	End Sub
End Class
