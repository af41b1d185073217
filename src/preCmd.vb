' Models the work of a backup run and the state reported while it runs. Files and folders found by
' a directory scan become item objects (BItem/BdItem, TItem/TdItem, SItem) that carry path, name,
' timestamp, size and attributes. Folder items nest their children, which gives recursive totals.
' Command objects derived from cmdbase refer to those items or to plain paths, and turn them into
' a status message, a secondary line and a log line whose wording depends on the command kind and,
' for deletes, on a boption. sfUEqual decides whether a file must be overwritten by comparing size
' and then timestamps under a rounding rule picked from the file systems; Phase precomputes how
' many steps a phase has, and the BWPrgre classes hold counters and messages behind reader/writer
' locks. Option Compare Text makes every = and <> on strings in this file case-insensitive.
Option Compare Text

''' <summary>バックフォルダ整理用コマンドベースクラス(public継承)</summary>
Friend Class Tcmd
  Inherits cmdbase

#Region "メンバー"
  ''' <summary>
  ''' The copied file; its ps, nm, Pas, lwd and sz feed all the text methods, so it must be set
  ''' before any of them is called.
  ''' </summary>
  Friend t As TItem
  Friend b As BItem
  ''' <summary>
  ''' Read only by ToString, which checks it for Nothing.
  ''' </summary>
  Friend op As boption

#End Region

#Region "エントリー"
  ''' <summary>
  ''' The kind is fixed to cmd.cpy regardless of the caller, which is why Msg and log have only a
  ''' cpy branch; the other paths are reached only if c is reassigned later.
  ''' </summary>
  Public Sub New(ByVal j As BWPhase, ByVal bi As BItem, ByVal ti As TItem, ByVal o As boption)
    jb = j
    c = cmd.cpy
    b = bi
    t = ti
    op = o
  End Sub

#End Region

#Region "オーバーライドメソッド"
  ''' <summary>
  ''' Shows only the file name, for example "コピー [ a.txt ]"; the folder goes out separately through
  ''' Ms2.
  ''' </summary>
  Public Overrides Function Msg() As String
    Select Case c
      Case cmd.cpy
        Return "コピー" & _
                 " [ " & t.nm & " ]"
    End Select
    Return ""
  End Function

  Public Overrides Function Ms2() As String
    Return t.ps
  End Function

  ''' <summary>
  ''' The log line carries the full path plus the formatted timestamp and size; any other kind falls
  ''' back to the bare path.
  ''' </summary>
  Public Overrides Function log() As String
    Select Case c
      Case cmd.cpy
        Return "コピー" & _
                "　" & t.Pas & _
                "( " & ToStrDt(t.lwd) & " : " & ToStrSz(t.sz) & " )"
    End Select
    Return t.Pas
  End Function

  ''' <summary>
  ''' SK and DE are printed raw, so a DE of -1 shows as "dd:-1" rather than the direct-delete
  ''' wording of boption.toString.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return "Tcmd: " & t.ps & _
            "[" & t.nm & "] - " & b.ps & _
            If(Not op Is Nothing, " [sk:" & op.SK.ToString & " dd:" & op.DE.ToString & " ]", "")
  End Function

#End Region

End Class

''' <summary>バックフォルダ整理用コマンドベースクラス(public継承)</summary>
Friend Class Mcmd
  Inherits cmdbase

#Region "メンバー"
  ''' <summary>
  ''' b is the item acted on; m is the destination for mv, rn and delete-by-move, and ToString
  ''' allows it to be Nothing.
  ''' </summary>
  Friend b As BItem
  Friend m As BItem
  ''' <summary>
  ''' Read only in log for cmd.del, where it must not be Nothing.
  ''' </summary>
  Friend op As boption

#End Region

#Region "エントリー"
  ''' <summary>
  ''' The parameter cmd shadows the enum name inside this constructor, so c receives the caller's
  ''' value.
  ''' </summary>
  Public Sub New(ByVal j As BWPhase, ByVal cmd As cmd, ByVal bi As BItem, ByVal mi As BItem, ByVal o As boption)
    jb = j
    c = cmd
    b = bi
    m = mi
    op = o
  End Sub
#End Region

#Region "オーバーライドメソッド"

  ''' <summary>
  ''' For del the wording follows the same precedence as boption.toString: SK above zero wins even
  ''' when DE is negative, then DE below zero, otherwise a move to a holding folder. Example: SK=0,
  ''' DE=30 gives "削除m" with b.Pas and the target's parent path m.ps, not m.Pas.
  ''' </summary>
  Public Overrides Function log() As String
    Select Case c
      Case cmd.mv                 '移動 
        Return "移動" & _
                "　" & "　" & b.Pas & " ->" & m.Pas
      Case cmd.del                'ゴミ削除
        If op.SK > 0 Then         '世代管理 
          Return "削除s" & _
                   " "c & "　" & b.Pas
        ElseIf op.DE < 0 Then     'ダイレクト削除
          Return "削除" & _
                    "　" & "　" & b.Pas
        Else                      '削除移動
          Return "削除m" & _
                   " "c & "　" & b.Pas & " ->" & m.ps
        End If
      ' The new name m.nm is all that is appended.
      Case cmd.rn                 '名変
        Return "名変" & _
                "　" & "　" & b.Pas & " ->" & m.nm
    End Select
    Return ""
  End Function

  ''' <summary>
  ''' Unlike log, the del case does not read op, so Msg works when op is Nothing.
  ''' </summary>
  Public Overrides Function Msg() As String
    Select Case c
      Case cmd.del    '削除
        Return "削除" & _
                 " [ " & b.nm & " ]"
      Case cmd.rn     '名変
        Return "名変" & _
                 " [ " & b.nm & " ->" & m.nm & " ]"
      ' A move shows the full destination path, not just its name.
      Case cmd.mv     '移動
        Return "移動" & _
                 " [ " & b.nm & " ->" & m.Pas & " ]"
    End Select
    Return ""
  End Function

  Public Overrides Function Ms2() As String
    Return b.ps
  End Function

  Public Overrides Function ToString() As String
    Return "Mcmd=" & ToStrEx(c) & " : " & b.Pas & If(Not m Is Nothing, " -> " & m.Pas, "")
  End Function

#End Region
End Class

''' <summary>バックフォルダ整理用コマンドベースクラス(public継承)</summary>
Friend Class Mdcmd
  Inherits cmdbase

#Region "メンバー"
  ''' <summary>
  ''' Folder counterparts of Mcmd's b and m, with the same roles.
  ''' </summary>
  Friend b As BdItem
  Friend m As BdItem
  Friend op As boption

#End Region

#Region "エントリー"
  Public Sub New(ByVal j As BWPhase, ByVal cmd As cmd, ByVal bi As BdItem, ByVal mi As BdItem, ByVal o As boption)
    jb = j
    c = cmd
    b = bi
    m = mi
    op = o
  End Sub
#End Region

#Region "オーバーライドメソッド"

  ''' <summary>
  ''' Mirrors Mcmd.log with a "D" prefix, but delete-by-move and rename show the full m.Pas where
  ''' Mcmd shows m.ps or m.nm.
  ''' </summary>
  Public Overrides Function log() As String
    Select Case c
      Case cmd.mv               '移動 
        Return "D移動" & _
                "　" & "　" & b.Pas & " ->" & m.Pas
      Case cmd.del              'ゴミ削除
        If op.SK > 0 Then         '世代管理 
          Return "D削除s" & "　" & b.Pas
        ElseIf op.DE < 0 Then     'ダイレクト削除
          Return "D削除" & "　" & b.Pas
        Else                      '削除移動
          Return "D削除m" & "　" & b.Pas & " ->" & m.Pas
        End If
      Case cmd.rn               '名変
        Return "D名変" & _
                "　" & "　" & b.Pas & " ->" & m.Pas
    End Select
    Return ""
  End Function

  ''' <summary>
  ''' Every kind shows only the source folder name; the destination never appears here.
  ''' </summary>
  Public Overrides Function Msg() As String
    Select Case c
      Case cmd.del          '削除
        Return "D削除" & _
                 " [ " & b.nm & " ]"
      Case cmd.rn           '名変
        Return "D名変" & _
                 " [ " & b.nm & " ]"
      Case cmd.mv           '移動
        Return "D移動" & _
                 " [ " & b.nm & " ]"
    End Select
    Return ""
  End Function

  Public Overrides Function Ms2() As String
    Return b.ps
  End Function

  Public Overrides Function ToString() As String
    Return "Mdcmd=D" & ToStrEx(c) & " : " & b.Pas & If(Not m Is Nothing, " -> " & m.Pas, "")
  End Function

#End Region

End Class

''' <summary>バックフォルダ整理用コマンドベースクラス(public継承)</summary>
Friend Class Acmd
  Inherits cmdbase


#Region "メンバー"
  ''' <summary>
  ''' Source and target are kept as path strings, so this command needs no scanned item to exist.
  ''' </summary>
  Friend bps As String
  Friend tps As String
  Friend op As boption
  Friend EQL As sfUEqual
  ''' <summary>
  ''' Set only through SetTItem; until then log ends at tps with no date or size.
  ''' </summary>
  Private t As TItem
  ''' <summary>
  ''' In a cr_a log line, True puts the "ｏ" marker in place of the first full-width space, so the
  ''' column width stays the same.
  ''' </summary>
  Private o As Boolean        '時刻差による上書き判定フラグ
#End Region

#Region "エントリー"
  ''' <summary>
  ''' e is ByRef, but only its reference is stored, so the command shares the caller's sfUEqual
  ''' instance.
  ''' </summary>
  Public Sub New(ByVal j As BWPhase,
                 ByVal cmd As cmd,
                 ByVal b As String,
                 ByVal t As String,
                 ByVal o As boption,
                 ByRef e As sfUEqual)

    jb = j
    c = cmd
    bps = b
    tps = t
    op = o
    EQL = e
  End Sub

#End Region

#Region "パブリックメソッド"

  ''' <summary>
  ''' Kinds other than cpy_a and cr_a log the source path bps.
  ''' </summary>
  Public Overrides Function log() As String
    Select Case c
      Case cmd.cpy_a      '上書きコピー
        Return "コピー" & _
                "　" & tps & If(Not t Is Nothing, "( " & ToStrDt(t.lwd) & " : " & ToStrSz(t.sz) & " )", "")
      Case cmd.cr_a      '新規作成
        Return "新規" & _
               If(o, "ｏ" & "　", "　" & "　") & _
               tps & If(Not t Is Nothing, "( " & ToStrDt(t.lwd) & " : " & ToStrSz(t.sz) & " )", "")
    End Select
    Return bps
  End Function

  ''' <summary>
  ''' Same shape for every kind: the kind text, then the target path.
  ''' </summary>
  Public Overrides Function Msg() As String
    Return ToStrEx(c) & _
           " [ " & tps & " ]"
  End Function

  Public Overrides Function Ms2() As String
    Return ""
  End Function

  Public Overrides Function ToString() As String
    Return "Acmd=" & ToStrEx(c) & " : " & tps & " - " & bps
  End Function

  ''' <summary>
  ''' The stored TItem is the caller's own object, so later changes to it appear in log.
  ''' </summary>
  Public Sub SetTItem(ByRef ti As TItem, ByVal ow As Boolean)
    t = ti
    o = ow
  End Sub

#End Region
End Class

''' <summary>制御コマンド</summary>
Friend Class Jcmd
  Inherits cmdbase

#Region "メンバー"
  Friend title As String
  Friend count As Integer
#End Region

#Region "エントリー"
  Public Sub New(ByVal j As BWPhase, ByVal cm As cmd, ByVal a As String, ByVal cc As Integer)
    jb = j
    c = cm
    title = a
    count = cc
  End Sub
#End Region

#Region "オーバーライドメソッド"
  ''' <summary>
  ''' Msg and log give identical text; for JE with title "A" and count 5 the result is "終了 [ A (5件)
  ''' ]".
  ''' </summary>
  Public Overrides Function Msg() As String
    Select Case c
      Case cmd.JS
        Return "開始 [ " & title & " ]"
      Case cmd.JE
        Return "終了 [ " & title & " (" & count.ToString & "件) ]"
    End Select
    Return ""
  End Function

  Public Overrides Function Ms2() As String
    Return ""
  End Function

  Public Overrides Function log() As String
    Select Case c
      Case cmd.JS
        Return "開始 [ " & title & " ]"
      Case cmd.JE
        Return "終了 [ " & title & " (" & count.ToString & "件) ]"
    End Select
    Return ""
  End Function

  Public Overrides Function ToString() As String
    ' The count part is left out when count is zero or negative; IIf evaluates both branches, and
    ' both are plain concatenations.
    Return "制御：" & title & IIf(count > 0, "[ " & count & "件 ]", "")
  End Function
#End Region
End Class

''' <summary>バックフォルダ整理用ベースクラス(public継承)</summary>
Friend MustInherit Class cmdbase
  Implements ICloneable

#Region "メンバー"
  Friend jb As BWPhase      'とりあえず
  ''' <summary>
  ''' Numbered from 0, so a c that was never assigned reads as md.
  ''' </summary>
  Friend c As cmd

#End Region

#Region "パブリックオーバーライド"
  ''' <summary>
  ''' Every command must produce these four text forms.
  ''' </summary>
  Public MustOverride Function Msg() As String
  Public MustOverride Function Ms2() As String
  Public MustOverride Function log() As String
  Public MustOverride Overloads Overrides Function ToString() As String


#End Region

#Region "パブリックメソッド"
  Public Function Clone() As Object Implements System.ICloneable.Clone
    ' MemberwiseClone copies fields only, so the clone shares its items, option and other
    ' referenced objects with the original.
    Return Me.MemberwiseClone
  End Function

#End Region

  ''' <summary>コマンド種別</summary>
  Friend Enum cmd As Integer
    md          '未確定移動
    att         '属性ｺﾋﾟｰ
    cpy         '確定コピー
    cpy_a       '確定上書コピー
    cr_a        '新規作成
    mv          '移動
    rn          '名前変更
    del         '削除
    JS          '制御：ジョブ開始
    JE          '制御：ジョブ終了
  End Enum
End Class

''' <summary>フォルダニュームオプション</summary>
Class boption


  Friend ID As Integer
  ''' <summary>
  ''' Above zero selects generation-keeping deletes and outranks DE everywhere in this file.
  ''' </summary>
  Friend SK As Integer
  Friend SKTrsh As Boolean
  ''' <summary>
  ''' Below zero means direct delete, 0 means keep without limit, and above zero is the number of
  ''' days kept.
  ''' </summary>
  Friend DE As Integer


  Public Sub New(ByVal i As Integer, ByVal s As Integer, ByVal tr As Boolean, ByVal d As Integer)
    ID = i
    SK = s
    SKTrsh = tr
    DE = d
  End Sub

  Public Sub New(ByVal sf As SFinfo)
    Me.New(sf.ID, sf.SK, sf.SKTrsh, sf.DE)
  End Sub

  ''' <summary>
  ''' Example: SK=3 with SKTrsh True gives "世代管理（3世代：削除時ゴミ箱移動）"; SK=0, DE=0 gives "削除移動（無制限）"; SK=0,
  ''' DE=7 gives "削除移動（7日保管）".
  ''' </summary>
  Public Overrides Function toString() As String
    If SK > 0 Then
      Return "世代管理（" & SK & "世代" & If(SKTrsh, "：削除時ゴミ箱移動）", "）")
    ElseIf DE < 0 Then
      Return "ダイレクト削除"
    Else
      Return "削除移動（" & If(DE = 0, "無制限）", DE & "日保管）")
    End If
  End Function

End Class

''' <summary>バックフォルダチェック用ベースクラス(public継承)</summary>
Friend MustInherit Class wItem

#Region "メンバー"
  ''' <summary>
  ''' Parent path; it stays Nothing for drive items.
  ''' </summary>
  Friend ps As String
  Friend nm As String
  Friend lwd As Long        '最終更新(Filetime)
  Friend sz As Long
  Friend at As IO.FileAttributes
  ''' <summary>
  ''' Set True by the constructors that take find data or copy another item; the plain (path, name)
  ''' constructors leave it False, and sfUEqual.GoBackUp reads it.
  ''' </summary>
  Friend ext As Boolean
  ''' <summary>
  ''' ReadOnly and assigned only in constructors, so it cannot drift from ps and nm later; the
  ''' parameterless constructor leaves it Nothing.
  ''' </summary>
  Friend ReadOnly Pas As String

#End Region

#Region "エントリー"
  Protected Sub New()     '上位クラスで受ける用
  End Sub
  Protected Sub New(ByVal p As String, ByVal n As String)
    ps = p
    nm = n
    Pas = Cmb(ps, nm)
  End Sub
  ''' <summary>
  ''' Drive form: there is no parent, so nm and Pas both hold the drive path, ps stays Nothing, and
  ''' ext comes from the argument.
  ''' </summary>
  Friend Sub New(ByVal drv As String, ByVal [exist] As Boolean)
    nm = drv
    Pas = nm        'drv = nm = Pas(ドライブパス)の場合用
    at = IO.FileAttributes.Normal
    ext = [exist]
  End Sub

#End Region

End Class

''' <summary>バックフォルダチェック用[フォルダ]内包アイテムクラス(Public継承)</summary>
Friend Class BItem
  Inherits wItem

#Region "エントリー"
  Public Sub New(ByVal p As String, ByVal n As String)
    MyBase.New(p, n)
  End Sub

  ''' <summary>
  ''' Name, timestamp, size and attributes come from the find record; passing it ByRef avoids
  ''' copying the structure on the call.
  ''' </summary>
  Public Sub New(ByVal p As String, ByRef fa As NativeMethods.WIN32_FIND_DATA)
    MyBase.New(p, fa.Fname)
    lwd = fa.LWd
    sz = fa.Size
    at = fa.Attrib
    ext = True
  End Sub

  ''' <summary>
  ''' Same file at another parent path, keeping the name and the source's metadata.
  ''' </summary>
  Public Sub New(ByVal b As BItem, ByVal p As String)
    Me.New(p, b.nm)
    lwd = b.lwd
    sz = b.sz
    at = b.at
    ext = True
  End Sub

  ''' <summary>
  ''' Takes a new parent path and a new name, and still keeps the source's metadata.
  ''' </summary>
  Public Sub New(ByVal b As BItem, ByVal p As String, ByVal n As String)
    Me.New(p, n)
    lwd = b.lwd
    sz = b.sz
    at = b.at
    ext = True
  End Sub
#End Region

End Class

''' <summary>バックフォルダチェック用[フォルダ]個別クラス(BaseClass内内包用)</summary>
Friend Class BdItem
  Inherits wItem
  Implements IComparable

#Region "メンバー"
  ''' <summary>
  ''' Holds BdItem subfolders and file items; Size casts any child that is not a BdItem to BItem,
  ''' and that cast throws for any other type.
  ''' </summary>
  Friend Items As List(Of wItem)

  ''' <summary>
  ''' Chains through the (path, name) constructor, so the copy gets a new, empty Items list;
  ''' children and sz are not carried over.
  ''' </summary>
  Public Sub New(ByVal b As BdItem, ByVal p As String)
    Me.New(p, b.nm)
    lwd = b.lwd
    at = b.at
    ext = True
  End Sub

  Public Sub New(ByVal b As BdItem, ByVal p As String, ByVal n As String)
    Me.New(p, n)
    lwd = b.lwd
    at = b.at
    ext = True
  End Sub

#End Region

#Region "エントリー"
  Public Sub New(ByVal p As String, ByVal n As String)
    MyBase.New(p, n)
    Items = New List(Of wItem)
  End Sub

  Public Sub New(ByVal p As String, ByRef fa As NativeMethods.WIN32_FIND_DATA)
    MyBase.New(p, fa.Fname)
    Items = New List(Of wItem)
    lwd = fa.LWd
    at = fa.Attrib
    ext = True
  End Sub

  Friend Sub New(ByVal drv As String, ByVal [exist] As Boolean)
    MyBase.New(drv, [exist])
    Items = New List(Of wItem)
  End Sub

  Public Overrides Function ToString() As String
    Return Pas & _
           "(Dirs=" & Dirs & _
           " Files=" & Files & _
           " Size=" & ToStrSz(Size) & _
           ")"
  End Function

  Private ReadOnly Property Files() As Integer
    Get
      ' GetType Is checks the exact type, so anything that is not exactly a BdItem counts as one
      ' file. Example: a root with f1, f2 and D1, where D1 holds f3 and an empty D2, gives Files=3
      ' and Dirs=2.
      Dim r As Integer
      For Each w As wItem In Items
        If w.GetType Is GetType(BdItem) Then
          r += DirectCast(w, BdItem).Files
        Else
          r += 1    'BItem
        End If
      Next
      Return r
    End Get
  End Property

  ''' <summary>内包しているサブフォルダの数[自身を含まず]</summary>
  Private ReadOnly Property Dirs() As Integer
    Get
      Dim r As Integer
      For Each w As wItem In Items
        If w.GetType Is GetType(BdItem) Then r += DirectCast(w, BdItem).Dirs + 1
      Next
      Return r
    End Get
  End Property

  ''' <summary>内包しているファイルのサイズの総和</summary>
  Private ReadOnly Property Size() As Long
    Get
      ' Sums sz over the whole subtree; folders add only what their own children add.
      Dim r As Long
      For Each w As wItem In Items
        If w.GetType Is GetType(BdItem) Then
          r += DirectCast(w, BdItem).Size
        Else
          r += DirectCast(w, BItem).sz
        End If
      Next
      Return r
    End Get
  End Property

  Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
    ' Orders by name alone, ignoring case under the current culture; obj must be a BdItem or
    ' DirectCast throws.
    Return String.Compare(Me.nm, DirectCast(obj, BdItem).nm, StringComparison.CurrentCultureIgnoreCase)
  End Function

#End Region

End Class


''' <summary>転送先チェック用[ファイル]内包アイテムクラス(public継承)</summary>
Friend Class TItem
  Inherits wItem

#Region "エントリー"

  Public Sub New(ByVal p As String, ByVal n As String)
    MyBase.New(p, n)
  End Sub

  ''' <summary>
  ''' Same mapping from the find record as BItem, for the target side.
  ''' </summary>
  Public Sub New(ByVal p As String, ByRef fa As NativeMethods.WIN32_FIND_DATA)
    MyBase.New(p, fa.Fname)
    lwd = fa.LWd
    sz = fa.Size
    at = fa.Attrib
    ext = True
  End Sub

#End Region

End Class

''' <summary>転送先チェック用[フォルダ]個別クラス(BaseClass内内包用)</summary>
Friend Class TdItem
  Inherits wItem

#Region "メンバー"
  ''' <summary>
  ''' Holds TdItem subfolders and TItem files; Size and Fexst cast every other child to one of these
  ''' two types.
  ''' </summary>
  Friend Items As List(Of wItem)

#End Region

#Region "エントリー"
  Public Sub New(ByVal p As String, ByVal n As String)
    MyBase.New(p, n)
    Items = New List(Of wItem)
  End Sub

  Public Sub New(ByVal p As String, ByRef fa As NativeMethods.WIN32_FIND_DATA)
    MyBase.New(p, fa.Fname)
    Items = New List(Of wItem)
    lwd = fa.LWd
    at = fa.Attrib
    ext = True
  End Sub

  Friend Sub New(ByVal drv As String, ByVal [exist] As Boolean)
    MyBase.New(drv, [exist])
    Items = New List(Of wItem)
  End Sub

  Public Overrides Function ToString() As String
    Return Pas & _
           "(Dirs=" & Dirs & _
           " Files=" & Files & _
           " Size=" & ToStrSz(Size) & _
           ")"
  End Function

  ''' <summary>
  ''' Same recursion as BdItem.Files, but visible to other classes.
  ''' </summary>
  Friend ReadOnly Property Files() As Integer
    Get
      Dim r As Integer
      For Each w As wItem In Items
        If w.GetType Is GetType(TdItem) Then
          r += DirectCast(w, TdItem).Files
        Else
          r += 1    'TItem
        End If
      Next
      Return r
    End Get
  End Property

  ''' <summary>内包しているサブフォルダの数[自身を含まず]</summary>
  Private ReadOnly Property Dirs() As Integer
    Get
      Dim r As Integer
      For Each w As wItem In Items
        If w.GetType Is GetType(TdItem) Then r += DirectCast(w, TdItem).Dirs + 1
      Next
      Return r
    End Get
  End Property

  ''' <summary>内包しているファイルのサイズの総和</summary>
  Private ReadOnly Property Size() As Long
    Get
      Dim r As Long
      For Each w As wItem In Items
        If w.GetType Is GetType(TdItem) Then
          r += DirectCast(w, TdItem).Size
        Else
          r += DirectCast(w, TItem).sz
        End If
      Next
      Return r
    End Get
  End Property

  ''' <summary>item内にファイルが含まれている場合のTrueを返す</summary>
  Friend ReadOnly Property Fexst() As Boolean
    Get
      ' Depth-first and stops at the first TItem found, so a tree of only empty folders returns
      ' False.
      For Each w As wItem In Items
        If w.GetType Is GetType(TItem) Then         'ファイル発見
          Return True
        Else
          If DirectCast(w, TdItem).Fexst Then Return True
        End If
      Next
      Return False
    End Get
  End Property
#End Region

End Class

''' <summary>世代管理用クラス(public継承)[バックフォルダ内配列管理]</summary>
Friend Class SItem
  Inherits wItem
  Implements IComparable

#Region "メンバー"
  Friend sc As Integer

#End Region

#Region "エントリー"
  Public Sub New(ByVal p As String, ByVal c As Integer, ByVal n As String)
    MyBase.New(p, n)
    sc = c
  End Sub

  ''' <summary>
  ''' The full form marks the item as existing.
  ''' </summary>
  Public Sub New(ByVal p As String, ByVal c As Integer, ByVal n As String,
                 ByVal l As Long, ByVal s As Long, ByVal a As IO.FileAttributes)
    Me.New(p, c, n)
    lwd = l
    sz = s
    at = a
    ext = True
  End Sub
#End Region

#Region "パブリックメソッド"
  ''' <summary>同一性判定（ｍｔ等が完全一致か）を返す</summary>
  ''' <param name="x">比較元</param>[backupFolder]
  ''' <returns>一致しない場合False</returns>
  Friend Function Mach(ByVal x As BItem) As Boolean
    ' Under Option Compare Text, nm matches without regard to case ("A.txt" equals "a.txt"); size
    ' and lwd must match exactly, with none of sfUEqual's rounding.
    If nm = x.nm AndAlso sz = x.sz AndAlso lwd = x.lwd Then
      Return True
    Else
      Return False
    End If
  End Function

  Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
    ' Sorts by parent path ps, not by name.
    Return String.Compare(Me.ps, DirectCast(obj, SItem).ps, StringComparison.CurrentCultureIgnoreCase)
  End Function

#End Region
End Class

''' <summary>ファイルコピー時の転送元・転送先の更新日時の均衡度合を調整するクラス</summary>
Friend Class sfUEqual

  Enum EQLFlag
    FLAT
    UPtoF       'ＵＰ系全般
    DntoF       '切捨て
    SRtoF       '四捨五入系　ROUNDDOWN/ROUND/ROUNDUP/CEIL/FLOOR
  End Enum

#Region "メンバー/プロパティ"

  ''' <summary>
  ''' Grid step for the rounding rules; it must not be 0 when a non-FLAT rule is chosen, because
  ''' Long Mod by zero throws DivideByZeroException.
  ''' </summary>
  Private Buip As Long
  Private EQDLg As eqldelegate
  Property Flag As EQLFlag

#End Region

#Region "エントリー"
  Public Sub New(ByVal b As BTPath)
    ' Only FAT with UP or ROUND gets a rounding rule here, and DOWN falls to FLAT; this
    ' constructor never assigns Flag, so Flag reads FLAT even when the delegate is not FLAT.
    If b.Fsys = FsysType.FAT Then
      Select Case b.Fdat
        Case FdateType.UP
          EQDLg = AddressOf UPtoF

        Case FdateType.ROUND
          EQDLg = AddressOf SRtoF

        Case Else
          EQDLg = AddressOf FLAT
      End Select
      Buip = b.Fuip
    Else
      EQDLg = AddressOf FLAT
    End If
  End Sub

  Sub New(ByVal b As BTPath, ByVal t As BTPath)
    Me.New(b.Fsys, b.Fdat, b.Fuip, t.Fsys, t.Fdat)
  End Sub

  Sub New(ByVal bsys As FsysType, ByVal bdat As FdateType, ByVal bui As Long, ByVal tsys As FsysType, ByVal tdat As FdateType)
    ' On the same file system only FAT with source UP and target ROUND rounds (UPtoF); on
    ' different file systems a FAT source picks the rule from its own date type and ignores tdat,
    ' and a non-FAT source always compares flat.
    If bsys = tsys Then
      If bsys = FsysType.FAT AndAlso
          bdat = FdateType.UP AndAlso tdat = FdateType.ROUND Then

        init(EQLFlag.UPtoF, bui)
      Else
        init(EQLFlag.FLAT, 0)
      End If
    Else
      If bsys = FsysType.FAT Then
        Select Case bdat
          Case FdateType.UP
            init(EQLFlag.UPtoF, bui)
          Case FdateType.ROUND
            init(EQLFlag.SRtoF, bui)
          Case FdateType.DOWN
            init(EQLFlag.DntoF, bui)
          Case Else
            init(EQLFlag.FLAT, 0)
        End Select
      Else
        init(EQLFlag.FLAT, 0)
      End If
    End If
  End Sub
#End Region

#Region "privateメソッド"

  ''' <summary>
  ''' The one place that sets Flag, Buip and the delegate together and keeps them in step.
  ''' </summary>
  Private Sub init(ByVal f As EQLFlag, ByVal uip As Long)
    Flag = f
    Buip = uip

    Select Case Flag
      Case EQLFlag.FLAT
        EQDLg = AddressOf FLAT
      Case EQLFlag.UPtoF
        EQDLg = AddressOf UPtoF
      Case EQLFlag.SRtoF
        EQDLg = AddressOf SRtoF
      Case EQLFlag.DntoF
        EQDLg = AddressOf DntoF
    End Select
  End Sub

  Private Delegate Function eqldelegate(ByVal b As Long, ByVal t As Long) As Boolean
  ''' <summary>上書き要否</summary>
  ''' <param name="b">転送元</param>
  ''' <param name="t">転送先</param>
  ''' <returns>上書要：True</returns>
  Default Public Overloads ReadOnly Property GoBackUp(ByVal b As BItem, ByVal t As TItem) As Boolean
    Get
      ' Checked in order: a b not marked as existing always copies, a size difference always
      ' copies, and only then are timestamps compared; t is read only once b.ext is True.
      If Not b.ext Then Return True     '上書先がない場合は、線形計算
      If b.sz <> t.sz Then Return True  'サイズ不一致は、上書
      Return EQDLg.Invoke(b.lwd, t.lwd)
    End Get
  End Property

  ''' <summary>更新時刻均衡を図る：線形で、誤差前提で比較する場合の、交代関数</summary>
  ''' <param name="b">比較元（ｆｒｏｍ）</param>
  ''' <param name="t">比較先（ｔｏ）</param>
  ''' <returns>変更必要：True</returns>
  Private Function FLAT(ByVal b As Long, ByVal t As Long) As Boolean
    ' Exact comparison, for when neither side needs rounding.
    Return (b <> t)
  End Function

  ''' <summary>更新時刻均衡を図る：ＦＡＴ間上書き系の交代関数</summary>
  ''' <param name="b">比較元（ｆｒｏｍ）</param>
  ''' <param name="t">比較先（ｔｏ）</param>
  ''' <returns>変更必要：True</returns>
  Private Function UPtoF(ByVal b As Long, ByVal t As Long) As Boolean
    ' Rounds t up to the next multiple of Buip. Example: Buip=20 and t=105 give r=5, so b is
    ' compared with 120; t=100 gives r=0 and a direct compare.
    Dim r As Long = t Mod Buip
    If r = 0 Then Return (b <> t)
    Return (b <> t - r + Buip)
  End Function

  ''' <summary>更新時刻均衡を図る：ＦＡＴ間(四捨五入系)の交代関数</summary>
  ''' <param name="b">比較元（ｆｒｏｍ）</param>
  ''' <param name="t">比較先（ｔｏ）</param>
  ''' <returns>変更必要：True</returns>
  Private Function SRtoF(ByVal b As Long, ByVal t As Long) As Boolean
    ' Rounds t to the nearest multiple. Example: Buip=20 and t=105 give 100, while t=115 gives
    ' 120.
    Dim r As Long = t Mod Buip
    If r = 0 Then Return (b <> t)

    '転送先を転送元換算に上にのせて比較する
    If r < Buip / 2 Then
      Return (b <> t - r)
    Else
      Return (b <> t - r + Buip)
    End If
  End Function

  ''' <summary>更新時刻均衡を図る：ＦＡＴ間(切捨て)の交代関数</summary>
  ''' <param name="b">比較元（ｆｒｏｍ）</param>
  ''' <param name="t">比較先（ｔｏ）</param>
  ''' <returns>変更必要：True</returns>
  Private Function DntoF(ByVal b As Long, ByVal t As Long) As Boolean
    ' Rounds t down. Example: Buip=20 and t=119 give 100.
    Dim r As Long = t Mod Buip
    If r = 0 Then Return (b <> t)
    Return (b <> t - r)
  End Function
#End Region
End Class

''' <summary>バックアップイベント通知用インナークラス</summary>
Friend Class Phase
  Friend jb As BWPhase
  ''' <summary>
  ''' Each instance starts with its own empty list; the list constructor replaces it with the
  ''' caller's list.
  ''' </summary>
  Friend wcmds As New List(Of Wcmd)
  ''' <summary>
  ''' Step total for the phase, filled by setcc according to jb.
  ''' </summary>
  Friend cnt As Integer      'DEの場合は、事前に件数取得が必要
  Friend Sid As Integer

  ''' <summary>
  ''' jb and Sid are assigned before setcc because setcc reads both.
  ''' </summary>
  Public Sub New(ByVal j As BWPhase, ByVal id As Integer)
    jb = j
    Sid = id
    setcc()
  End Sub

  ''' <summary>
  ''' Sid stays 0 in this form.
  ''' </summary>
  Public Sub New(ByVal id As Integer, ByVal ps As String)
    jb = BWPhase.DD
    Add(id, ps)
  End Sub

  ''' <summary>
  ''' Every call appends one DD entry and recounts, so for DD phases cnt tracks wcmds.Count.
  ''' </summary>
  Public Sub Add(ByVal id As Integer, ByVal ps As String)
    wcmds.Add(New Wcmd(id, Faction.DD, ps, ""))
    setcc()
  End Sub

  ''' <summary>
  ''' Keeps the caller's list itself, and cnt is its size at this moment; items the caller adds
  ''' later are not counted.
  ''' </summary>
  Public Sub New(ByVal lst As List(Of Wcmd))
    jb = BWPhase.Auto
    Sid = -1
    wcmds = lst
    setcc()
  End Sub

  Public Sub New(ByVal j As BWPhase)
    jb = j
    Sid = -1
    setcc()
  End Sub

  ''' <summary>
  ''' Several branches add onto cnt with +=, so the totals assume cnt is still 0, as it is on the
  ''' first call from a constructor; phases with no case leave cnt unchanged.
  ''' </summary>
  Private Sub setcc()
    Select Case jb
      Case BWPhase.DD, BWPhase.Auto
        cnt = wcmds.Count
      Case BWPhase.ABoot, BWPhase.Full, BWPhase.Ma, BWPhase.DV
        ' A Sid of -1 sums the counts of every entry in S.ALst.
        If Sid < 0 Then     '単一ＩＤ以外 
          For i As Integer = 0 To S.ALst.Count - 1
            cnt += S.ALst(i).Cnt
          Next
        Else
          Dim sf As SFinfo = Nothing
          ' When GetSF finds no entry, cnt keeps its previous value.
          If S.GetSF(Sid, sf) Then
            cnt = sf.Cnt
          End If
        End If

      Case BWPhase.DE
        ' Counts files in the deletion folders through GetDC: the drag-and-drop folder only when
        ' S.DDE > 0, and each S.ALst entry only when its DE > 0.
        If S.DDE > 0 Then
          cnt = GetDC(Cmb(S.Btp.Pas, "ドラッグ＆ドロップ", "削除データ(BT)"), "*")
        End If
        For i As Integer = 0 To S.ALst.Count - 1
          If S.ALst(i).DE > 0 Then
            cnt += GetDC(Cmb(S.Btp.Pas, S.ALst(i).Title, "削除データ(BT)"), "*")
          End If
        Next

      Case BWPhase.Mi_pre
        cnt = Mi.WLst.Count
      Case BWPhase.Mi_nx
        cnt = 0
    End Select
  End Sub

  Public Overrides Function ToString() As String
    Return ToStrEx(jb) & _
            " ID=" & Sid.ToString & _
            " Cmds=" & wcmds.Count.ToString & _
            " cnt=" & cnt.ToString
  End Function
End Class

''' <summary>BackupWorker用プログレス情報クラス＜更新用　コール元排他制御対象＞</summary>
Friend Class BWPrgre

  ''' <summary>
  ''' TU, MU and FU increment these fields with Interlocked and take no lock, so the reader lock
  ''' orders nothing against them; one read stays consistent, but two separate reads can straddle an
  ''' update.
  ''' </summary>
  Private t As Integer                                    'total
  Private m As Integer                                    'skipped ※達成には含めない
  Private f As Integer                                    '成功分
  Private rwl As New System.Threading.ReaderWriterLock    'Accessor同士はロックするがUpdateはロックしないよう制御

  Friend ReadOnly Property Total As Integer
    Get
      Try
        rwl.AcquireReaderLock(-1)
        Return t
      Finally
        rwl.ReleaseReaderLock()
      End Try
    End Get
  End Property

  ''' <summary>
  ''' Includes skipped items as well as successes.
  ''' </summary>
  Friend ReadOnly Property Count As Integer
    Get
      Try
        rwl.AcquireReaderLock(-1)
        Return m + f
      Finally
        rwl.ReleaseReaderLock()
      End Try
    End Get
  End Property

  Friend ReadOnly Property FCount As Integer
    Get
      Try
        rwl.AcquireReaderLock(-1)
        Return f
      Finally
        rwl.ReleaseReaderLock()
      End Try
    End Get
  End Property

  Friend ReadOnly Property Par As Integer
    Get
      Try
        rwl.AcquireReaderLock(-1)
        ' Percentage of successes among non-skipped items. Example: t=10, m=2, f=3 gives c=8 and
        ' 37.5, which CInt rounds to the even 38; c<=0 gives 0, and f>=c gives 100.
        Dim c As Integer = t - m
        If c <= 0 Then
          Return 0
        ElseIf c > f Then
          Return CInt(f / c * 100)
        Else
          Return 100
        End If
      Finally
        rwl.ReleaseReaderLock()
      End Try
    End Get
  End Property

  Friend Sub TU()  'TotalUP
    Threading.Interlocked.Increment(t)
  End Sub

  Friend Sub MU()  'mUP
    Threading.Interlocked.Increment(m)
  End Sub

  Friend Sub FU()  'fUP
    Threading.Interlocked.Increment(f)
  End Sub

  Friend Function ToCount() As String
    ' Count and Total each take their own lock, so the pair can come from different moments.
    Return Count.ToString & " / " & Total
  End Function

  Public Overrides Function ToString() As String
    Try
      rwl.AcquireReaderLock(-1)
      If t = 0 Then Return "(処理: なし)"
      ' Reports successes over the total; skipped items appear in neither number.
      Return "(処理: " & f.ToString & _
              "件 / 対象: " & t.ToString & _
              "件)"
    Finally
      rwl.ReleaseReaderLock()
    End Try
  End Function

End Class

''' <summary>BackupWorker用プログレス情報クラス   ＜転送容量単位＞＜更新用　コール元排他制御対象＞</summary>
Friend Class BWPrgreF
  Private tr As Long    'total
  Private tt As Long    '成功分
  Private rwl As New System.Threading.ReaderWriterLock    'Accessor同士はロックするがUpdateはロックしないよう制御

  ''' <summary>
  ''' R and T each take a separate reader lock, so a caller reading both can get values from two
  ''' different UD calls.
  ''' </summary>
  Friend ReadOnly Property R() As Long
    Get
      Try
        rwl.AcquireReaderLock(-1)
        Return tr
      Finally
        rwl.ReleaseReaderLock()
      End Try
    End Get
  End Property

  Friend ReadOnly Property T() As Long
    Get
      Try
        rwl.AcquireReaderLock(-1)
        Return tt
      Finally
        rwl.ReleaseReaderLock()
      End Try
    End Get
  End Property

  ''' <summary>
  ''' Both values are written under a single writer lock, which waits for current readers to finish.
  ''' </summary>
  Public Sub UD(ByVal r As Long, ByVal t As Long)
    Try
      rwl.AcquireWriterLock(-1)
      tr = r
      tt = t
    Finally
      rwl.ReleaseWriterLock()
    End Try
  End Sub
End Class

''' <summary>BackupWorker用メッセージ更新用クラス(更新用　コール元排他制御対象)</summary>
Friend Class BWPrgreM
  Private s As WCStat
  Private m1 As String
  Private m2 As String
  Private t As String
  Private rwl As New System.Threading.ReaderWriterLock    'Accessor同士はロックするがUpdateはロックしないよう制御

  Friend ReadOnly Property Cst() As WCStat
    Get
      Try
        rwl.AcquireReaderLock(-1)
        Return s
      Finally
        rwl.ReleaseReaderLock()
      End Try
    End Get
  End Property

  Friend ReadOnly Property Msg1() As String
    Get
      Try
        rwl.AcquireReaderLock(-1)
        Return m1
      Finally
        rwl.ReleaseReaderLock()
      End Try
    End Get
  End Property

  Friend ReadOnly Property Msg2() As String
    Get
      Try
        rwl.AcquireReaderLock(-1)
        Return m2
      Finally
        rwl.ReleaseReaderLock()
      End Try
    End Get
  End Property

  Friend ReadOnly Property Title() As String
    Get
      Try
        rwl.AcquireReaderLock(-1)
        Return t
      Finally
        rwl.ReleaseReaderLock()
      End Try
    End Get
  End Property

  ''' <summary>
  ''' UD is the only writer, and it writes all four fields under one writer lock.
  ''' </summary>
  Public Sub UD(ByVal title As String, ByVal stat As WCStat, ByVal m1 As String, ByVal m2 As String)
    Try
      rwl.AcquireWriterLock(-1)
      t = title
      s = stat
      Me.m1 = m1
      Me.m2 = m2
    Finally
      rwl.ReleaseWriterLock()
    End Try
  End Sub

  Public Overrides Function ToString() As String
    ' A single reader lock covers every field, so the text always matches one UD call.
    Try
      rwl.AcquireReaderLock(-1)
      Return ToStrEx(s) & _
             " " & t & _
             " :: " & m1 & " " & m2
    Finally
      rwl.ReleaseReaderLock()
    End Try
  End Function

End Class
