' Registers a Civil 3D menu function whose names and descriptions all end with the text held in
' pNotWorkingCurrentlyStr. After the activation check, executeFunction calls readFile, which opens
' the file at pFileName and deserializes an ISYBAU_02.Identifikation object from it. The method
' then locks the document and opens a transaction that it commits without making any change. The
' return value depends only on the activation check and on exceptions caught in the transaction
' block.
Imports CBox_BASE.CBoxToolsCAD
Imports CBox_BASEGlobalTools

Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOAcadConn

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices


Imports System.IO
Imports System.Xml.Serialization

<Serializable>
Public Class AcScriptObjects__Civil_IsybauSchaden
    Inherits CBoxBase

#Region "module specific member variables, enums and constants"

    ''' <summary>
    ''' Appended to every name and description returned below, so the menu and the long description
    ''' always show the same suffix.
    ''' </summary>
    Private pNotWorkingCurrentlyStr As String = " (not working currently)"

#End Region

#Region "needed Properties"

    Public Overrides ReadOnly Property AcScriptItemName As String
        Get
            ' Any short language code that starts with DE, in any letter case, selects German
            ' text; every other code gets English, and both carry the suffix.
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return "ISYBAU Schaden Beschriftung" & pNotWorkingCurrentlyStr
            Else
                Return "ISYBAU Damage Labeling" & pNotWorkingCurrentlyStr
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property AcScriptItemDescription As String
        Get
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return AcScriptItemGroupName & ": " & ControlChars.NewLine & "ISYBAU Schaden Beschriftung" & pNotWorkingCurrentlyStr
            Else
                Return AcScriptItemGroupName & ": " & ControlChars.NewLine & "ISYBAU Damage Labeling" & pNotWorkingCurrentlyStr
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property AcScriptItemGroupName As String
        Get
            Return CBoxToolsCAD.CBoxConstants.CBoxGroupName_CIVIL(LanguageCodeAsInt)
        End Get
    End Property

    Public Overrides ReadOnly Property AcScriptItemEnabled As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property AcScriptItemName_DISPLAY As String
        Get
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return "ISYBAU Schaden Beschriftung" & pNotWorkingCurrentlyStr
            Else
                Return "ISYBAU Damage Labeling" & pNotWorkingCurrentlyStr
            End If
        End Get
    End Property

#End Region

#Region "Basic Overrides"

    Public Overrides Function AcScriptItemDescriptionsLong() As String
        Dim tmpStr As String = ""
        If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
            tmpStr = "Diese Funktion erstellt Beschriftungen an Schadenspositionen lt. ISYBAU-XML-Datei." & pNotWorkingCurrentlyStr
            tmpStr &= ControlChars.NewLine
        Else
            tmpStr = "This function creates labes based on damages inside ISYBAU-XML file." & pNotWorkingCurrentlyStr
            tmpStr &= ControlChars.NewLine
        End If
        Return tmpStr
    End Function


    Public Overrides ReadOnly Property ModuleLimitedToCompanies As String
        Get
            Return "TORTERIO_*"
        End Get
    End Property

    Public Overrides ReadOnly Property DateFunctionIntroduction As String
        Get
            Return "2021-07-02"
        End Get
    End Property

    Public Overrides ReadOnly Property DateFunctionLastUpdate As String
        Get
            Return "2021-07-02"
        End Get
    End Property

    <System.ComponentModel.Browsable(True)>
    <System.Xml.Serialization.XmlIgnore()>
    <System.ComponentModel.ReadOnly(False)>
    <System.ComponentModel.Category("Global")>
    Public Overrides ReadOnly Property missingBaseSoftwareName As String
        Get
            ' Starts by assuming Civil 3D is missing and returns an empty string only when the
            ' registry product name contains the space-padded words; read errors are swallowed and
            ' keep the default name.
            Dim strPu As String = "Autodesk Civil 3D"
            Try
                Dim strRootPhysical As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.MachineRegistryProductRootKey
                Dim FullName As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\" & strRootPhysical, "ProductName", "").ToString
                If FullName.ToUpper.Contains(" CIVIL 3D ") Then
                    strPu = ""
                End If
            Catch ex As System.Exception
            End Try
            Return strPu
        End Get
    End Property

    Public Overrides ReadOnly Property TORTERIORegAppName As String = "CBox_Advanced"

    Public Overrides ReadOnly Property TORTERIORegAppID As String = "5930"

    ''' <summary>
    ''' No set-up is done, so the method reports success as soon as the Try block is entered.
    ''' </summary>
    Public Overrides Function initAssembly(Path As String) As Boolean
        Dim bOK As Boolean = False
        Try
            bOK = True
        Catch ex As System.Exception
            Debug.Print("")
        End Try
        Return bOK
    End Function

#End Region

#Region "enums and constants"

#End Region

#Region "menuCommand-function"

    ''' <summary>
    ''' The file location is fixed in this field; no property exposes it, so readFile always opens
    ''' the same path.
    ''' </summary>
    Private pFileName As String = "C:\WORK\KUNDEN\2021\D_CALNETIA\projekte\ISYBAU\02_Work\sylazo_isybau2013.xsd"

    Public Overrides Function executeFunction(AcadDoc As Document) As Boolean

        Dim bOK As Boolean = True

        ' readFile runs only for an activated module, and its Boolean result is not stored, so bOK
        ' stays True after this call.
        If Me.IsActivated(System.Reflection.Assembly.GetExecutingAssembly()) Then
            readFile()
        Else
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Modul nicht aktiviert (" & TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ").")
            Else
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Module not activated (" & TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ").")
            End If
            bOK = False
        End If


        ' Lock first, then start the transaction, so that Finally can release both in reverse
        ' order whichever step fails.
        If bOK Then
            Dim tr As Transaction = Nothing
            Dim lock As DocumentLock = Nothing
            Try
                lock = AcadDoc.LockDocument()

                tr = AcadDoc.Database.TransactionManager.StartTransaction()


                ' With no edits made in between, the commit only closes the transaction; bOK can
                ' only be True here, because it was set before the Try.
                If bOK Then
                    tr.Commit()
                End If

            Catch ex As System.Exception
                If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                    TORTERIOMessaging.MessageAdd2("Fehler bei Funktionsablauf.", ex)
                Else
                    TORTERIOMessaging.MessageAdd2("Error insides function call.", ex)
                End If
                bOK = False
            Finally
                If tr IsNot Nothing Then
                    tr.Dispose()
                    tr = Nothing
                End If

                If lock IsNot Nothing Then
                    lock.Dispose()
                End If
            End Try

        End If


        Return bOK
    End Function

    ''' <summary>
    ''' Deserializes an Identifikation object from the file named in pFileName; a missing or
    ''' unreadable file raises from the StreamReader constructor before any XML is parsed.
    ''' </summary>
    Friend Function readFile() As Boolean
        Using mreader As TextReader = New StreamReader(pFileName)

        Dim mSerializer As XmlSerializer
        ' The serializer is built for the ISYBAU_02.Identifikation type, so the file's root
        ' element has to match that type for Deserialize to succeed.
        mSerializer = New XmlSerializer(GetType(ISYBAU_02.Identifikation))
        Dim mIdentifikation As ISYBAU_02.Identifikation = mSerializer.Deserialize(mreader)
        End Using

    End Function

#End Region

End Class
