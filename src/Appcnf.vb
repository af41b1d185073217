Imports System.Xml.Serialization

''' <summary>
''' アプリで書き込むXMLファイルのシリアライザクラス
''' </summary>
Public Class AppCnf
	''' <summary>
	''' シェル拡張
	''' </summary>
	<XmlElement("シェル拡張")> _
	Public Property ShellExt() As Boolean
		Get
			' Each XmlElement name is the key in the saved XML. Unknown elements are skipped when
			' reading, so changing a name makes the stored value load as the constructor default.
			Return Me._ShellExt
		End Get
		Set(ByVal value As Boolean)
			Me._ShellExt = value
		End Set
	End Property
	''' <summary>
	''' 書き込んだアプリのバージョン情報
	''' </summary>
	<XmlElement("バージョン")> _
	Public Property Vrsn() As String
		Get
			Return Me._Vrsn
		End Get
		Set(ByVal value As String)
			Me._Vrsn = value
		End Set
	End Property
	''' <summary>
	''' バックアップメニュー
	''' </summary>
	<XmlElement("バックアップメニュー")> _
	Public Property BM() As Boolean
		Get
			Return Me._BM
		End Get
		Set(ByVal value As Boolean)
			Me._BM = value
		End Set
	End Property
	''' <summary>
	''' バックアップ後シャットダウンメニュ制御
	''' </summary>
	<XmlElement("バックアップ後シャットダウンメニュ制御")> _
	Public Property Bsm() As Boolean
		Get
			Return Me._Bsm
		End Get
		Set(ByVal value As Boolean)
			Me._Bsm = value
		End Set
	End Property
	''' <summary>
	''' バックアップ後スリープメニュ制御
	''' </summary>
	<XmlElement("バックアップ後スリープメニュ制御")> _
	Public Property Bzm() As Boolean
		Get
			Return Me._Bzm
		End Get
		Set(ByVal value As Boolean)
			Me._Bzm = value
		End Set
	End Property
	''' <summary>
	''' バックアップ後ログオフメニュ制御
	''' </summary>
	<XmlElement("バックアップ後ログオフメニュ制御")> _
	Public Property Blm() As Boolean
		Get
			Return Me._Blm
		End Get
		Set(ByVal value As Boolean)
			Me._Blm = value
		End Set
	End Property
	''' <summary>
	''' バックアップ後再起動メニュ制御
	''' </summary>
	<XmlElement("バックアップ後再起動メニュ制御")> _
	Public Property Brm() As Boolean
		Get
			Return Me._Brm
		End Get
		Set(ByVal value As Boolean)
			Me._Brm = value
		End Set
	End Property

	''' <summary>
	''' モニタoffメニュ制御
	''' </summary>
	<XmlElement("モニタoffメニュ制御")> _
	Public Property Mof() As Boolean
		Get
			Return Me._Mof
		End Get
		Set(ByVal value As Boolean)
			Me._Mof = value
		End Set
	End Property
	''' <summary>
	''' モニタoff後バックアップメニュ制御
	''' </summary>
	<XmlElement("モニタoff後バックアップメニュ制御")> _
	Public Property BMof() As Boolean
		Get
			Return Me._BMof
		End Get
		Set(ByVal value As Boolean)
			Me._BMof = value
		End Set
	End Property
	''' <summary>
	''' メニューからバックアップ開始時の問い合わせ
	''' </summary>
	<XmlElement("メニューからバックアップ開始時の問い合わせ")> _
	Public Property BQry() As Boolean
		Get
			Return Me._BQry
		End Get
		Set(ByVal value As Boolean)
			Me._BQry = value
		End Set
	End Property

	''' <summary>
	''' ダブルクリックメニュー
	''' </summary>
	<XmlElement("ダブルクリックメニュー")> _
	Public Property Dcm() As DCMenu
		Get
			Return Me._Dcm
		End Get
		Set(ByVal value As DCMenu)
			Me._Dcm = value
		End Set
	End Property

	''' <summary>
	''' 自動起動設定
	''' </summary>
	<XmlElement("自動起動設定")> _
	Public Property ABoot() As Boolean
		Get
			Return Me._ABoot
		End Get
		Set(ByVal value As Boolean)
			Me._ABoot = value
		End Set
	End Property
	''' <summary>
	''' バックアップ先のフォルダ名にボリュームラベルを表示する
	''' </summary>
	<XmlElement("バックアップ先のフォルダ名にボリュームラベルを表示する")> _
	Public Property Dnm() As Boolean
		Get
			Return Me._Dnm
		End Get
		Set(ByVal value As Boolean)
			Me._Dnm = value
		End Set
	End Property
	''' <summary>
	''' ドラッグ＆ドロップで受けたファイルを設定値に追加しない
	''' </summary>
	<XmlElement("ドラッグ＆ドロップで受けたファイルを設定値に追加しない")> _
	Public Property Ddc() As Boolean
		Get
			Return Me._Ddc
		End Get
		Set(ByVal value As Boolean)
			Me._Ddc = value
		End Set
	End Property
	''' <summary>
	''' アイコンWin7
	''' </summary>
	<XmlElement("アイコンWin7")> _
	Public Property Icn7() As Boolean
		Get
			Return Me._Icn7
		End Get
		Set(ByVal value As Boolean)
			Me._Icn7 = value
		End Set
	End Property
	''' <summary>
	''' タスクトレイアイコンアニメーション
	''' </summary>
	<XmlElement("タスクトレイアイコンアニメーション")> _
	Public Property IcnMV() As Boolean
		Get
			Return Me._IcnMV
		End Get
		Set(ByVal value As Boolean)
			Me._IcnMV = value
		End Set
	End Property
	''' <summary>
	''' タスクトレイアイコンの踊り
	''' </summary>
	<XmlElement("タスクトレイアイコンの踊り")> _
	Public Property DncIcn() As Boolean
		Get
			Return Me._DncIcn
		End Get
		Set(ByVal value As Boolean)
			Me._DncIcn = value
		End Set
	End Property
	''' <summary>
	''' アイコンアニメ通常時
	''' </summary>
	<XmlElement("アイコンアニメ通常時")> _
	Public Property IcnM() As Global.BackTrunk.IcnMv
		Get
			Return Me._IcnM
		End Get
		Set(ByVal value As Global.BackTrunk.IcnMv)
			Me._IcnM = value
		End Set
	End Property
	''' <summary>
	''' アイコンアニメテンポ通常時
	''' </summary>
	<XmlElement("アイコンアニメテンポ通常時")> _
	Public Property IcnIvlM() As Integer
		Get
			Return Me._IcnIvlM
		End Get
		Set(ByVal value As Integer)
			Me._IcnIvlM = value
		End Set
	End Property
	''' <summary>
	''' アイコンアニメ監視中
	''' </summary>
	<XmlElement("アイコンアニメ監視中")> _
	Public Property IcnA() As Global.BackTrunk.IcnMv
		Get
			Return Me._IcnA
		End Get
		Set(ByVal value As Global.BackTrunk.IcnMv)
			Me._IcnA = value
		End Set
	End Property
	''' <summary>
	''' アイコンアニメテンポ監視中
	''' </summary>
	<XmlElement("アイコンアニメテンポ監視中")> _
	Public Property IcnIvlA() As Integer
		Get
			Return Me._IcnIvlA
		End Get
		Set(ByVal value As Integer)
			Me._IcnIvlA = value
		End Set
	End Property
	''' <summary>
	''' 自動保存で隠しファイルは対象外にする
	''' </summary>
	<XmlElement("自動保存で隠しファイルは対象外にする")> _
	Public Property AH() As Boolean
		Get
			Return Me._AH
		End Get
		Set(ByVal value As Boolean)
			Me._AH = value
		End Set
	End Property
	''' <summary>
	''' 自動保存で以下のファイル・拡張子は対象外にする
	''' </summary>
	<XmlElement("自動保存で以下のファイル・拡張子は対象外にする")> _
	Public Property Aex() As String
		Get
			Return Me._Aex
		End Get
		Set(ByVal value As String)
			Me._Aex = value
		End Set
	End Property
	''' <summary>
	''' 自動更新時にコピーを強制するファイル
	''' </summary>
	<XmlElement("自動更新時強制コピー")> _
	Public Property AFC() As String
		Get
			' The element name differs from the property name. Renaming the property leaves saved
			' files readable, but changing the element text drops the stored value.
			Return Me._AFC
		End Get
		Set(ByVal value As String)
			Me._AFC = value
		End Set
	End Property
	''' <summary>
	''' 自動更新時に終了を待機（保留）するプロセス（名）
	''' </summary>
	<XmlElement("自動更新時終了待機")> _
	Public Property ALP() As String
		Get
			Return Me._ALP
		End Get
		Set(ByVal value As String)
			Me._ALP = value
		End Set
	End Property
	''' <summary>
	''' 世代管理させないファイル（拡張子）
	''' </summary>
	<XmlElement("世代管理対象外ファイル")> _
	Public Property SKC() As String
		Get
			Return Me._SKC
		End Get
		Set(ByVal value As String)
			Me._SKC = value
		End Set
	End Property
	''' <summary>
	''' 通知領域のバルーン表示をしない
	''' </summary>
	<XmlElement("通知領域のバルーン表示をしない。（クリックで表示）")> _
	Public Property Bloon() As Boolean
		Get
			' The element name includes the note in parentheses. Files store this exact text, so
			' shortening it stops saved values from loading.
			Return Me._Bloon
		End Get
		Set(ByVal value As Boolean)
			Me._Bloon = value
		End Set
	End Property
	''' <summary>
	''' バルーンを抑止するケースでも警告は表示する
	''' </summary>
	<XmlElement("バルーン非表示のとき警告は表示する")> _
	Public Property BlonW() As Boolean
		Get
			Return Me._BlonW
		End Get
		Set(ByVal value As Boolean)
			Me._BlonW = value
		End Set
	End Property
	''' <summary>
	''' バルーンクリックされたらリストを表示する
	''' </summary>
	<XmlElement("警告バルーンクリックを有効にする")> _
	Public Property BlonWC() As Boolean
		Get
			Return Me._BlonWC
		End Get
		Set(ByVal value As Boolean)
			Me._BlonWC = value
		End Set
	End Property
	''' <summary>
	''' エラー発生時にメッセージをバルーン表示にする
	''' </summary>
	<XmlElement("エラー発生時にメッセージをバルーン表示にする")> _
	Public Property ErrB() As Boolean
		Get
			Return Me._ErrB
		End Get
		Set(ByVal value As Boolean)
			Me._ErrB = value
		End Set
	End Property

	''' <summary>
	''' 削除フォルダ保存期間（日）
	''' </summary>
	<XmlElement("削除フォルダの保存期間を指定する")> _
	Public Property DELday() As Integer
		Get
			Return Me._DELday
		End Get
		Set(ByVal value As Integer)
			Me._DELday = value
		End Set
	End Property

	''' <summary>
	''' 再処理自動開始
	''' </summary>
	<XmlElement("再処理自動開始")> _
	Public Property RAuto() As Boolean
		Get
			Return Me._RAuto
		End Get
		Set(ByVal value As Boolean)
			Me._RAuto = value
		End Set
	End Property
	''' <summary>
	''' 再処理再開時間（分）
	''' </summary>
	<XmlElement("再処理再開時間（分）")> _
	Public Property RMin() As Integer
		Get
			Return Me._RMin
		End Get
		Set(ByVal value As Integer)
			Me._RMin = value
		End Set
	End Property
	''' <summary>
	''' メニュー実行時の完全同期のとき以外は、同名ファイルはサイズ徃が異なるときのみコピーする
	''' </summary>
	<XmlElement("メニュー実行時の完全同期")> _
	Public Property Full() As Boolean
		Get
			Return Me._Full
		End Get
		Set(ByVal value As Boolean)
			Me._Full = value
		End Set
	End Property
	''' <summary>
	''' 待機ファイルが発生するケースで終了確認するか選択
	''' </summary>
	<XmlElement("待機ファイル発生時の終了確認")> _
	Public Property EndMode() As WendMode
		Get
			Return Me._EndMode
		End Get
		Set(ByVal value As WendMode)
			Me._EndMode = value
		End Set
	End Property

	''' <summary>
	''' ログ取得
	''' </summary>
	<XmlElement("ログ取得")> _
	Public Property BLog() As Boolean
		Get
			Return Me._BLog
		End Get
		Set(ByVal value As Boolean)
			Me._BLog = value
		End Set
	End Property
	''' <summary>
	''' ログ保存期間（日）
	''' </summary>
	<XmlElement("ログ保存期間")> _
	Public Property BLogDay() As Integer
		Get
			Return Me._BLogDay
		End Get
		Set(ByVal value As Integer)
			Me._BLogDay = value
		End Set
	End Property

	''' <summary>
	''' ログ正常時のファイル名記録
	''' </summary>
	<XmlElement("ログ詳細取得")> _
	Public Property BLogFN() As Boolean
		Get
			Return Me._BLogFN
		End Get
		Set(ByVal value As Boolean)
			Me._BLogFN = value
		End Set
	End Property
	''' <summary>
	''' ログのSN排除自動化
	''' </summary>
	<XmlElement("ログ正常排除")> _
	Public Property BLogSN() As Boolean
		Get
			Return Me._BLogSN
		End Get
		Set(ByVal value As Boolean)
			Me._BLogSN = value
		End Set
	End Property
	''' <summary>
	''' エラーログ保存日数
	''' </summary>
	<XmlElement("エラーログ保存期間")> _
	Public Property ELogDay() As Integer
		Get
			Return Me._ELogDay
		End Get
		Set(ByVal value As Integer)
			Me._ELogDay = value
		End Set
	End Property
	''' <summary>
	''' エラーログをマイドキュにも貯めるか。
	''' </summary>
	<XmlElement("エラーログ報告")> _
	Public Property ELogSnd() As Boolean
		Get
			Return Me._ELogSnd
		End Get
		Set(ByVal value As Boolean)
			Me._ELogSnd = value
		End Set
	End Property


	''' <summary>
	''' 記録モード
	''' </summary>
	<XmlElement("記録モード")> _
	Public Property DbgMode() As Boolean
		Get
			Return Me._DbgMode
		End Get
		Set(ByVal value As Boolean)
			Me._DbgMode = value
		End Set
	End Property

	''' <summary>
	''' 自動更新解析エラーをログに残す
	''' </summary>
	<XmlElement("自動更新解析エラーをログに残す")> _
	Public Property WTEr() As Boolean
		Get
			Return Me._WTEr
		End Get
		Set(ByVal value As Boolean)
			Me._WTEr = value
		End Set
	End Property

	''' <summary>
	''' シェル拡張
	''' </summary>
	Private _ShellExt As Boolean
	''' <summary>
	''' 書き込んだアプリのバージョン情報
	''' </summary>
	Private _Vrsn As String
	''' <summary>
	''' バックアップメニュー
	''' </summary>
	Private _BM As Boolean
	''' <summary>
	''' バックアップ後シャットダウンメニュ制御
	''' </summary>
	Private _Bsm As Boolean
	''' <summary>
	''' バックアップ後スリープメニュ制御
	''' </summary>
	Private _Bzm As Boolean
	''' <summary>
	''' バックアップ後ログオフメニュ制御
	''' </summary>
	Private _Blm As Boolean
	''' <summary>
	''' バックアップ後再起動メニュ制御
	''' </summary>
	Private _Brm As Boolean
	''' <summary>
	''' モニタoffメニュ制御
	''' </summary>
	Private _Mof As Boolean
	''' <summary>
	''' モニタoff後バックアップメニュ制御
	''' </summary>
	Private _BMof As Boolean
	''' <summary>
	''' メニューからバックアップ開始時の問い合わせ
	''' </summary>
	Private _BQry As Boolean
	''' <summary>
	''' ダブルクリックメニュー
	''' </summary>
	Private _Dcm As DCMenu
	''' <summary>
	''' 自動起動設定
	''' </summary>
	Private _ABoot As Boolean
	''' <summary>
	''' バックアップ先のフォルダ名にボリュームラベルを表示する
	''' </summary>
	Private _Dnm As Boolean
	''' <summary>
	''' ドラッグ＆ドロップで受けたファイルを設定値に追加しない
	''' </summary>
	Private _Ddc As Boolean
	''' <summary>
	''' アイコンWin7
	''' </summary>
	Private _Icn7 As Boolean
	''' <summary>
	''' タスクトレイアイコンアニメーション
	''' </summary>
	Private _IcnMV As Boolean
	''' <summary>
	''' タスクトレイアイコンの踊り
	''' </summary>
	Private _DncIcn As Boolean
	''' <summary>
	''' アイコンアニメ通常時
	''' </summary>
	Private _IcnM As Global.BackTrunk.IcnMv
	''' <summary>
	''' アイコンアニメテンポ通常時
	''' </summary>
	Private _IcnIvlM As Integer
	''' <summary>
	''' アイコンアニメ監視中
	''' </summary>
	Private _IcnA As Global.BackTrunk.IcnMv
	''' <summary>
	''' アイコンアニメテンポ監視中
	''' </summary>
	Private _IcnIvlA As Integer
	''' <summary>
	''' 自動保存で隠しファイルは対象外にする
	''' </summary>
	Private _AH As Boolean
	''' <summary>
	''' 自動保存で以下のファイル・拡張子は対象外にする
	''' </summary>
	Private _Aex As String
	''' <summary>
	''' 自動更新時にコピーを強制するファイル
	''' </summary>
	Private _AFC As String
	''' <summary>
	''' 自動更新時に終了を待機（保留）するプロセス（名）
	''' </summary>
	Private _ALP As String
	''' <summary>
	''' 世代管理させないファイル（拡張子）
	''' </summary>
	Private _SKC As String
	''' <summary>
	''' 通知領域のバルーン表示をしない
	''' </summary>
	Private _Bloon As Boolean
	''' <summary>
	''' バルーンを抑止するケースでも警告は表示する
	''' </summary>
	Private _BlonW As Boolean
	''' <summary>
	''' バルーンクリックされたらリストを表示する
	''' </summary>
	Private _BlonWC As Boolean
	''' <summary>
	''' エラー発生時にメッセージをバルーン表示にする
	''' </summary>
	Private _ErrB As Boolean
	''' <summary>
	''' 削除フォルダ保存期間（日）
	''' </summary>
	Private _DELday As Integer
	''' <summary>
	''' 再処理自動開始
	''' </summary>
	Private _RAuto As Boolean
	''' <summary>
	''' 再処理再開時間（分）
	''' </summary>
	Private _RMin As Integer
	''' <summary>
	''' メニュー実行時の完全同期のとき以外は、同名ファイルはサイズ徃が異なるときのみコピーする
	''' </summary>
	Private _Full As Boolean
	''' <summary>
	''' 待機ファイルが発生するケースで終了確認するか選択
	''' </summary>
	Private _EndMode As WendMode
	''' <summary>
	''' ログ取得
	''' </summary>
	Private _BLog As Boolean
	''' <summary>
	''' ログ保存期間（日）
	''' </summary>
	Private _BLogDay As Integer
	''' <summary>
	''' ログ正常時のファイル名記録
	''' </summary>
	Private _BLogFN As Boolean
	''' <summary>
	''' ログのSN排除自動化
	''' </summary>
	Private _BLogSN As Boolean
	''' <summary>
	''' エラーログ保存日数
	''' </summary>
	Private _ELogDay As Integer
	''' <summary>
	''' エラーログをマイドキュにも貯めるか。
	''' </summary>
	Private _ELogSnd As Boolean
	''' <summary>
	''' 記録モード
	''' </summary>
	Private _DbgMode As Boolean
	''' <summary>
	''' 自動更新解析エラーをログに残す
	''' </summary>
	Private _WTEr As Boolean
	''' <summary>
	''' XmlSerializer calls this constructor first and then overwrites only the elements found in
	''' the file. Any setting missing from an older file keeps the value set here. Settings not
	''' assigned here start as False, 0 or Nothing, so ELogDay starts at 0.
	''' </summary>
	Public Sub New()
		' A loaded file replaces this with the version that wrote it. After loading, Vrsn reflects
		' the file, not the running program.
		Me.Vrsn = System.Windows.Forms.Application.ProductVersion
		' The shutdown, sleep, logoff and restart menu flags stay False. Only the monitor-off
		' entries start enabled.
		Me.Mof = True
		Me.BMof = True
		Me.BQry = True
		Me.Dcm = DCMenu.CONF
		Me.Ddc = True
		Me.Icn7 = True
		Me.IcnMV = True
		Me.DncIcn = True
		Me.IcnM = Global.BackTrunk.IcnMv.Dance
		' Normal and monitoring animations share the same style and tempo by default.
		Me.IcnIvlM = 70
		Me.IcnA = Global.BackTrunk.IcnMv.Dance
		Me.IcnIvlA = 70
		Me.AH = True
		' Pattern lists use "|" between wildcard entries. This default holds three patterns:
		' *.tmp, *.temp and *.laccdb.
		Me.Aex = "*.tmp|*.temp|*.laccdb"
		Me.AFC = "*.docx|*.xlsx"
		' ALP and SKC start with the same two patterns. They are separate settings, so changing
		' one leaves the other as it is.
		Me.ALP = "*.ts|*.pst"
		Me.SKC = "*.ts|*.pst"
		' With these defaults, balloons are suppressed, but warnings still appear and warning
		' balloons can be clicked.
		Me.Bloon = True
		Me.BlonW = True
		Me.BlonWC = True
		Me.ErrB = True
		' Units follow the property summaries: DELday and BLogDay are in days, RMin is in minutes.
		Me.DELday = 40
		Me.RAuto = True
		Me.RMin = 5
		Me.EndMode = WendMode.bup
		' Logging is on, but BLogFN stays False, so by its summary the file names of successful
		' items are not recorded.
		Me.BLog = True
		Me.BLogDay = 3
	End Sub

End Class
