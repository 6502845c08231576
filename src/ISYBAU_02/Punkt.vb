' Holds six text elements for XmlSerializer and serves as the repeated Punkt entries in Knoten's
' list.
Imports System.Xml.Serialization

Namespace ISYBAU_02

<XmlRoot(ElementName:="Punkt", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Punkt
    ''' <summary>
    ''' Rechtswert, Hochwert and Punkthoehe are strings, so decimal separators and precision from
    ''' the file are preserved exactly; parse them with a fixed culture before any calculation,
    ''' since the class itself performs no validation.
    ''' </summary>
    <XmlElement(ElementName:="Rechtswert", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Rechtswert As String
    <XmlElement(ElementName:="Hochwert", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Hochwert As String
    <XmlElement(ElementName:="Punkthoehe", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Punkthoehe As String
    <XmlElement(ElementName:="PunktattributAbwasser", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property PunktattributAbwasser As String
    <XmlElement(ElementName:="Hoehengenauigkeitsstufe", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Hoehengenauigkeitsstufe As String
    <XmlElement(ElementName:="Lagegenauigkeitsstufe", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Lagegenauigkeitsstufe As String
End Class

End Namespace
