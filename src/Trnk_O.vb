Option Explicit On
Option Infer Off
Imports System.IO, System.Threading, Microsoft.Win32, System.Text
Imports System.Drawing.Drawing2D, System.Drawing.Text
Imports System.ComponentModel

''' <summary>
''' Shows the progress of background work. The constructor enables double buffering and sets fonts,
''' brushes and string formats for the display members, with several members sharing the same
''' StringFormat, brush and font objects. Prgress copies each BWResault from a ProgressChanged event
''' into those members, and Tmr_Stop sets a cancel flag after which further reports are ignored.
''' </summary>
Friend Class Trnk_O
#Region "Initializer"

    Public Sub New()
        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' Both styles together paint through an off-screen buffer inside WM_PAINT, which reduces
        ' flicker on frequent updates.
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        With m1
            .Font = New Font(bt_fnt, 9.75!, FontStyle.Bold)
            .br = Brushes.White
            .sf = New StringFormat
            .sf.Trimming = StringTrimming.EllipsisPath
        End With
        With m2
            .sf = m1.sf
            .br = m1.br
            .Font = m1.Font
        End With
        With m_Title
            .Font = New Font(bt_fnt, 12!, FontStyle.Bold)
            .br = Brushes.Orange
            .sf = m1.sf
        End With
        With pbrC
            .Font = New Font(bt_fnt, 9.75!, FontStyle.Bold)
            .br = m1.br
            .sf = New StringFormat
            .sf.Alignment = StringAlignment.Far
            .sf.LineAlignment = StringAlignment.Near
        End With
    End Sub
    ''' <summary>
    ''' Set only by Tmr_Stop; once True, Prgress drops all later reports so the cancellation title
    ''' stays visible.
    ''' </summary>
    Dim can As Boolean
    Friend Sub Tmr_Stop()
        can = True
        m_Title.R("キャンセル処理中")
    End Sub
    Public Sub Prgress(ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        If can Then Exit Sub
        ' A UserState of Nothing is skipped, but any non-BWResault object makes CType throw.
        Dim BWR As BWResault = CType(e.UserState, BWResault)
        If BWR Is Nothing Then Exit Sub
        With BWR
            FPrg.R(.fpr.R, .fpr.T)
            m_Title.R(.prm.Title)
            m1.R(.prm.Msg1)
            m2.R(.prm.Msg2)
            m_Icn.R(.prm.Cst)
            pbr.R(.prc)
            pbrC.R(.prc.ToCount)
        End With
    End Sub

#End Region
End Class
