' Stand-in for AutoCAD's solid modelling kernel (Autodesk.AutoCAD.DatabaseServices) and its progress
' meter (Autodesk.AutoCAD.Runtime). The kernel is not rebuilt: a solid only stores the bodies it was
' made of (extruded faces and circles, spheres), moves them and reports their extents; a union
' collects the bodies of both solids.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>A 3D face with three corners.</summary>
    Public Class Face
        Inherits Entity

        Private pCorners As Point3d()

        Public Sub New(vertex0 As Point3d, vertex1 As Point3d, vertex2 As Point3d,
                       edge0Visibility As Boolean, edge1Visibility As Boolean, edge2Visibility As Boolean, edge3Visibility As Boolean)
            pCorners = {vertex0, vertex1, vertex2}
        End Sub

        Public Function GetVertexAt(index As Short) As Point3d
            Return pCorners(index)
        End Function

        Public Overrides Sub TransformBy(m As Matrix3d)
            pCorners = pCorners.Select(Function(p) p.TransformBy(m)).ToArray
        End Sub

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return pCorners
        End Function
    End Class

    ''' <summary>A circle, used as an extrusion profile; the radius must be positive.</summary>
    Public Class Circle
        Inherits Entity
        Public ReadOnly Property Center As Point3d
        Public ReadOnly Property Normal As Vector3d
        Public ReadOnly Property Radius As Double

        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            If radius <= 0 Then Throw New ArgumentException("eInvalidInput")
            Me.Center = center
            Me.Normal = normal.GetNormal
            Me.Radius = radius
        End Sub
    End Class

    Public Class SweepOptions
    End Class

    Public Enum BooleanOperationType
        BoolUnite = 0
    End Enum

    ''' <summary>A solid: the bodies it was made of. A new solid has none.</summary>
    Public Class Solid3d
        Inherits Entity

        ''' <summary>
        ''' Profile points swept along Path: a face's corners (Radius 0), a circle's centre (Radius and
        ''' Normal) or a sphere's centre (Radius, no Normal, no Path).
        ''' </summary>
        Private Class Body
            Public Corners As Point3d()
            Public Path As Vector3d
            Public Normal As Vector3d
            Public Radius As Double
        End Class

        Private pBodies As New List(Of Body)

        Public Property RecordHistory As Boolean = True

        Public Sub CreateExtrudedSolid(profile As Entity, extrusion As Vector3d, options As SweepOptions)
            Dim c As Circle = TryCast(profile, Circle)
            If c IsNot Nothing Then
                pBodies = New List(Of Body) From {New Body With {.Corners = {c.Center}, .Path = extrusion, .Normal = c.Normal, .Radius = c.Radius}}
            Else
                Dim f As Face = CType(profile, Face)
                pBodies = New List(Of Body) From {New Body With {.Corners = {f.GetVertexAt(0), f.GetVertexAt(1), f.GetVertexAt(2)}, .Path = extrusion}}
            End If
        End Sub

        ''' <summary>A sphere centred on the origin; the radius must be positive.</summary>
        Public Sub CreateSphere(radius As Double)
            If radius <= 0 Then Throw New ArgumentException("eInvalidInput")
            pBodies = New List(Of Body) From {New Body With {.Corners = {Point3d.Origin}, .Radius = radius}}
        End Sub

        ''' <summary>Unites the other solid into this one; the other is left without bodies.</summary>
        Public Sub BooleanOperation(operation As BooleanOperationType, solid As Solid3d)
            pBodies.AddRange(solid.pBodies)
            solid.pBodies = New List(Of Body)
        End Sub

        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim vec As Func(Of Vector3d, Vector3d) = Function(v) m.Apply(New Point3d(v.X, v.Y, v.Z), 0).GetAsVector
            pBodies = pBodies.Select(Function(b) New Body With {.Corners = b.Corners.Select(Function(p) p.TransformBy(m)).ToArray,
                                                                .Path = vec(b.Path), .Normal = vec(b.Normal), .Radius = b.Radius}).ToList
        End Sub

        Public Overrides Function Clone() As Object
            Dim copy As Solid3d = CType(MyBase.Clone(), Solid3d)
            copy.pBodies = New List(Of Body)(pBodies)
            Return copy
        End Function

        ''' <summary>Both ends of every body, widened by its radius across its normal (on all axes for a sphere).</summary>
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim pts As New List(Of Point3d)
            For Each b As Body In pBodies
                Dim n As Vector3d = b.Normal
                Dim h As New Vector3d(b.Radius * Math.Sqrt(Math.Max(0, 1 - n.X * n.X)), b.Radius * Math.Sqrt(Math.Max(0, 1 - n.Y * n.Y)), b.Radius * Math.Sqrt(Math.Max(0, 1 - n.Z * n.Z)))
                For Each p As Point3d In b.Corners.Concat(b.Corners.Select(Function(q) q + b.Path))
                    pts.Add(p - h)
                    pts.Add(p + h)
                Next
            Next
            Return pts
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Runtime

    ''' <summary>The status bar's progress meter: there is no status bar here, so it shows nothing.</summary>
    Public Class ProgressMeter
        Public Sub Start(message As String)
        End Sub

        Public Sub SetLimit(max As Integer)
        End Sub

        Public Sub MeterProgress()
        End Sub

        Public Sub [Stop]()
        End Sub
    End Class

End Namespace
