''' <summary>
''' Describes, for XmlSerializer, the nested content of the Identifikation schema: one optical pipe
''' inspection with its repeated RGrunddaten, Inspektionsdaten and Bewertung elements, the
''' RGrunddaten record with its Anschlussdaten, and a Film with its Frame, Offset and FilmObjekt
''' entries, plus the ISYBAU_01 document root. Each public property only reads or writes its private
''' backing field, so the serializer alone moves data: when reading it sets fields from child
''' elements, and when writing it emits them in declaration order. AnonymousType:=true maps these
''' classes only as inline content, and ISYBAU_01 is the one class here with an XmlRoot, making it
''' the entry point for whole documents. No value is validated, and every scalar stays a String.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class IdentifikationDatenkollektiveZustandsdatenkollektivInspizierteAbwassertechnischeAnlageOptischeInspektionRohrleitung
	
	''' <summary>
	''' A property without an XmlElement attribute maps to a child element named exactly like the
	''' property, such as Rohrleitungstyp, in the class's namespace.
	''' </summary>
	Private rohrleitungstypField As String
	
	Private inspektionsrichtungField As String
	
	Private bezugspunktLageField As String
	
	''' <summary>
	''' Stays text, so 12,50 and 12.50 are both stored as written, with no culture-dependent
	''' parsing. Comparing or summing lengths needs an explicit conversion.
	''' </summary>
	Private inspektionslaengeField As String
	
	Private inspektionsartField As String
	
	Private artVideoreferenzField As String
	
	''' <summary>
	''' Stays Nothing rather than an empty array when no RGrunddaten element is read, so loops over
	''' RGrunddaten must test for Nothing first.
	''' </summary>
	Private rGrunddatenField() As IdentifikationDatenkollektiveZustandsdatenkollektivInspizierteAbwassertechnischeAnlageOptischeInspektionRohrleitungRGrunddaten
	
	''' <summary>
	''' XmlElement on an array flattens it: each Inspektionsdaten element sits directly inside the
	''' Rohrleitung element. Three such elements read back as an array of length 3 in document
	''' order.
	''' </summary>
	Private inspektionsdatenField() As Inspektionsdaten
	
	''' <summary>
	''' Flattened like Inspektionsdaten. Bewertung elements interleaved with others are still
	''' collected into this one array.
	''' </summary>
	Private bewertungField() As Bewertung
	
	Public Property Rohrleitungstyp() As String
		Get
			Return Me.rohrleitungstypField
		End Get
		Set
			' The setter keeps whatever it is given, including Nothing, which makes the element
			' disappear on the next write.
			Me.rohrleitungstypField = value
		End Set
	End Property
	
	Public Property Inspektionsrichtung() As String
		Get
			Return Me.inspektionsrichtungField
		End Get
		Set
			Me.inspektionsrichtungField = value
		End Set
	End Property
	
	Public Property BezugspunktLage() As String
		Get
			Return Me.bezugspunktLageField
		End Get
		Set
			Me.bezugspunktLageField = value
		End Set
	End Property
	
	Public Property Inspektionslaenge() As String
		Get
			Return Me.inspektionslaengeField
		End Get
		Set
			Me.inspektionslaengeField = value
		End Set
	End Property
	
	Public Property Inspektionsart() As String
		Get
			Return Me.inspektionsartField
		End Get
		Set
			Me.inspektionsartField = value
		End Set
	End Property
	
	'''<text>
	'''Vorhandene Art von Videos <code id="F_ArtVideo">F_ArtVideo</code>
	'''</text>
	Public Property ArtVideoreferenz() As String
		Get
			Return Me.artVideoreferenzField
		End Get
		Set
			Me.artVideoreferenzField = value
		End Set
	End Property
	
	'''<bezug>
	'''Kann mehrfach wiederholt werden
	'''</bezug>
	<System.Xml.Serialization.XmlElementAttribute("RGrunddaten")>  _
	Public Property RGrunddaten() As IdentifikationDatenkollektiveZustandsdatenkollektivInspizierteAbwassertechnischeAnlageOptischeInspektionRohrleitungRGrunddaten()
		Get
			Return Me.rGrunddatenField
		End Get
		Set
			Me.rGrunddatenField = value
		End Set
	End Property
	
	'''<bezug>
	'''Kann mehrfach wiederholt werden
	'''</bezug>
	<System.Xml.Serialization.XmlElementAttribute("Inspektionsdaten")>  _
	Public Property Inspektionsdaten() As Inspektionsdaten()
		Get
			Return Me.inspektionsdatenField
		End Get
		Set
			Me.inspektionsdatenField = value
		End Set
	End Property
	
	'''<bezug>
	'''Kann mehrfach wiederholt werden
	'''</bezug>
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
''' Holds one RGrunddaten element of a Rohrleitung. Several may occur per pipe, and each becomes one
''' instance in Rohrleitung.RGrunddaten.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class IdentifikationDatenkollektiveZustandsdatenkollektivInspizierteAbwassertechnischeAnlageOptischeInspektionRohrleitungRGrunddaten
	
	''' <summary>
	''' KnotenZulauf and KnotenAblauf are independent strings. Nothing here checks that they name
	''' existing Knoten items or that they differ.
	''' </summary>
	Private knotenZulaufField As String
	
	''' <summary>
	''' Paired with KnotenZulauf only by sitting in the same record, and both are free text.
	''' </summary>
	Private knotenZulaufTypField As String
	
	Private knotenAblaufField As String
	
	Private knotenAblaufTypField As String
	
	Private herkunftProfilmasseField As String
	
	''' <summary>
	''' Profilhoehe and Profilbreite stay unparsed, so a value such as 300 carries no unit and no
	''' numeric check here.
	''' </summary>
	Private profilhoeheField As String
	
	Private profilbreiteField As String
	
	Private profilartField As String
	
	Private herkunftMaterialField As String
	
	Private materialField As String
	
	Private artAuskleidungField As String
	
	Private kanalartField As String
	
	''' <summary>
	''' Anschlussdaten elements repeat directly inside RGrunddaten, with no wrapper, and are
	''' collected in document order.
	''' </summary>
	Private anschlussdatenField() As Anschlussdaten
	
	'''<bezug>
	'''Kanten-Identifikation des zulaufenden Objektes im Bezug zum Untersuchungsrichtung <code id="F_KnotenRefId">F_KnotenRefId</code>
	'''</bezug>
	Public Property KnotenZulauf() As String
		Get
			Return Me.knotenZulaufField
		End Get
		Set
			Me.knotenZulaufField = value
		End Set
	End Property
	
	Public Property KnotenZulaufTyp() As String
		Get
			Return Me.knotenZulaufTypField
		End Get
		Set
			Me.knotenZulaufTypField = value
		End Set
	End Property
	
	'''<bezug>
	'''Kanten-Identifikation des ablaufenden Objektes im Bezug zum Untersuchungsrichtung <code id="F_KnotenRefId">F_KnotenRefId</code>
	'''</bezug>
	Public Property KnotenAblauf() As String
		Get
			Return Me.knotenAblaufField
		End Get
		Set
			Me.knotenAblaufField = value
		End Set
	End Property
	
	Public Property KnotenAblaufTyp() As String
		Get
			Return Me.knotenAblaufTypField
		End Get
		Set
			Me.knotenAblaufTypField = value
		End Set
	End Property
	
	'''<text>
	'''Herkunft der Profilwerte <code id="F_KlassifizierungHerkunft">F_KlassifizierungHerkunft</code>
	'''</text>
	Public Property HerkunftProfilmasse() As String
		Get
			Return Me.herkunftProfilmasseField
		End Get
		Set
			Me.herkunftProfilmasseField = value
		End Set
	End Property
	
	'''<text>
	'''Profilhöhe <code id="F_Profilhoehe">F_Profilhoehe</code>
	'''</text>
	Public Property Profilhoehe() As String
		Get
			Return Me.profilhoeheField
		End Get
		Set
			Me.profilhoeheField = value
		End Set
	End Property
	
	'''<text>
	'''Profilbreite <code id="F_Profilbreite">F_Profilbreite</code>
	'''</text>
	Public Property Profilbreite() As String
		Get
			Return Me.profilbreiteField
		End Get
		Set
			Me.profilbreiteField = value
		End Set
	End Property
	
	'''<text>
	'''Profilart <code id="F_Profilart">F_Profilart</code> aus vorgegebener Liste
	'''</text>
	Public Property Profilart() As String
		Get
			Return Me.profilartField
		End Get
		Set
			Me.profilartField = value
		End Set
	End Property
	
	'''<text>
	'''Herkunft der Materialwerte <code id="F_KlassifizierungHerkunft">F_KlassifizierungHerkunft</code>
	'''</text>
	Public Property HerkunftMaterial() As String
		Get
			Return Me.herkunftMaterialField
		End Get
		Set
			Me.herkunftMaterialField = value
		End Set
	End Property
	
	'''<text>
	'''Material <code id="F_Material">F_Material</code> aus vorgegebener Liste
	'''</text>
	Public Property Material() As String
		Get
			Return Me.materialField
		End Get
		Set
			Me.materialField = value
		End Set
	End Property
	
	'''<text>
	'''Art der Auskleidung <code id="F_ArtAuskleidung">F_ArtAuskleidung</code>
	'''</text>
	Public Property ArtAuskleidung() As String
		Get
			Return Me.artAuskleidungField
		End Get
		Set
			Me.artAuskleidungField = value
		End Set
	End Property
	
	Public Property Kanalart() As String
		Get
			Return Me.kanalartField
		End Get
		Set
			Me.kanalartField = value
		End Set
	End Property
	
	'''<bezug>
	'''Kann mehrfach wiederholt werden
	'''</bezug>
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
''' Holds one Film entry. Frame entries are flattened, while Offsets and FilmObjekte are each
''' wrapped in a container element.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class IdentifikationDatenkollektiveZustandsdatenkollektivFilmeFilm
	
	Private filmnameField As String
	
	Private auftragskennungField As String
	
	Private videoablagereferenzField As String
	
	''' <summary>
	''' Because of XmlElement("Frame"), Frame elements appear directly inside Film, unlike the
	''' Offset entries, which need their wrapper.
	''' </summary>
	Private frameField() As IdentifikationDatenkollektiveZustandsdatenkollektivFilmeFilmFrame
	
	''' <summary>
	''' With XmlArrayItem and no XmlElement, the entries sit inside a wrapper element named after
	''' the property, Offsets, each as an Offset child. IsNullable:=false keeps a Nothing entry from
	''' being written as a nil element.
	''' </summary>
	Private offsetsField() As IdentifikationDatenkollektiveZustandsdatenkollektivFilmeFilmOffsetsOffset
	
	''' <summary>
	''' Same wrapper pattern as Offsets: a FilmObjekte element whose FilmObjekt children fill this
	''' array.
	''' </summary>
	Private filmObjekteField() As IdentifikationDatenkollektiveZustandsdatenkollektivFilmeFilmFilmObjekteFilmObjekt
	
	Public Property Filmname() As String
		Get
			Return Me.filmnameField
		End Get
		Set
			Me.filmnameField = value
		End Set
	End Property
	
	Public Property Auftragskennung() As String
		Get
			Return Me.auftragskennungField
		End Get
		Set
			Me.auftragskennungField = value
		End Set
	End Property
	
	Public Property Videoablagereferenz() As String
		Get
			Return Me.videoablagereferenzField
		End Get
		Set
			Me.videoablagereferenzField = value
		End Set
	End Property
	
	<System.Xml.Serialization.XmlElementAttribute("Frame")>  _
	Public Property Frame() As IdentifikationDatenkollektiveZustandsdatenkollektivFilmeFilmFrame()
		Get
			Return Me.frameField
		End Get
		Set
			Me.frameField = value
		End Set
	End Property
	
	<System.Xml.Serialization.XmlArrayItemAttribute("Offset", GetType(IdentifikationDatenkollektiveZustandsdatenkollektivFilmeFilmOffsetsOffset), IsNullable:=false)>  _
	Public Property Offsets() As IdentifikationDatenkollektiveZustandsdatenkollektivFilmeFilmOffsetsOffset()
		Get
			Return Me.offsetsField
		End Get
		Set
			Me.offsetsField = value
		End Set
	End Property
	
	<System.Xml.Serialization.XmlArrayItemAttribute("FilmObjekt", GetType(IdentifikationDatenkollektiveZustandsdatenkollektivFilmeFilmFilmObjekteFilmObjekt), IsNullable:=false)>  _
	Public Property FilmObjekte() As IdentifikationDatenkollektiveZustandsdatenkollektivFilmeFilmFilmObjekteFilmObjekt()
		Get
			Return Me.filmObjekteField
		End Get
		Set
			Me.filmObjekteField = value
		End Set
	End Property
End Class

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class IdentifikationDatenkollektiveZustandsdatenkollektivFilmeFilmFrame
	
	''' <summary>
	''' The lowercase property name is the element name, and XML names are case-sensitive, so an Fps
	''' element would not be matched.
	''' </summary>
	Private fpsField As String
	
	''' <summary>
	''' Start and Ende are stored as text, and nothing checks that Start comes before Ende.
	''' </summary>
	Private startField As String
	
	Private endeField As String
	
	Public Property fps() As String
		Get
			Return Me.fpsField
		End Get
		Set
			Me.fpsField = value
		End Set
	End Property
	
	Public Property Start() As String
		Get
			Return Me.startField
		End Get
		Set
			Me.startField = value
		End Set
	End Property
	
	Public Property Ende() As String
		Get
			Return Me.endeField
		End Get
		Set
			Me.endeField = value
		End Set
	End Property
End Class

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class IdentifikationDatenkollektiveZustandsdatenkollektivFilmeFilmOffsetsOffset
	
	''' <summary>
	''' TcFrameNr and MPEGFrameNr form one pair per Offset. Both are strings, so a value such as 25
	''' is only text, and frame arithmetic needs conversion first.
	''' </summary>
	Private tcFrameNrField As String
	
	Private mPEGFrameNrField As String
	
	Public Property TcFrameNr() As String
		Get
			Return Me.tcFrameNrField
		End Get
		Set
			Me.tcFrameNrField = value
		End Set
	End Property
	
	Public Property MPEGFrameNr() As String
		Get
			Return Me.mPEGFrameNrField
		End Get
		Set
			Me.mPEGFrameNrField = value
		End Set
	End Property
End Class

''' <summary>
''' One FilmObjekt entry from the FilmObjekte wrapper of a Film.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Public Class IdentifikationDatenkollektiveZustandsdatenkollektivFilmeFilmFilmObjekteFilmObjekt
	
	Private objektbezeichnungField As String
	
	Private typField As String
	
	''' <summary>
	''' Separate from the Inspektionsrichtung of a Rohrleitung, and nothing here links the two
	''' values.
	''' </summary>
	Private inspektionsrichtungField As String
	
	Public Property Objektbezeichnung() As String
		Get
			Return Me.objektbezeichnungField
		End Get
		Set
			Me.objektbezeichnungField = value
		End Set
	End Property
	
	Public Property Typ() As String
		Get
			Return Me.typField
		End Get
		Set
			Me.typField = value
		End Set
	End Property
	
	Public Property Inspektionsrichtung() As String
		Get
			Return Me.inspektionsrichtungField
		End Get
		Set
			Me.inspektionsrichtungField = value
		End Set
	End Property
End Class

''' <summary>
''' Without an ElementName, the root element takes the class name, ISYBAU_01. IsNullable:=false
''' keeps a Nothing root from being written as a nil element.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.ofd-hannover.la/Identifikation", IsNullable:=false)>  _
Public Class ISYBAU_01
	
	''' <summary>
	''' Holds the root's child elements in document order as Object. The runtime type of each entry
	''' decides which element name it is written under.
	''' </summary>
	Private itemsField() As Object
	
	''' <summary>
	''' When reading, each child element name maps to its listed type, so a Knoten element becomes a
	''' Knoten object. Writing an item whose type is none of the eight listed makes XmlSerializer
	''' throw InvalidOperationException.
	''' </summary>
	<System.Xml.Serialization.XmlElementAttribute("Anschlussdaten", GetType(Anschlussdaten)),  _
	 System.Xml.Serialization.XmlElementAttribute("Bewertung", GetType(Bewertung)),  _
	 System.Xml.Serialization.XmlElementAttribute("Identifikation", GetType(Identifikation)),  _
	 System.Xml.Serialization.XmlElementAttribute("Inspektionsdaten", GetType(Inspektionsdaten)),  _
	 System.Xml.Serialization.XmlElementAttribute("Kante", GetType(Kante)),  _
	 System.Xml.Serialization.XmlElementAttribute("Klassifizierung", GetType(Klassifizierung)),  _
	 System.Xml.Serialization.XmlElementAttribute("Knoten", GetType(Knoten)),  _
	 System.Xml.Serialization.XmlElementAttribute("Lage", GetType(Lage))>  _
	Public Property Items() As Object()
		Get
			Return Me.itemsField
		End Get
		Set
			Me.itemsField = value
		End Set
	End Property
End Class
