' ISYBAU documents read and written through the root xsd classes and the ISYBAU_02 classes.
Imports System.IO
Imports System.Xml.Serialization
Imports Xunit

''' <summary>
''' Checks that ISYBAU XML text deserializes into two sets of classes, the root Identifikation
''' classes and those in ISYBAU_02, and serializes back without losing values. Doc is a single
''' sample document, and Read and Write wrap XmlSerializer for any type. RootValues and
''' Isybau02Values flatten the parsed objects into string arrays that are compared with expected
''' values. The root classes hold repeated elements as arrays and are indexed at 0 throughout, while
''' the ISYBAU_02 classes hold most of them as single objects.
''' </summary>
Public Class IsybauXmlTests

    ''' <summary>
    ''' Every element in Doc sits in this default namespace, and the test that moves Version out of
    ''' it expects that element not to be bound. IsybauSchadenTests also reuses it as a schema's
    ''' target namespace.
    ''' </summary>
    Friend Const Ns As String = "http://www.ofd-hannover.la/Identifikation"

    ''' <summary>An Identifikation document: one sewer with its Kante, and one inspection of it.</summary>
    Friend Shared ReadOnly Doc As String =
        "<Identifikation xmlns=""" & Ns & """><Version>2013-07</Version><Datenkollektive>" &
        "<Datenstatus>2</Datenstatus><Erstellungsdatum>2021-07-02</Erstellungsdatum>" &
        "<Stammdatenkollektiv><Kennung>STA01</Kennung><AbwassertechnischeAnlage>" &
        "<Objektbezeichnung>H100</Objektbezeichnung><Objektart>1</Objektart>" &
        "<Kante><KantenTyp>0</KantenTyp><KnotenZulauf>S10</KnotenZulauf><KnotenAblauf>S11</KnotenAblauf>" &
        "<Laenge>42.75</Laenge><Material>B</Material>" &
        "<Profil><Profilart>0</Profilart><Profilbreite>300</Profilbreite><Profilhoehe>300</Profilhoehe></Profil>" &
        "<Start><Rechtswert>3548123.10</Rechtswert><Hochwert>5801456.20</Hochwert></Start></Kante>" &
        "<Geometrie><Geometriedaten><Kanten><Kante><KnotenZulauf>S10</KnotenZulauf></Kante>" &
        "<Kante><KnotenZulauf>S11</KnotenZulauf></Kante></Kanten></Geometriedaten></Geometrie>" &
        "</AbwassertechnischeAnlage></Stammdatenkollektiv>" &
        "<Zustandsdatenkollektiv><Kennung>ZUS01</Kennung><InspizierteAbwassertechnischeAnlage>" &
        "<Objektbezeichnung>H100</Objektbezeichnung><Anlagentyp>1</Anlagentyp><OptischeInspektion>" &
        "<Inspektionsdatum>2021-06-30</Inspektionsdatum><Rohrleitung><Inspektionsrichtung>O</Inspektionsrichtung>" &
        "<RGrunddaten><KnotenZulauf>S10</KnotenZulauf><KnotenAblauf>S11</KnotenAblauf></RGrunddaten>" &
        "<Inspektionsdaten><RZustand><Station>0.00</Station><InspektionsKode>BCD</InspektionsKode></RZustand>" &
        "<RZustand><Station>12.40</Station><InspektionsKode>BAB</InspektionsKode><Charakterisierung1>B</Charakterisierung1>" &
        "<Klassifizierung><MaxSZeAuto>3</MaxSZeAuto></Klassifizierung></RZustand></Inspektionsdaten>" &
        "</Rohrleitung></OptischeInspektion></InspizierteAbwassertechnischeAnlage></Zustandsdatenkollektiv>" &
        "</Datenkollektive></Identifikation>"

    Private Shared Function Read(Of T)(xml As String) As T
        ' A new XmlSerializer is built for the requested type on each call, so the same helper
        ' reads either class set. Text that doesn't fit the type throws InvalidOperationException.
        Return CType(New XmlSerializer(GetType(T)).Deserialize(New StringReader(xml)), T)
    End Function

    Private Shared Function Write(Of T)(obj As T) As String
        Dim sw As New StringWriter
        ' Call is needed because a Visual Basic statement can't begin with New.
        Call New XmlSerializer(GetType(T)).Serialize(sw, obj)
        Return sw.ToString
    End Function

    Private Shared Function RootValues(d As Identifikation) As String()
        Dim dk = d.Datenkollektive(0)
        Dim anlage = dk.Stammdatenkollektiv(0).AbwassertechnischeAnlage(0)
        Dim k As Kante = anlage.Kante(0)
        Dim rohr = dk.Zustandsdatenkollektiv(0).InspizierteAbwassertechnischeAnlage(0).OptischeInspektion(0).Rohrleitung(0)
        ' Two RZustand entries are present; only the second, at station 12.40, carries
        ' Charakterisierung1 and Klassifizierung.
        Dim rz As InspektionsdatenRZustand() = rohr.Inspektionsdaten(0).RZustand
        ' The values come back as text: Laenge stays "42.75", Rechtswert keeps its trailing zero
        ' in "3548123.10", and rz.Length turns the RZustand count into "2".
        Return {d.Version, dk.Erstellungsdatum, anlage.Objektbezeichnung, k.KnotenZulauf, k.KnotenAblauf, k.Laenge,
                k.Profil(0).Profilbreite, k.Start(0).Rechtswert, k.Start(0).Hochwert,
                String.Join("|", anlage.Geometrie(0).Kanten.Select(Function(x) x.KnotenZulauf)),
                rohr.Inspektionsrichtung, rohr.RGrunddaten(0).KnotenAblauf, rz.Length.ToString,
                rz(1).Station, rz(1).InspektionsKode, rz(1).Charakterisierung1, rz(1).Klassifizierung(0).MaxSZeAuto}
    End Function

    <Fact>
    Public Sub RootClassesReadAndWriteBackAnIdentifikationWithKanteAndInspection()
        Dim first As Identifikation = Read(Of Identifikation)(Doc)
        Dim expected As String() = {"2013-07", "2021-07-02", "H100", "S10", "S11", "42.75", "300", "3548123.10", "5801456.20",
                                    "S10|S11", "O", "S11", "2", "12.40", "BAB", "B", "3"}
        Assert.Equal(expected, RootValues(first))
        Dim written As String = Write(first)
        Dim again As Identifikation = Read(Of Identifikation)(written)
        Assert.Equal(expected, RootValues(again))
        ' Reading the written text again must give the same values, and writing that second object
        ' must give exactly the same text, so one round trip already reaches a stable form.
        Assert.Equal(written, Write(again))
        ' Absent elements stay Nothing; an element in another namespace is not bound.
        Assert.Null(first.Admindaten)
        Assert.Null(Read(Of Identifikation)(Doc.Replace("<Version>", "<Version xmlns=""urn:x"">")).Version)
    End Sub

    Private Shared Function Isybau02Values(d As ISYBAU_02.Identifikation) As String()
        ' In ISYBAU_02, Datenkollektive, Stammdatenkollektiv and Kante are single objects, while
        ' AbwassertechnischeAnlage and InspizierteAbwassertechnischeAnlage stay arrays.
        Dim anlage As ISYBAU_02.AbwassertechnischeAnlage = d.Datenkollektive.Stammdatenkollektiv.AbwassertechnischeAnlage(0)
        Dim rohr As ISYBAU_02.Rohrleitung = d.Datenkollektive.Zustandsdatenkollektiv.InspizierteAbwassertechnischeAnlage(0).OptischeInspektion.Rohrleitung
        Return {d.Version, anlage.Objektbezeichnung, anlage.Kante.KnotenZulauf, anlage.Kante.Laenge, anlage.Kante.Profil.Profilhoehe,
                anlage.Kante.Start.Rechtswert, rohr.RGrunddaten.KnotenZulauf,
                String.Join("|", anlage.Geometrie.Geometriedaten.Kanten.Kante.Select(Function(k) k.KnotenZulauf)),
                String.Join("|", rohr.Inspektionsdaten.RZustand.Select(Function(r) r.Station & " " & r.InspektionsKode)),
                rohr.Inspektionsdaten.RZustand(1).Klassifizierung.MaxSZeAuto}
    End Function

    <Fact>
    Public Sub Isybau02ClassesReadAndWriteBackASecondDocument()
        ' Replacing the designation and the length makes a second document; the expected H200 and
        ' 18.30 show that these values are read from it.
        Dim first As ISYBAU_02.Identifikation = Read(Of ISYBAU_02.Identifikation)(Doc.Replace("H100", "H200").Replace("42.75", "18.30"))
        Dim expected As String() = {"2013-07", "H200", "S10", "18.30", "300", "3548123.10", "S10", "S10|S11", "0.00 BCD|12.40 BAB", "3"}
        Assert.Equal(expected, Isybau02Values(first))
        ' The values read after one write-and-read must equal those from the first parse.
        Assert.Equal(expected, Isybau02Values(Read(Of ISYBAU_02.Identifikation)(Write(first))))
    End Sub

End Class
