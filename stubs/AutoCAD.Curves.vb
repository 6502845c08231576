' Stand-in for AutoCAD's curves (Autodesk.AutoCAD.DatabaseServices): every curve here is a chain
' of straight segments through its vertices. Integer parameters are vertices, as on polylines.
' Offsets are handed to NetTopologySuite.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Public MustInherit Class Curve
        Inherits Entity

        ''' <summary>The vertices in order; a closed curve returns to the first one.</summary>
        Friend MustOverride Function Vertices() As List(Of Point3d)

        Public Overridable Property Closed As Boolean

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Vertices()
        End Function

        Public Overrides Sub GetStretchPoints(points As Point3dCollection)
            For Each p As Point3d In Vertices()
                points.Add(p)
            Next
        End Sub

        ''' <summary>The segments' points: the vertices, and the first one again when closed.</summary>
        Friend Function Chain() As List(Of Point3d)
            Dim pts As List(Of Point3d) = Vertices()
            If Closed AndAlso pts.Count > 1 Then pts.Add(pts(0))
            Return pts
        End Function

        Public ReadOnly Property StartPoint As Point3d
            Get
                Return Chain()(0)
            End Get
        End Property

        Public ReadOnly Property EndPoint As Point3d
            Get
                Return Chain().Last
            End Get
        End Property

        Public ReadOnly Property EndParam As Double
            Get
                Return Chain().Count - 1
            End Get
        End Property

        Public Function GetPointAtParameter(param As Double) As Point3d
            Dim pts As List(Of Point3d) = Chain()
            If param < 0 OrElse param > pts.Count - 1 + 0.000000001 Then Throw New ArgumentException("eInvalidInput")
            Dim i As Integer = Math.Min(CInt(Math.Floor(param)), pts.Count - 2)
            If i < 0 Then Return pts(0)
            Return pts(i) + pts(i).GetVectorTo(pts(i + 1)) * (param - i)
        End Function

        Public Function GetDistanceAtParameter(param As Double) As Double
            Dim pts As List(Of Point3d) = Chain()
            Dim dist As Double = 0
            For i As Integer = 0 To pts.Count - 2
                Dim len As Double = pts(i).DistanceTo(pts(i + 1))
                If param <= i + 1 Then Return dist + len * Math.Max(0, param - i)
                dist += len
            Next
            Return dist
        End Function

        Public Function GetParameterAtDistance(dist As Double) As Double
            Dim pts As List(Of Point3d) = Chain()
            For i As Integer = 0 To pts.Count - 2
                Dim len As Double = pts(i).DistanceTo(pts(i + 1))
                If dist <= len AndAlso len > 0 Then Return i + dist / len
                dist -= len
            Next
            If dist > 0.000000001 Then Throw New ArgumentException("eInvalidInput")
            Return pts.Count - 1
        End Function

        Public Function GetPointAtDist(dist As Double) As Point3d
            Return GetPointAtParameter(GetParameterAtDistance(dist))
        End Function

        Public Function GetDistAtPoint(point As Point3d) As Double
            Return GetDistanceAtParameter(GetParameterAtPoint(point))
        End Function

        ''' <summary>The parameter of a point on the curve; a point off it throws.</summary>
        Public Function GetParameterAtPoint(point As Point3d) As Double
            Dim param As Double = ClosestParameter(point, False)
            If GetPointAtParameter(param).DistanceTo(point) > 0.000001 Then Throw New ArgumentException("eInvalidInput")
            Return param
        End Function

        Public Function GetClosestPointTo(point As Point3d, extend As Boolean) As Point3d
            ' The extend flag is ignored here, so the point always lies on the curve as drawn;
            ' AutoCAD, with extend set, may return a point on the curve's extension.
            Return GetPointAtParameter(ClosestParameter(point, False))
        End Function

        ''' <summary>The closest point seen along a direction: for the Z axis, the curve's point above or below the XY.</summary>
        Public Function GetClosestPointTo(point As Point3d, direction As Vector3d, extend As Boolean) As Point3d
            ' The direction and extend flag are ignored here, and the search is always made in XY,
            ' so any direction acts as the Z axis; AutoCAD projects along the direction it is
            ' given.
            Return GetPointAtParameter(ClosestParameter(point, True))
        End Function

        ''' <summary>The curve projected onto the plane along its normal: for the XY plane, Z set to 0.</summary>
        Public Function GetOrthoProjectedCurve(plane As Plane) As Curve
            Dim pts As New Point3dCollection
            For Each p As Point3d In Vertices()
                Dim v As Vector3d = plane.PointOnPlane.GetVectorTo(p)
                pts.Add(p - plane.Normal.GetNormal * v.DotProduct(plane.Normal.GetNormal))
            Next
            Return New Polyline3d(Poly3dType.SimplePoly, pts, Closed)
        End Function

        ''' <summary>
        ''' The 2D offset of a closed curve in XY, handed to NetTopologySuite's buffer with mitred corners.
        ''' A positive distance offsets to the right of the direction of travel, a negative one to the left.
        ''' </summary>
        Public Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Dim gf As New NetTopologySuite.Geometries.GeometryFactory
            Dim coords As New List(Of NetTopologySuite.Geometries.Coordinate)
            For Each p As Point3d In Chain()
                Dim c As New NetTopologySuite.Geometries.Coordinate(p.X, p.Y)
                If coords.Count = 0 OrElse Not coords.Last.Equals2D(c) Then coords.Add(c)
            Next
            ' An open curve is closed back to its first point before the buffer, so it is offset
            ' as if closed; AutoCAD offsets an open curve as an open curve.
            If Not coords.Last.Equals2D(coords(0)) Then coords.Add(coords(0).Copy)
            Dim ring As NetTopologySuite.Geometries.LinearRing = gf.CreateLinearRing(coords.ToArray)
            Dim ccw As Boolean = NetTopologySuite.Algorithm.Orientation.IsCCW(ring.CoordinateSequence)
            Dim params As New NetTopologySuite.Operation.Buffer.BufferParameters With {
                .JoinStyle = NetTopologySuite.Operation.Buffer.JoinStyle.Mitre, .MitreLimit = 100}
            Dim buffered As NetTopologySuite.Geometries.Geometry = gf.CreatePolygon(ring).Buffer(If(ccw, offsetDist, -offsetDist), params)
            Dim result As New DBObjectCollection
            For i As Integer = 0 To buffered.NumGeometries - 1
                Dim shell As NetTopologySuite.Geometries.Coordinate() = CType(buffered.GetGeometryN(i), NetTopologySuite.Geometries.Polygon).Shell.Coordinates
                Dim pts As New Point3dCollection
                For j As Integer = 0 To shell.Length - 2
                    pts.Add(New Point3d(shell(j).X, shell(j).Y, 0))
                Next
                If pts.Count > 2 Then result.Add(New Polyline3d(Poly3dType.SimplePoly, pts, True))
            Next
            Return result
        End Function

        ''' <summary>
        ''' The crossings with another curve, seen along the plane's normal (apparent crossings in plan);
        ''' each point lies on this curve.
        ''' </summary>
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, projectPlane As Plane, points As Point3dCollection,
                                 thisGraphicSystemMarker As IntPtr, otherGraphicSystemMarker As IntPtr)
            ' The plane and the intersect type are ignored here: crossings are always found in XY,
            ' within both curves as drawn, and an entity that is not a Curve makes the cast throw;
            ' AutoCAD honours the plane and the extend options and accepts any entity.
            Dim a As List(Of Point3d) = Chain(), b As List(Of Point3d) = CType(entityPointer, Curve).Chain()
            For i As Integer = 0 To a.Count - 2
                For j As Integer = 0 To b.Count - 2
                    Dim r As Vector3d = a(i).GetVectorTo(a(i + 1)), s As Vector3d = b(j).GetVectorTo(b(j + 1))
                    Dim den As Double = r.X * s.Y - r.Y * s.X
                    If Math.Abs(den) < 0.000000000001 Then Continue For
                    Dim q As Vector3d = a(i).GetVectorTo(b(j))
                    Dim t As Double = (q.X * s.Y - q.Y * s.X) / den, u As Double = (q.X * r.Y - q.Y * r.X) / den
                    If t < -0.000000001 OrElse t > 1.000000001 OrElse u < -0.000000001 OrElse u > 1.000000001 Then Continue For
                    Dim p As Point3d = a(i) + r * t
                    If Not points.Contains(p) Then points.Add(p)
                Next
            Next
        End Sub

        ''' <summary>The parameter nearest to the point, in space or in plan only.</summary>
        Private Function ClosestParameter(point As Point3d, planOnly As Boolean) As Double
            Dim pts As List(Of Point3d) = Chain()
            If pts.Count = 1 Then Return 0
            Dim best As Double = 0, bestDist As Double = Double.MaxValue
            For i As Integer = 0 To pts.Count - 2
                Dim a As Point3d = pts(i), v As Vector3d = a.GetVectorTo(pts(i + 1))
                Dim w As Vector3d = a.GetVectorTo(point)
                If planOnly Then
                    v = New Vector3d(v.X, v.Y, 0)
                    w = New Vector3d(w.X, w.Y, 0)
                End If
                Dim len2 As Double = v.DotProduct(v)
                Dim t As Double = If(len2 > 0, Math.Max(0, Math.Min(1, w.DotProduct(v) / len2)), 0)
                Dim d As Double = (w - v * t).Length
                If d < bestDist - 0.000000001 Then
                    bestDist = d
                    best = i + t
                End If
            Next
            Return best
        End Function
    End Class

    Public Enum Intersect
        OnBothOperands = 0
    End Enum

    Public Class Line
        Inherits Curve

        Public Shadows Property StartPoint As Point3d
        Public Shadows Property EndPoint As Point3d

        Public Sub New()
        End Sub

        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            StartPoint = pointer1
            EndPoint = pointer2
        End Sub

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "LINE"
            End Get
        End Property

        ''' <summary>
        ''' With two vertices, a Line here has parameters from 0 to 1; an AutoCAD Line has parameter
        ''' 0 at its start and its length at its end.
        ''' </summary>
        Friend Overrides Function Vertices() As List(Of Point3d)
            Return New List(Of Point3d) From {StartPoint, EndPoint}
        End Function

        Public ReadOnly Property Length As Double
            Get
                Return StartPoint.DistanceTo(EndPoint)
            End Get
        End Property

        ''' <summary>The angle in XY from the X axis, 0 to 2 pi.</summary>
        Public ReadOnly Property Angle As Double
            Get
                Return StartPoint.GetVectorTo(EndPoint).AngleOnPlane(New Plane())
            End Get
        End Property
    End Class

    Public Enum Poly3dType
        SimplePoly = 0
    End Enum

    Public Class PolylineVertex3d
        Inherits DBObject
        Public Property Position As Point3d
        Public Sub New(position As Point3d)
            Me.Position = position
        End Sub
    End Class

    Public Class Polyline3d
        Inherits Curve

        Private ReadOnly pVertices As New List(Of PolylineVertex3d)

        Public Sub New()
        End Sub

        Public Sub New(type As Poly3dType, vertices As Point3dCollection, closed As Boolean)
            For Each p As Point3d In vertices
                pVertices.Add(New PolylineVertex3d(p))
            Next
            Me.Closed = closed
        End Sub

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "POLYLINE"
            End Get
        End Property

        Public Function AppendVertex(vertex As PolylineVertex3d) As ObjectId
            pVertices.Add(vertex)
            If Database IsNot Nothing Then Return Database.AddObject(vertex, ObjectId)
            Return ObjectId.Null
        End Function

        Friend Overrides Function Vertices() As List(Of Point3d)
            Return pVertices.Select(Function(v) v.Position).ToList
        End Function
    End Class

End Namespace
