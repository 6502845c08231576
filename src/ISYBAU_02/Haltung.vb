' Holds four text elements that XmlSerializer reads and writes without conversion.
Imports System.Xml.Serialization

Namespace ISYBAU_02

<XmlRoot(ElementName:="Haltung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Haltung
    <XmlElement(ElementName:="HaltungsFunktion", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property HaltungsFunktion As String
    ''' <summary>
    ''' Rohrlaenge is kept as a string, so the file's text round-trips unchanged and no numeric
    ''' parsing or culture formatting happens here; any arithmetic must convert it first.
    ''' </summary>
    <XmlElement(ElementName:="Rohrlaenge", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Rohrlaenge As String
    <XmlElement(ElementName:="Auskleidung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Auskleidung As String
    <XmlElement(ElementName:="MaterialAuskleidung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property MaterialAuskleidung As String
End Class

End Namespace
