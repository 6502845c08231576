' Stand-in for Civil 3D's surfaces (Autodesk.Civil.DatabaseServices): a TIN surface keeps its
' vertices and breaklines; NetTopologySuite triangulates them (conforming Delaunay, the breaklines
' as constraints) into triangles, edges and vertices that know their neighbours.
' A surface cropped by a polygon, or cut by a boundary, triangulates the clipped pieces of its triangles instead.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports NetTopologySuite.Triangulate
Imports NTS = NetTopologySuite.Geometries

Namespace Autodesk.Civil.DatabaseServices

    Public MustInherit Class Surface
        Inherits Entity
        Public Property Name As String
        Public Property Description As String
        Public Property StyleId As ObjectId

        ''' <summary>The elevation interpolated on the surface; a point off the surface throws.</summary>
        Public MustOverride Function FindElevationAtXY(x As Double, y As Double) As Double
    End Class

    Public Class TinSurface
        Inherits Surface

        Private ReadOnly pPoints As New List(Of Point3d)
        Private ReadOnly pBreaklines As New List(Of List(Of Point3d))
        Private pTriangles As TinSurfaceTriangleCollection
        ''' <summary>The pieces of a cropped surface: they are triangulated, not its vertices.</summary>
        Private pPieces As NTS.Geometry

        ''' <summary>A new empty surface in model space.</summary>
        Public Shared Function Create(db As Database, name As String) As ObjectId
            Return db.AddObject(New TinSurface With {.Name = name}, db.Civil.ModelSpaceId)
        End Function

        Public ReadOnly Property BreaklinesDefinition As SurfaceDefinitionBreaklines
            Get
                Return New SurfaceDefinitionBreaklines(Me)
            End Get
        End Property

        Public ReadOnly Property BoundariesDefinition As SurfaceDefinitionBoundaries
            Get
                Return New SurfaceDefinitionBoundaries(Me)
            End Get
        End Property

        Public Sub AddVertex(location As Point3d)
            pPoints.Add(location)
            pTriangles = Nothing
        End Sub

        Public Sub AddVertices(locations As Point3dCollection)
            pPoints.AddRange(locations)
            pTriangles = Nothing
        End Sub

        Friend Sub AddBreakline(points As List(Of Point3d))
            pBreaklines.Add(points)
            pTriangles = Nothing
        End Sub

        Public Sub Rebuild()
            pTriangles = Triangulate()
        End Sub

        ''' <summary>The triangles, triangulated anew after a change.</summary>
        Public ReadOnly Property Triangles As TinSurfaceTriangleCollection
            Get
                If pTriangles Is Nothing Then Rebuild()
                Return pTriangles
            End Get
        End Property

        ''' <summary>All triangles: the stand-in hides none.</summary>
        Public Function GetTriangles(includeInvisible As Boolean) As TinSurfaceTriangleCollection
            Return Triangles
        End Function

        ''' <summary>
        ''' The one place where triangles come from: the vertices and the breaklines' vertices as sites,
        ''' the breaklines as constraints. A vertex that the triangulation puts on a breakline takes the
        ''' breakline's elevation there; a doubled XY keeps its first elevation.
        ''' </summary>
        Private Function Triangulate() As TinSurfaceTriangleCollection
            Dim gf As New NTS.GeometryFactory
            Dim coord As Func(Of Point3d, NTS.Coordinate) = Function(p) New NTS.CoordinateZ(p.X, p.Y, p.Z)
            Dim heights As New Dictionary(Of (Double, Double), Double)
            For Each p As Point3d In pPoints.Concat(pBreaklines.SelectMany(Function(b) b))
                If Not heights.ContainsKey((p.X, p.Y)) Then heights.Add((p.X, p.Y), p.Z)
            Next
            Dim lines As NTS.LineString() = pBreaklines.Where(Function(b) b.Count > 1).Select(Function(b) gf.CreateLineString(b.Select(coord).ToArray)).ToArray
            Dim builder As New ConformingDelaunayTriangulationBuilder
            builder.SetSites(gf.CreateMultiPointFromCoords(heights.Select(Function(h) New NTS.CoordinateZ(h.Key.Item1, h.Key.Item2, h.Value)).ToArray))
            builder.Constraints = gf.CreateMultiLineString(lines)
            Dim segments As List(Of NTS.LineSegment) = lines.SelectMany(Function(l) Enumerable.Range(0, l.NumPoints - 1).
                Select(Function(i) New NTS.LineSegment(l.GetCoordinateN(i), l.GetCoordinateN(i + 1)))).ToList

            Dim verts As New Dictionary(Of (Double, Double), TinSurfaceVertex)
            Dim edges As New Dictionary(Of (TinSurfaceVertex, TinSurfaceVertex), TinSurfaceEdge)
            Dim tris As New List(Of TinSurfaceTriangle)
            For Each g As NTS.Geometry In CType(If(pPieces Is Nothing, builder.GetTriangles(gf), Polygon.ConstrainedDelaunayTriangulator.Triangulate(pPieces)), NTS.GeometryCollection).Geometries
                Dim v As New List(Of TinSurfaceVertex)
                For Each c As NTS.Coordinate In g.Coordinates.Take(3)
                    If Not verts.ContainsKey((c.X, c.Y)) Then
                        Dim z As Double
                        If Not heights.TryGetValue((c.X, c.Y), z) Then
                            Dim seg As NTS.LineSegment = segments.OrderBy(Function(s) s.Distance(c)).First
                            z = seg.P0.Z + seg.ProjectionFactor(c) * (seg.P1.Z - seg.P0.Z)
                        End If
                        verts.Add((c.X, c.Y), New TinSurfaceVertex(New Point3d(c.X, c.Y, z)))
                    End If
                    v.Add(verts((c.X, c.Y)))
                Next
                If Not NetTopologySuite.Algorithm.Orientation.IsCCW(g.Coordinates) Then v.Reverse()
                Dim t As New TinSurfaceTriangle(v)
                For i As Integer = 0 To 2
                    t.Edges(i) = New TinSurfaceEdge(v(i), v((i + 1) Mod 3), t)
                    edges.Add((v(i), v((i + 1) Mod 3)), t.Edges(i))
                Next
                tris.Add(t)
            Next
            For Each e As TinSurfaceEdge In edges.Values
                Dim other As TinSurfaceEdge = Nothing
                If edges.TryGetValue((e.Vertex2, e.Vertex1), other) Then e.Neighbour = other.Triangle1
            Next
            Return New TinSurfaceTriangleCollection(tris)
        End Function

        ''' <summary>A new surface in the database holding the source's triangles clipped to the polygon in plan.</summary>
        Public Shared Function CreateByCropping(db As Database, name As String, sourceId As ObjectId, polygon As Point3dCollection) As ObjectId
            Dim cropped As New TinSurface With {.Name = name}
            cropped.Crop(CType(sourceId.Database.Find(sourceId), TinSurface).Triangles, polygon)
            Return db.AddObject(cropped, db.Civil.ModelSpaceId)
        End Function

        ''' <summary>
        ''' Makes this surface the triangles clipped to the polygon in plan. NetTopologySuite nodes the
        ''' triangles with the polygon on a 1e-6 grid; the pieces inside both, at the elevations of their
        ''' triangles, are the surface's triangulated area.
        ''' </summary>
        Friend Sub Crop(triangles As TinSurfaceTriangleCollection, polygon As Point3dCollection)
            Dim gf As New NTS.GeometryFactory
            Dim ring As Func(Of IEnumerable(Of Point3d), NTS.Coordinate()) = Function(pts) pts.Concat({pts.First}).Select(Function(p) New NTS.Coordinate(p.X, p.Y)).ToArray
            Dim area As NTS.Polygon = gf.CreatePolygon(ring(polygon))
            Dim lines As New List(Of NTS.Geometry) From {area.ExteriorRing}
            lines.AddRange(triangles.Select(Function(t) gf.CreateLineString(ring({t.Vertex1.Location, t.Vertex2.Location, t.Vertex3.Location}))))
            Dim polygonizer As New NetTopologySuite.Operation.Polygonize.Polygonizer
            polygonizer.Add(NetTopologySuite.Operation.OverlayNG.UnaryUnionNG.Union(gf.BuildGeometry(lines), New NTS.PrecisionModel(1000000.0)))
            pPoints.Clear()
            Dim pieces As New List(Of NTS.Geometry)
            For Each piece As NTS.Geometry In polygonizer.GetPolygons
                Dim t As TinSurfaceTriangle = TriangleAt(triangles, piece.InteriorPoint.X, piece.InteriorPoint.Y)
                If t Is Nothing OrElse Not area.Contains(piece.InteriorPoint) Then Continue For
                pieces.Add(piece)
                For Each c As NTS.Coordinate In piece.Coordinates
                    Dim w As Double() = t.Weights(c.X, c.Y)
                    AddVertex(New Point3d(c.X, c.Y, w(0) * t.Vertex1.Location.Z + w(1) * t.Vertex2.Location.Z + w(2) * t.Vertex3.Location.Z))
                Next
            Next
            pPieces = gf.BuildGeometry(pieces)
        End Sub

        ''' <summary>One solid on the layer from the surface down to the depth: every triangle extruded straight down, united.</summary>
        Public Function CreateSolidsAtDepth(depth As Double, layerName As String, color As Integer) As ObjectIdCollection
            If Triangles.Count = 0 Then Return New ObjectIdCollection
            Dim solid As New Solid3d With {.Layer = layerName, .ColorIndex = color}
            For Each t As TinSurfaceTriangle In Triangles
                Dim prism As New Solid3d
                prism.CreateExtrudedSolid(New Face(t.Vertex1.Location, t.Vertex2.Location, t.Vertex3.Location, True, True, True, True), New Vector3d(0, 0, -depth), New SweepOptions)
                solid.BooleanOperation(BooleanOperationType.BoolUnite, prism)
            Next
            Return New ObjectIdCollection({Database.AddObject(solid, Database.Civil.ModelSpaceId)})
        End Function

        Private Shared Function TriangleAt(triangles As TinSurfaceTriangleCollection, x As Double, y As Double) As TinSurfaceTriangle
            Return triangles.FirstOrDefault(Function(t) t.Weights(x, y).All(Function(w) w >= -0.000000001))
        End Function

        Public Overrides Function FindElevationAtXY(x As Double, y As Double) As Double
            Dim t As TinSurfaceTriangle = TriangleAt(Triangles, x, y)
            If t Is Nothing Then Throw New ArgumentException("The point is not on the surface.")
            Dim w As Double() = t.Weights(x, y)
            Return w(0) * t.Vertex1.Location.Z + w(1) * t.Vertex2.Location.Z + w(2) * t.Vertex3.Location.Z
        End Function

        ''' <summary>The kind of feature at XY (here always a triangle), or Nothing off the surface.</summary>
        Public Function IdentifyFeatureTypeAtXY(x As Double, y As Double) As Type
            Return If(TriangleAt(Triangles, x, y) Is Nothing, Nothing, GetType(TinSurfaceTriangle))
        End Function
    End Class

    Public Class SurfaceDefinitionBreaklines
        Private ReadOnly pSurface As TinSurface

        Friend Sub New(surface As TinSurface)
            pSurface = surface
        End Sub

        ''' <summary>Each curve becomes a breakline through its vertices; distances and angle are not applied.</summary>
        Public Sub AddStandardBreaklines(entities As ObjectIdCollection, midOrdinateDistance As Double, maximumDistance As Double,
                                         weedingDistance As Double, weedingAngle As Double)
            For Each id As ObjectId In entities
                pSurface.AddBreakline(CType(id.Database.Find(id), Curve).Chain())
            Next
        End Sub
    End Class

    Public Class SurfaceDefinitionBoundaries
        Private ReadOnly pSurface As TinSurface

        Friend Sub New(surface As TinSurface)
            pSurface = surface
        End Sub

        ''' <summary>
        ''' The boundary cuts the surface's triangles to the polygon in plan, as an outer boundary with
        ''' non-destructive breaklines does; the other kinds are not held.
        ''' </summary>
        Public Sub AddBoundaries(points As Point3dCollection, midOrdinateDistance As Double, boundaryType As SurfaceBoundaryType,
                                 useNonDestructiveBreakline As Boolean)
            pSurface.Crop(pSurface.Triangles, points)
        End Sub
    End Class

    Public Class TinSurfaceTriangleCollection
        Inherits ObjectModel.ReadOnlyCollection(Of TinSurfaceTriangle)
        Friend Sub New(triangles As IList(Of TinSurfaceTriangle))
            MyBase.New(triangles)
        End Sub
    End Class

    Public Class TinSurfaceVertex
        Public ReadOnly Property Location As Point3d
        Friend Sub New(location As Point3d)
            Me.Location = location
        End Sub
    End Class

    ''' <summary>A triangle, its vertices counter-clockwise; Edge1 runs from Vertex1 to Vertex2.</summary>
    Public Class TinSurfaceTriangle
        Private ReadOnly pVertices As List(Of TinSurfaceVertex)
        Friend ReadOnly Edges(2) As TinSurfaceEdge

        Friend Sub New(vertices As List(Of TinSurfaceVertex))
            pVertices = vertices
        End Sub

        Public ReadOnly Property Vertex1 As TinSurfaceVertex
            Get
                Return pVertices(0)
            End Get
        End Property

        Public ReadOnly Property Vertex2 As TinSurfaceVertex
            Get
                Return pVertices(1)
            End Get
        End Property

        Public ReadOnly Property Vertex3 As TinSurfaceVertex
            Get
                Return pVertices(2)
            End Get
        End Property

        Public ReadOnly Property Edge1 As TinSurfaceEdge
            Get
                Return Edges(0)
            End Get
        End Property

        Public ReadOnly Property Edge2 As TinSurfaceEdge
            Get
                Return Edges(1)
            End Get
        End Property

        Public ReadOnly Property Edge3 As TinSurfaceEdge
            Get
                Return Edges(2)
            End Get
        End Property

        ''' <summary>The barycentric weights of XY for the three vertices, in plan.</summary>
        Friend Function Weights(x As Double, y As Double) As Double()
            Dim a As Point3d = Vertex1.Location, b As Point3d = Vertex2.Location, c As Point3d = Vertex3.Location
            Dim d As Double = (b.Y - c.Y) * (a.X - c.X) + (c.X - b.X) * (a.Y - c.Y)
            Dim w1 As Double = ((b.Y - c.Y) * (x - c.X) + (c.X - b.X) * (y - c.Y)) / d
            Dim w2 As Double = ((c.Y - a.Y) * (x - c.X) + (a.X - c.X) * (y - c.Y)) / d
            Return {w1, w2, 1 - w1 - w2}
        End Function
    End Class

    ''' <summary>
    ''' One side of an edge, as its triangle runs: Triangle1 is that triangle, Triangle2 the neighbour
    ''' across the edge, Nothing on the boundary. The neighbour holds the same edge reversed.
    ''' </summary>
    Public Class TinSurfaceEdge
        Public ReadOnly Property Vertex1 As TinSurfaceVertex
        Public ReadOnly Property Vertex2 As TinSurfaceVertex
        Public ReadOnly Property Triangle1 As TinSurfaceTriangle
        Friend Neighbour As TinSurfaceTriangle

        Friend Sub New(vertex1 As TinSurfaceVertex, vertex2 As TinSurfaceVertex, triangle As TinSurfaceTriangle)
            Me.Vertex1 = vertex1
            Me.Vertex2 = vertex2
            Triangle1 = triangle
        End Sub

        Public ReadOnly Property Triangle2 As TinSurfaceTriangle
            Get
                Return Neighbour
            End Get
        End Property
    End Class

End Namespace

Namespace Autodesk.Civil

    Public Enum SurfaceBoundaryType
        Outer = 0
    End Enum

End Namespace
