' Splits one Civil 3D TIN surface into several new surfaces, one for each closed curve found on
' the layers named in the filter, and offers the job as an entry in the command box list.
' executeFunction checks the module licence and then calls splitSurface. splitSurface validates
' the settings, then opens one transaction under a document lock, selects the curves and finds the
' source surface. For each curve, createCroppedTriangles crops the surface into a throwaway
' database and returns its triangles. splitSurface then builds a surface from those points,
' bounded by the curve. The four private fields hold the settings that the browsable properties at
' the end of the class edit.
#Region " Imports "

Imports System.Reflection

Imports CBox_BASE
Imports CBox_BASE.CBoxBase
Imports CBoxToolsCAD

Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOTools.TORTERIOTools
Imports TORTERIO.TORTERIOAcadConn

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports TORTERIO.CBox.C3DTools

Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices


#End Region


Imports System.ComponentModel
Imports System.Windows.Forms

<Serializable()> _
Public Class AcScriptObjects__Civil_splitSurfaceByEntities
    Inherits CBoxBase

#Region " Class Private Variables"

    ''' <summary>
    ''' Default source surface name; splitSurface looks the surface up by this exact text and stops
    ''' with a message if none is found.
    ''' </summary>
    Private pSurfaceNameToSplit As String = "DGM01"
    ''' <summary>
    ''' Prefix for the new surface names; splitSurface always adds "_" after it, so the default
    ''' gives names that start with "DGM__".
    ''' </summary>
    Private pSurfaceNewNamePrefix As String = "DGM_"
    ''' <summary>
    ''' Empty by default, so a run stops until a layer filter is entered; splitSurface refuses a
    ''' blank filter rather than select curves on every layer.
    ''' </summary>
    Private pPolygonLayerNameFilter As String = ""
    ''' <summary>
    ''' When True, splitSurface sets up property sets inside the same transaction as the surfaces,
    ''' so they are discarded together if the run fails.
    ''' </summary>
    Private pPropertySetCreate As Boolean = True

#End Region

#Region " API Methods "

    Overrides ReadOnly Property AcScriptItemName As String
        Get
            ' This text is displayed in the CMDBOX window (list)
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                AcScriptItemName = "Civil3D DGM an Polygonen teilen"
            Else
                AcScriptItemName = "Civil3D Surface split by polygon objects"
            End If
        End Get
    End Property

    Overrides ReadOnly Property AcScriptItemDescription As String
        Get
            ' With AcScriptItemGroupName as an text before ': '
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                AcScriptItemDescription = AcScriptItemGroupName & ": " & vbCrLf & "Civil3D DGM an Polygonen teilen"
            Else
                AcScriptItemDescription = AcScriptItemGroupName & ": " & vbCrLf & "Civil3D Surface split by polygon objects"
            End If
        End Get
    End Property

    Overrides ReadOnly Property AcScriptItemGroupName As String
        Get
            ' This text is displayed as description in the CMDBOX window (under the list) and before AcScriptItemDescription
            AcScriptItemGroupName = CBoxConstants.CBoxGroupName_CIVIL(CBoxBase.LanguageCodeAsInt)
        End Get
    End Property

    Overrides ReadOnly Property AcScriptItemEnabled As Boolean
        Get
            ' If set to false, function will not be visible in the CMDBOX list
            AcScriptItemEnabled = True
        End Get
    End Property

    Overrides ReadOnly Property AcScriptItemName_DISPLAY As String
        Get
            ' Default ist the AcScriptItemName if not overwritten.
            ' This Function return the name for display in almost every language while AcScriptItemName stay
            ' in English to be recognized as a the function to be execute in the CMDBOX-Window

            ' This text is displayed in the CMDBOX window (list)
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                AcScriptItemName_DISPLAY = "Civil3D DGM an Polygonen teilen"
            Else
                AcScriptItemName_DISPLAY = "Civil3D Surface split by polygon objects"
            End If
        End Get
    End Property

    ''' <summary>
    ''' The text is built into a local and ends with a line break in both languages before it is
    ''' returned.
    ''' </summary>
    Overrides Function AcScriptItemDescriptionsLong() As String
        'Returns a Long Description for HELP-function
        Dim temp As String = ""
        If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
            temp = "Diese Funktion erstellt Kopien des Basis-DGM's und zerschneidet dieses an Polygonen."
            temp &= vbCrLf
        Else
            temp = "This function creates copyies of the base-surface and splits them by polygons."
            temp &= vbCrLf
        End If

        AcScriptItemDescriptionsLong = temp
    End Function

    Overrides ReadOnly Property ModuleLimitedToCompanies As String
        Get
            'company names separated with a ','
            ModuleLimitedToCompanies = "TORTERIO_*,NORDELIN"
        End Get
    End Property

    Overrides ReadOnly Property DateFunctionIntroduction As String
        Get
            DateFunctionIntroduction = "2023-04-27"
        End Get
    End Property

    Overrides ReadOnly Property DateFunctionLastUpdate As String
        Get
            DateFunctionLastUpdate = "2023-05-09"
        End Get
    End Property

    <Browsable(True)>
    <System.ComponentModel.ReadOnly(False)>
    <Xml.Serialization.XmlIgnore()>
    <System.ComponentModel.Category("Global")>
    Public Overrides ReadOnly Property missingBaseSoftwareName As String
        Get

            ' Starts as the product name, meaning "missing", and is cleared only when the registry
            ' check below succeeds, so any failure in the check reports the software as missing.
            missingBaseSoftwareName = "Autodesk Civil 3D"

            Try

                ' The running host's registry root key is read under HKEY_LOCAL_MACHINE to find
                ' its ProductName value.
                Dim sRegistryName As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.MachineRegistryProductRootKey
                Dim sResult As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\" & sRegistryName, "ProductName", "").ToString

                ' The match needs a space on both sides after upper-casing, so "Autodesk Civil 3D
                ' Extra" matches, but a product name that ends right after "Civil 3D" does not.
                If sResult.ToUpper.Contains(" CIVIL 3D ") Then
                    ' correct APP is the main-APP running
                    missingBaseSoftwareName = ""

                End If

            Catch ex As Exception

            End Try

        End Get
    End Property

#End Region

#Region " External Init Function "

    ''' <summary>
    ''' There is nothing to set up for this module, so the function reports success.
    ''' </summary>
    Overrides Function initAssembly(ByVal Path As String) As Boolean

        Dim bReturn As Boolean = False
        Try

            ' this function is OPTIONAL! So if not needed by your module. Just delete it or set bReturn = true

            bReturn = True

        Catch ex As Exception
            Debug.Print("")
        End Try

        Return bReturn
    End Function

#End Region

#Region " Execute Main Function "

    Overrides Function executeFunction(ByVal AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document) As Boolean
        Dim bReturn As Boolean = True

        'Reg check
        Dim asm As Assembly = Reflection.Assembly.GetExecutingAssembly
        ' splitSurface runs only when the executing assembly passes the activation check;
        ' otherwise a critical message names the assembly and the function returns False without
        ' touching the drawing.
        If AcScriptObjects__Civil_splitSurfaceByEntities.IsActivated(asm) Then

            bReturn = splitSurface(AcadDoc)

        Else
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                TORTERIOMessaging.MessageAdd2("Modul nicht aktiviert (" & TORTERIORegAppName & "/" & Assembly.GetExecutingAssembly.GetName.Name & ").", Nothing, TORTERIOMessaging.MsgTypes.Critikal, False, Nothing)
            Else
                TORTERIOMessaging.MessageAdd2("Module not activated (" & TORTERIORegAppName & "/" & Assembly.GetExecutingAssembly.GetName.Name & ").", Nothing, TORTERIOMessaging.MsgTypes.Critikal, False, Nothing)
            End If
            bReturn = False
        End If

        Return bReturn
    End Function

    ''' <summary>
    ''' The work behind the licence check: one new surface per polygon, cropped from the source surface.
    ''' </summary>
    Friend Function splitSurface(ByVal AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document) As Boolean
        ' Each check below runs only while bReturn is still True, so at most one validation
        ' message is shown and later steps are skipped after the first failure.
        Dim bReturn As Boolean = True

            If bReturn Then
                If String.IsNullOrWhiteSpace(pSurfaceNameToSplit) Then
                    If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        TORTERIOMessaging.MessageAdd2("Kein gültiger Wert für 'Surface Name (source)'.", Nothing, TORTERIOMessaging.MsgTypes.Critikal, False, Nothing)
                    Else
                        TORTERIOMessaging.MessageAdd2("No valid value for 'Surface Name (source)'.", Nothing, TORTERIOMessaging.MsgTypes.Critikal, False, Nothing)
                    End If
                    bReturn = False
                End If
            End If

            ' Semicolons are turned into commas, so "P*;Area*" and "P*,Area*" select the same
            ' layers; the filter property itself is stored unchanged.
            Dim strSearchLayerName As String = pPolygonLayerNameFilter.Replace(";", ",")
            If bReturn Then
                If String.IsNullOrWhiteSpace(strSearchLayerName) Then
                    If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        TORTERIOMessaging.MessageAdd2("Kein gültiger Wert für 'Polygon Layername Filter'.", Nothing, TORTERIOMessaging.MsgTypes.Critikal, False, Nothing)
                    Else
                        TORTERIOMessaging.MessageAdd2("No valid value for 'Polygon Layername Filter'.", Nothing, TORTERIOMessaging.MsgTypes.Critikal, False, Nothing)
                    End If
                    bReturn = False
                End If
            End If

            If bReturn Then

                ' Both objects are declared outside the Try so that Finally can release whatever
                ' was acquired before a failure.
                Dim trDB As Transaction = Nothing
                Dim acDocLocker As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Nothing

                Try
                    ' The lock is taken before the transaction starts and released after it is
                    ' disposed, so every database change in this run happens under the lock.
                    acDocLocker = AcadDoc.LockDocument
                    trDB = AcadDoc.Database.TransactionManager.StartTransaction

                    If pPropertySetCreate Then C3DTools.PropertySetTools.createPropertySet_3PGEO(AcadDoc.Database, trDB)

                    'AUSWAHL der Objekte
                    Dim PolygonObjIDs As ObjectIdCollection = TORTERIOAcTools.selectMultipleCurves(AcadDoc, "",
                                                                                                  strSearchLayerName,
                                                                                                  True, True, False, False, False, False)

                    ' Both Nothing and an empty selection stop the run here; the source surface is
                    ' then not looked up and nothing is created.
                    If PolygonObjIDs Is Nothing OrElse PolygonObjIDs.Count <= 0 Then
                        If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                            TORTERIOMessaging.MessageAdd2("Keine Polygon-Objekte lt. Layerfilter gefunden.", Nothing, TORTERIOMessaging.MsgTypes.Critikal, False, Nothing)
                        Else
                            TORTERIOMessaging.MessageAdd2("No polygon objects found based on layer-filter.", Nothing, TORTERIOMessaging.MsgTypes.Critikal, False, Nothing)
                        End If
                        bReturn = False
                    End If

                    ' The source stays Nothing unless the lookup below succeeds, and in that case
                    ' bReturn is False, so no loop below uses it.
                    Dim DGMsource As TinSurface = Nothing
                    If bReturn Then
                        DGMsource = C3DTools.getDGM(AcadDoc.Database, trDB, pSurfaceNameToSplit)

                        If DGMsource Is Nothing Then
                            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                                TORTERIOMessaging.MessageAdd2("Basis-DGM nicht gefunden ('" & pSurfaceNameToSplit & "').", Nothing, TORTERIOMessaging.MsgTypes.Critikal, False, Nothing)
                            Else
                                TORTERIOMessaging.MessageAdd2("No source surface found ('" & pSurfaceNameToSplit & "').", Nothing, TORTERIOMessaging.MsgTypes.Critikal, False, Nothing)
                            End If
                            bReturn = False
                        End If
                    End If

                    ' Both dictionaries share the same key for each accepted curve: one holds its
                    ' cropped triangles and the other the points used as its outline.
                    Dim DGMtriCrop As New Dictionary(Of String, List(Of myTriangle))
                    Dim DGMpolygons As New Dictionary(Of String, Point3dCollection)
                    If bReturn Then
                        For Each objID As ObjectId In PolygonObjIDs
                            ' Stale or erased ids are skipped silently, without a message.
                            If objID.IsValid AndAlso Not objID.IsErased Then
                                Dim PolygonCurve = CType(trDB.GetObject(objID, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Curve)

                                Dim stretchPoints As New Point3dCollection()
                                ' The curve's stretch points serve both as the cropping outline
                                ' here and as the outer boundary of the new surface later.
                                PolygonCurve.GetStretchPoints(stretchPoints)

                                Dim triListNEW As List(Of myTriangle) = createCroppedTriangles(AcadDoc.Database, trDB, DGMsource, stretchPoints)

                                ' A curve whose crop fails (Nothing) or yields no triangles gets
                                ' no entry, so no surface is made for it and the run carries on
                                ' with the rest.
                                If triListNEW IsNot Nothing AndAlso triListNEW.Count > 0 Then
                                    Dim iTemp As Integer = 0
                                    Dim str2check As String = PolygonCurve.Layer
                                    ' The key is the curve's layer, made unique by a counter: on
                                    ' layer "P1" the first curve gets "P1", the second "P1;1" and
                                    ' the third "P1;2".
                                    Do While DGMtriCrop.ContainsKey(str2check)
                                        iTemp += 1
                                        str2check = PolygonCurve.Layer & ";" & iTemp.ToString
                                    Loop

                                    DGMtriCrop.Add(str2check, triListNEW)
                                    DGMpolygons.Add(str2check, stretchPoints)
                                End If
                            End If
                        Next
                    End If

                    ' Entries exist only if the source surface was found, so DGMsource is set
                    ' whenever this loop runs; with no entries, the transaction can still commit
                    ' just the property set setup.
                    If DGMtriCrop.Count > 0 Then
                        For Each kvp In DGMtriCrop
                            ' The name is prefix, "_", source name, "_", then the key with ";"
                            ' replaced by "_": prefix "DGM_", source "DGM01" and key "P1;1" give
                            ' "DGM__DGM01_P1_1". The same underscored key is also passed on.
                            Dim DGMnew As TinSurface = C3DTools.createDGM(AcadDoc.Database, trDB,
                                                                                pSurfaceNewNamePrefix & "_" & DGMsource.Name & "_" & kvp.Key.Replace(";", "_"),
                                                                                kvp.Key.Replace(";", "_"), False)
                            ' The new surface takes the source's style, and its layer is the
                            ' curve's layer, taken from the key before any ";" counter.
                            DGMnew.StyleId = DGMsource.StyleId
                            DGMnew.Layer = kvp.Key.Split(";"c)(0)

                            ' Adjacent triangles share corners, so each corner is added only once;
                            ' the Contains check scans the whole collection for every vertex.
                            Dim vertexList As New Point3dCollection
                            For Each TriG As myTriangle In kvp.Value
                                If Not vertexList.Contains(TriG.Vertex1) Then vertexList.Add(TriG.Vertex1)
                                If Not vertexList.Contains(TriG.Vertex2) Then vertexList.Add(TriG.Vertex2)
                                If Not vertexList.Contains(TriG.Vertex3) Then vertexList.Add(TriG.Vertex3)
                            Next

                            ' The points are carried over and the polygon becomes the outer
                            ' boundary, so Rebuild triangulates them anew inside the polygon only.
                            DGMnew.AddVertices(vertexList)
                            ' 0.1 is the mid-ordinate distance used when turning the point list
                            ' into a boundary, and the final True asks for a non-destructive
                            ' boundary.
                            DGMnew.BoundariesDefinition.AddBoundaries(DGMpolygons(kvp.Key), 0.1, SurfaceBoundaryType.Outer, True)
                            DGMnew.Rebuild()
                        Next
                    End If

                    ' Commit happens only here; any exception jumps to Catch first, and disposing
                    ' the uncommitted transaction then discards every surface already created in
                    ' this run.
                    If bReturn Then
                        trDB.Commit()
                    End If

                Catch ex As Exception
                    ' Any exception from the lock, transaction, selection or surface creation ends
                    ' up here, is reported with its details, and makes the function return False.
                    If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        TORTERIOMessaging.MessageAdd2("Fehler bei Funktionsablauf.", ex, TORTERIOMessaging.MsgTypes.Critikal, False, Nothing)
                    Else
                        TORTERIOMessaging.MessageAdd2("Error insides function call.", ex, TORTERIOMessaging.MsgTypes.Critikal, False, Nothing)
                    End If
                    bReturn = False
                Finally
                    ' The transaction is disposed before the lock; without an earlier Commit, this
                    ' disposal rolls back all changes.
                    If trDB IsNot Nothing Then
                        trDB.Dispose()
                        trDB = Nothing
                    End If

                    If acDocLocker IsNot Nothing Then
                        acDocLocker.Dispose()
                    End If
                End Try

            End If

        Return bReturn
    End Function
    ''' <summary>
    ''' Crops the source surface with the given outline in a separate in-memory database and returns
    ''' only the triangle data, so the cropped surface itself never reaches the drawing. It returns
    ''' Nothing if the crop or the triangle read fails, and the caller then skips that outline.
    ''' </summary>
    Private Function createCroppedTriangles(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByRef SourceDGM As TinSurface, ByRef Pnts As Point3dCollection) As List(Of myTriangle)

        Dim TriList As New List(Of myTriangle)

        Dim dbTemp As Database = Nothing
        Dim trTemp As Transaction = Nothing

        Try
            ' A blank database is created for this single crop and disposed in Finally on every
            ' path, together with its transaction.
            dbTemp = New Database(True, False)
            trTemp = dbTemp.TransactionManager.StartTransaction

            ' The fixed name "XXXX" is used only inside the temporary database, which is thrown
            ' away after the triangles are read.
            Dim DGMnew As ObjectId = TinSurface.CreateByCropping(dbTemp, "XXXX", SourceDGM.ObjectId, Pnts)
            Dim DGMtemp As TinSurface = CType(trTemp.GetObject(DGMnew, OpenMode.ForRead), TinSurface)
            ' The triangles are read while the temporary transaction is still open, because the
            ' surface object is only valid until Finally disposes it.
            TriList = C3DTools.getTrianglesFromDGM(DGMtemp)

        Catch ex As Exception
            TORTERIOMessaging.MessageAdd2("Fehler bei Erstellung eines geclipten DGM", ex, TORTERIOMessaging.MsgTypes.Critikal, False, Nothing)
            ' Nothing, not an empty list, marks a failed crop; the caller treats both as "no
            ' surface for this polygon".
            TriList = Nothing
        Finally
            If trTemp IsNot Nothing Then
                trTemp.Dispose()
                trTemp = Nothing
            End If

            If dbTemp IsNot Nothing Then
                dbTemp.Dispose()
                dbTemp = Nothing
            End If


        End Try

        Return TriList

    End Function

#End Region

#Region " Data Functions "

    ' The following items can be defined as FIELD, PROPERTY or SUB
    ' all will work to provide the option to be used in the CMBOX window.

#Region " DGM Data "

    ''' <summary>
    ''' Edited in the command box property grid and read by splitSurface when the run starts.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Surface Name (source)")>
    <Description("Name of surface to be splitted (source surface)." & vbCrLf & _
                 "Name des zu teilenden DGM's (Quell-DGM)")>
    <System.ComponentModel.Category("Function-Details")>
    Public Property SurfaceNameToSplit As String
        Get
            Return pSurfaceNameToSplit
        End Get
        Set(value As String)
            ' A blank entry shows a message and clears the name, so the next run stops at the
            ' "Surface Name (source)" check instead of using the old name.
            If String.IsNullOrWhiteSpace(value) Then
                If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                    MsgBox("Name für DGM muss ausgefüllt sein (Surface Name (source))")
                Else
                    MsgBox("Name of surface has to be defined (Surface Name (source))")
                End If
                pSurfaceNameToSplit = ""
            Else
                ' A name that contains any disallowed character is rejected with a message and the
                ' previous value is kept; accepted values are stored trimmed.
                If value.Trim.IndexOfAny(CBoxConstants.DisallowedCharForNAMES) >= 0 Then
                    If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        MsgBox("'Surface Name' enthält ungültige Zeichen (unzulässig: '" & CBoxConstants.DisallowedCharForNAMES & "').")
                    Else
                        MsgBox("'Surface Name' contains invalid characters (not allowed: '" & CBoxConstants.DisallowedCharForNAMES & "').")
                    End If
                Else
                    pSurfaceNameToSplit = value.Trim
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same checks as the source name: blank clears the stored prefix, and disallowed characters
    ''' keep the old one. A cleared prefix is not rejected at run time, so the new names then start
    ''' with "_".
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Surface Name Prefix")>
    <Description("Prefix for names of surfaces to be created. " & vbCrLf & _
                 "Prefix für Name von zu erstellenden DGM's.")>
    <System.ComponentModel.Category("Function-Details")>
    Public Property SurfaceNewNamePrefixt As String
        Get
            Return pSurfaceNewNamePrefix
        End Get
        Set(value As String)
            If String.IsNullOrWhiteSpace(value) Then
                If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                    MsgBox("Name/Prefix für DGM muss ausgefüllt sein (Surface Name Prefix)")
                Else
                    MsgBox("Name/prefix of surface has to be defined (Surface Name Prefix)")
                End If
                pSurfaceNewNamePrefix = ""
            Else
                If value.Trim.IndexOfAny(CBoxConstants.DisallowedCharForNAMES) >= 0 Then
                    If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        MsgBox("'Surface Name Prefix' enthält ungültige Zeichen (unzulässig: '" & CBoxConstants.DisallowedCharForNAMES & "').")
                    Else
                        MsgBox("'Surface Name Prefix' contains invalid characters (not allowed: '" & CBoxConstants.DisallowedCharForNAMES & "').")
                    End If
                Else
                    pSurfaceNewNamePrefix = value.Trim
                End If
            End If
        End Set
    End Property

#End Region

#Region " Polyline Data "
    ''' <summary>
    ''' Stored exactly as entered with no check here; splitSurface turns ";" into "," and refuses a
    ''' blank value when it runs.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Polygon Layername Filter")>
    <Description("List of Layernames for Polygons to clip surface(s) (Wildchar allowed, multiple different blocknames separated with comma ',')" & vbCrLf &
                 "Liste der Layernamen, die für Polygone gelten und DGM's zu scheiden (WildChar zulässig, Trennung bei Mehrfachangaben durch Komma ',')")>
    <System.ComponentModel.Category("Function-Details")>
    Public Property PolygonLayerNameFilter As String
        Get
            PolygonLayerNameFilter = pPolygonLayerNameFilter
        End Get
        Set(value As String)
            pPolygonLayerNameFilter = value
        End Set
    End Property
#End Region

#Region " Advandt & Disadvantages"

    ''' <summary>
    ''' Read once per run: when True, splitSurface prepares the property sets before any curves are
    ''' selected.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("PropertySet create")>
    <Description("Create PropertySets on extruded objects for extended IFC-Export" & vbCrLf &
                 "Erstellen von PropertySet-Informationen an extrudiertem Volumenkörper für erweiterten IFC-Export")>
    <System.ComponentModel.Category("Function-Details")>
    Public Property PropertySetCreate As Boolean
        Get
            PropertySetCreate = pPropertySetCreate
        End Get
        Set(value As Boolean)
            pPropertySetCreate = value
        End Set
    End Property

#End Region

#End Region


End Class
