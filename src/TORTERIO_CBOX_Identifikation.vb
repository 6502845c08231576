' Maps an XML vocabulary of edges (Kante) and nodes (Knoten) onto plain classes that
' System.Xml.Serialization.XmlSerializer reads and writes through their public properties. An edge
' carries cross-section, pipe, reach and start/end point entries. A node carries connection
' points, shafts, points, inspection data and Bewertung entries. Inspection data splits into two
' kinds of observation records, and each observation can hold classification entries. Every leaf
' value is a String, so numbers, codes and coordinates pass through unparsed, and all conversion
' or validation is left to callers. No class holds shared state or checks input, so the only order
' of calls is to build a serializer for a chosen type and then read or write.
Imports System.Xml.Serialization

''' <summary>
''' Edge record, and one of five classes here that carry XmlRoot (with Anschlussdaten, Knoten,
''' Inspektionsdaten and Klassifizierung), so a document whose top element is Kante in this
''' namespace can be read directly with New XmlSerializer(GetType(Kante)). AnonymousType means the
''' schema gives this element no named type of its own. Serializable lets field-based runtime
''' serializers copy the private fields, while XmlSerializer ignores that attribute and uses the
''' public properties. DebuggerStepThrough makes the debugger step over these accessors.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.ofd-hannover.la/Identifikation", IsNullable:=false)>  _
Public Class Kante
    
    ''' <summary>
    ''' Backing store for KantenTyp. Like every String field in these classes, it stays Nothing when
    ''' its element is absent from the input, and a Nothing value is left out entirely when writing.
    ''' </summary>
    Private kantenTypField As String
    
    Private knotenZulaufField As String
    
    Private knotenZulaufTypField As String
    
    Private knotenAblaufField As String
    
    Private knotenAblaufTypField As String
    
    Private sohlhoeheZulaufField As String
    
    Private sohlhoeheAblaufField As String
    
    Private strangField As String
    
    Private laengeField As String
    
    Private materialField As String
    
    ''' <summary>
    ''' The array fields below keep the exact array reference their setters receive. Changing that
    ''' array elsewhere therefore also changes what this object serializes.
    ''' </summary>
    Private profilField() As KanteProfil
    
    Private leitungField() As KanteLeitung
    
    Private haltungField() As KanteHaltung
    
    Private startField() As KanteStart
    
    Private endeField() As KanteEnde
    
    ''' <summary>
    ''' The element name defaults to the property name and XML matching is case-sensitive. Renaming
    ''' this property changes the element name and stops existing files from filling it.
    ''' Anschlussdaten.Kantentyp differs only in the case of one letter and therefore maps to a
    ''' different element.
    ''' </summary>
    Public Property KantenTyp() As String
        Get
            Return Me.kantenTypField
        End Get
        Set
            Me.kantenTypField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Plain text only. No Knoten object is looked up or linked here, so keeping the identifiers on
    ''' edges consistent with the nodes of the same document is up to the caller.
    ''' </summary>
    Public Property KnotenZulauf() As String
        Get
            Return Me.knotenZulaufField
        End Get
        Set
            Me.knotenZulaufField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Free text kept exactly as read. No list of allowed values is enforced, so an unknown type
    ''' code is accepted without error.
    ''' </summary>
    Public Property KnotenZulaufTyp() As String
        Get
            Return Me.knotenZulaufTypField
        End Get
        Set
            Me.knotenZulaufTypField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Mirrors KnotenZulauf for the other end of the edge. Nothing here requires the two ends to
    ''' differ, and nothing requires either end to be present.
    ''' </summary>
    Public Property KnotenAblauf() As String
        Get
            Return Me.knotenAblaufField
        End Get
        Set
            Me.knotenAblaufField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Like KnotenZulaufTyp, this is held as text with no check against the type stored on the
    ''' referenced node.
    ''' </summary>
    Public Property KnotenAblaufTyp() As String
        Get
            Return Me.knotenAblaufTypField
        End Get
        Set
            Me.knotenAblaufTypField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Kept as text, so a value read as 12,34 comes back as "12,34" and one read as 12.34 comes
    ''' back as "12.34". Parsing it into a number, and choosing the decimal separator, happens
    ''' outside this class.
    ''' </summary>
    Public Property SohlhoeheZulauf() As String
        Get
            Return Me.sohlhoeheZulaufField
        End Get
        Set
            Me.sohlhoeheZulaufField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Same handling as SohlhoeheZulauf. No comparison between the two heights is made here, so a
    ''' value at either end may be missing or in any order.
    ''' </summary>
    Public Property SohlhoeheAblauf() As String
        Get
            Return Me.sohlhoeheAblaufField
        End Get
        Set
            Me.sohlhoeheAblaufField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Knoten also has a Strang member with the same element name. The two types are read
    ''' independently, so no grouping of edges and nodes by this value is built here.
    ''' </summary>
    Public Property Strang() As String
        Get
            Return Me.strangField
        End Get
        Set
            Me.strangField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Text, not a number. An empty element yields an empty string rather than Nothing, while a
    ''' missing element yields Nothing, so callers must handle both before converting.
    ''' </summary>
    Public Property Laenge() As String
        Get
            Return Me.laengeField
        End Get
        Set
            Me.laengeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Held as text with no list of allowed materials. KanteLeitung and KanteHaltung carry their
    ''' own MaterialAuskleidung values, which are separate from this one.
    ''' </summary>
    Public Property Material() As String
        Get
            Return Me.materialField
        End Get
        Set
            Me.materialField = value
        End Set
    End Property
    
    ''' <summary>
    ''' With XmlElement and no wrapper element, each Profil child becomes one array entry: three
    ''' sibling Profil elements give an array of length 3. When no Profil element appears, the
    ''' serializer leaves the array Nothing rather than empty, so any loop over it needs a Nothing
    ''' check first.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Profil")>  _
    Public Property Profil() As KanteProfil()
        Get
            Return Me.profilField
        End Get
        Set
            Me.profilField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Filled the same way from repeated Leitung siblings. Each entry may in turn hold its own list
    ''' of Anschlussdaten.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Leitung")>  _
    Public Property Leitung() As KanteLeitung()
        Get
            Return Me.leitungField
        End Get
        Set
            Me.leitungField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Repeated Haltung siblings become array entries. The property stays Nothing when the edge has
    ''' none.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Haltung")>  _
    Public Property Haltung() As KanteHaltung()
        Get
            Return Me.haltungField
        End Get
        Set
            Me.haltungField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Accepts any number of Start elements, including none. A caller that reads Start(0) must
    ''' first check that the array is not Nothing and that its length is above zero.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Start")>  _
    Public Property Start() As KanteStart()
        Get
            Return Me.startField
        End Get
        Set
            Me.startField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Same rules as Start: any count is accepted, and an absent element leaves the property
    ''' Nothing. KanteEnde has the same members as KanteStart but is a distinct type.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Ende")>  _
    Public Property Ende() As KanteEnde()
        Get
            Return Me.endeField
        End Get
        Set
            Me.endeField = value
        End Set
    End Property
End Class

''' <summary>
''' Cross-section entry of an edge. It has no XmlRoot, so using it as a top-level type would name
''' the root element after the class, KanteProfil. Inside Kante, the parent's XmlElement attribute
''' names it Profil instead.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class KanteProfil
    
    ''' <summary>
    ''' A yes/no value kept as text. No Boolean conversion happens, so whatever token the file uses
    ''' comes through unchanged.
    ''' </summary>
    Private sonderprofilVorhandenField As String
    
    Private profilartField As String
    
    Private profilbreiteField As String
    
    Private profilhoeheField As String
    
    Public Property SonderprofilVorhanden() As String
        Get
            Return Me.sonderprofilVorhandenField
        End Get
        Set
            Me.sonderprofilVorhandenField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Profile kind as free text. Nothing here ties it to which of Profilbreite and Profilhoehe
    ''' must be filled.
    ''' </summary>
    Public Property Profilart() As String
        Get
            Return Me.profilartField
        End Get
        Set
            Me.profilartField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Width as text. It is independent of Profilhoehe, and neither is required, so either one can
    ''' be Nothing while the other holds a value.
    ''' </summary>
    Public Property Profilbreite() As String
        Get
            Return Me.profilbreiteField
        End Get
        Set
            Me.profilbreiteField = value
        End Set
    End Property
    
    Public Property Profilhoehe() As String
        Get
            Return Me.profilhoeheField
        End Get
        Set
            Me.profilhoeheField = value
        End Set
    End Property
End Class

''' <summary>
''' Pipe entry of an edge. Besides three text members, it nests its own repeated Anschlussdaten
''' records.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class KanteLeitung
    
    Private leitungsFunktionField As String
    
    Private auskleidungField As String
    
    Private materialAuskleidungField As String
    
    ''' <summary>
    ''' Holds Anschlussdaten, a class that also carries XmlRoot, so the same type serves both as a
    ''' nested list here and as a possible document root.
    ''' </summary>
    Private anschlussdatenField() As Anschlussdaten
    
    Public Property LeitungsFunktion() As String
        Get
            Return Me.leitungsFunktionField
        End Get
        Set
            Me.leitungsFunktionField = value
        End Set
    End Property
    
    Public Property Auskleidung() As String
        Get
            Return Me.auskleidungField
        End Get
        Set
            Me.auskleidungField = value
        End Set
    End Property
    
    Public Property MaterialAuskleidung() As String
        Get
            Return Me.materialAuskleidungField
        End Get
        Set
            Me.materialAuskleidungField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each Anschlussdaten child of a Leitung element becomes one entry. With none present, the
    ''' array stays Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Anschlussdaten")>  _
    Public Property Anschlussdaten() As Anschlussdaten()
        Get
            Return Me.anschlussdatenField
        End Get
        Set
            Me.anschlussdatenField = value
        End Set
    End Property
End Class

''' <summary>
''' Connection record and one of the XmlRoot classes. It can be read as a document of its own and
''' also appears as repeated Anschlussdaten children of KanteLeitung.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.ofd-hannover.la/Identifikation", IsNullable:=false)>  _
Public Class Anschlussdaten
    
    ''' <summary>
    ''' Name of the connected object as text. No reference to another object in the document is
    ''' resolved from it.
    ''' </summary>
    Private objektbezeichnungField As String
    
    Private kantentypField As String
    
    Private entfernungField As String
    
    Private anschlussartField As String
    
    Private fixierungField As String
    
    Private anschlussArtFieldA As String
    
    Public Property Objektbezeichnung() As String
        Get
            Return Me.objektbezeichnungField
        End Get
        Set
            Me.objektbezeichnungField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Element name Kantentyp, spelled with a lower-case t, which differs from the KantenTyp
    ''' element on Kante because XML names are case-sensitive.
    ''' </summary>
    Public Property Kantentyp() As String
        Get
            Return Me.kantentypField
        End Get
        Set
            Me.kantentypField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Distance kept as text. Unit and number format are not checked, so "3,5" and "3.5" both pass
    ''' through unchanged.
    ''' </summary>
    Public Property Entfernung() As String
        Get
            Return Me.entfernungField
        End Get
        Set
            Me.entfernungField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Free text with no list of allowed values enforced here.
    ''' </summary>
    Public Property Anschlussart() As String
        Get
            Return Me.anschlussartField
        End Get
        Set
            Me.anschlussartField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Free text, read and written as given.
    ''' </summary>
    Public Property Fixierung() As String
        Get
            Return Me.fixierungField
        End Get
        Set
            Me.fixierungField = value
        End Set
    End Property
End Class

''' <summary>
''' Reach entry of an edge. It shares the Auskleidung and MaterialAuskleidung names with
''' KanteLeitung, but the two are unrelated types, so shared handling must read each one separately.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class KanteHaltung
    
    Private haltungsFunktionField As String
    
    Private rohrlaengeField As String
    
    Private auskleidungField As String
    
    Private materialAuskleidungField As String
    
    Public Property HaltungsFunktion() As String
        Get
            Return Me.haltungsFunktionField
        End Get
        Set
            Me.haltungsFunktionField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Pipe length as text. It is not compared with Kante.Laenge, so the two may disagree without
    ''' any error.
    ''' </summary>
    Public Property Rohrlaenge() As String
        Get
            Return Me.rohrlaengeField
        End Get
        Set
            Me.rohrlaengeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Lining value as text, independent of the lining value on KanteLeitung entries of the same
    ''' edge.
    ''' </summary>
    Public Property Auskleidung() As String
        Get
            Return Me.auskleidungField
        End Get
        Set
            Me.auskleidungField = value
        End Set
    End Property
    
    Public Property MaterialAuskleidung() As String
        Get
            Return Me.materialAuskleidungField
        End Get
        Set
            Me.materialAuskleidungField = value
        End Set
    End Property
End Class

''' <summary>
''' Point record with Rechtswert, Hochwert, a height, a point attribute and two accuracy levels, all
''' as text. KanteEnde and KnotenPunkt declare the same six members but are separate types, so one
''' cannot be assigned to another and shared code must copy member by member.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class KanteStart
    
    Private rechtswertField As String
    
    Private hochwertField As String
    
    Private punkthoeheField As String
    
    Private punktattributAbwasserField As String
    
    Private lagegenauigkeitsstufeField As String
    
    Private hoehengenauigkeitsstufeField As String
    
    ''' <summary>
    ''' Coordinate kept as written. A value like 1234.56 stays the string "1234.56", and no range
    ''' check or numeric conversion happens here.
    ''' </summary>
    Public Property Rechtswert() As String
        Get
            Return Me.rechtswertField
        End Get
        Set
            Me.rechtswertField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Paired with Rechtswert, but each is read on its own. A point can end up with only one of the
    ''' two set.
    ''' </summary>
    Public Property Hochwert() As String
        Get
            Return Me.hochwertField
        End Get
        Set
            Me.hochwertField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Height as text. It has no link to the Sohlhoehe values on the owning Kante.
    ''' </summary>
    Public Property Punkthoehe() As String
        Get
            Return Me.punkthoeheField
        End Get
        Set
            Me.punkthoeheField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Attribute code as text, with no list of allowed codes enforced.
    ''' </summary>
    Public Property PunktattributAbwasser() As String
        Get
            Return Me.punktattributAbwasserField
        End Get
        Set
            Me.punktattributAbwasserField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Accuracy level for position, held as text. Nothing here derives it from the coordinates.
    ''' </summary>
    Public Property Lagegenauigkeitsstufe() As String
        Get
            Return Me.lagegenauigkeitsstufeField
        End Get
        Set
            Me.lagegenauigkeitsstufeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Accuracy level for height, held as text and independent of Lagegenauigkeitsstufe.
    ''' </summary>
    Public Property Hoehengenauigkeitsstufe() As String
        Get
            Return Me.hoehengenauigkeitsstufeField
        End Get
        Set
            Me.hoehengenauigkeitsstufeField = value
        End Set
    End Property
End Class

''' <summary>
''' Same six members as KanteStart, read from Ende elements. Being a distinct class, it needs its
''' own handling or a member-by-member copy.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class KanteEnde
    
    Private rechtswertField As String
    
    Private hochwertField As String
    
    Private punkthoeheField As String
    
    Private punktattributAbwasserField As String
    
    Private lagegenauigkeitsstufeField As String
    
    Private hoehengenauigkeitsstufeField As String
    
    ''' <summary>
    ''' Like KanteStart.Rechtswert, kept as unparsed text.
    ''' </summary>
    Public Property Rechtswert() As String
        Get
            Return Me.rechtswertField
        End Get
        Set
            Me.rechtswertField = value
        End Set
    End Property
    
    Public Property Hochwert() As String
        Get
            Return Me.hochwertField
        End Get
        Set
            Me.hochwertField = value
        End Set
    End Property
    
    Public Property Punkthoehe() As String
        Get
            Return Me.punkthoeheField
        End Get
        Set
            Me.punkthoeheField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Attribute code as text, with no check against the start point's code.
    ''' </summary>
    Public Property PunktattributAbwasser() As String
        Get
            Return Me.punktattributAbwasserField
        End Get
        Set
            Me.punktattributAbwasserField = value
        End Set
    End Property
    
    Public Property Lagegenauigkeitsstufe() As String
        Get
            Return Me.lagegenauigkeitsstufeField
        End Get
        Set
            Me.lagegenauigkeitsstufeField = value
        End Set
    End Property
    
    Public Property Hoehengenauigkeitsstufe() As String
        Get
            Return Me.hoehengenauigkeitsstufeField
        End Get
        Set
            Me.hoehengenauigkeitsstufeField = value
        End Set
    End Property
End Class

''' <summary>
''' Node record and an XmlRoot class. Its five arrays are each filled from repeated sibling elements
''' of the matching name, and each stays Nothing when no such element occurs.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.ofd-hannover.la/Identifikation", IsNullable:=false)>  _
Public Class Knoten
    
    ''' <summary>
    ''' Backing store for KnotenTyp. It stays Nothing when absent, and the null state is never
    ''' replaced by a default value.
    ''' </summary>
    Private knotenTypField As String
    
    Private strangField As String
    
    Private bezugspunktVertikalField As String
    
    Private bezugspunktHorizontalField As String
    
    Private artVideoreferenzField As String
    
    Private anschlusspunktField() As KnotenAnschlusspunkt
    
    Private schachtField() As KnotenSchacht
    
    Private punktField() As KnotenPunkt
    
    Private inspektionsdatenField() As Inspektionsdaten
    
    Private bewertungField() As Bewertung
    
    ''' <summary>
    ''' Free text. Kante.KnotenZulaufTyp and KnotenAblaufTyp are not checked against it.
    ''' </summary>
    Public Property KnotenTyp() As String
        Get
            Return Me.knotenTypField
        End Get
        Set
            Me.knotenTypField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Same element name as Kante.Strang. Nothing here groups nodes and edges by this value.
    ''' </summary>
    Public Property Strang() As String
        Get
            Return Me.strangField
        End Get
        Set
            Me.strangField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Reference value as text. Its meaning and format are not checked.
    ''' </summary>
    Public Property BezugspunktVertikal() As String
        Get
            Return Me.bezugspunktVertikalField
        End Get
        Set
            Me.bezugspunktVertikalField = value
        End Set
    End Property
    
    Public Property BezugspunktHorizontal() As String
        Get
            Return Me.bezugspunktHorizontalField
        End Get
        Set
            Me.bezugspunktHorizontalField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Free text, kept as read.
    ''' </summary>
    Public Property ArtVideoreferenz() As String
        Get
            Return Me.artVideoreferenzField
        End Get
        Set
            Me.artVideoreferenzField = value
        End Set
    End Property
    
    ''' <summary>
    ''' One entry per Anschlusspunkt element. Each entry holds just a Punktkennung string.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Anschlusspunkt")>  _
    Public Property Anschlusspunkt() As KnotenAnschlusspunkt()
        Get
            Return Me.anschlusspunktField
        End Get
        Set
            Me.anschlusspunktField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Repeated Schacht siblings become entries. Each entry may nest its own Unterteil list.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Schacht")>  _
    Public Property Schacht() As KnotenSchacht()
        Get
            Return Me.schachtField
        End Get
        Set
            Me.schachtField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Holds KnotenPunkt entries, which have the same shape as KanteStart and KanteEnde but are a
    ''' separate type.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Punkt")>  _
    Public Property Punkt() As KnotenPunkt()
        Get
            Return Me.punktField
        End Get
        Set
            Me.punktField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The property shares its name with the Inspektionsdaten class it holds. Each Inspektionsdaten
    ''' child becomes one entry, and each entry may carry both RZustand and KZustand lists.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Inspektionsdaten")>  _
    Public Property Inspektionsdaten() As Inspektionsdaten()
        Get
            Return Me.inspektionsdatenField
        End Get
        Set
            Me.inspektionsdatenField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Filled from repeated Bewertung elements in the same way as the other arrays, and left
    ''' Nothing when none appear.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Bewertung")>  _
    Public Property Bewertung() As Bewertung()
        Get
            Return Me.bewertungField
        End Get
        Set
            Me.bewertungField = value
        End Set
    End Property
End Class

''' <summary>
''' Wrapper around a single text identifier. It exists so that each Anschlusspunkt element can hold
''' its own Punktkennung child.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class KnotenAnschlusspunkt
    
    Private punktkennungField As String
    
    Public Property Punktkennung() As String
        Get
            Return Me.punktkennungField
        End Get
        Set
            Me.punktkennungField = value
        End Set
    End Property
End Class

''' <summary>
''' Shaft entry of a node, with two text values and a repeated Unterteil list.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class KnotenSchacht
    
    Private schachtFunktionField As String
    
    Private schachttiefeField As String
    
    Private unterteilField() As KnotenSchachtUnterteil
    
    Public Property SchachtFunktion() As String
        Get
            Return Me.schachtFunktionField
        End Get
        Set
            Me.schachtFunktionField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Depth as text. It is not compared with the sum of the Unterteil lengths.
    ''' </summary>
    Public Property Schachttiefe() As String
        Get
            Return Me.schachttiefeField
        End Get
        Set
            Me.schachttiefeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each Unterteil element gives one entry. No total length is computed from them here.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Unterteil")>  _
    Public Property Unterteil() As KnotenSchachtUnterteil()
        Get
            Return Me.unterteilField
        End Get
        Set
            Me.unterteilField = value
        End Set
    End Property
End Class

''' <summary>
''' Holds one length per section, as text.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class KnotenSchachtUnterteil
    
    Private laengeUnterteilField As String
    
    Public Property LaengeUnterteil() As String
        Get
            Return Me.laengeUnterteilField
        End Get
        Set
            Me.laengeUnterteilField = value
        End Set
    End Property
End Class

''' <summary>
''' Point entry of a node. It matches KanteStart member for member but is read from Punkt elements
''' under Knoten.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class KnotenPunkt
    
    Private rechtswertField As String
    
    Private hochwertField As String
    
    Private punkthoeheField As String
    
    Private punktattributAbwasserField As String
    
    Private lagegenauigkeitsstufeField As String
    
    Private hoehengenauigkeitsstufeField As String
    
    Public Property Rechtswert() As String
        Get
            Return Me.rechtswertField
        End Get
        Set
            Me.rechtswertField = value
        End Set
    End Property
    
    Public Property Hochwert() As String
        Get
            Return Me.hochwertField
        End Get
        Set
            Me.hochwertField = value
        End Set
    End Property
    
    Public Property Punkthoehe() As String
        Get
            Return Me.punkthoeheField
        End Get
        Set
            Me.punkthoeheField = value
        End Set
    End Property
    
    Public Property PunktattributAbwasser() As String
        Get
            Return Me.punktattributAbwasserField
        End Get
        Set
            Me.punktattributAbwasserField = value
        End Set
    End Property
    
    Public Property Lagegenauigkeitsstufe() As String
        Get
            Return Me.lagegenauigkeitsstufeField
        End Get
        Set
            Me.lagegenauigkeitsstufeField = value
        End Set
    End Property
    
    Public Property Hoehengenauigkeitsstufe() As String
        Get
            Return Me.hoehengenauigkeitsstufeField
        End Get
        Set
            Me.hoehengenauigkeitsstufeField = value
        End Set
    End Property
End Class

''' <summary>
''' Inspection container and an XmlRoot class. Its two lists hold different record types, and either
''' list can be Nothing independently of the other.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.ofd-hannover.la/Identifikation", IsNullable:=false)>  _
Public Class Inspektionsdaten
    
    Private rZustandField() As InspektionsdatenRZustand
    
    Private kZustandField() As InspektionsdatenKZustand
    
    ''' <summary>
    ''' One entry per RZustand element. Each entry is an InspektionsdatenRZustand with its own
    ''' Klassifizierung list.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("RZustand")>  _
    Public Property RZustand() As InspektionsdatenRZustand()
        Get
            Return Me.rZustandField
        End Get
        Set
            Me.rZustandField = value
        End Set
    End Property
    
    ''' <summary>
    ''' One entry per KZustand element, which uses a member set that differs from RZustand.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("KZustand")>  _
    Public Property KZustand() As InspektionsdatenKZustand()
        Get
            Return Me.kZustandField
        End Get
        Set
            Me.kZustandField = value
        End Set
    End Property
End Class

''' <summary>
''' Observation record with 17 text members plus a Klassifizierung list. It has no base type in
''' common with InspektionsdatenKZustand, so code handling both kinds must address each class
''' separately.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class InspektionsdatenRZustand
    
    ''' <summary>
    ''' Station as text. Ordering or sorting observations by station requires parsing it first,
    ''' because string order puts "10" before "9".
    ''' </summary>
    Private stationField As String
    
    Private timecodeField As String
    
    Private inspektionsKodeField As String
    
    Private charakterisierung1Field As String
    
    Private charakterisierung2Field As String
    
    Private verbindungField As String
    
    Private quantifizierung1NumerischField As String
    
    Private positionVonField As String
    
    Private positionBisField As String
    
    Private kommentarField As String
    
    Private fotodateiField As String
    
    Private fotoSpeichermediumField As String
    
    Private fotonummerField As String
    
    Private streckenschadenField As String
    
    Private streckenschadenLfdNrField As String
    
    Private quantifizierung2NumerischField As String
    
    Private grundAbbruchField As String
    
    Private klassifizierungField() As Klassifizierung
    
    Public Property Station() As String
        Get
            Return Me.stationField
        End Get
        Set
            Me.stationField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Time code as text, with no format check.
    ''' </summary>
    Public Property Timecode() As String
        Get
            Return Me.timecodeField
        End Get
        Set
            Me.timecodeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Inspection code kept as read. No list of allowed codes is checked.
    ''' </summary>
    Public Property InspektionsKode() As String
        Get
            Return Me.inspektionsKodeField
        End Get
        Set
            Me.inspektionsKodeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' First characterisation as text. It is independent of Charakterisierung2, so either may be
    ''' set alone.
    ''' </summary>
    Public Property Charakterisierung1() As String
        Get
            Return Me.charakterisierung1Field
        End Get
        Set
            Me.charakterisierung1Field = value
        End Set
    End Property
    
    Public Property Charakterisierung2() As String
        Get
            Return Me.charakterisierung2Field
        End Get
        Set
            Me.charakterisierung2Field = value
        End Set
    End Property
    
    Public Property Verbindung() As String
        Get
            Return Me.verbindungField
        End Get
        Set
            Me.verbindungField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Despite the name, held as a String. A value such as 5 arrives as "5", and the caller must
    ''' convert it.
    ''' </summary>
    Public Property Quantifizierung1Numerisch() As String
        Get
            Return Me.quantifizierung1NumerischField
        End Get
        Set
            Me.quantifizierung1NumerischField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Start position as text. Nothing here checks that PositionBis is present or that it lies
    ''' after PositionVon.
    ''' </summary>
    Public Property PositionVon() As String
        Get
            Return Me.positionVonField
        End Get
        Set
            Me.positionVonField = value
        End Set
    End Property
    
    Public Property PositionBis() As String
        Get
            Return Me.positionBisField
        End Get
        Set
            Me.positionBisField = value
        End Set
    End Property
    
    Public Property Kommentar() As String
        Get
            Return Me.kommentarField
        End Get
        Set
            Me.kommentarField = value
        End Set
    End Property
    
    ''' <summary>
    ''' File name as text. No file is opened or checked for existence here.
    ''' </summary>
    Public Property Fotodatei() As String
        Get
            Return Me.fotodateiField
        End Get
        Set
            Me.fotodateiField = value
        End Set
    End Property
    
    Public Property FotoSpeichermedium() As String
        Get
            Return Me.fotoSpeichermediumField
        End Get
        Set
            Me.fotoSpeichermediumField = value
        End Set
    End Property
    
    Public Property Fotonummer() As String
        Get
            Return Me.fotonummerField
        End Get
        Set
            Me.fotonummerField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Streckenschaden and StreckenschadenLfdNr are separate strings. Nothing pairs an observation
    ''' with others of the same running number.
    ''' </summary>
    Public Property Streckenschaden() As String
        Get
            Return Me.streckenschadenField
        End Get
        Set
            Me.streckenschadenField = value
        End Set
    End Property
    
    Public Property StreckenschadenLfdNr() As String
        Get
            Return Me.streckenschadenLfdNrField
        End Get
        Set
            Me.streckenschadenLfdNrField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Second quantity, also held as text, with the same conversion needs as
    ''' Quantifizierung1Numerisch.
    ''' </summary>
    Public Property Quantifizierung2Numerisch() As String
        Get
            Return Me.quantifizierung2NumerischField
        End Get
        Set
            Me.quantifizierung2NumerischField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Reason text, kept as read.
    ''' </summary>
    Public Property GrundAbbruch() As String
        Get
            Return Me.grundAbbruchField
        End Get
        Set
            Me.grundAbbruchField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each Klassifizierung child becomes one entry. The same Klassifizierung class is used under
    ''' KZustand as well.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Klassifizierung")>  _
    Public Property Klassifizierung() As Klassifizierung()
        Get
            Return Me.klassifizierungField
        End Get
        Set
            Me.klassifizierungField = value
        End Set
    End Property
End Class

''' <summary>
''' Classification record and an XmlRoot class, nested under both kinds of observation. It holds two
''' summary strings and three lists of five-value entries.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.ofd-hannover.la/Identifikation", IsNullable:=false)>  _
Public Class Klassifizierung
    
    ''' <summary>
    ''' Held as text. Nothing here derives MaxSZeAuto or MaxSKeAuto from the Dichtheit,
    ''' Standsicherheit or Betriebssicherheit entries, so they reflect only what the input file
    ''' contained.
    ''' </summary>
    Private maxSZeAutoField As String
    
    Private maxSKeAutoField As String
    
    Private dichtheitField() As KlassifizierungDichtheit
    
    Private standsicherheitField() As KlassifizierungStandsicherheit
    
    Private betriebssicherheitField() As KlassifizierungBetriebssicherheit
    
    Public Property MaxSZeAuto() As String
        Get
            Return Me.maxSZeAutoField
        End Get
        Set
            Me.maxSZeAutoField = value
        End Set
    End Property
    
    Public Property MaxSKeAuto() As String
        Get
            Return Me.maxSKeAutoField
        End Get
        Set
            Me.maxSKeAutoField = value
        End Set
    End Property
    
    ''' <summary>
    ''' One entry per Dichtheit element, and Nothing when none appear.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Dichtheit")>  _
    Public Property Dichtheit() As KlassifizierungDichtheit()
        Get
            Return Me.dichtheitField
        End Get
        Set
            Me.dichtheitField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Filled like Dichtheit, from repeated Standsicherheit elements.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Standsicherheit")>  _
    Public Property Standsicherheit() As KlassifizierungStandsicherheit()
        Get
            Return Me.standsicherheitField
        End Get
        Set
            Me.standsicherheitField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Filled like Dichtheit, from repeated Betriebssicherheit elements.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Betriebssicherheit")>  _
    Public Property Betriebssicherheit() As KlassifizierungBetriebssicherheit()
        Get
            Return Me.betriebssicherheitField
        End Get
        Set
            Me.betriebssicherheitField = value
        End Set
    End Property
End Class

''' <summary>
''' Five text values per entry. KlassifizierungStandsicherheit and KlassifizierungBetriebssicherheit
''' repeat the same five-slot layout under their own member names.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class KlassifizierungDichtheit
    
    Private sKDvAutoField As String
    
    Private sKDvManuField As String
    
    Private sZDvAutoField As String
    
    Private sZDeAutoField As String
    
    Private sKDeAutoField As String
    
    ''' <summary>
    ''' Auto and Manu values are stored side by side. No precedence between them is applied here, so
    ''' a reader must choose which one to use.
    ''' </summary>
    Public Property SKDvAuto() As String
        Get
            Return Me.sKDvAutoField
        End Get
        Set
            Me.sKDvAutoField = value
        End Set
    End Property
    
    Public Property SKDvManu() As String
        Get
            Return Me.sKDvManuField
        End Get
        Set
            Me.sKDvManuField = value
        End Set
    End Property
    
    Public Property SZDvAuto() As String
        Get
            Return Me.sZDvAutoField
        End Get
        Set
            Me.sZDvAutoField = value
        End Set
    End Property
    
    Public Property SZDeAuto() As String
        Get
            Return Me.sZDeAutoField
        End Get
        Set
            Me.sZDeAutoField = value
        End Set
    End Property
    
    Public Property SKDeAuto() As String
        Get
            Return Me.sKDeAutoField
        End Get
        Set
            Me.sKDeAutoField = value
        End Set
    End Property
End Class

''' <summary>
''' Same five-slot layout as KlassifizierungDichtheit, with its own member names.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class KlassifizierungStandsicherheit
    
    Private sKSvAutoField As String
    
    Private sKSvManuField As String
    
    Private sZSvAutoField As String
    
    Private sZSeAutoField As String
    
    Private sKSeAutoField As String
    
    Public Property SKSvAuto() As String
        Get
            Return Me.sKSvAutoField
        End Get
        Set
            Me.sKSvAutoField = value
        End Set
    End Property
    
    Public Property SKSvManu() As String
        Get
            Return Me.sKSvManuField
        End Get
        Set
            Me.sKSvManuField = value
        End Set
    End Property
    
    Public Property SZSvAuto() As String
        Get
            Return Me.sZSvAutoField
        End Get
        Set
            Me.sZSvAutoField = value
        End Set
    End Property
    
    Public Property SZSeAuto() As String
        Get
            Return Me.sZSeAutoField
        End Get
        Set
            Me.sZSeAutoField = value
        End Set
    End Property
    
    Public Property SKSeAuto() As String
        Get
            Return Me.sKSeAutoField
        End Get
        Set
            Me.sKSeAutoField = value
        End Set
    End Property
End Class

''' <summary>
''' Same five-slot layout again, read from Betriebssicherheit elements.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class KlassifizierungBetriebssicherheit
    
    Private sKBvAutoField As String
    
    Private sKBvManuField As String
    
    Private sZBvAutoField As String
    
    Private sZBeAutoField As String
    
    Private sKBeAutoField As String
    
    Public Property SKBvAuto() As String
        Get
            Return Me.sKBvAutoField
        End Get
        Set
            Me.sKBvAutoField = value
        End Set
    End Property
    
    Public Property SKBvManu() As String
        Get
            Return Me.sKBvManuField
        End Get
        Set
            Me.sKBvManuField = value
        End Set
    End Property
    
    Public Property SZBvAuto() As String
        Get
            Return Me.sZBvAutoField
        End Get
        Set
            Me.sZBvAutoField = value
        End Set
    End Property
    
    Public Property SZBeAuto() As String
        Get
            Return Me.sZBeAutoField
        End Get
        Set
            Me.sZBeAutoField = value
        End Set
    End Property
    
    Public Property SKBeAuto() As String
        Get
            Return Me.sKBeAutoField
        End Get
        Set
            Me.sKBeAutoField = value
        End Set
    End Property
End Class

''' <summary>
''' Observation record with 17 text members plus a Klassifizierung list. It shares most members with
''' InspektionsdatenRZustand, but it has VertikaleLage, Schachtbereich and BezeichnungSanierung in
''' place of Station, Quantifizierung2Numerisch and GrundAbbruch.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class InspektionsdatenKZustand
    
    Private vertikaleLageField As String
    
    Private timecodeField As String
    
    Private inspektionsKodeField As String
    
    Private charakterisierung1Field As String
    
    Private verbindungField As String
    
    Private charakterisierung2Field As String
    
    Private quantifizierung1NumerischField As String
    
    Private schachtbereichField As String
    
    Private positionVonField As String
    
    Private positionBisField As String
    
    Private fotodateiField As String
    
    Private fotoSpeichermediumField As String
    
    Private fotonummerField As String
    
    Private streckenschadenField As String
    
    Private kommentarField As String
    
    Private streckenschadenLfdNrField As String
    
    Private bezeichnungSanierungField As String
    
    Private klassifizierungField() As Klassifizierung
    
    ''' <summary>
    ''' Takes the place of Station in this record kind. It is held as text, so it sorts as a string
    ''' unless the caller parses it.
    ''' </summary>
    Public Property VertikaleLage() As String
        Get
            Return Me.vertikaleLageField
        End Get
        Set
            Me.vertikaleLageField = value
        End Set
    End Property
    
    Public Property Timecode() As String
        Get
            Return Me.timecodeField
        End Get
        Set
            Me.timecodeField = value
        End Set
    End Property
    
    Public Property InspektionsKode() As String
        Get
            Return Me.inspektionsKodeField
        End Get
        Set
            Me.inspektionsKodeField = value
        End Set
    End Property
    
    Public Property Charakterisierung1() As String
        Get
            Return Me.charakterisierung1Field
        End Get
        Set
            Me.charakterisierung1Field = value
        End Set
    End Property
    
    Public Property Verbindung() As String
        Get
            Return Me.verbindungField
        End Get
        Set
            Me.verbindungField = value
        End Set
    End Property
    
    Public Property Charakterisierung2() As String
        Get
            Return Me.charakterisierung2Field
        End Get
        Set
            Me.charakterisierung2Field = value
        End Set
    End Property
    
    Public Property Quantifizierung1Numerisch() As String
        Get
            Return Me.quantifizierung1NumerischField
        End Get
        Set
            Me.quantifizierung1NumerischField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Area value as text, with no list of allowed values enforced.
    ''' </summary>
    Public Property Schachtbereich() As String
        Get
            Return Me.schachtbereichField
        End Get
        Set
            Me.schachtbereichField = value
        End Set
    End Property
    
    Public Property PositionVon() As String
        Get
            Return Me.positionVonField
        End Get
        Set
            Me.positionVonField = value
        End Set
    End Property
    
    Public Property PositionBis() As String
        Get
            Return Me.positionBisField
        End Get
        Set
            Me.positionBisField = value
        End Set
    End Property
    
    Public Property Fotodatei() As String
        Get
            Return Me.fotodateiField
        End Get
        Set
            Me.fotodateiField = value
        End Set
    End Property
    
    Public Property FotoSpeichermedium() As String
        Get
            Return Me.fotoSpeichermediumField
        End Get
        Set
            Me.fotoSpeichermediumField = value
        End Set
    End Property
    
    Public Property Fotonummer() As String
        Get
            Return Me.fotonummerField
        End Get
        Set
            Me.fotonummerField = value
        End Set
    End Property
    
    Public Property Streckenschaden() As String
        Get
            Return Me.streckenschadenField
        End Get
        Set
            Me.streckenschadenField = value
        End Set
    End Property
    
    Public Property Kommentar() As String
        Get
            Return Me.kommentarField
        End Get
        Set
            Me.kommentarField = value
        End Set
    End Property
    
    Public Property StreckenschadenLfdNr() As String
        Get
            Return Me.streckenschadenLfdNrField
        End Get
        Set
            Me.streckenschadenLfdNrField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Free text. It exists only on this record kind, not on RZustand.
    ''' </summary>
    Public Property BezeichnungSanierung() As String
        Get
            Return Me.bezeichnungSanierungField
        End Get
        Set
            Me.bezeichnungSanierungField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Same handling as RZustand.Klassifizierung: repeated Klassifizierung siblings become entries,
    ''' and the property stays Nothing when none appear.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Klassifizierung")>  _
    Public Property Klassifizierung() As Klassifizierung()
        Get
            Return Me.klassifizierungField
        End Get
        Set
            Me.klassifizierungField = value
        End Set
    End Property
End Class
