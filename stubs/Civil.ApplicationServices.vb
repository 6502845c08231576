' Stand-in for Civil 3D's application layer (Autodesk.Civil.ApplicationServices): the Civil view of
' a drawing, whose surfaces, points, point groups and styles are objects of that drawing's database.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Namespace Autodesk.Civil.ApplicationServices

    Public NotInheritable Class CivilApplication
        ''' <summary>The Civil view of the active drawing.</summary>
        Public Shared ReadOnly Property ActiveDocument As CivilDocument
            Get
                Return AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database.Civil
            End Get
        End Property
    End Class

    Public Class CivilDocument
        Friend ReadOnly Database As Database
        Public ReadOnly Property CogoPoints As CogoPointCollection
        Public ReadOnly Property PointGroups As PointGroupCollection
        Public ReadOnly Property Styles As StylesRoot

        ''' <summary>The Civil view of a new drawing, with its "Standard" surface, profile and profile label set styles.</summary>
        Friend Sub New(db As Database)
            Database = db
            CogoPoints = New CogoPointCollection(Me)
            PointGroups = New PointGroupCollection(Me)
            Styles = New StylesRoot(db)
            db.AddObject(New SurfaceStyle With {.Name = "Standard"}, ObjectId.Null)
            db.AddObject(New ProfileStyle With {.Name = "Standard"}, ObjectId.Null)
            db.AddObject(New ProfileLabelSetStyle With {.Name = "Standard"}, ObjectId.Null)
        End Sub

        Friend Function ModelSpaceId() As ObjectId
            Return CType(Database.Find(Database.BlockTableId), BlockTable)(BlockTableRecord.ModelSpace)
        End Function

        ''' <summary>The surfaces that are not erased, in creation order.</summary>
        Public Function GetSurfaceIds() As ObjectIdCollection
            Return New ObjectIdCollection(Database.Objects.OfType(Of Surface).Select(Function(s) s.ObjectId).ToArray)
        End Function
    End Class

End Namespace
