' Maps part of an inspection-data XML format onto plain classes so that
' System.Xml.Serialization.XmlSerializer can read and write it.
' InspizierteAbwassertechnischeAnlage holds one OptischeInspektion, which in turn holds a Knoten
' and a Rohrleitung element. RGrunddaten and RZustand are separate element shapes. Every element
' is bound to the same Identifikation namespace. The classes have no logic, so all values pass
' through as text, and any checking is left to the calling code.
Imports System.Xml.Serialization

Namespace ISYBAU_02

    ''' <summary>
    ''' XmlRoot only sets the element name when this class is the root type given to XmlSerializer.
    ''' When it is nested, the XmlElement attribute on the parent's property decides the name
    ''' instead.
    ''' </summary>
    <XmlRoot(ElementName:="OptischeInspektion", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Class OptischeInspektion
        ''' <summary>
        ''' Every element in the file names the same namespace URI. If an input document uses a
        ''' different URI, its elements are not matched: they are skipped and the property stays
        ''' Nothing, with no exception.
        ''' </summary>
        <XmlElement(ElementName:="Auftragskennung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Auftragskennung As String
        ''' <summary>
        ''' Dates, times and temperatures are typed as String, so the serializer never parses them.
        ''' A value like "2003-05-12" or "12.05.2003" round-trips unchanged, and callers must parse
        ''' and validate it themselves.
        ''' </summary>
        <XmlElement(ElementName:="Inspektionsdatum", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Inspektionsdatum As String
        <XmlElement(ElementName:="Inspektionsverfahren", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Inspektionsverfahren As String
        <XmlElement(ElementName:="NameUntersucher", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property NameUntersucher As String
        <XmlElement(ElementName:="Uhrzeit", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Uhrzeit As String
        <XmlElement(ElementName:="Wetter", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Wetter As String
        <XmlElement(ElementName:="Temperatur", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Temperatur As String
        <XmlElement(ElementName:="Reinigung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Reinigung As String
        <XmlElement(ElementName:="Wasserhaltung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Wasserhaltung As String
        <XmlElement(ElementName:="VideoSpeichermedium", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property VideoSpeichermedium As String
        <XmlElement(ElementName:="Videoablagereferenz", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Videoablagereferenz As String
        ''' <summary>
        ''' Knoten and Rohrleitung are nested complex elements. If either is absent from the XML,
        ''' the property is Nothing, so code reading an inspection must null-check both before using
        ''' them.
        ''' </summary>
        <XmlElement(ElementName:="Knoten", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Knoten As Knoten
        <XmlElement(ElementName:="Rohrleitung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Rohrleitung As Rohrleitung
        ''' <summary>
        ''' A Nothing string property is left out entirely on write. An empty string is written as
        ''' an empty element and reads back as "" rather than Nothing.
        ''' </summary>
        <XmlElement(ElementName:="Bemerkung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Bemerkung As String
    End Class

    ''' <summary>
    ''' This class is the outer wrapper: reading it fills Lage and then reaches the inspection
    ''' details through the OptischeInspektion property.
    ''' </summary>
    <XmlRoot(ElementName:="InspizierteAbwassertechnischeAnlage", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Class InspizierteAbwassertechnischeAnlage
        <XmlElement(ElementName:="Objektbezeichnung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Objektbezeichnung As String
        <XmlElement(ElementName:="Anlagentyp", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Anlagentyp As String
        <XmlElement(ElementName:="Lage", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Lage As Lage
        ''' <summary>
        ''' The property has the same name as its class. That is legal in VB, but inside this class
        ''' the bare name refers to the property, not the type.
        ''' </summary>
        <XmlElement(ElementName:="OptischeInspektion", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property OptischeInspektion As OptischeInspektion
    End Class

    <XmlRoot(ElementName:="RGrunddaten", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Class RGrunddaten
        ''' <summary>
        ''' The inflow and outflow node references are free-text keys. Nothing here checks that they
        ''' match any Knoten element elsewhere in the document.
        ''' </summary>
        <XmlElement(ElementName:="KnotenZulauf", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property KnotenZulauf As String
        <XmlElement(ElementName:="KnotenZulaufTyp", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property KnotenZulaufTyp As String
        <XmlElement(ElementName:="KnotenAblauf", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property KnotenAblauf As String
        <XmlElement(ElementName:="KnotenAblaufTyp", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property KnotenAblaufTyp As String
        <XmlElement(ElementName:="HerkunftProfilmasse", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property HerkunftProfilmasse As String
        ''' <summary>
        ''' Profile height and width are kept as text, so a missing unit or a decimal comma is
        ''' passed through as-is.
        ''' </summary>
        <XmlElement(ElementName:="Profilhoehe", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Profilhoehe As String
        <XmlElement(ElementName:="Profilbreite", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Profilbreite As String
        <XmlElement(ElementName:="Profilart", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Profilart As String
        <XmlElement(ElementName:="HerkunftMaterial", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property HerkunftMaterial As String
        <XmlElement(ElementName:="Material", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Material As String
        <XmlElement(ElementName:="ArtAuskleidung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property ArtAuskleidung As String
        <XmlElement(ElementName:="Kanalart", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Kanalart As String
        ''' <summary>
        ''' Anschlussdaten is the only nested object in RGrunddaten, and it is Nothing when the
        ''' element is missing.
        ''' </summary>
        <XmlElement(ElementName:="Anschlussdaten", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Anschlussdaten As Anschlussdaten
    End Class

    ''' <summary>
    ''' RZustand describes one condition entry. Any list of entries is handled by whatever type
    ''' holds it, not by this class.
    ''' </summary>
    <XmlRoot(ElementName:="RZustand", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Class RZustand
        <XmlElement(ElementName:="Station", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Station As String
        <XmlElement(ElementName:="Timecode", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Timecode As String
        <XmlElement(ElementName:="InspektionsKode", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property InspektionsKode As String
        <XmlElement(ElementName:="Charakterisierung1", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Charakterisierung1 As String
        <XmlElement(ElementName:="Kommentar", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Kommentar As String
        <XmlElement(ElementName:="Verbindung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Verbindung As String
        ''' <summary>
        ''' Although named as numeric, both quantification fields are strings. A non-numeric value
        ''' therefore deserializes without error and only fails where a caller converts it.
        ''' </summary>
        <XmlElement(ElementName:="Quantifizierung1Numerisch", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Quantifizierung1Numerisch As String
        ''' <summary>
        ''' PositionVon and PositionBis are independent strings. No ordering between them is
        ''' enforced, so an entry with only PositionVon set stays valid here.
        ''' </summary>
        <XmlElement(ElementName:="PositionVon", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property PositionVon As String
        <XmlElement(ElementName:="PositionBis", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property PositionBis As String
        ''' <summary>
        ''' Klassifizierung is a nested element, and it is Nothing when the entry has none.
        ''' </summary>
        <XmlElement(ElementName:="Klassifizierung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Klassifizierung As Klassifizierung
        <XmlElement(ElementName:="Charakterisierung2", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Charakterisierung2 As String
        <XmlElement(ElementName:="Fotodatei", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Fotodatei As String
        <XmlElement(ElementName:="FotoSpeichermedium", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property FotoSpeichermedium As String
        <XmlElement(ElementName:="Fotonummer", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Fotonummer As String
        ''' <summary>
        ''' Streckenschaden and StreckenschadenLfdNr are not cross-checked, so either can appear
        ''' without the other.
        ''' </summary>
        <XmlElement(ElementName:="Streckenschaden", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Streckenschaden As String
        <XmlElement(ElementName:="StreckenschadenLfdNr", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property StreckenschadenLfdNr As String
        <XmlElement(ElementName:="Quantifizierung2Numerisch", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Quantifizierung2Numerisch As String
        ''' <summary>
        ''' Like every string property here, GrundAbbruch is omitted on write when Nothing, so most
        ''' entries carry no such element at all.
        ''' </summary>
        <XmlElement(ElementName:="GrundAbbruch", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property GrundAbbruch As String
    End Class

End Namespace
