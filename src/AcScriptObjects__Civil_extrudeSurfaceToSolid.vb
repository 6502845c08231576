' Builds Civil 3D TIN surfaces whose names match a filter into solids at a set depth, and can tag
' each solid with a property set for IFC export. The framework reads the localized name,
' description and group properties for display, checks the host through missingBaseSoftwareName,
' and calls executeFunction. executeFunction runs extrudeSurfaces only after the activation check
' passes. extrudeSurfaces does all drawing work under one document lock and one transaction, which
' it commits only when no stage failed. The three public properties hold the user settings and are
' read inside that routine.
#Region "Imports"
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime


Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.Settings

Imports TORTERIO.CBox.CBoxBase

Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Imports TORTERIO.TORTERIOTools.TORTERIOConst
Imports System.ComponentModel
Imports System.Xml.Serialization

#End Region 'Imports


<Serializable()> Public Class AcScriptObjects__Civil_extrudeSurfaceToSolid
    Inherits CBoxBase

#Region "Constructor"
    ''' <summary>
    ''' The defaults let a fresh instance run without further settings: a filter of "*", a height of
    ''' 1.0 and property-set tagging switched on. The height default also meets the nonzero rule
    ''' that the ExtrudeHeight setter enforces.
    ''' </summary>
    Sub New()
        pSurfaceNamesToExtrude = "*"
        pExtrudeHeight = 1.0
        pPropertySetCreate = True
    End Sub
#End Region 'Constructor

#Region "Voreinstellungen"

    ''' <summary>
    ''' Each localized text here picks German when the short language code begins with DE, in any
    ''' letter case, and English otherwise.
    ''' </summary>
    Public Overrides ReadOnly Property AcScriptItemName() As String
        Get
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return "Civil3D DGM extrudieren"
            Else
                Return "Civil3D Surface extrude"
            End If
        End Get
    End Property
    ''' <summary>
    ''' The description puts the group name and a line break before the item name, so it also
    ''' follows the group's language.
    ''' </summary>
    Public Overrides ReadOnly Property AcScriptItemDescription() As String
        Get
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return AcScriptItemGroupName & ": " & vbCrLf _
                        & "Civil3D DGM extrudieren"
            Else
                Return AcScriptItemGroupName & ": " & vbCrLf _
                        & "Civil3D Surface extrude"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property AcScriptItemGroupName() As String
        Get
            ' The group label is looked up by the integer language code rather than by the DE
            ' prefix test used elsewhere.
            Return CBoxToolsCAD.CBoxConstants.CBoxGroupName_CIVIL(LanguageCodeAsInt)
        End Get
    End Property

    ''' <summary>
    ''' Always enabled; whether the action can run is decided instead by the activation check in
    ''' executeFunction and by missingBaseSoftwareName.
    ''' </summary>
    Public Overrides ReadOnly Property AcScriptItemEnabled() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property AcScriptItemName_DISPLAY() As String
        Get
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return "Civil3D DGM extrudieren"
            Else
                Return "Civil3D Surface extrude"
            End If
        End Get
    End Property
    ''' <summary>
    ''' Each branch holds one sentence followed by a line break.
    ''' </summary>
    Public Overrides Function AcScriptItemDescriptionsLong() As String
        Dim ret As String = ""
        If LanguageCodeShort.ToUpper.StartsWith("DE") Then
            ret = "Diese Funktion extrudiert DGM's um angegebene Höhe."
            ret += vbCrLf
        Else
            ret = "This function extrudes surfaces by a defined value."
            ret += vbCrLf
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Returns a comma-separated list of licensee patterns for the base framework, one of them
    ''' ending in a wildcard.
    ''' </summary>
    Public Overrides ReadOnly Property ModuleLimitedToCompanies() As String
        Get
            Return "TORTERIO_*,NORDELIN"
        End Get
    End Property

    ''' <summary>
    ''' Both date properties return fixed year-month-day strings.
    ''' </summary>
    Public Overrides ReadOnly Property DateFunctionIntroduction() As String
        Get
            Return "2023-04-27"
        End Get
    End Property
    Public Overrides ReadOnly Property DateFunctionLastUpdate() As String
        Get
            Return "2023-05-09"
        End Get
    End Property

    ''' <summary>
    ''' Returns the missing product name, or an empty string when the host is Civil 3D. It reads
    ''' ProductName under the running host's product root key in HKEY_LOCAL_MACHINE and looks,
    ''' ignoring case, for " CIVIL 3D " with its surrounding spaces. A missing value falls back to
    ''' the empty default and keeps the name reported, and any exception is swallowed with the same
    ''' result. XmlIgnore keeps this property out of XML serialization.
    ''' </summary>
    <Browsable(True), [ReadOnly](False), XmlIgnore(), Category("Global")>
    Public Overrides ReadOnly Property missingBaseSoftwareName As String
        Get
            Dim ret As String = "Autodesk Civil 3D"
            Try
                Dim productRegistryKey As String = HostApplicationServices.Current.MachineRegistryProductRootKey
                Dim productName = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\" & productRegistryKey, "ProductName", "").ToString()
                If productName.ToUpper.Contains(" CIVIL 3D ") = True Then
                    ret = ""
                End If
            Catch ex As Exception

            End Try
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' No setup is needed, so this returns True whatever Path holds.
    ''' </summary>
    Public Overrides Function initAssembly(ByVal Path As String) As Boolean
        Dim ret As Boolean = False
        Try
            ret = True
        Catch ex As Exception
            Debug.Print("")
        End Try
        Return ret
    End Function
#End Region 'Voreinstellungen

#Region "ExecuteFunction"
    ''' <summary>
    ''' Entry point called by the framework. It runs extrudeSurfaces only when IsActivated accepts
    ''' this assembly. Otherwise it posts a localized warning naming the registry app and the
    ''' assembly, and returns False.
    ''' </summary>
    Public Overrides Function executeFunction(ByVal AcadDoc As Document) As Boolean
        Dim ret As Boolean = True

        With Me
#Region "Check activation"
            Dim executingAssembly As System.Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
            'Standard - Abfrage, ob Modul überhaupt aktiviert ist. Sollte immer so bleiben, dient der Aktivierung
            '                                   per RegExpr. in PlugIn-Manager
            'Dieser Code muss in jedem Modul so sein - nicht ändern - exakt kopieren!!!
            If .IsActivated(executingAssembly) Then

#End Region 'Check activation

                ret = extrudeSurfaces(AcadDoc)

            Else
                If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Modul nicht aktiviert (" & TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ").", vbNullString, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.WARNING)

                Else
                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Module not activated (" & TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ").", vbNullString, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.WARNING)
                End If
                ret = False
            End If


        End With


        Return ret
    End Function

    ''' <summary>
    ''' The work behind the licence check: solids at depth for the surfaces that match the filter.
    ''' </summary>
    Friend Function extrudeSurfaces(ByVal AcadDoc As Document) As Boolean
        ' Each stage runs only while ret is still True, so the first failure skips the rest and
        ' the return value reports it.
        Dim ret As Boolean = True

#Region "Routine"
                '*/*/*/*/*/*/*/*/* Start Function Details */*/*/*/*/*/*/*/*/*/*

#Region "Check inputs"
                If ret = True Then
                    ' An empty or whitespace filter is rejected before the drawing is touched, so
                    ' no lock or transaction is opened.
                    If String.IsNullOrWhiteSpace(pSurfaceNamesToExtrude) = True Then
                        'Kein Wert für Namensfilter eingegeben
                        If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Kein gültiger Wert für 'Surface Names Filter)'.",
                                                              vbNullString, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.WARNING)

                        Else
                            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("No valid value for 'Surface Names Filter'.",
                                                              vbNullString, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.WARNING)
                        End If
                        ret = False
                    End If
                End If
#End Region 'Check inputs

#Region "Check drawing destination - DGM available"
                'Prüfen, ob DGM vorhanden sind
                If ret = True Then
                    Dim tr As Transaction = Nothing
                    Dim AcadDocLock As DocumentLock = Nothing
                    Try
                        ' The lock is taken before the transaction starts and released in Finally
                        ' after the transaction is disposed, so the document stays locked for the
                        ' whole edit.
                        AcadDocLock = AcadDoc.LockDocument
                        tr = AcadDoc.Database.TransactionManager.StartTransaction

                        ' The property set definition is created before the code knows whether any
                        ' surface exists. If the run fails later, it is discarded with everything
                        ' else because the transaction is never committed.
                        If pPropertySetCreate = True Then
                            C3DTools.PropertySetTools.createPropertySet_3PGEO(AcadDoc.Database, tr)
                        End If

                        ' Nothing and an empty list are treated alike: both end the run with a
                        ' warning and False.
                        Dim DGMNames As List(Of String) = C3DTools.getDgmNames(AcadDoc.Database, tr)
                        If DGMNames Is Nothing OrElse DGMNames.Count = 0 Then
                            'keine DGM's vorhanden
                            If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Keine DGM's in der Zeichnung vorhanden.", vbNullString, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.WARNING)
                            Else
                                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("No surfaces in drawing found", vbNullString, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.WARNING)
                            End If
                            ret = False
                        End If

                        '*/*//*/*/*/*/*/*/*/*/*/*/* Start Code */*/*/*/*/*/*/*/*/*/*/*/*/*/*/*/*/*/*/*/*//*/*

                        If ret = True Then

                            Dim BTRmodelSpace As BlockTableRecord = TORTERIOAcTools.getModelSpace(tr, AcadDoc.Database, OpenMode.ForWrite)

                            ' Semicolons are turned into commas first, so "A*;B*" and "A*,B*" both
                            ' split into the same two patterns.
                            Dim FilterNames() As String = pSurfaceNamesToExtrude.Replace(";", ",").Split(","c)

                            For Each strSurfName In DGMNames
                                ' The loop runs over surface names, not patterns, so a surface is
                                ' processed once even when several patterns match it.
                                If CBoxToolsCAD.isStringPartOfList(strSurfName, FilterNames, False) = True Then

                                    ' The surface is fetched inside the transaction. Solids are
                                    ' then made with pExtrudeHeight as the depth, on the surface's
                                    ' own layer, with color index 256, which is ByLayer in
                                    ' AutoCAD.
                                    Dim surf As TinSurface = C3DTools.getDGM(AcadDoc.Database, tr, strSurfName)

                                    'TinSurface.CreateSolidsAtDepth (OBJECT)
                                    Dim oidCol As ObjectIdCollection = surf.CreateSolidsAtDepth(pExtrudeHeight, surf.Layer, 256)
                                    ' A Nothing or empty result leaves that surface without solids
                                    ' and raises no error; the run still counts as successful.
                                    If Not oidCol Is Nothing AndAlso oidCol.Count > 0 Then
                                        'wenn propertyset erstellt werden soll. Und wenn extrusion erfolgreich war, dann können die DORMENIX-Properties angelegt werden
                                        If pPropertySetCreate = True Then
                                            For Each oid As ObjectId In oidCol
                                                ' Each new solid is opened for write so the property
                                                ' set can be attached to it.
                                                Dim solid As Entity = tr.GetObject(oid, OpenMode.ForWrite)
                                                Dim strEbeneName As String = solid.Layer
                                                Dim strGebäudeID As String = TORTERIO.TORTERIOTools.TORTERIOString.TORTERIO_StringPart(strEbeneName, 1, "_")
                                                ' The solids sit on the surface's layer, so the
                                                ' layer name must carry the data: part 1 is the
                                                ' building id, and parts 2 and 3 are the whole and
                                                ' fractional parts of the bottom height, negated.
                                                ' For example, with parts "12" and "50" the bottom
                                                ' height is -12.50. If either part is not numeric,
                                                ' the solid gets no property set.
                                                Dim dEG As Double
                                                ' Parsing uses the invariant culture, so the joined
                                                ' dot is always read as the decimal separator
                                                ' whatever the system locale is. Continue For skips
                                                ' only this solid.
                                                If Not Double.TryParse(TORTERIO.TORTERIOTools.TORTERIOString.TORTERIO_StringPart(strEbeneName, 2, "_") & "." &
                                                                            TORTERIO.TORTERIOTools.TORTERIOString.TORTERIO_StringPart(strEbeneName, 3, "_"),
                                                                            Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dEG) Then Continue For
                                                dEG = -1 * dEG
                                                ' The top value adds the extrusion height to the
                                                ' negated bottom. For example, a bottom of -12.50
                                                ' with a height of 1.0 gives a top of -11.50.
                                                Dim dDG As Double = dEG + pExtrudeHeight
                                                ' The building id, top and bottom are written into
                                                ' the property set definition created at the start
                                                ' of this run.
                                                C3DTools.PropertySetTools.addPropertiesToGeom_3PGEO(AcadDoc.Database, tr, solid, strGebäudeID, dDG, dEG)
                                            Next
                                        End If
                                    End If

                                End If
                            Next


                        End If

                        ' Commit happens only when no stage failed. Otherwise, disposing the
                        ' transaction in Finally discards every change, including a property set
                        ' definition made earlier.
                        If ret = True Then
                            tr.Commit()
                        End If

                        '*/*//*/*/*/*/*/*/*/*/* End Code */*/*/*/*/*/*/*/*/*/*/*/*/*/*/*/*/*/*/*/*/*/*/*/*/*/*/*

                    Catch ex As Exception
                        ' Any exception is reported as a cancelling error and sets ret to False;
                        ' the uncommitted transaction is then rolled back on disposal.
                        If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Fehler bei Funktionsablauf.", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.ERR_CANCEL)
                        Else
                            TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error insides function call.", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.ERR_CANCEL)
                        End If
                        ret = False
                    Finally
                        ' Cleanup runs on every path. The transaction is disposed before the lock,
                        ' so the edit ends while the document is still locked.
                        If Not tr Is Nothing Then
                            tr.Dispose()
                            tr = Nothing
                        End If
                        If Not AcadDocLock Is Nothing Then
                            AcadDocLock.Dispose()
                        End If
                    End Try
                End If
#End Region 'Check drawing - DGM available


                '*/*/*/*/*/*/*/*/* End Function Details */*/*/*/*/*/*/*/*/*/*/*/*
#End Region ' Routine
        Return ret
    End Function

#End Region 'ExecuteFunction

#Region "Properties"

    ''' <summary>
    ''' Name patterns may be separated by commas or semicolons; extrudeSurfaces accepts both,
    ''' although the description mentions only the comma.
    ''' </summary>
    <Browsable(True),
     DisplayName("Surface Names Filter"),
     Description("List of Surfacenames to be extruded (Wildchar allowed, multiple different blocknames separated with comma ',')" & vbCrLf &
                "Liste der DGM-Namen, die zu extrudieren wären (WildChar zulässig, Trennung bei Mehrfachangaben durch Komma ',')"), Category("Function-Details")>
    Public Property SurfaceNamesToExtrude() As String
        Get
            Return pSurfaceNamesToExtrude
        End Get
        Set(ByVal value As String)
            pSurfaceNamesToExtrude = value
        End Set
    End Property
    Private pSurfaceNamesToExtrude As String

    <Browsable(True),
     DisplayName("Extrusion Height"),
     Description("Height of extrusion" & vbCrLf &
     "Höhe der Extrusion"), Category("Function-Details")>
    Public Property ExtrudeHeight() As Double
        Get
            Return pExtrudeHeight
        End Get
        Set(ByVal value As Double)
            ' Zero is refused with a message box and the previous value is kept, so this setter
            ' never makes pExtrudeHeight zero; negative values are accepted.
            If value = 0.0 Then
                MsgBox("Extrusion Height has to be <> 0.0")
            Else
                pExtrudeHeight = value
            End If

        End Set
    End Property
    Private pExtrudeHeight As Double

    ''' <summary>
    ''' When True, extrudeSurfaces creates the property set definition and fills it in for every
    ''' solid whose layer name parses.
    ''' </summary>
    <Browsable(True),
     DisplayName("PropertySet create"),
     Description("Create PropertySets on extruded objects for extended IFC-Export" & vbCrLf &
     "Erstellen von PropertySet-Informationen an extrudiertem Volumenkörper für erweiterten IFC-Export"), Category("Function-Details")>
    Public Property PropertySetCreate() As Boolean
        Get
            Return pPropertySetCreate
        End Get
        Set(ByVal value As Boolean)
            pPropertySetCreate = value
        End Set
    End Property
    Private pPropertySetCreate As Boolean


#End Region 'Properties

End Class
