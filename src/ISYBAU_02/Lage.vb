Imports System.Xml.Serialization

Namespace ISYBAU_02

''' <summary>
''' XmlSerializer maps this class to a Lage element and each property to a child element in the same
''' namespace; a property left Nothing is omitted when writing.
''' </summary>
<XmlRoot(ElementName:="Lage", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Lage
    ''' <summary>
    ''' Keys and names are separate strings; nothing here checks that a key matches its name.
    ''' </summary>
    <XmlElement(ElementName:="Strassenschluessel", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Strassenschluessel As String
    <XmlElement(ElementName:="Strassenname", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Strassenname As String
    ''' <summary>
    ''' Held as String, so a key with leading zeros or letters keeps its exact text through a read
    ''' and write.
    ''' </summary>
    <XmlElement(ElementName:="Ortsteilschluessel", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Ortsteilschluessel As String
    <XmlElement(ElementName:="Ortsteilname", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Ortsteilname As String
    ''' <summary>
    ''' The serializer neither parses nor validates this text.
    ''' </summary>
    <XmlElement(ElementName:="LageOberflaeche", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property LageOberflaeche As String
End Class

End Namespace
