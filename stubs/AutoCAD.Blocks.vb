' Stand-in for AutoCAD's blocks with attributes (Autodesk.AutoCAD.DatabaseServices): block
' references, attribute definitions and references, and a reference's attribute collection.
' A block definition is a BlockTableRecord whose entities are drawn about the origin.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>One line of text; its box is Height high and Height wide per character.</summary>
    Public Class DBText
        Inherits Entity
        Public Property Position As Point3d
        Public Property Height As Double
        Public Property TextString As String = ""

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {Position, Position + New Vector3d(Height * TextString.Length, Height, 0)}
        End Function
    End Class

    Public Class AttributeDefinition
        Inherits DBText
        Public Property Tag As String
        Public Property IsMTextAttributeDefinition As Boolean
    End Class

    ''' <summary>An attribute of a block reference; a multiline one also gives its text as MText.</summary>
    Public Class AttributeReference
        Inherits DBText
        Public Property Tag As String
        Public Property IsMTextAttribute As Boolean

        Public Property MTextAttribute As MText
            Get
                Return New MText With {.Contents = TextString, .Location = Position}
            End Get
            Set(value As MText)
                TextString = value.Contents
            End Set
        End Property
    End Class

    ''' <summary>The ids of a block reference's attribute references, in the definition's order.</summary>
    Public Class AttributeCollection
        Implements IEnumerable(Of ObjectId)

        Private ReadOnly pOwner As BlockReference
        Private ReadOnly pIds As New List(Of ObjectId)

        Friend Sub New(owner As BlockReference)
            pOwner = owner
        End Sub

        ''' <summary>Makes the attribute resident, owned by the block reference.</summary>
        Public Function AppendAttribute(att As AttributeReference) As ObjectId
            pIds.Add(pOwner.Database.AddObject(att, pOwner.ObjectId))
            Return att.ObjectId
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return pIds.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Return pIds(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return pIds.GetEnumerator
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>An insert of a block definition: scaled, turned about Z and moved to Position.</summary>
    Public Class BlockReference
        Inherits Entity

        Public Property Position As Point3d
        Public Property BlockTableRecord As ObjectId
        Public Property Rotation As Double
        Public Property ScaleFactors As New Scale3d(1, 1, 1)
        Public ReadOnly Property AttributeCollection As AttributeCollection

        Public Sub New()
            AttributeCollection = New AttributeCollection(Me)
        End Sub

        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            Me.New()
            Me.Position = position
            Me.BlockTableRecord = blockTableRecord
        End Sub

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "INSERT"
            End Get
        End Property

        ''' <summary>A point of the definition placed in the drawing.</summary>
        Friend Function ToWorld(p As Point3d) As Point3d
            Dim s As New Point3d(p.X * ScaleFactors.X, p.Y * ScaleFactors.Y, p.Z * ScaleFactors.Z)
            Return s.TransformBy(Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Point3d.Origin)) + Position.GetAsVector
        End Function

        ''' <summary>The definition's geometry (not its attribute definitions) placed here, and the attributes.</summary>
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim pts As New List(Of Point3d)
            For Each id As ObjectId In CType(Database.Find(BlockTableRecord), BlockTableRecord)
                Dim ent As Entity = TryCast(Database.Find(id), Entity)
                If ent IsNot Nothing AndAlso Not TypeOf ent Is AttributeDefinition Then pts.AddRange(ent.ExtentPoints.Select(AddressOf ToWorld))
            Next
            For Each id As ObjectId In AttributeCollection
                pts.AddRange(CType(Database.Find(id), Entity).ExtentPoints)
            Next
            Return pts
        End Function
    End Class

End Namespace
