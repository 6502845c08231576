' Surface triangles to offset faces or solids, solids at depth with property sets, and a
' surface split by polygons, each run behind the licence check through the module's Friend function.
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports TORTERIO.CBox
Imports Xunit

''' <summary>
''' Each test builds its own drawing with NewDrawing and MakeSurface, calls the module's work
''' function directly, and then checks what was drawn in model space, the return value and the
''' printed messages.
''' </summary>
Public Class SolidAndSplitTests

    ''' <summary>A 10 x 10 square on the plane z = 10 + 0.5x, with its centre: four triangles.</summary>
    Private Shared ReadOnly Tilted As Point3d() = {New Point3d(0, 0, 10), New Point3d(10, 0, 15), New Point3d(10, 10, 15),
                                                   New Point3d(0, 10, 10), New Point3d(5, 5, 12.5)}

    ''' <summary>The extents as min X, Y, Z and max X, Y, Z, rounded.</summary>
    Private Shared Function Box(ent As Entity) As Double()
        ' Extents come back in the order min X, Y, Z then max X, Y, Z, which is the order of the
        ' expected arrays below.
        Dim e As Extents3d = ent.GeometricExtents
        ' Rounding to 9 places lets exact equality hold for values built from a normalised vector,
        ' such as 15 + 1.788854382.
        Return {e.MinPoint.X, e.MinPoint.Y, e.MinPoint.Z, e.MaxPoint.X, e.MaxPoint.Y, e.MaxPoint.Z}.Select(Function(v) Math.Round(v, 9)).ToArray
    End Function

    <Fact>
    Public Sub FacesWithOffset_FacesMovedAlongTheUnitNormal_UnknownSurfaceReported()
        Dim doc As Document = NewDrawing()
        Dim surf As TinSurface = MakeSurface(doc, "DGM", "0", Tilted)
        Dim m As New AcScriptObjects__Civil_SurfaceToFaceWithOffset With {.SurfaceSourceName = "DGM", .OffsetDist = 2.0}
        Assert.True(m.offsetTriangles(doc))
        ' Each face is its triangle moved by 2 along the plane's upward unit normal.
        Dim shift As Vector3d = New Vector3d(-0.5, 0, 1).GetNormal * 2.0
        ' The plane z = 10 + 0.5x has normal (-0.5, 0, 1) of length about 1.118, so the shift is
        ' about (-0.894, 0, 1.789). The expected list follows the surface's triangle order and
        ' vertex order, so the comparison below also checks the order of faces and corners.
        Dim expected = surf.Triangles.Select(Function(t) {t.Vertex1, t.Vertex2, t.Vertex3}.Select(Function(v) v.Location + shift).ToArray).ToList
        Dim faces As List(Of Face) = InModelSpace(Of Face)(doc)
        Assert.Equal(4, faces.Count)
        ' GetVertexAt(0..2) are compared position by position with the shifted triangle corners.
        Assert.Equal(expected, faces.Select(Function(f) {f.GetVertexAt(0), f.GetVertexAt(1), f.GetVertexAt(2)}))

        m.SurfaceSourceName = "NONE"
        Dim ok As Boolean = True
        ' With no surface of that name the call reports it, returns False, and leaves the four
        ' faces from the first run as they were.
        Assert.Contains("No source surface found ('NONE').", Output(Sub() ok = m.offsetTriangles(doc)))
        Assert.False(ok)
        Assert.Equal(4, InModelSpace(Of Face)(doc).Count)
    End Sub

    <Fact>
    Public Sub FacesWithOffset_SolidModeGivesThreeUnionSolids()
        Dim doc As Document = NewDrawing()
        MakeSurface(doc, "DGM", "0", Tilted)
        Dim m As New AcScriptObjects__Civil_SurfaceToFaceWithOffset With {.SurfaceSourceName = "DGM", .OffsetDist = 2.0, .CreateSolid = True}
        Assert.True(m.offsetTriangles(doc))
        Assert.Empty(InModelSpace(Of Face)(doc))
        ' Triangles extruded along the normal, edge cylinders and vertex spheres of radius 2, in that order.
        Dim solids As List(Of Solid3d) = InModelSpace(Of Solid3d)(doc)
        Assert.Equal(3, solids.Count)
        Dim shift As Vector3d = New Vector3d(-0.5, 0, 1).GetNormal * 2.0
        ' solids(0) holds the extruded triangles: min X is shift.X, about -0.894, because the x =
        ' 0 edge moves left, and max Z is 15 + 1.789, about 16.789.
        Assert.Equal({Math.Round(shift.X, 9), 0, 10, 10, 10, Math.Round(15 + shift.Z, 9)}, Box(solids(0)))
        ' Radius-2 cylinders and spheres around corners spanning 0..10 in plan and 10..15 in
        ' height give the box -2..12 by -2..12 by 8..17.
        Assert.Equal({-2.0, -2, 8, 12, 12, 17}, Box(solids(1)))
        Assert.Equal({-2.0, -2, 8, 12, 12, 17}, Box(solids(2)))

        ' A negative offset extrudes the triangles the other way; cylinders and spheres keep radius 2.
        doc = NewDrawing()
        MakeSurface(doc, "DGM", "0", Tilted)
        m.OffsetDist = -2.0
        Assert.True(m.offsetTriangles(doc))
        solids = InModelSpace(Of Solid3d)(doc)
        ' With the shift reversed, min Z becomes 10 - 1.789, about 8.211, and max X becomes 10 +
        ' 0.894, about 10.894.
        Assert.Equal({0.0, 0, Math.Round(10 - shift.Z, 9), Math.Round(10 - shift.X, 9), 10, 15}, Box(solids(0)))
        Assert.Equal({-2.0, -2, 8, 12, 12, 17}, Box(solids(2)))
    End Sub

    <Fact>
    Public Sub Extrude_SolidsAtDepthWithGeologicalLayerProperties_NoMatchChangesNothing()
        Dim doc As Document = NewDrawing()
        MakeSurface(doc, "GEO_B12", "B12_3_50", Tilted)
        MakeSurface(doc, "DGM", "0", Tilted)
        MakeSurface(doc, "GEO_0", "0", Tilted)
        ' The semicolon-separated wildcards select GEO_B12 and GEO_0 but not DGM, so two solids
        ' are expected.
        Dim m As New AcScriptObjects__Civil_extrudeSurfaceToSolid With {.SurfaceNamesToExtrude = "X*;GEO_*", .ExtrudeHeight = 2.0, .PropertySetCreate = True}
        Assert.True(m.extrudeSurfaces(doc))
        ' The first solid in model space is the one made from GEO_B12, which is on layer B12_3_50.
        Dim solid As Solid3d = InModelSpace(Of Solid3d)(doc)(0)
        ' A layer name that carries no depths gives a solid without property set.
        Assert.Empty(PropertyDataServices.GetPropertySets(InModelSpace(Of Solid3d)(doc)(1)))
        Assert.Equal("B12_3_50", solid.Layer)
        ' The surface spans z 10..15, and extruding it 2 downward makes the minimum Z 8.
        Assert.Equal({0.0, 0, 8, 10, 10, 15}, Box(solid))
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim ps As PropertySet = tr.GetObject(PropertyDataServices.GetPropertySets(solid).Single, OpenMode.ForRead)
            Assert.Equal("GeologicalLayer", ps.PropertySetDefinitionName)
            Dim value As Func(Of String, Object) = Function(name) ps.GetAt(ps.PropertyNameToId(name))
            ' The top and bottom elevations differ by 2.0, which equals both LAYER_THICKNESS and
            ' the ExtrudeHeight.
            Assert.Equal({"B12", -3.5, -1.5, 2.0}, {value("LAYER_TYPE"), value("LAYER_ELEV_BOTTOM_REL"), value("LAYER_ELEV_TOP_REL"), value("LAYER_THICKNESS")})
        End Using

        m.SurfaceNamesToExtrude = "NONE*"
        ' A filter that matches no surface still returns True and adds no solid.
        Assert.True(m.extrudeSurfaces(doc))
        Assert.Equal(2, InModelSpace(Of Solid3d)(doc).Count)
    End Sub

    <Fact>
    Public Sub Split_OneSurfacePerPolygonInsideIt_NoPolygonsReported()
        Dim doc As Document = NewDrawing()
        Dim source As TinSurface = MakeSurface(doc, "DGM", "0", Tilted)
        Dim style As New SurfaceStyle With {.Name = "Contours"}
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            tr.AddNewlyCreatedDBObject(style, True)
            CType(tr.GetObject(source.ObjectId, OpenMode.ForWrite), TinSurface).StyleId = style.ObjectId
            tr.Commit()
        End Using
        ' The helper builds a closed rectangle as a 3D polyline at z = 0 on the given layer.
        Dim polygon As Func(Of String, Double, Double, Double, Double, Entity) =
            Function(layer, x0, y0, x1, y1) New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(x0, y0, 0), New Point3d(x1, y0, 0),
                                                                                                       New Point3d(x1, y1, 0), New Point3d(x0, y1, 0)}), True) With {.Layer = layer}
        ' Two polygons share layer P1; the last one reaches past the surface.
        Draw(doc, polygon("P1", 1, 1, 4, 4), polygon("P2", 6, 2, 9, 8), polygon("P1", 2, 6, 4, 14), polygon("Q", 0, 0, 10, 10))
        ' Layer Q is not in the filter. New names are prefix, source and layer, and a second
        ' polygon on the same layer gets the suffix _1.
        Dim m As New AcScriptObjects__Civil_splitSurfaceByEntities With {.SurfaceNameToSplit = "DGM", .SurfaceNewNamePrefixt = "CUT", .PolygonLayerNameFilter = "P1;P2"}
        Assert.True(m.splitSurface(doc))

        ' Skip(1) drops the source surface, which comes first in model space.
        Dim made As List(Of TinSurface) = InModelSpace(Of TinSurface)(doc).Skip(1).ToList
        Assert.Equal({"CUT_DGM_P1", "CUT_DGM_P2", "CUT_DGM_P1_1"}, made.Select(Function(s) s.Name))
        Assert.Equal({"P1", "P2", "P1"}, made.Select(Function(s) s.Layer))
        Assert.All(made, Sub(s) Assert.Equal(style.ObjectId, s.StyleId))
        ' Each surface covers its polygon (within the source) and no more, on the source's plane.
        Dim bounds As Double()() = {New Double() {1, 1, 4, 4}, New Double() {6, 2, 9, 8}, New Double() {2, 6, 4, 10}}
        For i As Integer = 0 To 2
            Dim b As Double() = bounds(i)
            Dim corners As List(Of Point3d) = made(i).Triangles.SelectMany(Function(t) {t.Vertex1.Location, t.Vertex2.Location, t.Vertex3.Location}).ToList
            Assert.All(corners, Sub(p)
                                    Assert.InRange(p.X, b(0) - 0.000000001, b(2) + 0.000000001)
                                    Assert.InRange(p.Y, b(1) - 0.000000001, b(3) + 0.000000001)
                                    ' Every corner lies on the source plane, so no polygon's z = 0
                                    ' is carried into the new surfaces.
                                    Assert.Equal(10 + 0.5 * p.X, p.Z, 9)
                                End Sub)
            ' The area equals the polygon's area clipped to the source. For the third polygon,
            ' 2..4 by 6..14 is clipped to 6..10, giving 2 x 4 = 8.
            Assert.Equal((b(2) - b(0)) * (b(3) - b(1)), Area(made(i)), 9)
        Next

        m.PolygonLayerNameFilter = "R*"
        Dim ok As Boolean = True
        Assert.Contains("No polygon objects found based on layer-filter.", Output(Sub() ok = m.splitSurface(doc)))
        Assert.False(ok)
        ' After the failed run there are still four surfaces: the source and the three cuts.
        Assert.Equal(4, InModelSpace(Of TinSurface)(doc).Count)

        ' An L-shaped polygon: its notch stays out of the new surface.
        Draw(doc, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(1, 1, 0), New Point3d(5, 1, 0), New Point3d(5, 3, 0),
                                                                               New Point3d(3, 3, 0), New Point3d(3, 5, 0), New Point3d(1, 5, 0)}), True) With {.Layer = "L"})
        m.PolygonLayerNameFilter = "L"
        Assert.True(m.splitSurface(doc))
        Dim cut As TinSurface = InModelSpace(Of TinSurface)(doc).Last
        Assert.Equal("CUT_DGM_L", cut.Name)
        ' The L shape's 4 x 4 bounding square, 16, minus its 2 x 2 notch leaves 12.
        Assert.Equal(12.0, Area(cut), 9)
    End Sub

    ''' <summary>The surface's area in plan.</summary>
    Private Shared Function Area(s As TinSurface) As Double
        ' Half the Z of the cross product of two edge vectors is the triangle's signed area in
        ' plan. It is positive when the corners run counter-clockwise, and the sum adds these
        ' signed areas.
        Return s.Triangles.Sum(Function(t) t.Vertex1.Location.GetVectorTo(t.Vertex2.Location).CrossProduct(t.Vertex1.Location.GetVectorTo(t.Vertex3.Location)).Z / 2)
    End Function

End Class
