Imports System.Xml.Serialization


'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.ofd-hannover.la/Identifikation", IsNullable:=false)>  _
Partial Public Class Bewertung
    
    Private bewertungsverfahrenField As String
    
    Private bewertungsdatumField As String
    
    Private massgebenderSchadenField As String
    
    Private massgebendeQuantifizierungField As String
    
    Private zahlVorlaeufigField As String
    
    Private zusatzpunkteField As String
    
    Private zahlEndgueltigField As String
    
    Private klasseAutomatischField As String
    
    Private klasseManuellField As String
    
    '''<remarks/>
    Public Property Bewertungsverfahren() As String
        Get
            Return Me.bewertungsverfahrenField
        End Get
        Set
            Me.bewertungsverfahrenField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Bewertungsdatum() As String
        Get
            Return Me.bewertungsdatumField
        End Get
        Set
            Me.bewertungsdatumField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property MassgebenderSchaden() As String
        Get
            Return Me.massgebenderSchadenField
        End Get
        Set
            Me.massgebenderSchadenField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property MassgebendeQuantifizierung() As String
        Get
            Return Me.massgebendeQuantifizierungField
        End Get
        Set
            Me.massgebendeQuantifizierungField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property ZahlVorlaeufig() As String
        Get
            Return Me.zahlVorlaeufigField
        End Get
        Set
            Me.zahlVorlaeufigField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Zusatzpunkte() As String
        Get
            Return Me.zusatzpunkteField
        End Get
        Set
            Me.zusatzpunkteField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property ZahlEndgueltig() As String
        Get
            Return Me.zahlEndgueltigField
        End Get
        Set
            Me.zahlEndgueltigField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property KlasseAutomatisch() As String
        Get
            Return Me.klasseAutomatischField
        End Get
        Set
            Me.klasseAutomatischField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property KlasseManuell() As String
        Get
            Return Me.klasseManuellField
        End Get
        Set
            Me.klasseManuellField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.ofd-hannover.la/Identifikation", IsNullable:=false)>  _
Partial Public Class Lage
    
    Private strassenschluesselField As String
    
    Private strassennameField As String
    
    Private ortsteilschluesselField As String
    
    Private ortsteilnameField As String
    
    Private lageOberflaecheField As String
    
    '''<remarks/>
    Public Property Strassenschluessel() As String
        Get
            Return Me.strassenschluesselField
        End Get
        Set
            Me.strassenschluesselField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Strassenname() As String
        Get
            Return Me.strassennameField
        End Get
        Set
            Me.strassennameField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Ortsteilschluessel() As String
        Get
            Return Me.ortsteilschluesselField
        End Get
        Set
            Me.ortsteilschluesselField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Ortsteilname() As String
        Get
            Return Me.ortsteilnameField
        End Get
        Set
            Me.ortsteilnameField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property LageOberflaeche() As String
        Get
            Return Me.lageOberflaecheField
        End Get
        Set
            Me.lageOberflaecheField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.ofd-hannover.la/Identifikation", IsNullable:=false)>  _
Partial Public Class Identifikation
    
    Private versionField As String
    
    Private admindatenField() As IdentifikationAdmindaten
    
    Private datenkollektiveField() As IdentifikationDatenkollektive
    
    '''<remarks/>
    Public Property Version() As String
        Get
            Return Me.versionField
        End Get
        Set
            Me.versionField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Admindaten")>  _
    Public Property Admindaten() As IdentifikationAdmindaten()
        Get
            Return Me.admindatenField
        End Get
        Set
            Me.admindatenField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Datenkollektive")>  _
    Public Property Datenkollektive() As IdentifikationDatenkollektive()
        Get
            Return Me.datenkollektiveField
        End Get
        Set
            Me.datenkollektiveField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Partial Public Class IdentifikationAdmindaten
    
    Private liegenschaftField() As IdentifikationAdmindatenLiegenschaft
    
    Private verwaltungField() As IdentifikationAdmindatenVerwaltung
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Liegenschaft")>  _
    Public Property Liegenschaft() As IdentifikationAdmindatenLiegenschaft()
        Get
            Return Me.liegenschaftField
        End Get
        Set
            Me.liegenschaftField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Verwaltung")>  _
    Public Property Verwaltung() As IdentifikationAdmindatenVerwaltung()
        Get
            Return Me.verwaltungField
        End Get
        Set
            Me.verwaltungField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Partial Public Class IdentifikationAdmindatenLiegenschaft
    
    Private liegenschaftsnummerField As String
    
    Private liegenschaftsbezeichnungField As String
    
    '''<remarks/>
    Public Property Liegenschaftsnummer() As String
        Get
            Return Me.liegenschaftsnummerField
        End Get
        Set
            Me.liegenschaftsnummerField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Liegenschaftsbezeichnung() As String
        Get
            Return Me.liegenschaftsbezeichnungField
        End Get
        Set
            Me.liegenschaftsbezeichnungField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Partial Public Class IdentifikationAdmindatenVerwaltung
    
    Private kommentarField As String
    
    '''<remarks/>
    Public Property Kommentar() As String
        Get
            Return Me.kommentarField
        End Get
        Set
            Me.kommentarField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Partial Public Class IdentifikationDatenkollektive
    
    Private datenstatusField As String
    
    Private erstellungsdatumField As String
    
    Private kommentarField As String
    
    Private kennungenField() As IdentifikationDatenkollektiveKennungenKollektiv
    
    Private stammdatenkollektivField() As IdentifikationDatenkollektiveStammdatenkollektiv
    
    Private zustandsdatenkollektivField() As IdentifikationDatenkollektiveZustandsdatenkollektiv
    
    '''<remarks/>
    Public Property Datenstatus() As String
        Get
            Return Me.datenstatusField
        End Get
        Set
            Me.datenstatusField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Erstellungsdatum() As String
        Get
            Return Me.erstellungsdatumField
        End Get
        Set
            Me.erstellungsdatumField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Kommentar() As String
        Get
            Return Me.kommentarField
        End Get
        Set
            Me.kommentarField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("Kollektiv", GetType(IdentifikationDatenkollektiveKennungenKollektiv), IsNullable:=false)>  _
    Public Property Kennungen() As IdentifikationDatenkollektiveKennungenKollektiv()
        Get
            Return Me.kennungenField
        End Get
        Set
            Me.kennungenField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Stammdatenkollektiv")>  _
    Public Property Stammdatenkollektiv() As IdentifikationDatenkollektiveStammdatenkollektiv()
        Get
            Return Me.stammdatenkollektivField
        End Get
        Set
            Me.stammdatenkollektivField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Zustandsdatenkollektiv")>  _
    Public Property Zustandsdatenkollektiv() As IdentifikationDatenkollektiveZustandsdatenkollektiv()
        Get
            Return Me.zustandsdatenkollektivField
        End Get
        Set
            Me.zustandsdatenkollektivField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Partial Public Class IdentifikationDatenkollektiveKennungenKollektiv
    
    Private kennungField As String
    
    Private kollektivartField As String
    
    Private regelwerkField As String
    
    Private bearbeitungsstandField As String
    
    Private kollektiveigenschaftField() As IdentifikationDatenkollektiveKennungenKollektivKollektiveigenschaft
    
    '''<remarks/>
    Public Property Kennung() As String
        Get
            Return Me.kennungField
        End Get
        Set
            Me.kennungField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Kollektivart() As String
        Get
            Return Me.kollektivartField
        End Get
        Set
            Me.kollektivartField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Regelwerk() As String
        Get
            Return Me.regelwerkField
        End Get
        Set
            Me.regelwerkField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Bearbeitungsstand() As String
        Get
            Return Me.bearbeitungsstandField
        End Get
        Set
            Me.bearbeitungsstandField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Kollektiveigenschaft")>  _
    Public Property Kollektiveigenschaft() As IdentifikationDatenkollektiveKennungenKollektivKollektiveigenschaft()
        Get
            Return Me.kollektiveigenschaftField
        End Get
        Set
            Me.kollektiveigenschaftField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Partial Public Class IdentifikationDatenkollektiveKennungenKollektivKollektiveigenschaft
    
    Private zustandsdatenField() As IdentifikationDatenkollektiveKennungenKollektivKollektiveigenschaftZustandsdaten
    
    Private stammdatenField() As IdentifikationDatenkollektiveKennungenKollektivKollektiveigenschaftStammdaten
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Zustandsdaten")>  _
    Public Property Zustandsdaten() As IdentifikationDatenkollektiveKennungenKollektivKollektiveigenschaftZustandsdaten()
        Get
            Return Me.zustandsdatenField
        End Get
        Set
            Me.zustandsdatenField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Stammdaten")>  _
    Public Property Stammdaten() As IdentifikationDatenkollektiveKennungenKollektivKollektiveigenschaftStammdaten()
        Get
            Return Me.stammdatenField
        End Get
        Set
            Me.stammdatenField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Partial Public Class IdentifikationDatenkollektiveKennungenKollektivKollektiveigenschaftZustandsdaten
    
    Private inspektionField As String
    
    Private dichtheitField As String
    
    Private filmField As String
    
    '''<remarks/>
    Public Property Inspektion() As String
        Get
            Return Me.inspektionField
        End Get
        Set
            Me.inspektionField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Dichtheit() As String
        Get
            Return Me.dichtheitField
        End Get
        Set
            Me.dichtheitField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Film() As String
        Get
            Return Me.filmField
        End Get
        Set
            Me.filmField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Partial Public Class IdentifikationDatenkollektiveKennungenKollektivKollektiveigenschaftStammdaten
    
    Private stammdatentypField As String
    
    Private bautechnikField As String
    
    Private geometrieField As String
    
    Private sanierungField As String
    
    Private umfeldField As String
    
    '''<remarks/>
    Public Property Stammdatentyp() As String
        Get
            Return Me.stammdatentypField
        End Get
        Set
            Me.stammdatentypField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Bautechnik() As String
        Get
            Return Me.bautechnikField
        End Get
        Set
            Me.bautechnikField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Geometrie() As String
        Get
            Return Me.geometrieField
        End Get
        Set
            Me.geometrieField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Sanierung() As String
        Get
            Return Me.sanierungField
        End Get
        Set
            Me.sanierungField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Umfeld() As String
        Get
            Return Me.umfeldField
        End Get
        Set
            Me.umfeldField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Partial Public Class IdentifikationDatenkollektiveStammdatenkollektiv
    
    Private kennungField As String
    
    Private abwassertechnischeAnlageField() As IdentifikationDatenkollektiveStammdatenkollektivAbwassertechnischeAnlage
    
    '''<remarks/>
    Public Property Kennung() As String
        Get
            Return Me.kennungField
        End Get
        Set
            Me.kennungField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("AbwassertechnischeAnlage")>  _
    Public Property AbwassertechnischeAnlage() As IdentifikationDatenkollektiveStammdatenkollektivAbwassertechnischeAnlage()
        Get
            Return Me.abwassertechnischeAnlageField
        End Get
        Set
            Me.abwassertechnischeAnlageField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Partial Public Class IdentifikationDatenkollektiveStammdatenkollektivAbwassertechnischeAnlage
    
    Private objektbezeichnungField As String
    
    Private objektartField As String
    
    Private statusField As String
    
    Private alteObjektbezeichnungField As String
    
    Private entwaesserungsartField As String
    
    Private kommentarField As String
    
    Private kanteField() As Kante
    
    Private knotenField() As Knoten
    
    Private lageField() As Lage
    
    Private umweltparameterField() As IdentifikationDatenkollektiveStammdatenkollektivAbwassertechnischeAnlageUmweltparameter
    
    Private geometrieField() As IdentifikationDatenkollektiveStammdatenkollektivAbwassertechnischeAnlageGeometrieGeometriedaten
    
    '''<remarks/>
    Public Property Objektbezeichnung() As String
        Get
            Return Me.objektbezeichnungField
        End Get
        Set
            Me.objektbezeichnungField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Objektart() As String
        Get
            Return Me.objektartField
        End Get
        Set
            Me.objektartField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Status() As String
        Get
            Return Me.statusField
        End Get
        Set
            Me.statusField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property AlteObjektbezeichnung() As String
        Get
            Return Me.alteObjektbezeichnungField
        End Get
        Set
            Me.alteObjektbezeichnungField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Entwaesserungsart() As String
        Get
            Return Me.entwaesserungsartField
        End Get
        Set
            Me.entwaesserungsartField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Kommentar() As String
        Get
            Return Me.kommentarField
        End Get
        Set
            Me.kommentarField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Kante")>
    Public Property Kante() As Kante()
        Get
            Return Me.kanteField
        End Get
        Set
            Me.kanteField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Knoten")>
    Public Property Knoten() As Knoten()
        Get
            Return Me.knotenField
        End Get
        Set
            Me.knotenField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Lage")>
    Public Property Lage() As Lage()
        Get
            Return Me.lageField
        End Get
        Set
            Me.lageField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Umweltparameter")>  _
    Public Property Umweltparameter() As IdentifikationDatenkollektiveStammdatenkollektivAbwassertechnischeAnlageUmweltparameter()
        Get
            Return Me.umweltparameterField
        End Get
        Set
            Me.umweltparameterField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("Geometriedaten", GetType(IdentifikationDatenkollektiveStammdatenkollektivAbwassertechnischeAnlageGeometrieGeometriedaten), IsNullable:=false)>  _
    Public Property Geometrie() As IdentifikationDatenkollektiveStammdatenkollektivAbwassertechnischeAnlageGeometrieGeometriedaten()
        Get
            Return Me.geometrieField
        End Get
        Set
            Me.geometrieField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Partial Public Class IdentifikationDatenkollektiveStammdatenkollektivAbwassertechnischeAnlageUmweltparameter
    
    Private abwasserartField As String
    
    '''<remarks/>
    Public Property Abwasserart() As String
        Get
            Return Me.abwasserartField
        End Get
        Set
            Me.abwasserartField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Partial Public Class IdentifikationDatenkollektiveStammdatenkollektivAbwassertechnischeAnlageGeometrieGeometriedaten
    
    Private kantenField() As Kante
    
    Private knotenField() As Knoten
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("Kante", GetType(Kante), IsNullable:=false)>  _
    Public Property Kanten() As Kante()
        Get
            Return Me.kantenField
        End Get
        Set
            Me.kantenField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Knoten")>  _
    Public Property Knoten() As Knoten()
        Get
            Return Me.knotenField
        End Get
        Set
            Me.knotenField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Partial Public Class IdentifikationDatenkollektiveZustandsdatenkollektiv
    
    Private kennungField As String
    
    Private auftraegeField() As IdentifikationDatenkollektiveZustandsdatenkollektivAuftraegeAuftrag
    
    Private inspizierteAbwassertechnischeAnlageField() As IdentifikationDatenkollektiveZustandsdatenkollektivInspizierteAbwassertechnischeAnlage
    
    Private filmeField() As IdentifikationDatenkollektiveZustandsdatenkollektivFilmeFilm
    
    '''<remarks/>
    Public Property Kennung() As String
        Get
            Return Me.kennungField
        End Get
        Set
            Me.kennungField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("Auftrag", GetType(IdentifikationDatenkollektiveZustandsdatenkollektivAuftraegeAuftrag), IsNullable:=false)>  _
    Public Property Auftraege() As IdentifikationDatenkollektiveZustandsdatenkollektivAuftraegeAuftrag()
        Get
            Return Me.auftraegeField
        End Get
        Set
            Me.auftraegeField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("InspizierteAbwassertechnischeAnlage")>  _
    Public Property InspizierteAbwassertechnischeAnlage() As IdentifikationDatenkollektiveZustandsdatenkollektivInspizierteAbwassertechnischeAnlage()
        Get
            Return Me.inspizierteAbwassertechnischeAnlageField
        End Get
        Set
            Me.inspizierteAbwassertechnischeAnlageField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("Film", GetType(IdentifikationDatenkollektiveZustandsdatenkollektivFilmeFilm), IsNullable:=false)>  _
    Public Property Filme() As IdentifikationDatenkollektiveZustandsdatenkollektivFilmeFilm()
        Get
            Return Me.filmeField
        End Get
        Set
            Me.filmeField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Partial Public Class IdentifikationDatenkollektiveZustandsdatenkollektivAuftraegeAuftrag
    
    Private auftragsbezeichnungField As String
    
    Private auftragskennungField As String
    
    Private auftragsartField As String
    
    Private inspektionszweckField As String
    
    Private kodiersystemField As String
    
    Private systemnameField As String
    
    Private versionField As String
    
    '''<remarks/>
    Public Property Auftragsbezeichnung() As String
        Get
            Return Me.auftragsbezeichnungField
        End Get
        Set
            Me.auftragsbezeichnungField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Auftragskennung() As String
        Get
            Return Me.auftragskennungField
        End Get
        Set
            Me.auftragskennungField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Auftragsart() As String
        Get
            Return Me.auftragsartField
        End Get
        Set
            Me.auftragsartField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Inspektionszweck() As String
        Get
            Return Me.inspektionszweckField
        End Get
        Set
            Me.inspektionszweckField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Kodiersystem() As String
        Get
            Return Me.kodiersystemField
        End Get
        Set
            Me.kodiersystemField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Systemname() As String
        Get
            Return Me.systemnameField
        End Get
        Set
            Me.systemnameField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Version() As String
        Get
            Return Me.versionField
        End Get
        Set
            Me.versionField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Partial Public Class IdentifikationDatenkollektiveZustandsdatenkollektivInspizierteAbwassertechnischeAnlage
    
    Private objektbezeichnungField As String
    
    Private anlagentypField As String
    
    Private lageField() As Lage
    
    Private optischeInspektionField() As IdentifikationDatenkollektiveZustandsdatenkollektivInspizierteAbwassertechnischeAnlageOptischeInspektion
    
    '''<remarks/>
    Public Property Objektbezeichnung() As String
        Get
            Return Me.objektbezeichnungField
        End Get
        Set
            Me.objektbezeichnungField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Anlagentyp() As String
        Get
            Return Me.anlagentypField
        End Get
        Set
            Me.anlagentypField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Lage")>
    Public Property Lage() As Lage()
        Get
            Return Me.lageField
        End Get
        Set
            Me.lageField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("OptischeInspektion")>  _
    Public Property OptischeInspektion() As IdentifikationDatenkollektiveZustandsdatenkollektivInspizierteAbwassertechnischeAnlageOptischeInspektion()
        Get
            Return Me.optischeInspektionField
        End Get
        Set
            Me.optischeInspektionField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.ofd-hannover.la/Identifikation")>  _
Partial Public Class IdentifikationDatenkollektiveZustandsdatenkollektivInspizierteAbwassertechnischeAnlageOptischeInspektion
    
    Private auftragskennungField As String
    
    Private inspektionsdatumField As String
    
    Private inspektionsverfahrenField As String
    
    Private nameUntersucherField As String
    
    Private uhrzeitField As String
    
    Private wetterField As String
    
    Private temperaturField As String
    
    Private reinigungField As String
    
    Private wasserhaltungField As String
    
    Private videoSpeichermediumField As String
    
    Private videoablagereferenzField As String
    
    Private bemerkungField As String
    
    Private rohrleitungField() As IdentifikationDatenkollektiveZustandsdatenkollektivInspizierteAbwassertechnischeAnlageOptischeInspektionRohrleitung
    
    Private knotenField() As Knoten
    
    '''<remarks/>
    Public Property Auftragskennung() As String
        Get
            Return Me.auftragskennungField
        End Get
        Set
            Me.auftragskennungField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Inspektionsdatum() As String
        Get
            Return Me.inspektionsdatumField
        End Get
        Set
            Me.inspektionsdatumField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Inspektionsverfahren() As String
        Get
            Return Me.inspektionsverfahrenField
        End Get
        Set
            Me.inspektionsverfahrenField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property NameUntersucher() As String
        Get
            Return Me.nameUntersucherField
        End Get
        Set
            Me.nameUntersucherField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Uhrzeit() As String
        Get
            Return Me.uhrzeitField
        End Get
        Set
            Me.uhrzeitField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Wetter() As String
        Get
            Return Me.wetterField
        End Get
        Set
            Me.wetterField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Temperatur() As String
        Get
            Return Me.temperaturField
        End Get
        Set
            Me.temperaturField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Reinigung() As String
        Get
            Return Me.reinigungField
        End Get
        Set
            Me.reinigungField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Wasserhaltung() As String
        Get
            Return Me.wasserhaltungField
        End Get
        Set
            Me.wasserhaltungField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property VideoSpeichermedium() As String
        Get
            Return Me.videoSpeichermediumField
        End Get
        Set
            Me.videoSpeichermediumField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Videoablagereferenz() As String
        Get
            Return Me.videoablagereferenzField
        End Get
        Set
            Me.videoablagereferenzField = value
        End Set
    End Property
    
    '''<remarks/>
    Public Property Bemerkung() As String
        Get
            Return Me.bemerkungField
        End Get
        Set
            Me.bemerkungField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Rohrleitung")>  _
    Public Property Rohrleitung() As IdentifikationDatenkollektiveZustandsdatenkollektivInspizierteAbwassertechnischeAnlageOptischeInspektionRohrleitung()
        Get
            Return Me.rohrleitungField
        End Get
        Set
            Me.rohrleitungField = value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Knoten")>
    Public Property Knoten() As Knoten()
        Get
            Return Me.knotenField
        End Get
        Set
            Me.knotenField = value
        End Set
    End Property
End Class
