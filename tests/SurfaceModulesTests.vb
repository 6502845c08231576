' createSurfaceFromEntities and extendSurface, through their work behind the licence check.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports Xunit

''' <summary>
''' These tests call the modules' work functions directly and read the resulting surfaces and
''' polylines back from the drawing.
''' </summary>
Public Class SurfaceModulesTests

    ''' <summary>The drawing's surfaces by name, read in a transaction of their own.</summary>
    Private Shared Function Surfaces(doc As Document) As Dictionary(Of String, TinSurface)
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            ' The ids come from the active Civil document, so the document passed in must be the
            ' active one. ToDictionary throws if two surfaces share a name.
            Return Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.GetSurfaceIds.
                Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), TinSurface)).ToDictionary(Function(s) s.Name)
        End Using
    End Function

    Private Shared Function Vertices(c As Curve) As List(Of Point3d)
        Dim pts As New Point3dCollection
        ' The collection's order is kept, and tests below compare vertex lists in that order.
        c.GetStretchPoints(pts)
        Return pts.ToList
    End Function

    ''' <summary>A TIN surface "DGM01" of the plane z = 0.5 x - 0.25 y + 10 on a 3 x 3 grid over the square 0..10.</summary>
    Private Shared Function PlaneSurface() As Document
        Dim doc As Document = NewDrawing()
        ' There are nine points on the grid x, y ∈ {0, 5, 10}. For example, (10, 0) gets z = 15
        ' and (0, 10) gets z = 7.5.
        Dim pts As Entity() = (From x In {0.0, 5.0, 10.0} From y In {0.0, 5.0, 10.0} Select CType(New DBPoint(New Point3d(x, y, Plane(x, y))), Entity)).ToArray
        Dim ids As ObjectId() = Draw(doc, pts)
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim objs As New DBObjectCollection
            For Each id As ObjectId In ids
                objs.Add(tr.GetObject(id, OpenMode.ForRead))
            Next
            ' The surface is created and given the nine points within the same transaction, and
            ' both are committed together.
            C3DTools.addObjectsToDGM(tr, C3DTools.createDGM(doc.Database, tr, "DGM01", ""), objs)
            tr.Commit()
        End Using
        Return doc
    End Function

    Private Shared Function Plane(x As Double, y As Double) As Double
        Return 0.5 * x - 0.25 * y + 10
    End Function

    ''' <summary>Points, a block and a line on "A", a 3D polyline on "B", a point on "C".</summary>
    Private Shared Function LayeredDrawing() As Document
        Dim doc As Document = NewDrawing()
        ' Layer A gives six corners: three points, the block position (10, 10, 4), and the line's
        ' two endpoints.
        Dim onA As Entity() = {New DBPoint(New Point3d(0, 0, 1)), New DBPoint(New Point3d(10, 0, 2)), New DBPoint(New Point3d(0, 10, 3)),
                               New BlockReference With {.Position = New Point3d(10, 10, 4)}, New Line(New Point3d(2, 5, 6), New Point3d(8, 5, 6))}
        For Each e As Entity In onA
            e.Layer = "A"
        Next
        Draw(doc, onA)
        Draw(doc, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(20, 0, 1), New Point3d(30, 0, 2), New Point3d(25, 10, 3)}), False) With {.Layer = "B"},
             New DBPoint(New Point3d(50, 50, 9)) With {.Layer = "C"})
        Return doc
    End Function

    Private Shared Function Corners(s As TinSurface) As List(Of Point3d)
        ' Distinct counts a vertex shared by several triangles only once.
        Return s.Triangles.SelectMany(Function(t) {t.Vertex1.Location, t.Vertex2.Location, t.Vertex3.Location}).Distinct.ToList
    End Function

    <Fact>
    Public Sub CreateSurface_OneSurfaceFromTheObjectsOnTheFilteredLayersWithItsStyle()
        Dim doc As Document = LayeredDrawing()
        Dim m As New AcScriptObjects__Civil_createSurfaceFromEntities With {.LayerNameFilter = "A;B", .SurfaceStyleName = "standard"}
        Dim ok As Boolean = False
        Dim text As String = Output(Sub() ok = m.createSurfaceFromEntities(doc))
        Assert.True(ok, text)
        Assert.Equal("", text)
        Dim s As TinSurface = Surfaces(doc).Values.Single
        Assert.Equal("DGM01", s.Name)
        ' All layers go into one surface, on the layer of the first object collected.
        Assert.Equal("A", s.Layer)
        ' Nine corners are six from layer A plus the polyline's three from B. The point on C is
        ' not included.
        Assert.Equal(9, Corners(s).Count)
        Assert.Contains(New Point3d(10, 10, 4), Corners(s))
        Assert.Contains(New Point3d(8, 5, 6), Corners(s))
        Assert.Contains(New Point3d(25, 10, 3), Corners(s))
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            ' The module was given "standard", and the test expects the same style that a lookup
            ' of "Standard" returns.
            Assert.Equal(C3DTools.getSurfaceStyleByName(doc.Database, tr, "Standard").ObjectId, s.StyleId)
        End Using
    End Sub

    <Fact>
    Public Sub CreateSurface_SurfaceByLayerUnknownStyleAndNoMatchingObjects()
        Dim doc As Document = LayeredDrawing()
        ' Here the layers are separated by a comma, and SurfaceByLayer makes one surface per layer
        ' named DGM01_ followed by the layer.
        Dim m As New AcScriptObjects__Civil_createSurfaceFromEntities With {.LayerNameFilter = "A,B", .SurfaceByLayer = True, .SurfaceStyleName = "Contours"}
        Dim ok As Boolean = False
        ' An unknown style is reported, yet the surfaces are made with the default style; a second run replaces them.
        Output(Sub() m.createSurfaceFromEntities(doc))
        Dim text As String = Output(Sub() ok = m.createSurfaceFromEntities(doc))
        Assert.True(ok, text)
        Assert.Contains("Surface Style Name does not exist", text)
        Dim surfs As Dictionary(Of String, TinSurface) = Surfaces(doc)
        Assert.Equal({"DGM01_A", "DGM01_B"}, surfs.Keys.OrderBy(Function(k) k))
        Assert.Equal({"A", "B"}, {surfs("DGM01_A").Layer, surfs("DGM01_B").Layer})
        Assert.All(surfs.Values, Sub(s) Assert.True(s.StyleId.IsNull))
        ' Layer A gives six corners and layer B gives the polyline's three.
        Assert.Equal(6, Corners(surfs("DGM01_A")).Count)
        Assert.Equal(3, Corners(surfs("DGM01_B")).Count)
        ' A filter that matches nothing is an error, and nothing is added.
        m.LayerNameFilter = "X*;D"
        m.SurfaceName = "Other"
        text = Output(Sub() ok = m.createSurfaceFromEntities(doc))
        Assert.False(ok)
        Assert.Contains("No objects found to create the surface.", text)
        ' The failed run adds no "Other" surface, so there are still two surfaces.
        Assert.Equal(2, Surfaces(doc).Count)
    End Sub

    <Fact>
    Public Sub ExtendSurface_OffsetsTheBoundaryAndExtrapolatesThePlane()
        Dim doc As Document = PlaneSurface()
        Dim m As New AcScriptObjects__Civil_extendSurface With {.ExtendDistance = 1.0}
        Dim ok As Boolean = False
        Dim text As String = Output(Sub() ok = m.extendSurface(doc))
        Assert.True(ok, text)
        Assert.Equal("", text)
        ' In model space: the offset curve, 1.0 outside the square, then the 3D polyline at its vertices.
        Dim plines As List(Of Polyline3d) = InModelSpace(Of Polyline3d)(doc)
        Assert.Equal(2, plines.Count)
        Dim offset As List(Of Point3d) = Vertices(plines(0))
        Assert.True(plines(0).Closed)
        ' The 0..10 square grows by 1 on each side. Sorting the strings makes the check
        ' independent of the vertex order.
        Assert.Equal({"-1,-1", "-1,11", "11,-1", "11,11"}, offset.Select(Function(p) p.X & "," & p.Y).OrderBy(Function(k) k))
        Assert.All(offset, Sub(p) Assert.Equal(0.0, p.Z))
        Dim extended As List(Of Point3d) = Vertices(plines(1))
        ' The 3D polyline keeps the offset curve's plan positions in the same order.
        Assert.Equal(offset.Select(Function(p) (p.X, p.Y)), extended.Select(Function(p) (p.X, p.Y)))
        ' Z values are extrapolated from the plane. For example, (-1, -1) gives -0.5 + 0.25 + 10 =
        ' 9.75, and (11, 11) gives 5.5 - 2.75 + 10 = 12.75.
        Assert.All(extended, Sub(p) Assert.Equal(Plane(p.X, p.Y), p.Z, 6))
    End Sub

    <Fact>
    Public Sub ExtendSurface_CornersWhoseSamplesLeaveTheSurfaceGetNoVertex()
        ' On the thin end of this strip the samples past the corners fall off the surface.
        Dim doc As Document = NewDrawing()
        ' The strip is 0.02 wide at x = 0 and 1 wide at x = 10.
        MakeSurface(doc, "DGM01", "0", {New Point3d(0, 0, 10), New Point3d(10, 0, 15), New Point3d(10, 1, 15), New Point3d(0, 0.02, 10)})
        Dim m As New AcScriptObjects__Civil_extendSurface With {.ExtendDistance = 1.0}
        Dim ok As Boolean = False
        Output(Sub() ok = m.extendSurface(doc))
        Assert.True(ok)
        ' Index 1 is the extended 3D polyline, the second one drawn. Only two of the four corners
        ' get a vertex.
        Dim extended As List(Of Point3d) = Vertices(InModelSpace(Of Polyline3d)(doc)(1))
        Assert.Equal(2, extended.Count)
        Assert.All(extended, Sub(p) Assert.Equal(10 + 0.5 * p.X, p.Z, 6))
    End Sub

    <Fact>
    Public Sub ExtendSurface_UnknownSurfaceIsReportedAndNothingIsDrawn()
        Dim doc As Document = PlaneSurface()
        Dim m As New AcScriptObjects__Civil_extendSurface With {.SurfaceName = "DGM02"}
        Dim ok As Boolean = True
        ' An unknown surface name is reported, the call returns False, and no polyline is drawn.
        Assert.Contains("Surface not found, name: DGM02", Output(Sub() ok = m.extendSurface(doc)))
        Assert.False(ok)
        Assert.Empty(InModelSpace(Of Polyline3d)(doc))
    End Sub

End Class
