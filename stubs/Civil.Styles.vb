' Stand-in for Civil 3D's styles (Autodesk.Civil.DatabaseServices.Styles): named style objects in
' the drawing's database, listed by kind.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices.Styles

    Public Class SurfaceStyle
        Inherits DBObject
        Public Property Name As String
    End Class

    ''' <summary>The drawing's styles, by kind.</summary>
    Public Class StylesRoot
        Public ReadOnly Property SurfaceStyles As SurfaceStyleCollection

        Friend Sub New(db As Database)
            SurfaceStyles = New SurfaceStyleCollection(db)
        End Sub
    End Class

    ''' <summary>The ids of the drawing's surface styles that are not erased.</summary>
    Public Class SurfaceStyleCollection
        Implements IEnumerable(Of ObjectId)

        Private ReadOnly pDb As Database

        Friend Sub New(db As Database)
            pDb = db
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return pDb.Objects.OfType(Of SurfaceStyle).Select(Function(s) s.ObjectId).GetEnumerator
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
