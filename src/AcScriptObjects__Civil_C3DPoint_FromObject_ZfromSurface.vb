' Creates Civil 3D COGO points at the positions of multileaders found on chosen layers, with each
' point's elevation read from a surface, and can gather the new points under a named point group.
' Four string properties, trimmed on set and edited in a property grid, fill the shared fields
' that createPointsFromObjects reads once executeFunction has passed the licence check. That
' method runs a fixed sequence inside one document lock and one transaction: resolve the object
' type, select the objects, find the surface, prepare the point group and name prefix, create the
' points, update the group, then commit. A nested converter maps the stored object type code to a
' display name in the current language for the grid.
Imports System.ComponentModel
Imports Autodesk
Imports Autodesk.Civil

Imports TORTERIO.TORTERIOTools

''' <summary>
''' Display texts throughout switch to German when LanguageCodeShort starts with DE, and use English
''' for every other language code.
''' </summary>
<Serializable>
Public Class AcScriptObjects__Civil_C3DPoint_FromObject_ZfromSurface
    Inherits CBoxBase

#Region "VARS"
    ''' <summary>
    ''' MLEADER is the only value createPointsFromObjects recognises and the only one the converter
    ''' offers; any other value stops the run with a message.
    ''' </summary>
    Private pSelectObjectType As String = "MLEADER"
    ''' <summary>
    ''' Semicolon-separated layer names, wildcards allowed; left empty, selection covers every
    ''' layer.
    ''' </summary>
    Private pSelectionLayers As String = ""
    ''' <summary>
    ''' Compared case-insensitively with surface names; when empty, the first live surface in the
    ''' drawing is used.
    ''' </summary>
    Private pSurfaceName As String = ""

    ''' <summary>
    ''' When empty, no point group is made and the new point names carry no prefix, so they read "
    ''' (1)", " (2)" and so on.
    ''' </summary>
    Private pPointGroupName As String = ""

#End Region


#Region "AC-Script/AutoCAD-Function-Interface"

#Region "AutoCAD-Function-Interface"

    'Window will show this info as "Name"
    Public Overrides ReadOnly Property AcScriptItemName As String
        Get
            ' Returns the same texts as AcScriptItemName_DISPLAY; the check only tests the first
            ' two letters, so a code such as DE-AT also gets German.
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return "Civil3D Punkte aus Objekten erstellen, Höhe von DGM"
            Else
                Return "Civil3D points create from objects, elevation from surface"
            End If

        End Get
    End Property

    'Window will show this info as "Description" on the bottom of the window
    Public Overrides ReadOnly Property AcScriptItemDescription As String
        Get
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                ' The group name and a line break come first, so the group appears on its own line
                ' above the description.
                Return AcScriptItemGroupName & ": " & vbCrLf & "Civil3D Punkte aus Objekten erstellen, Höhe von DGM"
            Else
                Return AcScriptItemGroupName & ": " & vbCrLf & "Civil3D points create from objects, elevation from surface"
            End If
        End Get
    End Property

    'Window will show this info as "Group-Item (unter Group)
    Public Overrides ReadOnly Property AcScriptItemGroupName As String
        Get
            ' The group name is looked up by the integer language code, while the texts in this
            ' class test the short code string.
            Return CBoxToolsCAD.CBoxConstants.CBoxGroupName_CIVIL(LanguageCodeAsInt)
        End Get
    End Property

    'Window will allow or disallow the script to be selected for execution 
    Public Overrides ReadOnly Property AcScriptItemEnabled As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property AcScriptItemName_DISPLAY As String
        Get

            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return "Civil3D Punkte aus Objekten erstellen, Höhe von DGM"
            Else
                Return "Civil3D points create from objects, elevation from surface"
            End If

        End Get
    End Property

    'Window will show this info as "Description (see info button)
    'Simple HTML-encoded text can be used here - whatever HTML encoding Windows.Form.Label supports 
    Public Overrides Function AcScriptItemDescriptionsLong() As String
        ' Built with CRLF line breaks and a blank line before the list of supported object types.
        Dim sRet As String = ""

        If LanguageCodeShort.ToUpper.StartsWith("DE") Then
            sRet = "Diese Funktion erzeugt aus AutoCAD Objekten Civil-3D Punkte und übernehmen die Höhe eines DGM's."
            sRet &= vbCrLf
            sRet &= vbCrLf & "Aktuell implementiert MLEADER"

        Else
            sRet = "This function creates Civil 3D points from AutoCAD objects, + assigns them the elevation from a given surface"
            sRet &= vbCrLf
            sRet &= vbCrLf & "Currently supported: MLEADER"
        End If

        Return sRet

    End Function

    Public Overrides ReadOnly Property ModuleLimitedToCompanies As String
        Get
            Return "TORTERIO_*;ALROLIN"
        End Get
    End Property

    Public Overrides ReadOnly Property DateFunctionIntroduction As String
        Get
            Return "2020-04-22"
        End Get
    End Property


    Public Overrides ReadOnly Property DateFunctionLastUpdate As String
        Get
            Return "2020-04-22"
        End Get
    End Property
#End Region

#End Region

#Region "CAD-RUNTIME-LICENSING"
    <Browsable(True),
    [ReadOnly](False),
    Xml.Serialization.XmlIgnore,
    Category("Global")>
    Public Overrides ReadOnly Property missingBaseSoftwareName As String

        Get
            'Unless this function requires a specific 3rd party vertical application
            '(like Autodesk Civil3D -) to be present, this string is empty/blank / equals the default string.
            '
            'However, if this function requires a 3rd party vertical application i.e. Autodesk Civil3D to be present 
            'in order to work, this string should be filled with the respective software product name. (see below)

            Dim strRet As String = "Autodesk Civil 3D"

            ' A failure reading the product root key or the registry value leaves the product name
            ' in place, so the module reports Civil 3D as missing instead of throwing.
            Try

                Dim sPRK As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.MachineRegistryProductRootKey
                Dim sAcPrd As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\" & sPRK, "ProductName", "").ToString()

                ' The match needs a space on both sides of CIVIL 3D, so the registry product name
                ' must carry more text after the phrase for it to count as present.
                If sAcPrd.ToUpper.Contains(" CIVIL 3D ") Then
                    strRet = ""
                End If

            Catch ex As Exception

            End Try

            ' Empty means the required base software is present; otherwise the value is the name
            ' of the missing product.
            Return strRet
        End Get
    End Property

    Public Overrides ReadOnly Property TORTERIORegAppName As String = "CBox_Advanced"

    Public Overrides ReadOnly Property TORTERIORegAppID As String = "5930"

#End Region

    'load back references to other assemblies
    Public Overrides Function initAssembly(Path As String) As Boolean
        Dim fRet As Boolean = False
        Try
            fRet = True
        Catch ex As Exception
            Debug.Print("")
        End Try
        Return fRet
    End Function


#Region "AC-Script/AutoCAD-Script-Interface"
    Public Overrides Function executeFunction(AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document) As Boolean
        Dim fRet As Boolean = True

        ' IsActivated receives this assembly, and only a True result lets the actual work run.
        If Me.IsActivated(System.Reflection.Assembly.GetExecutingAssembly) Then

            fRet = createPointsFromObjects(AcadDoc)
        Else

            'not licensed...
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                TORTERIOMessaging.MessageAdd2("Modul nicht aktiviert (" & Me.TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ").", Nothing, TORTERIOMessaging.MsgTypes.VBA, False, Nothing)
            Else
                TORTERIOMessaging.MessageAdd2("Module not activated (" & Me.TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ").", Nothing, TORTERIOMessaging.MsgTypes.VBA, False, Nothing)
            End If

            ' An unlicensed call is reported as a failure after its message is queued.
            fRet = False
        End If

        Return fRet
    End Function

    ''' <summary>
    ''' The work behind the licence check: the multileaders become COGO points with the surface
    ''' elevation, optionally in the point group.
    ''' </summary>
    Friend Function createPointsFromObjects(AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document) As Boolean
        ' Every later stage runs only while fRet is still True, so the first failing check skips
        ' the remaining stages and leaves the transaction uncommitted.
        Dim fRet As Boolean = True

            If fRet Then
                ' This check comes before the document is locked, so an empty type fails without
                ' opening a transaction.
                If String.IsNullOrWhiteSpace(pSelectObjectType) Then
                    If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        TORTERIOMessaging.MessageAdd2("Kein gültiger Wert für 'Selection: Objecttype to project'.", Nothing, TORTERIOMessaging.MsgTypes.VBA, False, Nothing)
                    Else
                        TORTERIOMessaging.MessageAdd2("No valid value for 'Selection: Objecttype to project'.", Nothing, TORTERIOMessaging.MsgTypes.VBA, False, Nothing)
                    End If

                    fRet = False
                End If
            End If

            If fRet Then

                Dim acadTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
                Dim acadDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Nothing

                Try

                    ' The lock allows the database to be changed even when the call does not come
                    ' from a command running in this document; Finally releases it after the
                    ' transaction is disposed.
                    acadDocLock = AcadDoc.LockDocument()

                    ' Everything read or created below goes through this single transaction, which
                    ' is committed only at the end and only while fRet is still True.
                    acadTrans = AcadDoc.Database.TransactionManager.StartTransaction()

                    'Civil3D doc?
                    Dim civDoc = Civil.ApplicationServices.CivilApplication.ActiveDocument

                    Dim cObjType As String = ""

                    '############################
                    '###   OBJECT TO FIND     ###
                    '############################

                    If fRet Then
                        ' Maps the grid value to the DXF name used for selection, so MLEADER
                        ' becomes MULTILEADER.
                        Select Case pSelectObjectType.ToUpper
                            Case "MLEADER"
                                cObjType = "MULTILEADER"
                            Case Else
                                If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                                    TORTERIOMessaging.MessageAdd2("Kein gültiger Wert für 'Selection: Objecttype to find'.", Nothing, TORTERIOMessaging.MsgTypes.VBA, False, Nothing)
                                Else
                                    TORTERIOMessaging.MessageAdd2("No valid value for 'Selection: Objecttype to find'.", Nothing, TORTERIOMessaging.MsgTypes.VBA, False, Nothing)
                                End If
                                fRet = False
                        End Select
                    End If

                    '############################
                    '###   GET OBJECTS        ###
                    '############################

                    Dim vSELsource As Autodesk.AutoCAD.EditorInput.SelectionSet
                    Dim selectedObjects As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection = Nothing

                    If fRet Then
                        ' Semicolons become commas, the separator AutoCAD wildcard filters use for
                        ' alternatives, so "ROAD*;POINTS" turns into "ROAD*,POINTS".
                        Dim cLayerName As String = pSelectionLayers.Trim.Replace(";", ",")
                        If cLayerName.Trim.Length = 0 Then cLayerName = "*"

                        vSELsource = TORTERIOAcadConn.TORTERIOAcTools.getSelectionSet_ByObjectType(AcadDoc.Editor, cObjType, cLayerName, True, False, "")
                        ' A null or empty selection stops the run; the message quotes the layer
                        ' text as the user entered it, not the converted pattern.
                        If vSELsource Is Nothing OrElse vSELsource.Count <= 0 Then
                            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                                TORTERIOMessaging.MessageAdd2("Keine (gültigen) Objekte auf Layer '" & pSelectionLayers & "' gefunden.", Nothing, TORTERIOMessaging.MsgTypes.VBA, False, Nothing)
                            Else
                                TORTERIOMessaging.MessageAdd2("No (valid) objects found on layer '" & pSelectionLayers & "'.", Nothing, TORTERIOMessaging.MsgTypes.VBA, False, Nothing)
                            End If

                            fRet = False
                        Else
                            ' The ids are copied into a collection so that the creation loop can
                            ' open each entity through the transaction.
                            selectedObjects = New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(vSELsource.GetObjectIds())

                        End If
                    End If


                    '############################
                    '###  GET DGM-OBJECT     ####
                    '############################
                    Dim civSURF As Autodesk.Civil.DatabaseServices.Surface = Nothing

                    If fRet Then

                        Dim cSurfaceName As String = pSurfaceName.Trim
                        Dim oSurfaceIds As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection = civDoc.GetSurfaceIds
                        'get surface object
                        If oSurfaceIds IsNot Nothing AndAlso oSurfaceIds.Count > 0 Then
                            For Each oId As Autodesk.AutoCAD.DatabaseServices.ObjectId In oSurfaceIds
                                ' Invalid or erased ids are skipped before opening, so only live
                                ' surfaces are considered.
                                If oId.IsValid AndAlso oId.IsErased = False Then
                                    Dim cSurface As Autodesk.Civil.DatabaseServices.Surface = acadTrans.GetObject(oId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                                    If cSurface IsNot Nothing Then
                                        ' With no name, the first live surface in the drawing's
                                        ' order wins; with a name, the first case-insensitive
                                        ' match wins, so "existing" matches "EXISTING".
                                        If cSurfaceName.Trim.Length = 0 Then
                                            civSURF = cSurface
                                            Exit For
                                        Else
                                            If cSurface.Name.ToUpper = cSurfaceName.ToUpper Then
                                                civSURF = cSurface
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If

                        ' Also reached when the drawing has no surfaces at all or no surface name
                        ' matches.
                        If civSURF Is Nothing Then
                            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                                TORTERIOMessaging.MessageAdd2("Kein gültiges DGM gefunden '" & pSurfaceName & "'.", Nothing, TORTERIOMessaging.MsgTypes.VBA, False, Nothing)
                            Else
                                TORTERIOMessaging.MessageAdd2("No (valid) surface found '" & pSurfaceName & "'.", Nothing, TORTERIOMessaging.MsgTypes.VBA, False, Nothing)
                            End If

                            fRet = False
                        End If
                    End If


                    '############################
                    '###    POINTGROUP        ###
                    '############################

                    'Create Pointgroup
                    Dim civPGR As Autodesk.Civil.DatabaseServices.PointGroup = Nothing
                    Dim cNewPointName As String = ""

                    ' A name made only of whitespace counts as empty: the point group step is
                    ' skipped, civPGR stays Nothing and the name prefix stays empty.
                    If fRet AndAlso String.IsNullOrWhiteSpace(pPointGroupName) = False Then

                        ' The group name is passed for both name arguments, so the group and the
                        ' point name prefix share the same text.
                        Dim oId_Pgroup = C3DTools.createC3DPointGroup_byPointNamePrefix(acadTrans, civDoc, pPointGroupName, pPointGroupName)

                        If oId_Pgroup.IsValid Then

                            civPGR = acadTrans.GetObject(oId_Pgroup, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                            'Determine the highest Pointname of the pointgroup
                            For Each lPointNumber As UInteger In civPGR.GetPointNumbers()

                                ' Each point number in the group is resolved to its COGO point so
                                ' that its name can be compared.
                                Dim oIdPoint As Autodesk.AutoCAD.DatabaseServices.ObjectId = civDoc.CogoPoints.GetPointByPointNumber(lPointNumber)

                                Dim pCP As Autodesk.Civil.DatabaseServices.CogoPoint = acadTrans.GetObject(oIdPoint, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                                ' Names compare as strings, not as numbers: between "A (9)" and "A
                                ' (10)" the first ranks higher, because "9" sorts after "1".
                                If pCP.PointName > cNewPointName Then
                                    cNewPointName = pCP.PointName
                                End If

                            Next

                            ' An empty group, or one whose points all have blank names, falls back
                            ' to the group name itself, so the new points read "A (1)", "A (2)"
                            ' for group A.
                            If String.IsNullOrWhiteSpace(cNewPointName) Then cNewPointName = pPointGroupName
                        Else
                            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                                TORTERIOMessaging.MessageAdd2("Punktgruppe konnte nicht angelegt werden '" & pPointGroupName & "'.", Nothing, TORTERIOMessaging.MsgTypes.VBA, False, Nothing)
                            Else
                                TORTERIOMessaging.MessageAdd2("Pointgroup could not be created/accessed '" & pPointGroupName & "'.", Nothing, TORTERIOMessaging.MsgTypes.VBA, False, Nothing)
                            End If

                            fRet = False
                        End If
                    End If

                    '############################
                    '###  Create Coogopoints  ###
                    '############################
                    If fRet Then
                        Dim iCnt As Integer = 0
                        ' Creation dispatches on the stored type; the MLEADER branch walks the ids
                        ' that the selection step collected.
                        Select Case pSelectObjectType
                            Case "MLEADER"

                                For Each oId As Autodesk.AutoCAD.DatabaseServices.ObjectId In selectedObjects
                                    If oId.IsValid AndAlso oId.IsErased = False Then
                                        ' Each leader has its own Try, so a failing leader is
                                        ' logged with its handle and the loop goes on; these
                                        ' failures leave fRet unchanged, so the remaining points
                                        ' are still committed.
                                        Try
                                            Dim oMLeader As Autodesk.AutoCAD.DatabaseServices.MLeader = acadTrans.GetObject(oId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                                            Dim pnt As Autodesk.AutoCAD.Geometry.Point3d = Nothing
                                            Dim dElev As Double
                                            Try
                                                pnt = oMLeader.GetFirstVertex(0)
                                            Catch ex As Exception
                                                Dim tmpPoints As New Autodesk.AutoCAD.Geometry.Point3dCollection
                                                oMLeader.GetStretchPoints(tmpPoints)
                                                pnt = tmpPoints(tmpPoints.Count - 1)
                                            End Try


                                            'get elevation from surface
                                            dElev = civSURF.FindElevationAtXY(pnt.X, pnt.Y)

                                            ' Only positive elevations produce a point, so leaders
                                            ' over surface spots at zero or below are skipped
                                            ' without a message.
                                            If dElev > 0.0 Then

                                                ' iCnt counts only the points actually created, so
                                                ' the suffixes run 1, 2, 3 without gaps; with an
                                                ' existing highest name "A (3)", the new names
                                                ' become "A (3) (1)", "A (3) (2)".
                                                iCnt += 1

                                                'Assign new pointname
                                                Dim cPName As String = cNewPointName & " (" & iCnt.ToString & ")"

                                                'Create the new point.
                                                Dim ptAtLocation As Autodesk.AutoCAD.Geometry.Point3d = New Autodesk.AutoCAD.Geometry.Point3d(pnt.X, pnt.Y, dElev)
                                                ' The new point takes the leader's XY, the surface
                                                ' elevation as Z, the leader's layer, the numbered
                                                ' name and the text of the leader's MText.
                                                C3DTools.createC3DPoint(acadTrans, civDoc, ptAtLocation, oMLeader.LayerId, cPName, oMLeader.MText.Text)
                                            End If

                                        Catch ex As Exception
                                            TORTERIOMessaging.MessageAdd2("Error evaluating elevation from surface at point (object handle: &h" & oId.Handle.ToString & ")", ex, TORTERIOMessaging.MsgTypes.VBA, False, Nothing)
                                        End Try
                                    End If
                                Next

                            Case Else

                        End Select
                    End If

                    If fRet Then
                        'update/save pointgroup
                        If civPGR IsNot Nothing Then
                            ' The group was opened for read, so it is upgraded to write before
                            ' Update makes it re-evaluate its contents after the points were
                            ' added.
                            If civPGR.IsWriteEnabled = False Then civPGR.UpgradeOpen()
                            civPGR.Update()
                        End If
                    End If

                    '############################
                    '###   COMMIT OBJECT      ###
                    '############################
                    If fRet Then
                        'modify existing objects within the current document.
                        acadTrans.Commit()
                    End If

                Catch ex As Exception
                    ' Any exception outside the per-leader handler ends up here, marks the run as
                    ' failed and so prevents the commit.
                    If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        TORTERIOMessaging.MessageAdd2("Fehler bei Funktionsablauf.", ex, TORTERIOMessaging.MsgTypes.VBA, False, Nothing)
                    Else
                        TORTERIOMessaging.MessageAdd2("Error insides function call.", ex, TORTERIOMessaging.MsgTypes.VBA, False, Nothing)
                    End If

                    fRet = False
                Finally
                    ' Disposing an uncommitted transaction aborts it, so a failure at any stage
                    ' discards every change made in this run.
                    If acadTrans IsNot Nothing Then
                        acadTrans.Dispose()
                        acadTrans = Nothing
                    End If

                    ' The lock is released last, after the transaction it protected has been
                    ' disposed.
                    If acadDocLock IsNot Nothing Then acadDocLock.Dispose()
                End Try
            End If

        Return fRet
    End Function

    <Browsable(True),
    DisplayName("Selection: Objecttype to find"),
    Description("Objecttype to be used to create a Civil 3D point from. " & vbCrLf & "Objekttyp aus dem ein Civil 3D Punkt erzeugt werden soll."),
    Category("Function-Details"),
    TypeConverter(GetType(AcadObjectsToProjectConverter))>
    Public Property SelectionObjectType As String
        Get
            Return pSelectObjectType
        End Get
        Set
            ' Trimmed on every set, so stray spaces from the grid cannot break the MLEADER match.
            pSelectObjectType = Value.Trim
        End Set
    End Property

    <Browsable(True),
    DisplayName("Layernames Objects to find"),
    Description("Layernames to be used to create a Civil 3D point from (wildchars allowed, multiple selection separated by ;). " & vbCrLf & "Layernamen der Objekte aus welchen ein Civil 3D Punkte erzeugt werden soll (WildChar zulässig, Mehrfachangaben durch ; getrennt)."),
    Category("Function-Details"),
    Editor(GetType(CBoxToolsCAD.CBoxTypeConverters.FTextEditor), GetType(Drawing.Design.UITypeEditor))>
    Public Property SelectionLayers As String
        Get
            Return pSelectionLayers
        End Get
        Set
            ' The trimmed text is kept as typed; the semicolon to comma conversion and the
            ' empty-means-all rule apply only at selection time.
            pSelectionLayers = Value.Trim
        End Set
    End Property

    <Browsable(True),
    DisplayName("Selection: DGM-Name"),
    Description("Name of surface to get the elevation from (if no name is given the first surface is used). " & vbCrLf & "Name des DGM's aus welchem die Höhe abzuleiten ist (wenn kein Name angegeben ist, wird das erste DGM verwendet)."),
    Category("Function-Details")>
    Public Property SurfaceName As String
        Get
            Return pSurfaceName
        End Get
        Set
            ' Trimmed, so a name padded with spaces still matches a surface, and a blank entry
            ' selects the first surface.
            pSurfaceName = Value.Trim
        End Set
    End Property


    <Browsable(True),
    DisplayName("Pointgroup to create"),
    Description("Name of pointgroup to create (this value will be used as prefix for pointnames too). " & vbCrLf & "Punktgruppenname, der beim Erzeugen verwendet wird, dieser Wert wird auch als Prefix für Punktname verwendet."),
    Category("Function-Details"),
    Editor(GetType(CBoxToolsCAD.CBoxTypeConverters.FTextEditor), GetType(Drawing.Design.UITypeEditor))>
    Public Property PointGroupName As String
        Get
            Return pPointGroupName
        End Get
        Set
            ' Trimmed, so a blank entry disables the point group and the name prefix.
            pPointGroupName = Value.Trim
        End Set
    End Property

#Region "Converter for Properties"
    ''' <summary>
    ''' Links the stored code with the shown name: GetStandardValues lists the codes, ConvertTo
    ''' turns a code into the display name for the current language, and ConvertFrom turns a display
    ''' name back into its code.
    ''' </summary>
    Friend Class AcadObjectsToProjectConverter
        Inherits StringConverter

        ''' <summary>
        ''' The three arrays are parallel, so index i in each one describes the same object type.
        ''' </summary>
        Private pValuesToUse As String() = {"MLEADER"}

        Private pValuesToShowDE As String() = {"Multiführungslinie"}
        Private pValuesToShowEN As String() = {"MLeader"}

        Private pColl As Collection

        Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
            ' They do provide a list of standard values.
            Return True
        End Function

        ''' <summary>
        ''' Exclusive, so the grid offers a drop-down list only and does not accept free typing.
        ''' </summary>
        Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As StandardValuesCollection
            Return New StandardValuesCollection(pValuesToUse)
        End Function

        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object) As Object
            ' Override ConvertFrom so that code knows how to handle
            ' string values selected by the user. 
            ' Similarly, override ConvertTo to specify what types
            ' it can convert from.
            Dim fRet As String = ""

            Dim fFound As Boolean = False
            Dim cvalList As String() = pValuesToShowEN
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then cvalList = pValuesToShowDE

            ' Looks the chosen text up among the display names of the current language; a text
            ' with no match converts to an empty string, which createPointsFromObjects rejects
            ' before doing any work.
            For ipos As Int32 = pValuesToUse.GetLowerBound(0) To pValuesToUse.GetUpperBound(0)
                If cvalList(ipos) = CStr(value) Then
                    fRet = pValuesToUse(ipos)
                    fFound = True
                    Exit For
                End If
            Next

            Return fRet
        End Function

        Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object, destinationType As Type) As Object
            Dim fRet As String = ""

            Dim fFound As Boolean = False

            ' destinationType is not consulted; a code that is not in the list is shown as an
            ' empty string.
            For ipos As Int32 = pValuesToUse.GetLowerBound(0) To pValuesToUse.GetUpperBound(0)
                If pValuesToUse(ipos) = CStr(value) Then
                    If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        fRet = pValuesToShowDE(ipos)
                    Else
                        fRet = pValuesToShowEN(ipos)
                    End If

                    fFound = True
                    Exit For
                End If
            Next

            Return fRet
        End Function

    End Class
#End Region

#End Region

End Class
