' Maps ISYBAU 0.2 damage-assessment XML onto plain classes that
' System.Xml.Serialization.XmlSerializer can read and write. Inspektionsdaten holds repeated
' KZustand and RZustand entries. Each KZustand may carry one Klassifizierung, which groups a
' Standsicherheit, a Betriebssicherheit and a Dichtheit block of string values. Every root and
' element is bound to the same XML namespace, so input elements in another namespace are not
' matched and leave their properties unset. Nearly every value is kept as text, so numbers and
' codes pass through unchanged and unchecked.
Imports System
Imports System.Collections.Generic
Imports System.Xml
Imports System.Xml.Serialization
' <Namespace>Namensraum Schäden beschreiben nach ISYBAU 0.2</Namespace>

Namespace ISYBAU_02

''' <summary>
''' XmlRoot names the element only when KZustand is the top-level object being serialized; inside
''' Inspektionsdaten, the XmlElement attribute on its list decides the name. A missing child element
''' leaves its property Nothing on reading, and properties that are Nothing are left out when
''' writing.
''' </summary>
<XmlRoot(ElementName:="KZustand", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class KZustand
    ''' <summary>
    ''' Vertikale Lage des Schadens, Wertebereich {-1.0, 1.0}
    ''' </summary>
    <XmlElement(ElementName:="VertikaleLage", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property VertikaleLage() As [String]
    ''' <summary>
    ''' Timecode is held as raw text; no time format is parsed or checked, so whatever the input
    ''' contains is passed on as is.
    ''' </summary>
    <XmlElement(ElementName:="Timecode", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Timecode() As [String]
    ''' <summary>
    ''' Zusammengesetzter Inspektionskode verschiedener Teilkodes
    ''' </summary>
    <XmlElement(ElementName:="InspektionsKode", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property InspektionsKode() As [String]
    ''' <summary>
    ''' Streckenschaden and StreckenschadenLfdNr are separate plain strings with nothing here tying
    ''' them together, so any consistency between them must be kept by the code that fills them.
    ''' </summary>
    <XmlElement(ElementName:="Streckenschaden", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Streckenschaden() As [String]
    <XmlElement(ElementName:="Kommentar", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Kommentar() As [String]
    <XmlElement(ElementName:="Charakterisierung1", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Charakterisierung1() As [String]
    <XmlElement(ElementName:="Charakterisierung2", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Charakterisierung2() As [String]
    <XmlElement(ElementName:="Schachtbereich", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Schachtbereich() As [String]
    <XmlElement(ElementName:="PositionVon", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property PositionVon() As [String]
    <XmlElement(ElementName:="PositionBis", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property PositionBis() As [String]
    ''' <summary>
    ''' Klassifizierung is the only nested object in KZustand; when its element is absent, this
    ''' property stays Nothing, so callers must check it before reaching Standsicherheit,
    ''' Betriebssicherheit or Dichtheit.
    ''' </summary>
    <XmlElement(ElementName:="Klassifizierung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Klassifizierung() As Klassifizierung
    ''' <summary>
    ''' The value is a string, not a number: "12.5" and "12,5" both deserialize unchanged, and
    ''' turning them into numbers needs an explicit, culture-aware parse by the caller.
    ''' </summary>
    <XmlElement(ElementName:="Quantifizierung1Numerisch", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Quantifizierung1Numerisch() As [String]
    <XmlElement(ElementName:="Verbindung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Verbindung() As [String]
    <XmlElement(ElementName:="Fotodatei", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Fotodatei() As [String]
    <XmlElement(ElementName:="FotoSpeichermedium", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property FotoSpeichermedium() As [String]
    <XmlElement(ElementName:="Fotonummer", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Fotonummer() As [String]
    <XmlElement(ElementName:="StreckenschadenLfdNr", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property StreckenschadenLfdNr() As [String]
    <XmlElement(ElementName:="BezeichnungSanierung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property BezeichnungSanierung() As [String]
End Class


''' <summary>
''' The five values are read and written verbatim and written in declared order; Betriebssicherheit
''' and Dichtheit follow the same five-field shape with their own element names.
''' </summary>
<XmlRoot(ElementName:="Standsicherheit", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Standsicherheit
    <XmlElement(ElementName:="SKSvAuto", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property SKSvAuto() As [String]
    <XmlElement(ElementName:="SKSvManu", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property SKSvManu() As [String]
    <XmlElement(ElementName:="SZSvAuto", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property SZSvAuto() As [String]
    <XmlElement(ElementName:="SZSeAuto", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property SZSeAuto() As [String]
    <XmlElement(ElementName:="SKSeAuto", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property SKSeAuto() As [String]
End Class


''' <summary>
''' XmlSerializer writes these members in declaration order, so Standsicherheit comes out first,
''' then MaxSZeAuto and MaxSKeAuto, then Betriebssicherheit, and Dichtheit last.
''' </summary>
<XmlRoot(ElementName:="Klassifizierung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Klassifizierung
    <XmlElement(ElementName:="Standsicherheit", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Standsicherheit() As Standsicherheit
    <XmlElement(ElementName:="MaxSZeAuto", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property MaxSZeAuto() As [String]
    <XmlElement(ElementName:="MaxSKeAuto", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property MaxSKeAuto() As [String]
    <XmlElement(ElementName:="Betriebssicherheit", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Betriebssicherheit() As Betriebssicherheit
    <XmlElement(ElementName:="Dichtheit", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Dichtheit() As Dichtheit
End Class


''' <summary>
''' Renaming a property here does not change the XML as long as its ElementName stays the same;
''' changing an ElementName stops existing documents from filling that property.
''' </summary>
<XmlRoot(ElementName:="Betriebssicherheit", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Betriebssicherheit
    <XmlElement(ElementName:="SKBvAuto", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property SKBvAuto() As [String]
    <XmlElement(ElementName:="SKBvManu", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property SKBvManu() As [String]
    <XmlElement(ElementName:="SZBvAuto", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property SZBvAuto() As [String]
    <XmlElement(ElementName:="SZBeAuto", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property SZBeAuto() As [String]
    <XmlElement(ElementName:="SKBeAuto", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property SKBeAuto() As [String]
End Class


''' <summary>
''' Each property is Nothing when its element is missing and an empty string when the element is
''' present but empty, so callers can tell those two cases apart.
''' </summary>
<XmlRoot(ElementName:="Dichtheit", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Dichtheit
    <XmlElement(ElementName:="SKDvAuto", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property SKDvAuto() As [String]
    <XmlElement(ElementName:="SKDvManu", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property SKDvManu() As [String]
    <XmlElement(ElementName:="SZDvAuto", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property SZDvAuto() As [String]
    <XmlElement(ElementName:="SZDeAuto", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property SZDeAuto() As [String]
    <XmlElement(ElementName:="SKDeAuto", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property SKDeAuto() As [String]
End Class


<XmlRoot(ElementName:="Inspektionsdaten", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Inspektionsdaten
    ''' <summary>
    ''' XmlElement on a list, rather than XmlArray, makes each KZustand a direct repeated child of
    ''' Inspektionsdaten with no wrapping element; three KZustand children, for example, become
    ''' three list items in document order.
    ''' </summary>
    <XmlElement(ElementName:="KZustand", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property KZustand() As List(Of KZustand)
    ''' <summary>
    ''' RZustand entries are collected the same way, as repeated sibling elements with no wrapper,
    ''' keeping their document order.
    ''' </summary>
    <XmlElement(ElementName:="RZustand", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property RZustand() As List(Of RZustand)
End Class


''' <summary>
''' None of the classes above refer to Bewertung, so it is read or written only as its own
''' XmlSerializer root, where the XmlRoot name and namespace must match the document element
''' exactly.
''' </summary>
<XmlRoot(ElementName:="Bewertung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Bewertung
    <XmlElement(ElementName:="Bewertungsverfahren", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Bewertungsverfahren() As [String]
    <XmlElement(ElementName:="Bewertungsdatum", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Bewertungsdatum() As [String]
    <XmlElement(ElementName:="MassgebenderSchaden", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property MassgebenderSchaden() As [String]
    ''' <summary>
    ''' ZahlVorlaeufig, Zusatzpunkte and ZahlEndgueltig are independent strings with no arithmetic
    ''' linking them, so any relation between the provisional value, the added points and the final
    ''' value must be computed and kept by callers.
    ''' </summary>
    <XmlElement(ElementName:="ZahlVorlaeufig", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property ZahlVorlaeufig() As [String]
    <XmlElement(ElementName:="Zusatzpunkte", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Zusatzpunkte() As [String]
    <XmlElement(ElementName:="ZahlEndgueltig", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property ZahlEndgueltig() As [String]
    ''' <summary>
    ''' KlasseAutomatisch and KlasseManuell are stored side by side with no precedence rule;
    ''' choosing which one counts is left to the code that reads them.
    ''' </summary>
    <XmlElement(ElementName:="KlasseAutomatisch", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property KlasseAutomatisch() As [String]
    <XmlElement(ElementName:="KlasseManuell", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property KlasseManuell() As [String]
    <XmlElement(ElementName:="MassgebendeQuantifizierung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property MassgebendeQuantifizierung() As [String]
End Class

End Namespace
