' Groups a Knoten and a Kanten object under one element for XmlSerializer; the same Knoten class
' is also used directly on AbwassertechnischeAnlage, so both places share one shape.
Imports System.Xml.Serialization

Namespace ISYBAU_02

<XmlRoot(ElementName:="Geometriedaten", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Geometriedaten
    <XmlElement(ElementName:="Knoten", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Knoten As Knoten
    <XmlElement(ElementName:="Kanten", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Kanten As Kanten
End Class

End Namespace
