' Describes one element that XmlSerializer fills from its children, mixing text values with nested
' Schacht, Anschlusspunkt, Inspektionsdaten and Bewertung objects and a list of Punkt entries.
' Knoten is reached both from AbwassertechnischeAnlage and from Geometriedaten, so a change here
' affects both XML paths.
Imports System.Xml.Serialization

Namespace ISYBAU_02

<XmlRoot(ElementName:="Knoten", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Knoten
    <XmlElement(ElementName:="KnotenTyp", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property KnotenTyp As String
    <XmlElement(ElementName:="Schacht", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Schacht As Schacht
    ''' <summary>
    ''' Because XmlElement sits on a List, each Punkt element appears directly inside Knoten with no
    ''' wrapping list element, and on writing the items come out in list order.
    ''' </summary>
    <XmlElement(ElementName:="Punkt", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Punkt As List(Of Punkt)
    <XmlElement(ElementName:="Anschlusspunkt", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Anschlusspunkt As Anschlusspunkt
    <XmlElement(ElementName:="Strang", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Strang As String
    <XmlElement(ElementName:="BezugspunktVertikal", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property BezugspunktVertikal As String
    <XmlElement(ElementName:="BezugspunktHorizontal", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property BezugspunktHorizontal As String
    <XmlElement(ElementName:="ArtVideoreferenz", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property ArtVideoreferenz As String
    <XmlElement(ElementName:="Inspektionsdaten", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Inspektionsdaten As Inspektionsdaten
    <XmlElement(ElementName:="Bewertung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Bewertung As Bewertung
End Class

End Namespace
