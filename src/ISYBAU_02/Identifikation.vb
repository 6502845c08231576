' Maps an XML inspection exchange document onto plain classes for
' System.Xml.Serialization.XmlSerializer, with Identifikation as the root, Datenkollektive beneath
' it, and a Zustandsdatenkollektiv that lists inspected facilities and a Filme block of video
' records. Each Film ties a name and references to frame timing, an Offset pair and a FilmObjekt,
' while Rohrleitung describes one pipe and its inspection run. The classes hold no logic. The
' serializer fills them by matching each element name together with the one namespace given on
' every attribute, so an element with another name or namespace is skipped and its property stays
' Nothing. Every leaf value is kept as text, which leaves parsing of numbers, dates and the
' bracketed patterns to callers.
Imports System.Xml.Serialization

Namespace ISYBAU_02
''' <summary>
''' Klasse eigetragene Rohrleitung im gesamten Leitungsnetz
''' </summary>
<XmlRoot(ElementName:="Rohrleitung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Rohrleitung
    ''' <summary>
    ''' <para>Kodierung zur eindeutigen Identifikation der Rohrleitungstypen für HuB</para>
    ''' </summary>
    ''' <remarks>Pattern: [P]&lt;HuB-Kodierung&gt;<para> welche als Gruppe anzulegen ist (siehe interne Anlage ISYBAU-LV)</para></remarks>
    <XmlElement(ElementName:="Rohrleitungstyp", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Rohrleitungstyp As String

    ''' <summary>
    ''' <para>Information über die Art der Inspektionsfahrt</para>
    ''' </summary>
    <XmlElement(ElementName:="Inspektionsrichtung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Inspektionsrichtung As String

    ''' <summary>
    ''' <para>Angaben zum Bezugspunkt der Rohrleitung und den zugehörigen Lagekoordinaten nach Angabe des Auftraggebers.</para>
    ''' </summary>
    ''' <remarks>Pattern: [S]&lt;Bezugspunkt der Inspektionsdistanz&gt;ordinate[Y]&lt;Y-Wert [m]&gt;[X]&lt;X-Wert [m]&gt;[M]&lt;Maßstab als Quotient&gt;</remarks>
    <XmlElement(ElementName:="BezugspunktLage", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property BezugspunktLage As String

    ''' <summary>
    ''' <para>Die Inspektionslänge L in Metern ist die vom Video erfasste Länge. Sie wird entlang des Gerätewagentransportes gemessen und als Bogenabwicklung angegeben.</para>
    ''' </summary>
    ''' <remarks>Pattern: [LI]&lt;Inspektionslänge [m](Dezimal: .)&gt;</remarks>
    <XmlElement(ElementName:="Inspektionslaenge", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Inspektionslaenge As String

    ''' <summary>
    ''' Verfahren, mit welchem Videoaufnahmen (zeitgleich) durchgeführt wurden.
    ''' </summary>
    ''' <remarks>Wert: &lt;Verfahren&gt;</remarks>
    <XmlElement(ElementName:="Inspektionsart", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Inspektionsart As String

    ''' <summary>
    ''' <para>Art der Videoreferenz als wichtige Voraussetzung zur räumlichen Lokalisation der Schäden.</para>
    ''' </summary>
    ''' <remarks>Pattern: [R]&lt;Videoreferenz&gt;[N]&lt;Leerstandsformel&gt;[Z]&lt;Mess-Zählwerk&gt;[W]&lt;Leerstandsformel&gt;[T]&lt;Messleerung&gt;</remarks>
    <XmlElement(ElementName:="ArtVideoreferenz", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property ArtVideoreferenz As String

    ''' <summary>
    ''' <para>Grunddaten der Rohrleitung</para>
    ''' </summary>
    <XmlElement(ElementName:="RGrunddaten", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property RGrunddaten As RGrunddaten

    ''' <summary>
    ''' <para>Angaben zu den Inspektionsdaten einer Rohrleitung.</para>
    ''' </summary>
    <XmlElement(ElementName:="Inspektionsdaten", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Inspektionsdaten As Inspektionsdaten

    ''' <summary>
    ''' <para>Zustandsbewertungen der Rohrleitung gemäß aktueller Rili-SW-Norm.</para>
    ''' </summary>
    <XmlElement(ElementName:="Bewertung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Bewertung As Bewertung

End Class
' –––––––HuB Klassen für Video––––––––––

<XmlRoot(ElementName:="Frame", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Frame
    ''' <summary>
    ''' The frame rate and the start and end values stay strings exactly as they appear in the XML,
    ''' so a caller that needs arithmetic must parse them itself. An absent element leaves the
    ''' property Nothing rather than zero.
    ''' </summary>
    <XmlElement(ElementName:="fps", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Fps As String
    <XmlElement(ElementName:="Start", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Start As String
    ''' <summary>
    ''' Nothing here checks that Ende lies after Start, because both are unparsed text.
    ''' </summary>
    <XmlElement(ElementName:="Ende", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Ende As String
End Class
''' <summary>
''' Pairs a TcFrameNr with an MPEGFrameNr as two raw strings, and no conversion or check relates the
''' two numbers to each other.
''' </summary>
<XmlRoot(ElementName:="Offset", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Offset
    <XmlElement(ElementName:="TcFrameNr", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property TcFrameNr As String
    <XmlElement(ElementName:="MPEGFrameNr", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property MPEGFrameNr As String
End Class
''' <summary>
''' Produces an Offsets element wrapping an Offset child. The property is single-valued, unlike
''' Filme.Film, so it holds one Offset object.
''' </summary>
<XmlRoot(ElementName:="Offsets", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Offsets
    <XmlElement(ElementName:="Offset", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Offset As Offset
End Class
''' <summary>
''' Holds three text fields for an object shown in a film. Its Inspektionsrichtung is a separate
''' string from Rohrleitung.Inspektionsrichtung, and nothing keeps the two in agreement.
''' </summary>
<XmlRoot(ElementName:="FilmObjekt", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class FilmObjekt
    <XmlElement(ElementName:="Objektbezeichnung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Objektbezeichnung As String
    <XmlElement(ElementName:="Typ", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Typ As String
    <XmlElement(ElementName:="Inspektionsrichtung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Inspektionsrichtung As String
End Class
<XmlRoot(ElementName:="FilmObjekte", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class FilmObjekte
    ''' <summary>
    ''' Like Offsets, this wrapper exposes a single FilmObjekt object rather than a list.
    ''' </summary>
    <XmlElement(ElementName:="FilmObjekt", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property FilmObjekt As FilmObjekt
End Class
''' <summary>
''' Represents one film record. Frame, Offsets and FilmObjekte are nested objects that remain
''' Nothing when their elements are missing, so reading a path such as Film.Offsets.Offset.TcFrameNr
''' needs a check at each level.
''' </summary>
<XmlRoot(ElementName:="Film", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Film
    ''' <summary>
    ''' Filmname, Auftragskennung and Videoablagereferenz are copied verbatim, and no format or
    ''' uniqueness is enforced on them.
    ''' </summary>
    <XmlElement(ElementName:="Filmname", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Filmname As String
    <XmlElement(ElementName:="Auftragskennung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Auftragskennung As String
    <XmlElement(ElementName:="Videoablagereferenz", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Videoablagereferenz As String
    <XmlElement(ElementName:="Frame", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Frame As Frame
    <XmlElement(ElementName:="Offsets", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Offsets As Offsets
    <XmlElement(ElementName:="FilmObjekte", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property FilmObjekte As FilmObjekte
End Class
<XmlRoot(ElementName:="Filme", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Filme
    ''' <summary>
    ''' XmlElement on a List makes each Film element a direct child of Filme with no extra wrapper
    ''' element around the items, and the list keeps the films in document order.
    ''' </summary>
    <XmlElement(ElementName:="Film", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Film As List(Of Film)
End Class
''' <summary>
''' Groups the condition data: one Kennung, the Auftraege block, the inspected facilities and the
''' films.
''' </summary>
<XmlRoot(ElementName:="Zustandsdatenkollektiv", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Zustandsdatenkollektiv
    <XmlElement(ElementName:="Kennung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Kennung As String
    <XmlElement(ElementName:="Auftraege", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Auftraege As Auftraege
    ''' <summary>
    ''' As with Filme.Film, repeated InspizierteAbwassertechnischeAnlage elements sit directly under
    ''' Zustandsdatenkollektiv and are collected into this list in document order.
    ''' </summary>
    <XmlElement(ElementName:="InspizierteAbwassertechnischeAnlage", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property InspizierteAbwassertechnischeAnlage As List(Of InspizierteAbwassertechnischeAnlage)
    <XmlElement(ElementName:="Filme", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Filme As Filme
End Class
''' <summary>
''' Holds header text plus the master-data and condition-data groups. Either group property is
''' Nothing when its element is absent from the input.
''' </summary>
<XmlRoot(ElementName:="Datenkollektive", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Datenkollektive
    <XmlElement(ElementName:="Datenstatus", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Datenstatus As String
    ''' <summary>
    ''' Erstellungsdatum is stored as text, not DateTime, so no date format is validated during
    ''' deserialization.
    ''' </summary>
    <XmlElement(ElementName:="Erstellungsdatum", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Erstellungsdatum As String
    <XmlElement(ElementName:="Kommentar", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Kommentar As String
    ''' <summary>
    ''' Kennungen, Stammdatenkollektiv and Zustandsdatenkollektiv are deserialized independently,
    ''' and no code here links the Kennung values they contain.
    ''' </summary>
    <XmlElement(ElementName:="Kennungen", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Kennungen As Kennungen
    <XmlElement(ElementName:="Stammdatenkollektiv", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Stammdatenkollektiv As Stammdatenkollektiv
    <XmlElement(ElementName:="Zustandsdatenkollektiv", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Zustandsdatenkollektiv As Zustandsdatenkollektiv
End Class
''' <summary>
''' XmlRoot lets an XmlSerializer built for this type read a document whose root element is
''' Identifikation in the declared namespace. If the root has another name or namespace, Deserialize
''' throws InvalidOperationException instead of returning an empty object.
''' </summary>
<XmlRoot(ElementName:="Identifikation", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Identifikation
    ''' <summary>
    ''' Version is taken as plain text, and the class does not branch on its value.
    ''' </summary>
    <XmlElement(ElementName:="Version", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Version As String
    <XmlElement(ElementName:="Admindaten", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Admindaten As Admindaten
    ''' <summary>
    ''' Datenkollektive is the entry point to all collected data. Code walking down to films or
    ''' facilities starts here and must handle Nothing at each nested level.
    ''' </summary>
    <XmlElement(ElementName:="Datenkollektive", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Datenkollektive As Datenkollektive
    <XmlAttribute(AttributeName:="xmlns")>
    Public Property Xmlns As String
End Class

End Namespace
