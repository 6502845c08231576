' Adds one nesting level so that Geometriedaten is read from and written inside a Geometrie
' element rather than directly under its owner.
Imports System.Xml.Serialization

Namespace ISYBAU_02

<XmlRoot(ElementName:="Geometrie", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Geometrie
    <XmlElement(ElementName:="Geometriedaten", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Geometriedaten As Geometriedaten
End Class

End Namespace
