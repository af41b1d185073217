' Runs a settings dialog that hosts a Cnf control in the left panel of a split container, and sets
' the title label and message text from the events that control raises. Each constructor prepares
' a different source for the shared S, Ac and Sr objects: already loaded values, XML files in a
' folder, objects passed in, or a close-only licence screen. ShwDlg and ShwShr show the dialog
' modally. The OK button and FormClosing decide the DialogResult, and they ask before unsaved
' changes in C are discarded.
Option Compare Text
Imports System.Windows.Forms
'設定画面全体を司る
Public Class CFrom

    ''' <summary>
    ''' When True, messages go to the expandable mpnl panel under a red notice, and Tlbl_Cheng
    ''' updates only the title.
    ''' </summary>
    Private lk As Boolean
    ''' <summary>
    ''' The hosted settings control; all loading, validation and saving is delegated to it.
    ''' </summary>
    Private C As Cnf

    ''' <summary>
    ''' Reads C's flag, so it is only meaningful after a constructor has created C.
    ''' </summary>
    Public ReadOnly Property SFMdf() As Boolean
        Get
            Return C.SFMdf
        End Get
    End Property
    ''' <summary>
    ''' Uses S, Ac and Sr as they already are and does not call ViewMK, so C's content is loaded
    ''' later by ShwDlg.
    ''' </summary>
    Public Sub New()

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        If Me.Font.Name <> bt_fnt Then
            Me.Font = New System.Drawing.Font(bt_fnt, Me.Font.Size)
        End If
        Me.Icon = My.Resources.cnf1

        TLbl.Font = New System.Drawing.Font(bt_fnt, 14.25!, System.Drawing.FontStyle.Bold)
        C = New Cnf
        AddHandler C.TLblChng, AddressOf Tlbl_Cheng
        AddHandler C.shChng, AddressOf shChenge
        ' Sets the title image for the current user state before any shChng event arrives.
        shChenge(Sr.User)


        SPCtnr.Panel1.Controls.Add(C)
        VLbl.Text = "ver  " & Ac.Vrsn

    End Sub
    ''' <summary>
    ''' Loads S and Ac from two XML files under ps via Cmb; if xload returns Nothing, default
    ''' instances are used. The window title then shows ps.
    ''' </summary>
    Public Sub New(ByVal ps As String)

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        If Me.Font.Name <> bt_fnt Then
            Me.Font = New System.Drawing.Font(bt_fnt, Me.Font.Size)
        End If
        Me.Icon = My.Resources.cnf1

        TLbl.Font = New System.Drawing.Font(bt_fnt, 14.25!, System.Drawing.FontStyle.Bold)
        'Appconfigデータのロード
        S = xload(GetType(SaokCnf), Cmb(ps, "BackTrunk_Bup.xml"))
        If S Is Nothing Then S = New SaokCnf
        Ac = xload(GetType(AppCnf), Cmb(ps, "BackTrunk_App.xml"))
        If Ac Is Nothing Then Ac = New AppCnf

        ' Sr is recreated here because Sr.User is read by shChenge a few lines below.
        Sr = New ShrLogic

        'Cnfコントロール生成

        C = New Cnf
        AddHandler C.TLblChng, AddressOf Tlbl_Cheng
        AddHandler C.shChng, AddressOf shChenge
        shChenge(Sr.User)

        SPCtnr.Panel1.Controls.Add(C)
        VLbl.Text = "ver  " & Ac.Vrsn
        ' Unlike the default constructor, this one loads C's content immediately.
        ViewMK()
        Me.Text = "検証モード：" & ps
    End Sub
    ''' <summary>
    ''' Takes the configuration objects directly, falls back to new ones for Nothing, and also
    ''' creates BF for the current Windows user name.
    ''' </summary>
    Public Sub New(ByVal a As AppCnf, ByVal sc As SaokCnf)

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        If Me.Font.Name <> bt_fnt Then
            Me.Font = New System.Drawing.Font(bt_fnt, Me.Font.Size)
        End If
        Me.Icon = My.Resources.cnf1

        TLbl.Font = New System.Drawing.Font(bt_fnt, 14.25!, System.Drawing.FontStyle.Bold)
        'Appconfigデータのロード
        S = sc
        If S Is Nothing Then S = New SaokCnf

        Ac = a
        If Ac Is Nothing Then Ac = New AppCnf

        Sr = New ShrLogic
        BF = New BTFrend(System.Environment.UserName)

        'Cnfコントロール生成

        C = New Cnf
        AddHandler C.TLblChng, AddressOf Tlbl_Cheng
        AddHandler C.shChng, AddressOf shChenge
        shChenge(Sr.User)

        SPCtnr.Panel1.Controls.Add(C)
        VLbl.Text = "ver  " & Ac.Vrsn
        ViewMK()

        Me.Text = "検証モード：" & S.Title
    End Sub
    ''' <summary>
    ''' True selects CnfTitle; False selects the CnfTitle_sh image.
    ''' </summary>
    Private Sub shChenge(ByVal usr As Boolean)
        If usr Then
            TLbl.Image = My.Resources.CnfTitle
        Else
            TLbl.Image = My.Resources.CnfTitle_sh
        End If
    End Sub
    ''' <summary>
    ''' Returns Cancel at once if the form is already visible, because ShowDialog on a visible form
    ''' throws. Otherwise it reloads C and appends msg_ to the title after four spaces.
    ''' </summary>
    Public Function ShwDlg(ByVal msg_ As String) As System.Windows.Forms.DialogResult
        If Me.Visible Then Return DialogResult.Cancel
        ViewMK()
        Me.Text = Me.Text & "    " & msg_
        Return Me.ShowDialog

    End Function
    Private Sub ViewMK()

        C.CLoad()
    End Sub

    ''' <summary>
    ''' Builds Cnf(sh) and wires only shChng, so title and message events from C are not handled. Sr
    ''' must already exist. The version comes from Application.ProductVersion rather than Ac.
    ''' </summary>
    Public Sub New(ByVal sh As Boolean)

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        If Me.Font.Name <> bt_fnt Then
            Me.Font = New System.Drawing.Font(bt_fnt, Me.Font.Size)
        End If
        Me.Icon = My.Resources.cnf1

        TLbl.Font = New System.Drawing.Font(bt_fnt, 14.25!, System.Drawing.FontStyle.Bold)

        'Cnfコントロール生成

        C = New Cnf(sh)
        AddHandler C.shChng, AddressOf shChenge
        shChenge(Sr.User)

        SPCtnr.Panel1.Controls.Add(C)
        ' Only a "閉じる" button remains, so this form can only be closed.
        CANBtn.Hide()
        OKBtn.Text = "閉じる"
        VLbl.Text = "ver  " & Application.ProductVersion

    End Sub
    Public Function ShwShr() As DialogResult
        Me.Text = "使用期間が終了しました。"
        TLbl.Text = "ライセンス"
        ' Loads C's licence view before the prompt text is set.
        C.ShrLoad()
        MlblChng("引き続きご使用いただける場合はライセンスをご購入ください" & vbCrLf & "(今は登録しない場合「閉じる」で終了できます。)")
        Return Me.ShowDialog
    End Function
    ''' <summary>
    ''' A Windows shutdown or C.shr closes with Ignore and no prompt. ApplicationExitCall asks only
    ''' if C.Mdf and cancels the close if the user declines. Other closes ask only when the result
    ''' is Cancel.
    ''' </summary>
    Private Sub CnfDlg_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.WindowsShutDown Then
            Me.DialogResult = Windows.Forms.DialogResult.Ignore
            Return
        End If
        If C.shr Then
            Me.DialogResult = Windows.Forms.DialogResult.Ignore
            Return
        End If
        If e.CloseReason = CloseReason.ApplicationExitCall Then
            If C.Mdf AndAlso Not MbxWyn("未保存の確認", "条件が変更されています。保存せずに終了してよろしいですか？") Then
                e.Cancel = True
            Else
                Me.DialogResult = Windows.Forms.DialogResult.Ignore

            End If
            Return
        End If
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel AndAlso C.Mdf AndAlso Not MbxWyn("未保存の確認", "条件が変更されています。保存せずに終了してよろしいですか？") Then
            e.Cancel = True
        End If

    End Sub
    ''' <summary>
    ''' No selected node and "Base" both open the general topic; an unlisted node name opens
    ''' nothing.
    ''' </summary>
    Private Sub CnfDlg_HelpButtonClicked() Handles HlpPbx.Click
        If C.TV.SelectedNode Is Nothing Then
            HlpShow("06_01_all", "")
        Else
            Select Case C.TV.SelectedNode.Name
                Case "Base"
                    HlpShow("06_01_all", "")
                Case "Bup"
                    HlpShow("06_02_01_bup", "")
                Case "SFCnf"
                    HlpShow("06_02_02_tar", "")
                Case "AB"
                    HlpShow("06_02_04_auto", "")
                Case "Ntfy"
                    HlpShow("06_03_01_try", "")
                Case "TMenu"
                    HlpShow("06_03_02_menu", "")
                Case "DCMenu"
                    HlpShow("06_03_03_icn", "")
                Case "Log"
                    HlpShow("06_04_lg", "")
                Case "ky"
                    HlpShow("06_05_lic", "")
            End Select
        End If

    End Sub
    Private Sub CFrom_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.F1 Then
            CnfDlg_HelpButtonClicked()
            e.Handled = True
        End If
    End Sub

    Private Sub CANBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CANBtn.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' If C.lic, no result is set and the form just closes. Modified settings must pass CCheck and
    ''' CSave, or the dialog stays open. DSync with S.auto gives Yes. Otherwise a True DBCheck keeps
    ''' the dialog open, else the result is Cancel.
    ''' </summary>
    Private Sub OKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBtn.Click
        Me.Cursor = Cursors.WaitCursor
        If C.lic Then
        ElseIf C.Mdf Then
            If C.CCheck Then
                If C.CSave() Then
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                Else
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            Else
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        ElseIf C.DSync AndAlso S.auto Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes
        Else
            If C.DBCheck Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        Me.Close()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The title always changes, but the message is left alone while lk is set.
    ''' </summary>
    Private Sub Tlbl_Cheng(ByVal e As BackTrunk.nnEvntArgs)
        TLbl.Text = e.NTitle
        If lk Then Return
        MlblChng(e.NMsg)

    End Sub
    Private Sub MlblChng(ByVal msg As String)

        If lk Then
            mlbl.Text = "設定修正のお願いが発生しました。以下のメッセージをお読みください。" & vbCrLf & "(下のメッセージは右側の矢印ボタンで閉じることができます。)"
            mlbl.ForeColor = Color.Red
            mexLbl.Text = msg
            pbtn.Show()
            mpnlBtn()


        Else
            mlbl.Text = msg
        End If
    End Sub

    Private Sub pbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbtn.Click
        mpnlBtn()
    End Sub
    ''' <summary>
    ''' Toggles the panel and swaps the arrow image so it shows the next action, cls when open and
    ''' opn when closed.
    ''' </summary>
    Private Sub mpnlBtn()
        mpnl.Visible = Not mpnl.Visible

        If mpnl.Visible Then
            mpnl.BringToFront()
            pbtn.Image = My.Resources.cls
        Else
            pbtn.Image = My.Resources.opn

        End If

    End Sub

End Class
