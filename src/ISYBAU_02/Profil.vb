' Carries four text elements for XmlSerializer, all kept as strings with no validation.
Imports System.Xml.Serialization

Namespace ISYBAU_02

<XmlRoot(ElementName:="Profil", Namespace:="http://www.ofd-hannover.la/Identifikation")>
Public Class Profil
    ''' <summary>
    ''' SonderprofilVorhanden is a plain string, so whatever flag text the file holds is stored as
    ''' is rather than converted to a Boolean.
    ''' </summary>
    <XmlElement(ElementName:="SonderprofilVorhanden", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property SonderprofilVorhanden As String
    <XmlElement(ElementName:="Profilart", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Profilart As String
    ''' <summary>
    ''' Profilbreite and Profilhoehe stay text; compare or compute with them only after parsing.
    ''' </summary>
    <XmlElement(ElementName:="Profilbreite", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Profilbreite As String
    <XmlElement(ElementName:="Profilhoehe", Namespace:="http://www.ofd-hannover.la/Identifikation")>
    Public Property Profilhoehe As String
End Class

End Namespace
