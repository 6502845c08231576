' C3DTools surfaces, COGO points and point groups, and property sets, as the modules call them.
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Xunit

''' <summary>
''' Tests C3DTools on fresh drawings: a TIN surface built from points, a block reference and a 3D
''' polyline; replacing surfaces and rolling them back; COGO points and point groups; and a property
''' set on block references. Each test makes its own active drawing with NewDrawing and draws its
''' entities with Draw, which commits them in a separate transaction. The test then opens them again
''' in a new transaction before calling C3DTools. Output captures the console so the messages the
''' tools write can be checked.
''' </summary>
Public Class C3DToolsTests

    ''' <summary>Opens the drawn entities in the transaction, as the modules collect them.</summary>
    Private Shared Function Opened(tr As Transaction, ids As ObjectId()) As DBObjectCollection
        ' Each id is opened for read in the caller's transaction, so the objects are only usable
        ' while that transaction is open.
        Dim objs As New DBObjectCollection
        For Each id As ObjectId In ids
            objs.Add(tr.GetObject(id, OpenMode.ForRead))
        Next
        Return objs
    End Function

    <Fact>
    Public Sub SurfaceFromPointsBlockAndPolylineIsFoundAndTriangulated()
        Dim doc As Document = NewDrawing()
        Dim db As Database = doc.Database
        ' Flat ground at 10 with a ridge at 12 from (2,5) to (8,5); plain Delaunay would cut the ridge at (5,3)-(5,7).
        Dim drawn As Point3d() = {New Point3d(0, 0, 10), New Point3d(10, 0, 10), New Point3d(10, 10, 10), New Point3d(5, 3, 10),
                                  New Point3d(5, 7, 10), New Point3d(0, 10, 10), New Point3d(2, 5, 12), New Point3d(8, 5, 12)}
        ' The first five points become DBPoints, the sixth is the insertion point of an empty
        ' block reference, and the last two form the ridge polyline, so three kinds of input go
        ' into one addObjectsToDGM call.
        Dim ids As ObjectId() = Draw(doc, drawn.Take(5).Select(Function(pt) CType(New DBPoint(pt), Entity)).
                                     Concat({New BlockReference With {.Position = drawn(5)}, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(drawn.Skip(6).ToArray), False)}).ToArray)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Creating and filling the surface are committed first; the second transaction then
            ' reads back what was stored.
            Dim surf As TinSurface = C3DTools.createDGM(db, tr, "DGM1", "from points")
            Assert.True(C3DTools.addObjectsToDGM(tr, surf, Opened(tr, ids)))
            tr.Commit()
        End Using
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Assert.Equal({"DGM1"}, C3DTools.getDgmNames(db, tr))
            ' The name is asked for in lower case, so the lookup is expected to ignore case.
            Dim surf As TinSurface = C3DTools.getDGM(db, tr, "dgm1")
            Assert.Equal("from points", surf.Description)
            ' Every drawn point is a corner; any other corner lies on the ridge.
            Dim corners As List(Of Point3d) = C3DTools.getTrianglesFromDGM(surf).SelectMany(Function(t) {t.Vertex1, t.Vertex2, t.Vertex3}).ToList
            Assert.All(drawn, Sub(pt) Assert.Contains(pt, corners))
            ' Extra corners can only come from splitting the ridge where other edges cross it, so
            ' each must have Y = 5 and Z = 12.
            Assert.All(corners.Where(Function(c) Not drawn.Contains(c)), Sub(c) Assert.Equal({5.0, 12.0}, {c.Y, c.Z}))
            ' (5,5) lies on the ridge, so its height is 12.
            Assert.Equal(12.0, surf.FindElevationAtXY(5, 5), 9)
            ' (5,6) lies halfway between the ridge point (5,5,12) and the drawn point (5,7,10), so
            ' the expected height is (12 + 10) / 2 = 11.
            Assert.Equal(11.0, surf.FindElevationAtXY(5, 6), 9)
            ' An inner edge and its reverse in the neighbour triangle have the same key.
            Dim inner As TinSurfaceEdge = surf.Triangles.SelectMany(Function(t) {t.Edge1, t.Edge2, t.Edge3}).First(Function(e) e.Triangle2 IsNot Nothing)
            ' In the neighbour, the edge whose Triangle2 points back to the first triangle is the
            ' same edge walked the other way.
            Dim reverse As TinSurfaceEdge = {inner.Triangle2.Edge1, inner.Triangle2.Edge2, inner.Triangle2.Edge3}.Single(Function(e) e.Triangle2 Is inner.Triangle1)
            Assert.Equal({inner.Vertex1, inner.Vertex2}, {reverse.Vertex2, reverse.Vertex1})
            ' The key must not depend on the direction of the edge.
            Assert.Equal(C3DTools.getEdgeKey(inner), C3DTools.getEdgeKey(reverse))
            ' Style lookup ignores case; an unknown style name gives Nothing.
            Assert.Equal("Standard", C3DTools.getSurfaceStyleByName(db, tr, "STANDARD").Name)
            Assert.Null(C3DTools.getSurfaceStyleByName(db, tr, "Contours"))
        End Using
    End Sub

    <Fact>
    Public Sub OverwriteFlatCurvesAndRollbackRules()
        Dim doc As Document = NewDrawing()
        Dim db As Database = doc.Database
        Dim flat As ObjectId() = Draw(doc, New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0)),
                                      New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, 0, 5), New Point3d(10, 0, 0), New Point3d(10, 10, 5)}), False))
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim first As ObjectId = C3DTools.createDGM(db, tr, "A", "").ObjectId
            ' With overwrite True, "a" matches "A" regardless of case, so the old surface is
            ' erased and a new one is made.
            Dim replaced As TinSurface = C3DTools.createDGM(db, tr, "a", "", True)
            Assert.NotEqual(first, replaced.ObjectId)
            Assert.True(first.IsErased)
            ' With overwrite False, the existing surface is returned instead of a new one.
            Assert.Equal(replaced.ObjectId, C3DTools.createDGM(db, tr, "A", "", False).ObjectId)
            Assert.Equal({"a"}, C3DTools.getDgmNames(db, tr))
            ' Curves reaching down to Z = 0 are left out, so nothing is triangulated.
            Dim ok As Boolean = True
            ' The line lies entirely at Z = 0 and the polyline's middle vertex is at Z = 0, so
            ' both curves are dropped, the call returns False and it writes the message.
            Assert.Contains("Keine Element an DGM angefügt", Output(Sub() ok = C3DTools.addObjectsToDGM(tr, replaced, Opened(tr, flat))))
            Assert.False(ok)
            Assert.Empty(replaced.Triangles)
            tr.Commit()
        End Using
        ' This transaction is disposed without Commit, so both the new surface and the replacement
        ' of "a" are undone.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            C3DTools.createDGM(db, tr, "Rolled back", "")
            C3DTools.createDGM(db, tr, "a", "", True)
        End Using
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Assert.Equal({"a"}, C3DTools.getDgmNames(db, tr))
        End Using
    End Sub

    <Fact>
    Public Sub CogoPointsAndPointGroupsByDescriptionNameAndNumbers()
        Dim doc As Document = NewDrawing()
        Dim db As Database = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' The points go on a layer that is created in the same transaction.
            Dim layer As ObjectId = CType(tr.GetObject(db.LayerTableId, OpenMode.ForWrite), LayerTable).Add(New LayerTableRecord With {.Name = "PTS"})
            Dim civ As CivilDocument = CivilApplication.ActiveDocument
            Dim made As New List(Of ObjectId)
            ' The fifth point has an empty name and description; X = made.Count gives each point
            ' its own position.
            For Each pt As (String, String) In {("BH1", "SAND"), ("BH2", "CLAY"), ("XB3", "SAND"), ("BH4", "SANDY"), ("", "")}
                made.Add(C3DTools.createC3DPoint(tr, civ, New Point3d(made.Count, 1, 2), layer, pt.Item1, pt.Item2))
            Next
            ' Point numbers are expected to run from 1 in creation order, so number 1 is the first
            ' point made.
            Dim first As CogoPoint = tr.GetObject(civ.CogoPoints.GetPointByPointNumber(1), OpenMode.ForRead)
            Assert.Equal(made(0), first.ObjectId)
            Assert.Equal({"BH1", "SAND", "PTS"}, {first.PointName, first.RawDescription, first.Layer})
            Assert.Equal(New Point3d(0, 1, 2), first.Location)
            Assert.Equal(CUInt(5), CType(tr.GetObject(made(4), OpenMode.ForRead), CogoPoint).PointNumber)

            Dim members As Func(Of ObjectId, UInteger()) = Function(id) CType(tr.GetObject(id, OpenMode.ForRead), PointGroup).GetPointNumbers
            Dim byDesc As ObjectId = C3DTools.createC3DPointGroup_byDescription(tr, civ, "Sand", "SAND")
            ' Only exact descriptions match: "SAND" takes points 1 and 3 but not point 4, whose
            ' description is "SANDY".
            Assert.Equal({1UI, 3UI}, members(byDesc))
            ' Asking for the group name in another case returns the existing group.
            Assert.Equal(byDesc, C3DTools.createC3DPointGroup_byDescription(tr, civ, "SAND", ""))
            ' Only names starting with "BH" count, so "XB3" and the empty name are left out.
            Assert.Equal({1UI, 2UI, 4UI}, members(C3DTools.createC3DPointGroup_byPointNamePrefix(tr, civ, "Bore holes", "BH")))
            Dim byNumber As ObjectId = C3DTools.createC3DPointGroup_AddPointNumbers(tr, civ, "Numbers", "1-2")
            Assert.Equal({1UI, 2UI}, members(byNumber))
            ' A second call on the same group adds numbers to it instead of replacing them, and
            ' the include query becomes "1-2,4,5".
            C3DTools.createC3DPointGroup_AddPointNumbers(tr, civ, "Numbers", "4,5")
            Assert.Equal({1UI, 2UI, 4UI, 5UI}, members(byNumber))
            Assert.Equal("1-2,4,5", CType(tr.GetObject(byNumber, OpenMode.ForRead), PointGroup).GetQuery.IncludeNumbers)
        End Using
    End Sub

    <Fact>
    Public Sub GeologicalLayerPropertiesOnABlockReference()
        Dim doc As Document = NewDrawing()
        Dim db As Database = doc.Database
        ' Two empty block references are used to check that the second one reuses the definition.
        Dim ids As ObjectId() = Draw(doc, New BlockReference, New BlockReference)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim definition As ObjectId = Nothing
            For Each id As ObjectId In ids
                Dim ent As Entity = tr.GetObject(id, OpenMode.ForRead)
                ' The thickness is expected as top minus bottom: -1.5 - (-3.5) = 2.0.
                Assert.True(C3DTools.PropertySetTools.addPropertiesToGeom_3PGEO(db, tr, ent, "B12", -1.5, -3.5))
                Dim sets As ObjectIdCollection = PropertyDataServices.GetPropertySets(ent)
                Dim ps As PropertySet = tr.GetObject(sets.Single, OpenMode.ForWrite)
                Assert.Equal("GeologicalLayer", ps.PropertySetDefinitionName)
                Dim value As Func(Of String, Object) = Function(name) ps.GetAt(ps.PropertyNameToId(name))
                Assert.Equal({"B12", -1.5, -3.5, 2.0}, {value("LAYER_TYPE"), value("LAYER_ELEV_TOP_REL"), value("LAYER_ELEV_BOTTOM_REL"), value("LAYER_THICKNESS")})
                ' An unknown name is reported and nothing is written.
                Assert.Contains("Variable not found to store in PropertySet 'LAYER_COLOR'.", Output(Sub() C3DTools.PropertySetTools.setPropValue(ps, "LAYER_COLOR", 7)))
                ' The stored values are unchanged after the failed write.
                Assert.Equal({"B12", -1.5, -3.5, 2.0}, {value("LAYER_TYPE"), value("LAYER_ELEV_TOP_REL"), value("LAYER_ELEV_BOTTOM_REL"), value("LAYER_THICKNESS")})
                ' The definition is made once and found again for the second block.
                Dim found As ObjectId = C3DTools.PropertySetTools.createPropertySet_3PGEO(db, tr).ObjectId
                ' The id from the first block is kept, and the second block must get the same one.
                If definition.IsNull Then definition = found
                Assert.Equal(definition, found)
            Next
        End Using
    End Sub

End Class
