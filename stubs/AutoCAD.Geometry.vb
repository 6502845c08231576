' Stand-in for AutoCAD's geometry types (Autodesk.AutoCAD.Geometry): points, vectors, matrices
' and planes, as far as the project calls them.
Namespace Autodesk.AutoCAD.Geometry

    Public Structure Point3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub

        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property

        Public Function DistanceTo(p As Point3d) As Double
            Return GetVectorTo(p).Length
        End Function

        Public Function GetVectorTo(p As Point3d) As Vector3d
            Return New Vector3d(p.X - X, p.Y - Y, p.Z - Z)
        End Function

        Public Function GetAsVector() As Vector3d
            Return New Vector3d(X, Y, Z)
        End Function

        Public Function TransformBy(m As Matrix3d) As Point3d
            Return m.Apply(Me, 1)
        End Function

        Public Shared Operator +(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.X + v.X, p.Y + v.Y, p.Z + v.Z)
        End Operator

        Public Shared Operator -(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.X - v.X, p.Y - v.Y, p.Z - v.Z)
        End Operator

        Public Shared Operator =(a As Point3d, b As Point3d) As Boolean
            Return a.IsEqualTo(b)
        End Operator

        Public Shared Operator <>(a As Point3d, b As Point3d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator

        ''' <summary>Equal within AutoCAD's default tolerance of 1e-10.</summary>
        Public Function IsEqualTo(p As Point3d) As Boolean
            Return DistanceTo(p) <= 0.0000000001
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Point3d AndAlso IsEqualTo(CType(obj, Point3d))
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return 0
        End Function

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1},{2})", X, Y, Z)
        End Function
    End Structure

    Public Structure Vector3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub

        Public Shared ReadOnly Property ZAxis As Vector3d
            Get
                Return New Vector3d(0, 0, 1)
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property

        Public Function GetNormal() As Vector3d
            Return Me * (1 / Length)
        End Function

        Public Function DotProduct(v As Vector3d) As Double
            Return X * v.X + Y * v.Y + Z * v.Z
        End Function

        Public Function CrossProduct(v As Vector3d) As Vector3d
            Return New Vector3d(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X)
        End Function

        ''' <summary>The angle of the vector projected onto the plane, from the plane's X axis, 0 to 2 pi.</summary>
        Public Function AngleOnPlane(p As Plane) As Double
            ' The plane argument is ignored in this stub. The angle is always measured in the
            ' world XY plane from the X axis, and Z is dropped. AutoCAD instead projects the
            ' vector onto the given plane and measures from that plane's own X axis. For example,
            ' for (0,-1,5) Atan2 gives -pi/2, which is returned as 3pi/2 whatever plane is passed.
            Dim a As Double = Math.Atan2(Y, X)
            Return If(a < 0, a + 2 * Math.PI, a)
        End Function

        Public Shared Operator *(v As Vector3d, d As Double) As Vector3d
            Return New Vector3d(v.X * d, v.Y * d, v.Z * d)
        End Operator

        Public Shared Operator -(v As Vector3d) As Vector3d
            Return v * -1
        End Operator

        Public Shared Operator +(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator

        Public Shared Operator -(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator
    End Structure

    Public Structure Scale3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
    End Structure

    ''' <summary>An affine transformation: 3x3 rows plus translation.</summary>
    Public Structure Matrix3d
        Private m As Double(,)

        Friend Function Apply(p As Point3d, w As Double) As Point3d
            If m Is Nothing Then Return p
            Return New Point3d(m(0, 0) * p.X + m(0, 1) * p.Y + m(0, 2) * p.Z + m(0, 3) * w,
                               m(1, 0) * p.X + m(1, 1) * p.Y + m(1, 2) * p.Z + m(1, 3) * w,
                               m(2, 0) * p.X + m(2, 1) * p.Y + m(2, 2) * p.Z + m(2, 3) * w)
        End Function

        Public Shared Function Displacement(v As Vector3d) As Matrix3d
            Return New Matrix3d With {.m = {{1, 0, 0, v.X}, {0, 1, 0, v.Y}, {0, 0, 1, v.Z}}}
        End Function

        ''' <summary>Rotation by angle (radians) about an axis through center.</summary>
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim u As Vector3d = axis.GetNormal
            Dim c As Double = Math.Cos(angle), s As Double = Math.Sin(angle), t As Double = 1 - c
            Dim r As Double(,) = {{t * u.X * u.X + c, t * u.X * u.Y - s * u.Z, t * u.X * u.Z + s * u.Y, 0},
                                  {t * u.X * u.Y + s * u.Z, t * u.Y * u.Y + c, t * u.Y * u.Z - s * u.X, 0},
                                  {t * u.X * u.Z - s * u.Y, t * u.Y * u.Z + s * u.X, t * u.Z * u.Z + c, 0}}
            Dim res As New Matrix3d With {.m = r}
            Dim moved As Point3d = res.Apply(center, 0)
            For i As Integer = 0 To 2
                r(i, 3) = {center.X - moved.X, center.Y - moved.Y, center.Z - moved.Z}(i)
            Next
            Return res
        End Function
    End Structure

    Public Class Plane
        Public ReadOnly Property PointOnPlane As Point3d
        Public ReadOnly Property Normal As Vector3d

        ''' <summary>The XY plane through the origin.</summary>
        Public Sub New()
            Me.New(Point3d.Origin, Vector3d.ZAxis)
        End Sub

        Public Sub New(origin As Point3d, normal As Vector3d)
            PointOnPlane = origin
            Me.Normal = normal
        End Sub
    End Class

    Public Class Point3dCollection
        Inherits ObjectModel.Collection(Of Point3d)

        Public Sub New()
        End Sub

        Public Sub New(points As Point3d())
            For Each p As Point3d In points
                Add(p)
            Next
        End Sub
    End Class

End Namespace
