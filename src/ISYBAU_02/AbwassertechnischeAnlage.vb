' Maps one element of the Identifikation namespace to an object for XmlSerializer, holding text
' values alongside nested Knoten, Kante, Lage, Geometrie and Umweltparameter objects. When
' reading, each child element fills the property whose XmlElement name matches it. A missing
' element leaves its property Nothing, and when writing, a property that is Nothing produces no
' element.
Imports System.Xml.Serialization

Namespace ISYBAU_02

''' <summary>
''' XmlRoot applies only when this class is serialized as the document root; when it is nested, the
''' element name comes from the parent property's XmlElement attribute.
''' </summary>
<XmlRoot(ElementName:="AbwassertechnischeAnlage", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class AbwassertechnischeAnlage
    <XmlElement(ElementName:="Objektbezeichnung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Objektbezeichnung As String
    <XmlElement(ElementName:="Objektart", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Objektart As String
    <XmlElement(ElementName:="AlteObjektbezeichnung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property AlteObjektbezeichnung As String
    <XmlElement(ElementName:="Entwaesserungsart", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Entwaesserungsart As String
    <XmlElement(ElementName:="Knoten", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Knoten As Knoten
    <XmlElement(ElementName:="Lage", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Lage As Lage
    <XmlElement(ElementName:="Geometrie", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Geometrie As Geometrie
    <XmlElement(ElementName:="Status", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Status As String
    <XmlElement(ElementName:="Kante", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Kante As Kante
    <XmlElement(ElementName:="Umweltparameter", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Umweltparameter As Umweltparameter
    <XmlElement(ElementName:="Kommentar", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Kommentar As String
End Class

End Namespace
