' Stand-in for Civil 3D's styles (Autodesk.Civil.DatabaseServices.Styles): named style objects in
' the drawing's database, listed by kind.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices.Styles

    ''' <summary>A named style of the drawing.</summary>
    Public MustInherit Class StyleBase
        Inherits DBObject
        Public Property Name As String
    End Class

    Public Class SurfaceStyle
        Inherits StyleBase
    End Class

    Public Class ProfileStyle
        Inherits StyleBase
    End Class

    Public Class ProfileLabelSetStyle
        Inherits StyleBase
    End Class

    ''' <summary>The drawing's styles, by kind.</summary>
    Public Class StylesRoot
        Public ReadOnly Property SurfaceStyles As StyleCollection(Of SurfaceStyle)
        Public ReadOnly Property ProfileStyles As StyleCollection(Of ProfileStyle)
        Public ReadOnly Property LabelSetStyles As LabelSetStylesRoot

        Friend Sub New(db As Database)
            SurfaceStyles = New StyleCollection(Of SurfaceStyle)(db)
            ProfileStyles = New StyleCollection(Of ProfileStyle)(db)
            LabelSetStyles = New LabelSetStylesRoot With {.ProfileLabelSetStyles = New StyleCollection(Of ProfileLabelSetStyle)(db)}
        End Sub
    End Class

    Public Class LabelSetStylesRoot
        Public Property ProfileLabelSetStyles As StyleCollection(Of ProfileLabelSetStyle)
    End Class

    ''' <summary>The ids of the drawing's styles of one kind that are not erased, also by name, any case; a missing name throws.</summary>
    Public Class StyleCollection(Of T As StyleBase)
        Implements IEnumerable(Of ObjectId)

        Private ReadOnly pDb As Database

        Friend Sub New(db As Database)
            pDb = db
        End Sub

        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim style As T = pDb.Objects.OfType(Of T).FirstOrDefault(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
                If style Is Nothing Then Throw New ArgumentException("No style " & name)
                Return style.ObjectId
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return pDb.Objects.OfType(Of T).Select(Function(s) s.ObjectId).GetEnumerator
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
