' Stand-in for Civil 3D's alignments (Autodesk.Civil.DatabaseServices): here an alignment is a chain
' of straight tangents through its points; station = distance along it + StartingStation.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil.DatabaseServices

    Public Class Alignment
        Inherits Curve

        Private ReadOnly pVertices As New List(Of Point3d)
        Public Property Name As String
        Public Property StartingStation As Double

        ''' <summary>An alignment of straight tangents through the points.</summary>
        Public Sub New(name As String, points As Point3dCollection)
            Me.Name = name
            pVertices.AddRange(points)
        End Sub

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "AECC_ALIGNMENT"
            End Get
        End Property

        Friend Overrides Function Vertices() As List(Of Point3d)
            Return New List(Of Point3d)(pVertices)
        End Function

        ''' <summary>The alignment's profiles that are not erased, in creation order.</summary>
        Public Function GetProfileIds() As ObjectIdCollection
            Return New ObjectIdCollection(Database.Objects.OfType(Of Profile).Where(Function(p) p.AlignmentId = ObjectId).Select(Function(p) p.ObjectId).ToArray)
        End Function
    End Class

End Namespace
