Option Compare Text

Imports System.IO
Imports System.Text

''' <summary>
''' Windows API の宣言と、それを使うプログラム側の補助関数。BTFO, BTPre, LSIO が継承する。
''' API 関数そのものは stubs/ 側（同じ Partial クラス）にある。
''' </summary>
Partial Public Class NativeMethods

    ''' <summary>共有メンバーのみ。継承クラスからだけ生成できる。</summary>
    Protected Sub New()
    End Sub

#Region "定数"
    ''' <summary>
    ''' HRESULTs of the form &amp;H8007xxxx carry a Win32 error code in their low 16 bits:
    ''' &amp;H80070002 is error 2 and &amp;H800700CE is error 206.
    ''' </summary>
    Public Const COR_E_FILENOTFOUND As Integer = &H80070002
    Public Const COR_E_DIRECTORYNOTFOUND As Integer = &H80070003
    Public Const STG_E_PATHNOTFOUND As Integer = &H80030003
    Public Const COR_E_PATHTOOLONG As Integer = &H800700CE
    Public Const COR_E_ACCESSDENIED As Integer = &H80070005
    ''' <summary>ERROR_INVALID_NAME (123)：パス名が不正（長すぎる \\?\ 無しパスなど）</summary>
    Public Const COR_E_EPATHDENYED As Integer = &H8007007B
    ''' <summary>
    ''' &amp;H91 is Win32 error 145, the folder-not-empty result of RemoveDirectory.
    ''' </summary>
    Public Const DELD_E_NOT_EMPTY As Integer = &H80070091

    ''' <summary>MAX_PATH。これ以上のファイルパスは \\?\ 形式が要る</summary>
    Private Const MAX_FPATH As Integer = 260
    ''' <summary>フォルダ作成の上限（MAX_PATH - 8.3名の12文字）</summary>
    Private Const MAX_DPATH As Integer = 248
#End Region

#Region "構造体・列挙"
    ''' <summary>FindFirstFile / FindNextFile の結果</summary>
    Public Structure WIN32_FIND_DATA
        Public Attrib As FileAttributes
        ''' <summary>最終更新日時 (FILETIME)</summary>
        Public LWd As Long
        ''' <summary>
        ''' File size in bytes; folder entries filled by Fill leave it at 0.
        ''' </summary>
        Public Size As Long
        ''' <summary>ファイル名</summary>
        Public Fname As String
        ''' <summary>8.3形式の短い名前（無ければ空）</summary>
        Public Sname As String
        ''' <summary>
        ''' Only the Directory bit is tested, so Directory Or Hidden still counts as a folder.
        ''' </summary>
        ReadOnly Property Dir As Boolean
            Get
                Return (Attrib And FileAttributes.Directory) = FileAttributes.Directory
            End Get
        End Property
    End Structure

    ''' <summary>GetFileAttributesEx の結果</summary>
    Public Structure WIN32_FILE_ATTRIBUTE_DATA
        ''' <summary>
        ''' Raw attribute bits. CRLng and LWLng hold the creation and last-write times as FILETIME
        ''' values: 100 ns ticks since 1601 UTC.
        ''' </summary>
        Public Att As Integer
        Public CRLng As Long
        Public LWLng As Long
    End Structure

    ''' <summary>検索ハンドル。破棄で FindClose。</summary>
    Public NotInheritable Class SafeFindHandle
        Inherits Microsoft.Win32.SafeHandles.SafeHandleZeroOrMinusOneIsInvalid
        ''' <summary>
        ''' Leaves the handle at zero, which the base class treats as invalid. Failed searches
        ''' return such an object, and callers test IsInvalid.
        ''' </summary>
        Friend Sub New()
            MyBase.New(True)
        End Sub
        ''' <summary>
        ''' ownsHandle True makes ReleaseHandle run on Dispose or finalization.
        ''' </summary>
        Friend Sub New(ByVal h As IntPtr)
            MyBase.New(True)
            SetHandle(h)
        End Sub
        Protected Overrides Function ReleaseHandle() As Boolean
            Return FindClose(handle)
        End Function
    End Class

    ''' <summary>ファイル・フォルダのハンドル。破棄で CloseHandle。</summary>
    Public NotInheritable Class SafeDirHndle
        Inherits Microsoft.Win32.SafeHandles.SafeHandleZeroOrMinusOneIsInvalid
        Friend Sub New()
            MyBase.New(True)
        End Sub
        Friend Sub New(ByVal h As IntPtr)
            MyBase.New(True)
            SetHandle(h)
        End Sub
        Protected Overrides Function ReleaseHandle() As Boolean
            ' CloseHandle in this Partial class also stops a folder watcher held by the handle
            ' before freeing it.
            Return CloseHandle(handle)
        End Function
    End Class

    ''' <summary>FILE_NOTIFY_INFORMATION.Action（ALL はプログラム独自の全件確認）</summary>
    Public Enum FileAction As Integer
        ''' <summary>
        ''' Windows actions start at 1, so 0 never clashes with a real notification.
        ''' </summary>
        ALL = 0
        ADD = 1
        REMOVE = 2
        MODIFIED = 3
        RN_OLD_NAME = 4
        RN_NEW_NAME = 5
    End Enum

    ''' <summary>ReadDirectoryChangesW の監視対象 (FILE_NOTIFY_CHANGE_*)</summary>
    <Flags()> Public Enum wfltr As Integer
        ''' <summary>
        ''' These bits equal those of System.IO.NotifyFilters, so a plain cast converts one to the
        ''' other; BT combines all five into &amp;H1F.
        ''' </summary>
        FILE_NAME = &H1
        DIR_NAME = &H2
        ATTRIBUTES = &H4
        SIZE = &H8
        LAST_WRITE = &H10
        ''' <summary>バックアップに関わる変化：名前、属性、サイズ、更新日時</summary>
        BT = FILE_NAME Or DIR_NAME Or ATTRIBUTES Or SIZE Or LAST_WRITE
    End Enum

    Public Enum CopyProgressResult As Integer
        ''' <summary>
        ''' Any result other than PROGRESS_CONTINUE ends the copy in CopyFileEx.
        ''' </summary>
        PROGRESS_CONTINUE = 0
        PROGRESS_CANCEL = 1
    End Enum

    Public Enum CopyProgressCallbackReason As Integer
        CALLBACK_CHUNK_FINISHED = 0
        CALLBACK_STREAM_SWITCH = 1
    End Enum

    ''' <summary>
    ''' Sizes and counts are in bytes; the two file handles may be IntPtr.Zero, as CopyFileEx in
    ''' this class passes them.
    ''' </summary>
    Public Delegate Function CopyProgressRoutine(ByVal TotalFileSize As Long, ByVal TotalBytesTransferred As Long, ByVal StreamSize As Long, ByVal StreamBytesTransferred As Long, ByVal dwStreamNumber As UInt32, ByVal dwCallbackReason As CopyProgressCallbackReason, ByVal hSourceFile As IntPtr, ByVal hDestinationFile As IntPtr, ByVal lpData As IntPtr) As CopyProgressResult

    ''' <summary>CopyFileEx のフラグ</summary>
    <Flags()> Public Enum CpyFlgs As Integer
        NON = 0
        ''' <summary>
        ''' With this flag, a copy onto an existing file fails with error 80 instead of replacing
        ''' it.
        ''' </summary>
        COPY_FILE_FAIL_IF_EXISTS = &H1
    End Enum

    ''' <summary>SHFileOperation の操作</summary>
    Public Enum FO As UInteger
        ''' <summary>
        ''' Values of FO_COPY and FO_DELETE for wFunc.
        ''' </summary>
        COPY = 2
        DELETE = 3
    End Enum

    Public Structure SHFILEOPSTRUCT
        Public hwnd As IntPtr
        Public wFunc As FO
        ''' <summary>null区切り、末尾null二つのパス一覧</summary>
        Public pFrom As String
        Public pTo As String
        Public fFlags As UShort
        Public fAnyOperationsAborted As Boolean
        Public hNameMappings As IntPtr
        Public lpszProgressTitle As String
    End Structure

    Public Structure SHFILEINFO
        Public hIcon As IntPtr
    End Structure

    ''' <summary>SHGetFileInfo のフラグ</summary>
    <Flags()> Public Enum SHGFI As UInteger
        ''' <summary>SHGFI_ICON Or SHGFI_SMALLICON</summary>
        Normal = &H101
        ''' <summary>Normal Or SHGFI_USEFILEATTRIBUTES（拡張子だけで引く）</summary>
        Ext = &H111
    End Enum

    Public Enum AssocF As UInteger
        Verify = &H40
    End Enum

    Public Enum AssocStr As UInteger
        Executable = 2
    End Enum

    ''' <summary>ShellExecute の表示方法</summary>
    Public Enum ShCmd As Integer
        RESTORE = 9
    End Enum

    <Flags()> Public Enum EFileAccess As UInteger
        ''' <summary>
        ''' The access right needed to read a folder's change notifications.
        ''' </summary>
        FILE_LIST_DIRECTORY = &H1
    End Enum

    <Flags()> Public Enum EFileShare As UInteger
        ''' <summary>
        ''' Read, write and delete sharing, so watching a folder does not stop others from changing
        ''' it.
        ''' </summary>
        ALL = &H7
    End Enum

    Public Enum ECreationDisposition As UInteger
        OPEN_EXISTING = 3
    End Enum

    <Flags()> Public Enum EFileAttributes As UInteger
        ''' <summary>FILE_FLAG_BACKUP_SEMANTICS のみ（フォルダを開く、同期I/O）</summary>
        Snc = &H2000000
    End Enum
#End Region

    ''' <summary>
    ''' CopyFileEx / MoveFileWithProgress に渡す進捗デリゲート。BTFO が生成し、破棄で消す。
    ''' 共有フィールドに置いて、呼び出し中に回収されないようにしている。
    ''' </summary>
    Public Shared CPr As CopyProgressRoutine

#Region "パス補助"
    ''' <summary>
    ''' フォルダ用：パスがフォルダ作成の上限以上なら \\?\ 形式に書き換える。書き換えた時だけ True。
    ''' </summary>
    Public Shared Function LDps(ByRef ps As String) As Boolean
        ' 248 for folders: a 250-character folder path is rewritten here, while LFps would leave
        ' it as it is.
        Return LngPs(ps, MAX_DPATH)
    End Function

    ''' <summary>
    ''' ファイル用：パスが MAX_PATH 以上なら \\?\ 形式に書き換える。書き換えた時だけ True。
    ''' </summary>
    Public Shared Function LFps(ByRef ps As String) As Boolean
        Return LngPs(ps, MAX_FPATH)
    End Function

    Private Shared Function LngPs(ByRef ps As String, ByVal mx As Integer) As Boolean
        ' Paths shorter than the limit come back unchanged with False; a file path of exactly 260
        ' characters is already rewritten.
        If IsNullp(ps) OrElse ps.Length < mx Then Return False
        ' 既に長いパス形式なら、それ以上は変えられない
        If ps.StartsWith("\\?\") Then Return False
        ' A UNC path keeps its server part after "\\?\UNC\": "\\srv\share\x" becomes
        ' "\\?\UNC\srv\share\x".
        If ps.StartsWith("\\") Then
            ps = "\\?\UNC\" & ps.Substring(2)
        Else
            ps = "\\?\" & ps
        End If
        Return True
    End Function

    ''' <summary>空、または空白だけのパス</summary>
    Public Shared Function IsNullp(ByVal ps As String) As Boolean
        ' Nothing, "" and "   " all count as empty.
        Return ps Is Nothing OrElse ps.Trim = ""
    End Function

    ''' <summary>短い(8.3)パス。取得できなければ空文字。</summary>
    Public Shared Function GetShortpas(ByVal ps As String) As String
        ' 32768 characters hold the longest \\?\ path plus its terminating null.
        Dim sb As New StringBuilder(32768)
        ' A zero return means failure, and the result is then "" rather than a partial buffer.
        If GetShortPathName(ps, sb, sb.Capacity) = 0 Then Return ""
        Return sb.ToString
    End Function

    ''' <summary>起動用のパス：MAX_PATH を超えると起動できないため短いパスにする。</summary>
    Public Shared Function GetSfNm(ByVal ps As String) As String
        ' Under 260 characters the path is used as it is; when no short form can be had, the long
        ' path comes back unchanged.
        If ps.Length < MAX_FPATH Then Return ps
        Dim sps As String = GetShortpas(ps)
        Return If(sps = "", ps, sps)
    End Function
#End Region

#Region "ドライブ情報"
    ''' <summary>
    ''' ボリュームのシリアル番号、ドライブ種別、ファイルシステムを取得する。取得できなければ False。
    ''' </summary>
    Public Shared Function GetDrvInfo(ByVal root As String, ByRef serial As UInt32, ByRef dtp As DriveType, ByRef fsys As FsysType) As Boolean
        ' 261 characters leave room for MAX_PATH plus the terminating null; of the numeric outputs
        ' only the serial is kept.
        Dim fsn As New StringBuilder(261)
        Dim sr As UInteger, mcl As UInteger, flg As UInteger
        ' On failure the ByRef outputs keep whatever the caller passed in.
        If Not GetVolumeInformation(ED(root), Nothing, 0, sr, mcl, flg, fsn, fsn.Capacity) Then Return False
        serial = sr
        dtp = GetDriveType(ED(root))
        fsys = GetFsys(fsn.ToString)
        Return True
    End Function

    ''' <summary>
    ''' パスのあるサーバーの種類。ローカルドライブと NTFS を返す共有は Windows、それ以外の共有は samba、
    ''' ボリューム情報が取れなければ unknown。
    ''' </summary>
    Public Shared Function GetSvrType(ByVal ps As String) As SvrType
        Dim r As String = ED(rt(ps))
        Dim fsn As New StringBuilder(261)
        Dim sr As UInteger, mcl As UInteger, flg As UInteger
        ' An unreadable volume gives unknown before the drive kind is looked at, even for a local
        ' drive.
        If Not GetVolumeInformation(r, Nothing, 0, sr, mcl, flg, fsn, fsn.Capacity) Then Return SvrType.unknown
        ' A local drive that is not a network drive is Windows whatever its file system; shares
        ' and mapped network drives are judged by the file system name alone.
        If Not ps.StartsWith("\\") AndAlso GetDriveType(r) <> DriveType.Network Then Return SvrType.Windows
        Return If(fsn.ToString = "NTFS", SvrType.Windows, SvrType.samba)
    End Function

    ''' <summary>ネットワークドライブのパスを接続先(\\server\share...)のパスにする。取れなければ空文字。</summary>
    Public Shared Function GetNetPas(ByVal ps As String) As String
        Dim r As String = rt(ps)
        Dim sb As New StringBuilder(1024)
        Dim ln As Integer = sb.Capacity
        ' A non-zero result, such as for a drive that is no network connection, gives "".
        ' Otherwise the part of ps after r is appended to the remote name.
        If WNetGetConnection(r, sb, ln) <> 0 Then Return ""
        Return sb.ToString & ps.Substring(r.Length)
    End Function

    ''' <summary>ボリュームラベル。取れなければ空文字。</summary>
    Public Shared Function GetDrvNm(ByVal root As String) As String
        Dim vn As New StringBuilder(261)
        Dim sr As UInteger, mcl As UInteger, flg As UInteger
        ' Only the label buffer is passed; the file system name is not asked for.
        If Not GetVolumeInformation(ED(root), vn, vn.Capacity, sr, mcl, flg, Nothing, 0) Then Return ""
        Return vn.ToString
    End Function
#End Region

#Region "世代タグ"
    ''' <summary>"＜BT003＞..." の世代番号。タグが無ければ 0（VupFrm.GetSK と同じ規則）。</summary>
    Public Shared Function GetSKC(ByVal fn As String) As Integer
        Return VupFrm.GetSK(fn)
    End Function

    ''' <summary>世代フォルダ名：1 → "＜BT001＞"</summary>
    Public Shared Function SetSKC(ByVal n As Integer) As String
        ' In a custom numeric format each 0 is a digit and the other characters are copied, so 12
        ' gives "＜BT012＞" and 1234 gives "＜BT1234＞".
        Return n.ToString("＜BT000＞")
    End Function
#End Region

    ''' <summary>
    ''' ファイルが他で使用中（排他で開けない）なら True。存在しない・フォルダ・権限なしは False。
    ''' </summary>
    Public Shared Function FLock(ByVal ps As String) As Boolean
        ' Opening for read with FileShare.None fails with a sharing IOException while another
        ' handle is open. The three narrower IOException types are caught first with empty bodies,
        ' so they reach Return False. Access errors such as UnauthorizedAccessException are not
        ' IOException and also give False.
        Try
            Using fs As New FileStream(ps, FileMode.Open, FileAccess.Read, FileShare.None)
            End Using
        Catch ex As FileNotFoundException
        Catch ex As DirectoryNotFoundException
        Catch ex As PathTooLongException
        Catch ex As IOException
            Return True
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>Win32 エラーコードの説明文</summary>
    Public Shared Function GetErrString(ByVal i As Integer) As String
        ' Win32Exception supplies the system message for the code, and the code is appended in
        ' brackets, for example "... (5)".
        Return New ComponentModel.Win32Exception(i).Message & " (" & i & ")"
    End Function

End Class
