' Wraps the single Punktkennung text element so XmlSerializer can read and write it as the
' Anschlusspunkt child of Knoten.
Imports System.Xml.Serialization

Namespace ISYBAU_02

<XmlRoot(ElementName:="Anschlusspunkt", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Anschlusspunkt
    <XmlElement(ElementName:="Punktkennung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Punktkennung As String
End Class

End Namespace
