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
End Enum
