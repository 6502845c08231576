' Stand-in for the CBox host's base class (the host itself cannot be had here).
' The host lists every CBoxBase class of a module assembly by group and name, shows its public
' properties in a property grid, then calls initAssembly and executeFunction.
' The licence checks belong to the host. This stand-in always refuses them: no key, setting or
' date makes them pass.
Imports Autodesk.AutoCAD.ApplicationServices

Namespace TORTERIO.CBox

    <Serializable>
    Public MustInherit Class CBoxBase

        Public MustOverride ReadOnly Property AcScriptItemName As String
        Public MustOverride ReadOnly Property AcScriptItemDescription As String
        Public MustOverride ReadOnly Property AcScriptItemGroupName As String
        Public MustOverride ReadOnly Property AcScriptItemEnabled As Boolean
        Public MustOverride ReadOnly Property AcScriptItemName_DISPLAY As String
        Public MustOverride Function AcScriptItemDescriptionsLong() As String
        Public MustOverride ReadOnly Property DateFunctionIntroduction As String
        Public MustOverride ReadOnly Property DateFunctionLastUpdate As String
        Public MustOverride Function initAssembly(Path As String) As Boolean
        Public MustOverride Function executeFunction(AcadDoc As Document) As Boolean

        Public Overridable ReadOnly Property ModuleLimitedToCompanies As String = ""
        Public Overridable ReadOnly Property missingBaseSoftwareName As String = ""
        Public Overridable ReadOnly Property TORTERIORegAppName As String = "CBox_Advanced"
        Public Overridable ReadOnly Property TORTERIORegAppID As String = ""

        ''' <summary>"DE" for a German user interface, else "EN".</summary>
        Public Shared ReadOnly Property LanguageCodeShort As String
            Get
                If Globalization.CultureInfo.CurrentUICulture.TwoLetterISOLanguageName.ToUpper = "DE" Then Return "DE"
                Return "EN"
            End Get
        End Property

        ''' <summary>0 for German, 1 for English: the index into the host's language lists.</summary>
        Public Shared ReadOnly Property LanguageCodeAsInt As Integer
            Get
                Return If(LanguageCodeShort = "DE", 0, 1)
            End Get
        End Property

        ''' <summary>The active drawing's database.</summary>
        Public ReadOnly Property Database As Autodesk.AutoCAD.DatabaseServices.Database
            Get
                Return Application.DocumentManager.MdiActiveDocument.Database
            End Get
        End Property

        ''' <summary>Host licence check (company and module registry value). The stand-in always refuses.</summary>
        Public Shared Function IsActivated(Asm As System.Reflection.Assembly) As Boolean
            Return False
        End Function

        ''' <summary>Host licence check by registration name. The stand-in always refuses.</summary>
        Public Shared Function getModuleIsEnabled(RegAppName As String, AssemblyName As String) As Boolean
            Return False
        End Function

        ''' <summary>Host licence check through the registry. The stand-in always refuses.</summary>
        Public Function TORTERIOMemoryAdminModulesRegistryCheck(Db As Autodesk.AutoCAD.DatabaseServices.Database) As Boolean
            Return False
        End Function

    End Class

End Namespace
