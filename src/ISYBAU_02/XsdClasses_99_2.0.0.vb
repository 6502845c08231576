' Maps XML elements in the Identifikation namespace onto plain classes that
' System.Xml.Serialization.XmlSerializer fills and writes. Admindaten nests Liegenschaft and
' Verwaltung. Kennungen holds Kollektiv entries, whose Kollektiveigenschaft splits into Stammdaten
' and Zustandsdaten. Schacht nests Unterteil. The types carry no logic and share no state, and
' every leaf is a String, so no value is parsed or checked on the way in or out.
Imports System.Xml.Serialization

Namespace ISYBAU_02


    ''' <summary>
    ''' The XmlRoot name and namespace apply only when Liegenschaft is serialized on its own. Nested
    ''' under Admindaten, the element name comes from the XmlElement on Admindaten.Liegenschaft
    ''' instead.
    ''' </summary>
    <XmlRoot(ElementName := "Liegenschaft", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
    Public Class Liegenschaft
        ''' <summary>
        ''' The element must match both this local name and the namespace. A Liegenschaftsnummer in
        ''' another namespace is treated by XmlSerializer as unknown, and the property stays
        ''' Nothing.
        ''' </summary>
        <XmlElement(ElementName := "Liegenschaftsnummer", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Liegenschaftsnummer As String
        <XmlElement(ElementName := "Liegenschaftsbezeichnung", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Liegenschaftsbezeichnung As String
    End Class


    <XmlRoot(ElementName := "Verwaltung", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
    Public Class Verwaltung
        <XmlElement(ElementName := "Kommentar", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Kommentar As String
    End Class


    ''' <summary>
    ''' Both children are optional. A missing Liegenschaft or Verwaltung element leaves that
    ''' property Nothing, and a Nothing property is left out when writing.
    ''' </summary>
    <XmlRoot(ElementName := "Admindaten", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
    Public Class Admindaten
        <XmlElement(ElementName := "Liegenschaft", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Liegenschaft As Liegenschaft
        <XmlElement(ElementName := "Verwaltung", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Verwaltung As Verwaltung
    End Class


    ''' <summary>
    ''' Each of the five values holds the element text unchanged, so callers that need numbers or
    ''' codes must convert them themselves.
    ''' </summary>
    <XmlRoot(ElementName := "Stammdaten", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
    Public Class Stammdaten
        <XmlElement(ElementName := "Stammdatentyp", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Stammdatentyp As String
        <XmlElement(ElementName := "Bautechnik", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Bautechnik As String
        <XmlElement(ElementName := "Geometrie", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Geometrie As String
        <XmlElement(ElementName := "Sanierung", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Sanierung As String
        <XmlElement(ElementName := "Umfeld", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Umfeld As String
    End Class


    ''' <summary>
    ''' Joins the Stammdaten and Zustandsdaten of one Kollektiv, and either may be absent
    ''' independently of the other.
    ''' </summary>
    <XmlRoot(ElementName := "Kollektiveigenschaft", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
    Public Class Kollektiveigenschaft
        <XmlElement(ElementName := "Stammdaten", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Stammdaten As Stammdaten
        <XmlElement(ElementName := "Zustandsdaten", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Zustandsdaten As Zustandsdaten
    End Class


    ''' <summary>
    ''' Kennung and Kollektivart are plain text, and nothing here checks that a Kennung is unique
    ''' within Kennungen.
    ''' </summary>
    <XmlRoot(ElementName := "Kollektiv", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
    Public Class Kollektiv
        <XmlElement(ElementName := "Kennung", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Kennung As String
        <XmlElement(ElementName := "Kollektivart", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Kollektivart As String
        <XmlElement(ElementName := "Kollektiveigenschaft", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Kollektiveigenschaft As Kollektiveigenschaft
        <XmlElement(ElementName := "Regelwerk", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Regelwerk As String
        <XmlElement(ElementName := "Bearbeitungsstand", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Bearbeitungsstand As String
    End Class


    <XmlRoot(ElementName := "Zustandsdaten", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
    Public Class Zustandsdaten
        ''' <summary>
        ''' Film is a String here, so only the element's text is kept. It is not the detailed film
        ''' type from TORTERIO.CBox.
        ''' </summary>
        <XmlElement(ElementName := "Inspektion", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Inspektion As String
        <XmlElement(ElementName := "Dichtheit", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Dichtheit As String
        <XmlElement(ElementName := "Film", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Film As String
    End Class


    <XmlRoot(ElementName := "Kennungen", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
    Public Class Kennungen
        ''' <summary>
        ''' XmlElement on a List lets Kollektiv elements repeat directly inside Kennungen with no
        ''' wrapper element, and the list keeps their document order. Two Kollektiv elements with
        ''' the same Kennung both become entries.
        ''' </summary>
        <XmlElement(ElementName := "Kollektiv", [Namespace] := "http://www.ofd-hannover.la/Identifikation")>
        Public Property Kollektiv As List(Of Kollektiv)
    End Class

    <XmlRoot(ElementName := "Unterteil", [Namespace] := "http://www.ofd-hannover.la/Identifikation")> _
    Public Class Unterteil
        <XmlElement(ElementName := "LaengeUnterteil", [Namespace] := "http://www.ofd-hannover.la/Identifikation")> _
        Public Property LaengeUnterteil As String
    End Class

    ''' <summary>
    ''' For example, a Schacht whose Schachttiefe text is 2,35 and whose Unterteil has
    ''' LaengeUnterteil 0.5 yields Schachttiefe "2,35" and Unterteil.LaengeUnterteil "0.5". Comma
    ''' and point pass through alike because nothing parses them.
    ''' </summary>
    <XmlRoot(ElementName := "Schacht", [Namespace] := "http://www.ofd-hannover.la/Identifikation")> _
    Public Class Schacht
        <XmlElement(ElementName := "Schachttiefe", [Namespace] := "http://www.ofd-hannover.la/Identifikation")> _
        Public Property Schachttiefe As String
        <XmlElement(ElementName := "Unterteil", [Namespace] := "http://www.ofd-hannover.la/Identifikation")> _
        Public Property Unterteil As Unterteil
        ''' <summary>
        ''' XmlSerializer writes elements in property declaration order, so SchachtFunktion is
        ''' emitted after Unterteil.
        ''' </summary>
        <XmlElement(ElementName := "SchachtFunktion", [Namespace] := "http://www.ofd-hannover.la/Identifikation")> _
        Public Property SchachtFunktion As String
    End Class

End Namespace
