Imports TORTERIO.TORTERIOTools
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Aec.ApplicationServices
Imports Autodesk.Aec.PropertyData
Imports Autodesk.Aec.PropertyData.DatabaseServices

Public Class C3DTools

    ''' <summary>
    ''' Holds the three corner locations of one TIN triangle as plain values.
    ''' </summary>
    Public Class myTriangle
        Public Vertex1 As Point3d
        Public Vertex2 As Point3d
        Public Vertex3 As Point3d

        Public Sub New(ByVal Triangle As TinSurfaceTriangle)
            Vertex1 = Triangle.Vertex1.Location
            Vertex2 = Triangle.Vertex2.Location
            Vertex3 = Triangle.Vertex3.Location
        End Sub
    End Class

    ''' <summary>
    ''' Create TinSurface
    ''' </summary>
    ''' <param name="TrAct">The transaction you are working in.</param>
    ''' <param name="Name">Name of TinSurface</param>
    ''' <param name="Description">Description of TinSurface </param>
    ''' <param name="Overwrite">If exist surface, overwrite surface.</param>
    ''' <returns>If succesful, return TinSurface, else null or throw error.</returns>
    ''' <remarks>Open surface with write permission.</remarks>
    Public Shared Function createDGM(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByVal Name As String, ByVal Description As String, Optional ByVal Overwrite As Boolean = True) As TinSurface
        Dim ReturnSurf As TinSurface = Nothing
        Dim C3DSurfObjID As ObjectId = findSurfaceByName(AcadDocDB, TrAct, Name)
        Dim C3DSurface As Autodesk.Civil.DatabaseServices.Surface = Nothing
        If C3DSurfObjID.IsValid Then
            C3DSurface = TrAct.GetObject(C3DSurfObjID, OpenMode.ForRead)
        End If
        ' With Overwrite, the existing surface is erased and a new one with the same name is
        ' created, so the returned surface has a new ObjectId. Without Overwrite, an existing
        ' surface is returned as it was opened here, read only.
        If C3DSurface IsNot Nothing AndAlso Overwrite Then
            If Not C3DSurface.IsWriteEnabled Then C3DSurface.UpgradeOpen()
            C3DSurface.Erase()
            C3DSurface = Nothing
        End If
        If C3DSurface IsNot Nothing Then
            ReturnSurf = C3DSurface
        Else
            Dim C3DTinSurfObjID As ObjectId = TinSurface.Create(AcadDocDB, Name)
            Dim C3DTinSurface As TinSurface = TrAct.GetObject(C3DTinSurfObjID, OpenMode.ForWrite)
            ' The description is set only when it has visible text; blank input keeps the
            ' default.
            If Not String.IsNullOrWhiteSpace(Description) Then
                C3DTinSurface.Description = Description
            End If
            ReturnSurf = C3DTinSurface
        End If
        Return ReturnSurf
    End Function

    ''' <summary>
    ''' Add Standard Points and standard breaklines.
    ''' 
    ''' FeatureLine “Feature Lines” Dict.addStandardFeatureLines()
    ''' PointGroup “Point Groups” Dict.addStandardPointGroup()
    ''' StratumLine “Stratum Lines” Dict.Add()
    ''' 
    ''' </summary>
    ''' <param name="TrAct"></param>
    ''' <param name="DestSurface"></param>
    ''' <param name="EntItems"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function addObjectsToDGM(ByRef TrAct As Transaction, ByRef DestSurface As TinSurface, ByRef EntItems As DBObjectCollection) As Boolean
        Dim FunctionReturnValue As Boolean = True

        Try

            'Objects von Typ DBPoint und Obj von Typ BlockReference hinzufügen
            For Each CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity In EntItems
                ' Types are matched exactly, so classes derived from DBPoint or BlockReference
                ' fall into the ignored branch. This function does not remove vertices added
                ' here if the breakline step below fails.
                If (CurEnt.GetType.Equals(GetType(DBPoint))) Then
                    DestSurface.AddVertex(DirectCast(CurEnt, DBPoint).Position)
                ElseIf (CurEnt.GetType.Equals(GetType(BlockReference))) Then
                    DestSurface.AddVertex(CType(CurEnt, BlockReference).Position)
                Else
                    'nicht ausgelesen
                End If
            Next

            'Kanten als BreakLine hinzufügen
            Dim BreakLineSet As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection()
            For Each CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity In EntItems
                If (CurEnt.GetType.Equals(GetType(DBPoint))) Then
                    'DBPunkt wurden bereits oben als Vertex hinzugefügt. Keine extra Kante
                ElseIf (CurEnt.GetType.Equals(GetType(BlockReference))) Then
                    'BlockReference wurden bereits oben als Vertex hinzugefügt. Keine extra Kante
                    Continue For
                ElseIf (TypeOf CurEnt Is Curve) Then
                    Dim CurExt As Extents3d = CurEnt.GeometricExtents
                    ' A curve whose extents reach down to Z = 0 is left out, so flat 2D lines
                    ' do not become breaklines at elevation zero. An exception from
                    ' GeometricExtents ends in the Catch below, and the whole call then
                    ' returns False.
                    If (CurExt.MinPoint.Z = 0) OrElse (CurExt.MinPoint.Z = 0) Then Continue For 'linien mit Z=0m werden nicht übernommen
                    BreakLineSet.Add(CurEnt.ObjectId)
                Else
                    'nicht ausgelesen
                End If
            Next
            If BreakLineSet.Count > 0 Then
                'BreakLines als Linien vom Typ "StandardBreaklines" speichern
                'steht im widerspruch mit COPropertys "addStandardPointGroup"
                DestSurface.BreaklinesDefinition.AddStandardBreaklines(BreakLineSet, 0.01, 20, 0.01, 6 * Math.PI / 180)
            End If

            'Verarbeitete Objekte prüfen
            If DestSurface.Triangles.Count() = 0 Then
                TORTERIOMessaging.MessageAdd2("Keine Element an DGM angefügt", Nothing, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                FunctionReturnValue = False
            End If

        Catch ex As Exception
            ' Any exception in either loop is logged without its details and becomes False
            ' instead of being passed on to the caller.
            TORTERIOMessaging.MessageAdd2("Fehler beim Hinzufügen von Objekten an DGM", Nothing, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            FunctionReturnValue = False
        End Try

        Return FunctionReturnValue
    End Function

    ''' <summary>
    ''' Return existing TIN-surface with given Name.
    ''' </summary>
    ''' <param name="AcadDocDB">Current working database</param>
    ''' <param name="TrAct">Transaction in working database. </param>
    ''' <param name="Name">Name of TinSurface</param>
    ''' <returns>If exist surface, return it's object with read permission. Eles null.</returns>
    ''' <remarks></remarks>
    Public Shared Function getDGM(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByVal Name As String) As TinSurface
        Dim ReturnSurf As TinSurface = Nothing
        Dim C3DSurfObjID As ObjectId = findSurfaceByName(AcadDocDB, TrAct, Name)
        ' Nothing is returned when no surface has this name. A found surface is opened for
        ' read only.
        If C3DSurfObjID.IsValid Then
            ReturnSurf = TrAct.GetObject(C3DSurfObjID, OpenMode.ForRead)
        End If
        Return ReturnSurf
    End Function

    Private Shared Function findSurfaceByName(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, ByVal Name As String) As ObjectId
        findSurfaceByName = ObjectId.Null
        ' Matching ignores case and the first hit wins. ObjectId.Null comes back when nothing
        ' matches. Erased ids are skipped, so a surface erased earlier in this transaction is
        ' not found again. Name must not be Nothing, since ToUpper is called on it.
        For Each ObjectID As ObjectId In Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.GetSurfaceIds()
            If ObjectID.IsValid AndAlso Not ObjectID.IsErased Then
                Dim C3DSurface As Autodesk.Civil.DatabaseServices.Surface = TrAct.GetObject(ObjectID, OpenMode.ForRead)
                If C3DSurface.Name.ToUpper = Name.ToUpper Then
                    findSurfaceByName = ObjectID
                    Exit For
                End If
            End If
        Next
        Return findSurfaceByName
    End Function

    ''' <summary>
    ''' Creates Key for given Edge
    ''' If Key is already existing in Dictionary, edge have to be marked for deletion
    ''' Key consists of combined Vertex-Keys, sorted by ascending Vertex
    ''' </summary>
    ''' <returns>unique edge key</returns>
    Public Shared Function getEdgeKey(ByRef Edge As TinSurfaceEdge) As String
        getEdgeKey = ""

        Dim key1 As String = getVertexKey(Edge.Vertex1)
        Dim key2 As String = getVertexKey(Edge.Vertex2)
        ' Sorting the two vertex keys makes the edge key independent of direction, so edge A
        ' to B and edge B to A get the same key. Example: vertices at (3,4) and (1,2) both
        ' give "1.000$2.000$$$3.000$4.000". The order comes from comparing strings, not
        ' numbers, which is enough for a stable order.
        If key1 < key2 Then
            getEdgeKey = key1 & "$$$" & key2
        Else
            getEdgeKey = key2 & "$$$" & key1
        End If
    End Function

    ''' <summary>
    ''' Creates Key for given Vertex
    ''' If Key is already existing in Dictionary, vertex have to be marked for deletion
    ''' Key consists of combined coordinates
    ''' </summary>
    ''' <returns>unique vertex key</returns>
    Public Shared Function getVertexKey(ByRef Vert As TinSurfaceVertex) As String
        ' Only X and Y go into the key, and Z is ignored, so vertices stacked above each other
        ' share a key. Both values are rounded to three decimals, so points closer than about
        ' 0.0005 in X and Y get the same key. Format uses the current culture, so the decimal
        ' separator in the key depends on the machine.
        Return Format(Vert.Location.X, "0.000") & "$" & Format(Vert.Location.Y, "0.000")
    End Function

    ''' <summary>
    ''' Create c3dPoint with point name and raw description
    ''' </summary>
    ''' <param name="LayerID"></param>
    ''' <param name="PntCoord"></param>
    ''' <param name="PointName"></param>
    ''' <param name="RawDesc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function createC3DPoint(ByRef TrAct As Transaction, ByRef C3DDoc As CivilDocument, ByRef PntCoord As Point3d, LayerID As ObjectId, ByVal PointName As String, ByVal RawDesc As String) As ObjectId
        Dim RetObjectID As ObjectId = ObjectId.Null
        ' Errors are not returned as ObjectId.Null; they are rethrown wrapped in a
        ' SystemException. PointName, RawDescription and LayerId are set only when given, so
        ' otherwise the defaults stay.
        Try
            Dim C3DPoint3d As New Point3d(PntCoord.X, PntCoord.Y, PntCoord.Z)

            '2. Create Cogopoint
            Dim obj As CogoPoint = TrAct.GetObject(C3DDoc.CogoPoints.Add(C3DPoint3d, True), OpenMode.ForWrite)

            '3. Set Cogopoint Properties
            If Not String.IsNullOrWhiteSpace(PointName) Then obj.PointName = PointName
            If Not String.IsNullOrWhiteSpace(RawDesc) Then obj.RawDescription = RawDesc
            If LayerID.IsValid Then obj.LayerId = LayerID

            '4. Remove Cogopoint Styles, since they can't be set individually and take too much performance.
            obj.StyleId = ObjectId.Null
            obj.LabelStyleId = ObjectId.Null
            RetObjectID = obj.ObjectId
        Catch ex As System.Exception
            Throw New System.SystemException("Error creating C3DPoint", ex)
        End Try
        Return RetObjectID
    End Function

    ''' <summary>
    ''' Create C3D effective PointGroup.
    ''' You can derive DGM from PointCloud if:
    '''    - Use PointGroups as source for DGM
    '''    - All Points of PointGroup must have a Z value.
    ''' </summary>
    ''' <param name="TrAct">Transaction act.</param>
    ''' <param name="C3DDoc">The current Civil3D Document object.</param>
    ''' <param name="Name">Name of the pointgroup</param>
    ''' <returns>New pointgrouo-id or existing potingroup-id</returns>
    ''' <remarks></remarks>
    Public Shared Function createC3DPointGroup_byDescription(ByRef TrAct As Transaction, ByRef C3DDoc As CivilDocument, ByVal Name As String, ByVal QueryByDescriptionName As String) As ObjectId
        Dim RetObjectID As ObjectId = ObjectId.Null
        Try
            Dim C3DPntGrp As PointGroup = createC3DPointGroup(TrAct, C3DDoc, Name, OpenMode.ForWrite)

            ' A blank filter still creates or opens the group and returns its id, and its
            ' query is left unchanged.
            If Not String.IsNullOrWhiteSpace(QueryByDescriptionName) Then
                Dim StdQuery As New StandardPointGroupQuery
                ' This replaces the group's whole query, so earlier include or exclude
                ' settings on the group are dropped.
                StdQuery.IncludeRawDescriptions = QueryByDescriptionName
                C3DPntGrp.SetQuery(StdQuery)
                ' Update re-evaluates the group so that its membership follows the new query.
                C3DPntGrp.Update()
            End If
            RetObjectID = C3DPntGrp.ObjectId
        Catch ex As System.Exception
            Throw New System.SystemException("Error creating C3DPointGroup", ex)
        End Try
        Return RetObjectID
    End Function

    ''' <summary>
    ''' Create C3D effective PointGroup.
    ''' You can derive DGM from PointCloud if:
    '''    - Use PointGroups as source for DGM
    '''    - All Points of PointGroup must have a Z value.
    ''' </summary>
    ''' <param name="TrAct">Transaction act.</param>
    ''' <param name="C3DDoc">The current Civil3D Document object.</param>
    ''' <param name="Name">Name of the pointgroup</param>
    ''' <returns>New pointgrouo-id or existing potingroup-id</returns>
    ''' <remarks></remarks>
    Public Shared Function createC3DPointGroup_byPointNamePrefix(ByRef TrAct As Transaction, ByRef C3DDoc As CivilDocument, ByVal Name As String, ByVal PointNamePrefix As String) As ObjectId
        Dim RetObjectID As ObjectId = ObjectId.Null
        Try
            Dim C3DPntGrp As PointGroup = createC3DPointGroup(TrAct, C3DDoc, Name, OpenMode.ForWrite)

            If Not String.IsNullOrWhiteSpace(PointNamePrefix) Then
                Dim StdQuery As New StandardPointGroupQuery
                ' The prefix becomes a wildcard pattern, e.g. "BH" becomes "BH*" and matches
                ' every point name starting with BH. The group's whole query is replaced.
                StdQuery.IncludeNames = PointNamePrefix & "*"
                C3DPntGrp.SetQuery(StdQuery)
                C3DPntGrp.Update()
            End If
            RetObjectID = C3DPntGrp.ObjectId
        Catch ex As System.Exception
            Throw New System.SystemException("Error creating C3DPointGroup", ex)
        End Try
        Return RetObjectID
    End Function

    ''' <summary>
    ''' Create C3D effective PointGroup.
    ''' You can derive DGM from PointCloud if:
    '''    - Use PointGroups as source for DGM
    '''    - All Points of PointGroup must have a Z value.
    ''' </summary>
    ''' <param name="TrAct">Transaction act.</param>
    ''' <param name="C3DDoc">The current Civil3D Document object.</param>
    ''' <param name="Name">Name of the pointgroup</param>
    ''' <returns>New pointgrouo-id or existing potingroup-id</returns>
    ''' <remarks></remarks>
    Public Shared Function createC3DPointGroup_AddPointNumbers(ByRef TrAct As Transaction, ByRef C3DDoc As CivilDocument, ByVal Name As String, ByVal PointNumberListStr As String) As ObjectId
        Dim RetObjectID As ObjectId = ObjectId.Null
        Try
            Dim C3DPntGrp As PointGroup = createC3DPointGroup(TrAct, C3DDoc, Name, OpenMode.ForWrite)

            If Not String.IsNullOrWhiteSpace(PointNumberListStr) Then
                Dim StdQuery As StandardPointGroupQuery = C3DPntGrp.GetQuery
                If StdQuery Is Nothing Then StdQuery = New StandardPointGroupQuery
                If String.IsNullOrWhiteSpace(StdQuery.IncludeNumbers) Then
                    StdQuery.IncludeNumbers = PointNumberListStr
                Else
                    ' Numbers are appended to the group's existing include list with a comma,
                    ' e.g. "1-10" plus "15,17" gives "1-10,15,17". Calling again with the same
                    ' numbers appends them again; nothing is deduplicated.
                    StdQuery.IncludeNumbers &= "," & PointNumberListStr
                End If
                C3DPntGrp.SetQuery(StdQuery)
                C3DPntGrp.Update()
            End If
            RetObjectID = C3DPntGrp.ObjectId
        Catch ex As System.Exception
            Throw New System.SystemException("Error creating C3DPointGroup", ex)
        End Try
        Return RetObjectID
    End Function

    ''' <summary>
    ''' Create or Get C3D effective PointGroup.
    ''' </summary>
    ''' <param name="Name">Name of the pointgroup</param>
    ''' <returns>New pointgroup or existing pointgroup</returns>
    ''' <remarks></remarks>
    Public Shared Function createC3DPointGroup(ByRef TrAct As Transaction, ByRef C3DDoc As CivilDocument, ByVal Name As String, ByVal OpenMode As OpenMode) As PointGroup
        ' Lookup is by the group name through the document's collection. An existing or new
        ' group is opened in the mode the caller passes.
        If C3DDoc.PointGroups.Contains(Name) Then
            Return TrAct.GetObject(C3DDoc.PointGroups.Item(Name), OpenMode)
        Else
            Return TrAct.GetObject(C3DDoc.PointGroups.Add(Name), OpenMode)
        End If
    End Function

    Public Shared Function getDgmNames(ByRef AcadDocDB As Database, ByRef TrAct As Transaction) As List(Of String)
        Dim RetLst As New List(Of String)
        For Each ObjectID As ObjectId In Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.GetSurfaceIds()
            If ObjectID.IsValid AndAlso Not ObjectID.IsErased Then
                Dim C3DSurface As Autodesk.Civil.DatabaseServices.Surface = TrAct.GetObject(ObjectID, OpenMode.ForRead)
                RetLst.Add(C3DSurface.Name)
            End If
        Next
        Return RetLst
    End Function

    ''' <summary>
    ''' Returns all triangles for the given surface. 
    ''' </summary>
    ''' <param name="SourceDGM"></param>
    ''' <returns>Trianglelist of DGM</returns>
    Public Shared Function getTrianglesFromDGM(ByRef SourceDGM As TinSurface) As List(Of myTriangle)
        getTrianglesFromDGM = New List(Of myTriangle)
        ' The corner locations of each triangle are copied into myTriangle, so the list holds
        ' plain Point3d values instead of surface objects.
        Dim TrgList As TinSurfaceTriangleCollection = SourceDGM.GetTriangles(True)
        For Each CurrTrgle As TinSurfaceTriangle In TrgList
            getTrianglesFromDGM.Add(New myTriangle(CurrTrgle))
        Next
    End Function

    Public Shared Function getSurfaceStyleByName(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, SurfaceStyleName As String) As SurfaceStyle
        getSurfaceStyleByName = Nothing
        ' Matching ignores case and the first hit wins; Nothing comes back when no style
        ' matches.
        For Each ObjectID As ObjectId In Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.Styles.SurfaceStyles
            If ObjectID.IsValid AndAlso Not ObjectID.IsErased Then
                Dim CurrSurfStyle As SurfaceStyle = TrAct.GetObject(ObjectID, OpenMode.ForRead)
                If CurrSurfStyle.Name.ToUpper = SurfaceStyleName.ToUpper Then
                    getSurfaceStyleByName = CurrSurfStyle
                    Exit For
                End If
            End If
        Next
    End Function

    Public Class PropertySetTools
        ''' <summary>
        ''' Wrapper function to add predefined Properties to given entity
        ''' </summary>
        ''' <param name="Ent">AutoCAD entity</param>
        ''' <param name="LayerType">Text</param>
        ''' <param name="LayerTopElevDelta">double</param>
        ''' <param name="LayerBottomElevDelta">double</param>
        ''' <returns>True if successfully created and stored</returns>
        Public Shared Function addPropertiesToGeom_3PGEO(ByRef AcadDocDB As Database,
                                                         ByRef TrAct As Transaction,
                                                         ByRef Ent As Autodesk.AutoCAD.DatabaseServices.Entity,
                                                         ByVal LayerType As String,
                                                         ByVal LayerTopElevDelta As Double,
                                                         ByVal LayerBottomElevDelta As Double) As Boolean
            ' Returns False when an exception escapes or the definition is missing. If the
            ' matching property set is missing, nothing is written and True is still returned.
            Dim FunctionReturnValue As Boolean = True
            Try
                'Create the required property set on entities, add it if not already done
                Dim curProcessedPropSet As Autodesk.Aec.PropertyData.DatabaseServices.PropertySet = Nothing
                Dim PropsetDef As PropertySetDefinition = createPropertySet_3PGEO(AcadDocDB, TrAct)
                If PropsetDef IsNot Nothing Then
                    ' Attaching a property set changes the entity, so it is upgraded to write
                    ' first.
                    If Not Ent.IsWriteEnabled Then Ent.UpgradeOpen()
                    PropertyDataServices.AddPropertySet(Ent, PropsetDef.ObjectId)
                    Dim entPropsets As ObjectIdCollection = PropertyDataServices.GetPropertySets(Ent)
                    If entPropsets IsNot Nothing Then
                        ' The attached sets are searched by definition name, ignoring case,
                        ' and only the first match is written.
                        For Each CurPropSetObjId As ObjectId In entPropsets
                            If CurPropSetObjId.IsValid AndAlso Not CurPropSetObjId.IsErased Then
                                Dim CurPropSet As Autodesk.Aec.PropertyData.DatabaseServices.PropertySet = TrAct.GetObject(CurPropSetObjId, OpenMode.ForWrite)
                                If CurPropSet.PropertySetDefinitionName.ToUpper = PropsetDef.Name.ToUpper Then
                                    curProcessedPropSet = CurPropSet
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                    If curProcessedPropSet IsNot Nothing Then
                        setPropValue(curProcessedPropSet, "LAYER_TYPE", LayerType)
                        setPropValue(curProcessedPropSet, "LAYER_ELEV_TOP_REL", LayerTopElevDelta)
                        setPropValue(curProcessedPropSet, "LAYER_ELEV_BOTTOM_REL", LayerBottomElevDelta)
                        ' Thickness is top minus bottom, both relative to the terrain. For top
                        ' -0.5 and bottom -2.0 it stores 1.5. A bottom above the top gives a
                        ' negative thickness.
                        setPropValue(curProcessedPropSet, "LAYER_THICKNESS", LayerTopElevDelta - LayerBottomElevDelta)
                    End If
                Else
                    FunctionReturnValue = False
                End If
            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd2("Unknown assigning properties to entity", ex, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                FunctionReturnValue = False
            End Try
            Return FunctionReturnValue
        End Function

        Public Shared Function createPropertySet_3PGEO(ByRef AcadDocDB As Database,
                                                       ByRef TrAct As Transaction) As PropertySetDefinition
            createPropertySet_3PGEO = Nothing
            Try
                'Erstellt Property-Set falls noch nicht vorhanden, gibt sonst geladenen zurück

                Dim dict As DictionaryPropertySetDefinitions = New DictionaryPropertySetDefinitions(AcadDocDB)
                ' An existing "GeologicalLayer" definition is returned as stored, opened for
                ' read. Changes to the property list or target types below reach only drawings
                ' that do not have it yet.
                If dict.Has("GeologicalLayer", TrAct) Then
                    createPropertySet_3PGEO = TrAct.GetObject(dict.GetAt("GeologicalLayer"), OpenMode.ForRead)
                Else

                    '--- Create a new property set definition. 
                    Dim cPropDef As PropertySetDefinition = New PropertySetDefinition()
                    cPropDef.SetToStandard(AcadDocDB)
                    cPropDef.SubSetDatabaseDefaults(AcadDocDB)
                    cPropDef.Description = "Property Set for Geological Layers"

                    '--- Create the target types list. 
                    Dim cAcceptedTypes As System.Collections.Specialized.StringCollection = New System.Collections.Specialized.StringCollection()
                    ' The definition applies only to these runtime class names: 3D solids,
                    ' block references and Civil 3D surfaces.
                    cAcceptedTypes.Add("AcDb3dSolid")
                    cAcceptedTypes.Add("AcDbBlockReference")

                    'Neu 8.7.2019
                    'Geometrisch erstellte Surfaces auch Layern zuweisbar, zb generischer Geometrie.
                    'zB Unterkante von Bauwerk nahdem die Bodeninformation angezogen und verändert wurde.
                    cAcceptedTypes.Add("AeccDbSurface")

                    '--- Initialize the property set definition to be used with 3D solids. 
                    cPropDef.SetAppliesToFilter(cAcceptedTypes, False)


                    '--- Add a property definition to the property set definition. 
                    Dim cPropDefItem As PropertyDefinition

                    cPropDefItem = createProperty(AcadDocDB, TrAct, "LAYER_TYPE", GetType(System.String), "Type of Layer [Schichttyp]")
                    ' A property whose type createProperty does not support comes back as
                    ' Nothing and is left out of the definition.
                    If cPropDefItem IsNot Nothing Then cPropDef.Definitions.Add(cPropDefItem)


                    cPropDefItem = createProperty(AcadDocDB, TrAct, "LAYER_ELEV_TOP_REL", GetType(System.Double), "Top elevation of Layer relative to top surface [Oberer Hoehenwert der Schicht an dem Punkt X/Y relativ zu Gelaendeoberflache]")
                    If cPropDefItem IsNot Nothing Then cPropDef.Definitions.Add(cPropDefItem)

                    cPropDefItem = createProperty(AcadDocDB, TrAct, "LAYER_ELEV_BOTTOM_REL", GetType(System.Double), "Bottom elevation of Layer relative to top surface [Unterer Hoehenwert der Schicht relativ zu Gelaendeoberflaeche]")
                    If cPropDefItem IsNot Nothing Then cPropDef.Definitions.Add(cPropDefItem)

                    cPropDefItem = createProperty(AcadDocDB, TrAct, "LAYER_THICKNESS", GetType(System.Double), "Thickness of Layer [Schichtstaerke]")
                    If cPropDefItem IsNot Nothing Then cPropDef.Definitions.Add(cPropDefItem)

                    '--- Add the property set to the Dictionary property set definition. 
                    dict.AddNewRecord("GeologicalLayer", cPropDef)

                    '--- Register the property set with the transaction manager. 
                    TrAct.AddNewlyCreatedDBObject(cPropDef, True)
                    createPropertySet_3PGEO = cPropDef
                End If
            Catch ex As System.Exception
                ' On failure Nothing is returned, and addPropertiesToGeom_3PGEO then writes
                ' nothing to the entity and returns False.
                TORTERIOMessaging.MessageAdd2("Unknown error creating PropertySet: 'GeologicalLayer'.", ex, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                createPropertySet_3PGEO = Nothing
            End Try

        End Function

        Public Shared Function createProperty(ByRef AcadDocDB As Database,
                                              ByRef TrAct As Transaction,
                                              PropName As String,
                                              PropType As System.Type,
                                              PropDescription As String) As PropertyDefinition
            Dim propDef As New PropertyDefinition
            propDef.SetToStandard(AcadDocDB)
            propDef.SubSetDatabaseDefaults(AcadDocDB)

            propDef.Name = PropName
            propDef.Description = PropDescription

            ' Select Case compares System.Type objects, so only these exact types are mapped.
            ' Integer and Int32 are the same type. Any other type is logged and gives Nothing.
            Select Case PropType
                Case GetType(System.String)
                    propDef.DataType = Autodesk.Aec.PropertyData.DataType.Text
                    propDef.DefaultData = ""
                Case GetType(Integer), GetType(System.Int16), GetType(System.Int32), GetType(System.Int64)
                    propDef.DataType = Autodesk.Aec.PropertyData.DataType.Integer
                    propDef.DefaultData = 0
                Case GetType(System.Double)
                    propDef.DataType = Autodesk.Aec.PropertyData.DataType.Real
                    propDef.DefaultData = "0.0000"
                Case GetType(System.Boolean)
                    propDef.DataType = Autodesk.Aec.PropertyData.DataType.TrueFalse
                    propDef.DefaultData = False
                Case Else
                    TORTERIOMessaging.MessageAdd2("Not supported PropertySet-Property-Type: '" & PropType.Name & "'.", Nothing, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                    propDef = Nothing
            End Select
            Return propDef
        End Function

        Public Shared Function setPropValue(PropertySet As Autodesk.Aec.PropertyData.DatabaseServices.PropertySet,
                                            VarName As String,
                                            VarValue As Object) As Boolean
            Dim FunctionReturnValue As Boolean = True
            Try
                Dim AtsPropIdx As Integer = -1
                AtsPropIdx = PropertySet.PropertyNameToId(VarName)
                ' An id below zero is logged but still returns True. Only an exception returns
                ' False, and its details are not passed to the log.
                If AtsPropIdx >= 0 Then
                    PropertySet.SetAt(AtsPropIdx, VarValue)
                Else
                    TORTERIOMessaging.MessageAdd2("Variable not found to store in PropertySet '" & VarName & "'.", Nothing, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End If
            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd2("Variable not writeable to store in PropertySet '" & VarName & "'.", Nothing, TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                FunctionReturnValue = False
            End Try

            Return FunctionReturnValue
        End Function

    End Class

End Class
