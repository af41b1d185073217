' Log record for one operation, serialized to XML under the element names on its fields. The
' constructor stamps the current time and a DialogResult.None status. EJ sets the final result,
' and EJ, AJ and SAdd append report text or detail lines.
Option Compare Text
Imports System.Windows.Forms

Public Class VrLgItm


    Sub New()

    End Sub
    Sub New(ByVal ti As String, ByVal rp As String, ByVal id As Integer)
        Me.title = ti
        Me.rprt = rp
        Me.dt = Now
        Me.No = id
        Me.status = DialogResult.None
    End Sub

    Public Sub EJ(ByVal res As DialogResult, ByVal rp As String)
        Me.status = res
        ' EJ separates its text with a blank line, while AJ uses a single line break.
        Me.rprt = Me.rprt & vbNewLine & vbNewLine & rp
    End Sub
    Public Sub AJ(ByVal rp As String)
        Me.rprt = Me.rprt & vbNewLine & rp
    End Sub

    Public Sub SAdd(ByVal srp As String)

        ' rLst stays Nothing until the first detail line.
        If Me.rLst Is Nothing Then Me.rLst = New List(Of String)
        Me.rLst.Add(srp)
    End Sub

    <Xml.Serialization.XmlElement("No")> Public No As Integer
    <Xml.Serialization.XmlElement("日時")> Public dt As DateTime
    <Xml.Serialization.XmlElement("タイトル")> Public title As String
    <Xml.Serialization.XmlElement("結果")> Public status As DialogResult
    <Xml.Serialization.XmlElement("レポート")> Public rprt As String
    <Xml.Serialization.XmlElement("詳細")> Public rLst As List(Of String)
End Class
