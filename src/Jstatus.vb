Imports System.Xml.Serialization

''' <summary>
''' Saved logs hold these labels instead of the member names, so changing a label stops older
''' journals from reading back.
''' </summary>
Public Enum Jstatus
    <XmlEnum("成功")> Suc
    <XmlEnum("エラー")> Err
    <XmlEnum("成功(警告)")> Wrr
    <XmlEnum("情報")> Info
    <XmlEnum("キャンセル")> Can
    ' Records converted from old logs (VupFrm.nLogItm): Err2 from an entry marked as log, End1 from any other.
    <XmlEnum("旧エラー")> Err2
    <XmlEnum("旧記録")> End1
End Enum
