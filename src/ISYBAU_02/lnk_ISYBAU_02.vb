' Describes an XML document layout for XmlSerializer: each class stands for one element and each
' property for one child element, all in one namespace URI, so reading fills the object tree and
' writing emits it. Every leaf value is a String, so numbers and codes pass through as raw text
' with no parsing or range check. Repeated children enter through the List properties of
' Auftraege, Kanten and Stammdatenkollektiv. A Kante nests Start and Ende points and a Leitung,
' which nests Anschlussdaten. An absent element leaves a String or nested-object property at
' Nothing, and a Nothing property is left out when writing.
Imports System.Xml.Serialization
Namespace ISYBAU_02

    ''' <summary>
    ''' XmlRoot only takes effect when Auftraege is the type given to the serializer; when a class
    ''' is nested, the XmlElement on the referencing property decides the element name.
    ''' </summary>
    <XmlRoot(ElementName:="Auftraege", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Class Auftraege

        ''' <summary>
        ''' Because XmlElement sits on a List, each Auftrag is a direct child of Auftraege with no
        ''' wrapper element, and the list gets one entry per Auftrag in input order.
        ''' </summary>
        <XmlElement(ElementName:="Auftrag", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Auftrag As List(Of Auftrag)

    End Class

    ''' <summary>
    ''' Each field is free text. Nothing here checks that it is present or unique, so two Auftrag
    ''' entries with the same Auftragskennung both land in the list.
    ''' </summary>
    <XmlRoot(ElementName:="Auftrag", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Class Auftrag

        '-----------------------------------------------------------------------------------------------
        <XmlElement(ElementName:="Auftragsbezeichnung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Auftragsbezeichnung As String

        '-----------------------------------------------------------------------------------------------
        <XmlElement(ElementName:="Auftragskennung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Auftragskennung As String

        '-----------------------------------------------------------------------------------------------
        <XmlElement(ElementName:="Auftragsart", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Auftragsart As String

        '-----------------------------------------------------------------------------------------------
        <XmlElement(ElementName:="Inspektionszweck", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Inspektionszweck As String

        '-----------------------------------------------------------------------------------------------
        <XmlElement(ElementName:="Kodiersystem", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Kodiersystem As String

        '-----------------------------------------------------------------------------------------------
        <XmlElement(ElementName:="Systemname", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Systemname As String

        '-----------------------------------------------------------------------------------------------
        <XmlElement(ElementName:="Version", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Version As String

    End Class


    '-----------------------------------------------------------------------------------------------
    <XmlRoot(ElementName:="Kante", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Class Kante
        ''' <summary>
        ''' The namespace URI must match exactly. A child element with the right name but another
        ''' namespace is not bound to any property.
        ''' </summary>
        <XmlElement(ElementName:="KantenTyp", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property KantenTyp As String

        ''' <summary>
        ''' Node references are plain strings. Linking a Kante to its nodes through KnotenZulauf and
        ''' KnotenAblauf is left to the code that reads the tree, since no lookup happens here.
        ''' </summary>
        <XmlElement(ElementName:="KnotenZulauf", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property KnotenZulauf As String

        <XmlElement(ElementName:="KnotenZulaufTyp", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property KnotenZulaufTyp As String

        <XmlElement(ElementName:="KnotenAblauf", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property KnotenAblauf As String

        <XmlElement(ElementName:="KnotenAblaufTyp", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property KnotenAblaufTyp As String

        <XmlElement(ElementName:="SohlhoeheZulauf", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property SohlhoeheZulauf As String

        ''' <summary>
        ''' Laenge is kept as text, so a value such as "12.50" stays exactly as written. Arithmetic
        ''' needs a parse with an explicit culture, because a comma-decimal culture would not read
        ''' the dot.
        ''' </summary>
        <XmlElement(ElementName:="Laenge", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Laenge As String

        <XmlElement(ElementName:="Material", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Material As String

        ''' <summary>
        ''' Profil and Haltung are object members, so they stay Nothing when their element is
        ''' missing. Callers must check them before reading their fields.
        ''' </summary>
        <XmlElement(ElementName:="Profil", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Profil As Profil

        <XmlElement(ElementName:="Haltung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Haltung As Haltung

        ''' <summary>
        ''' Start and Ende have the same six fields but are separate types, so code that handles a
        ''' point has to deal with each type on its own; one cannot be assigned to the other.
        ''' </summary>
        <XmlElement(ElementName:="Start", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Start As Start

        <XmlElement(ElementName:="Ende", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Ende As Ende

        ''' <summary>
        ''' Writing follows declaration order, so SohlhoeheAblauf is emitted after Ende rather than
        ''' next to SohlhoeheZulauf.
        ''' </summary>
        <XmlElement(ElementName:="SohlhoeheAblauf", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property SohlhoeheAblauf As String

        <XmlElement(ElementName:="Strang", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Strang As String


        ''' <summary>
        ''' If Leitung is Nothing, writing omits the whole Leitung element, including any
        ''' Anschlussdaten below it.
        ''' </summary>
        <XmlElement(ElementName:="Leitung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Leitung As Leitung
    End Class

    '-----------------------------------------------------------------------------------------------
    <XmlRoot(ElementName:="Umweltparameter", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Class Umweltparameter

        ''' <summary>
        ''' Abwasserart is read and written verbatim, like the other leaves.
        ''' </summary>
        <XmlElement(ElementName:="Abwasserart", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Abwasserart As String


    End Class

    '-----------------------------------------------------------------------------------------------
    <XmlRoot(ElementName:="Start", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Class Start

        ''' <summary>
        ''' An empty element such as &lt;Rechtswert/&gt; deserializes to an empty string, not
        ''' Nothing. A missing element leaves Nothing, so callers that need to tell these cases
        ''' apart must test for both.
        ''' </summary>
        <XmlElement(ElementName:="Rechtswert", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Rechtswert As String

        <XmlElement(ElementName:="Hochwert", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Hochwert As String

        <XmlElement(ElementName:="Punkthoehe", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Punkthoehe As String

        <XmlElement(ElementName:="PunktattributAbwasser", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property PunktattributAbwasser As String

        <XmlElement(ElementName:="Lagegenauigkeitsstufe", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Lagegenauigkeitsstufe As String

        <XmlElement(ElementName:="Hoehengenauigkeitsstufe", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Hoehengenauigkeitsstufe As String
    End Class

    '-----------------------------------------------------------------------------------------------
    <XmlRoot(ElementName:="Ende", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Class Ende

        <XmlElement(ElementName:="Rechtswert", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Rechtswert As String

        <XmlElement(ElementName:="Hochwert", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Hochwert As String

        ''' <summary>
        ''' Here PunktattributAbwasser is declared before Punkthoehe, the reverse of Start, so a
        ''' written Ende lists these two children in the opposite order from a written Start.
        ''' </summary>
        <XmlElement(ElementName:="PunktattributAbwasser", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property PunktattributAbwasser As String

        <XmlElement(ElementName:="Punkthoehe", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Punkthoehe As String

        <XmlElement(ElementName:="Lagegenauigkeitsstufe", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Lagegenauigkeitsstufe As String

        <XmlElement(ElementName:="Hoehengenauigkeitsstufe", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Hoehengenauigkeitsstufe As String
    End Class


    ''' <summary>
    ''' Kanten, like Auftraege, only wraps a repeated list.
    ''' </summary>
    <XmlRoot(ElementName:="Kanten", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Class Kanten

        ''' <summary>
        ''' XmlElement on a list reads and writes each Kante as a direct child of Kanten.
        ''' </summary>
        <XmlElement(ElementName:="Kante", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Kante As List(Of Kante)

    End Class

    '-----------------------------------------------------------------------------------------------
    <XmlRoot(ElementName:="Leitung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Class Leitung


        ''' <summary>
        ''' All three Leitung fields are plain text codes and are not checked against any set of
        ''' allowed values.
        ''' </summary>
        <XmlElement(ElementName:="LeitungsFunktion", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property LeitungsFunktion As String

        <XmlElement(ElementName:="Auskleidung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Auskleidung As String

        <XmlElement(ElementName:="MaterialAuskleidung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property MaterialAuskleidung As String

        ''' <summary>
        ''' Anschlussdaten sits two levels below Kante, reached through Kante, then Leitung, then
        ''' Anschlussdaten. It is written only when both Leitung and Anschlussdaten are set.
        ''' </summary>
        <XmlElement(ElementName:="Anschlussdaten", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Anschlussdaten As Anschlussdaten

    End Class

    '-----------------------------------------------------------------------------------------------
    <XmlRoot(ElementName:="Anschlussdaten", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Class Anschlussdaten

        <XmlElement(ElementName:="Objektbezeichnung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Objektbezeichnung As String

        ''' <summary>
        ''' Kantentyp differs in case from KantenTyp on Kante. XML names are case-sensitive, so
        ''' these are distinct elements, and a document that uses the other spelling leaves this
        ''' property at Nothing.
        ''' </summary>
        <XmlElement(ElementName:="Kantentyp", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Kantentyp As String

        ''' <summary>
        ''' Entfernung stays text like Laenge, so any distance arithmetic needs a parse by the
        ''' caller.
        ''' </summary>
        <XmlElement(ElementName:="Entfernung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Entfernung As String

        <XmlElement(ElementName:="Anschlussart", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Anschlussart As String

        <XmlElement(ElementName:="Fixierung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Fixierung As String

        ''' <summary>
        ''' XML treats AnschlussArt and the Anschlussart above as two different elements. VB
        ''' identifiers ignore case, so this second property needs its own name, AnschlussArtProp,
        ''' while still mapping to AnschlussArt. Renaming the ElementName here would merge or break
        ''' the mapping.
        ''' </summary>
        <XmlElement(ElementName:="AnschlussArt", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property AnschlussArtProp As String

    End Class

    ''' <summary>
    ''' Stammdatenkollektiv pairs one Kennung with any number of AbwassertechnischeAnlage children.
    ''' </summary>
    <XmlRoot(ElementName:="Stammdatenkollektiv", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Class Stammdatenkollektiv

        <XmlElement(ElementName:="Kennung", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property Kennung As String

        ''' <summary>
        ''' As with the other lists, each AbwassertechnischeAnlage is a direct child of
        ''' Stammdatenkollektiv with no wrapper element, kept in input order.
        ''' </summary>
        <XmlElement(ElementName:="AbwassertechnischeAnlage", Namespace:="http://www.ofd-hannover.la/Identifikation")>
        Public Property AbwassertechnischeAnlage As List(Of AbwassertechnischeAnlage)

    End Class
End Namespace
