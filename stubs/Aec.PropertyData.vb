' Stand-in for AEC property data (Autodesk.Aec.PropertyData): property set definitions in the
' drawing's dictionary, property sets attached to entities, their values set and read by name.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Aec.PropertyData

    Public Enum DataType
        [Integer]
        Real
        Text
        TrueFalse
    End Enum

End Namespace

Namespace Autodesk.Aec.PropertyData.DatabaseServices

    Public Class PropertyDefinition
        Public Property Name As String
        Public Property Description As String
        Public Property DataType As DataType
        Public Property DefaultData As Object

        ''' <summary>Standard settings and database defaults: the stand-in has none to apply.</summary>
        Public Sub SetToStandard(db As Database)
        End Sub

        Public Sub SubSetDatabaseDefaults(db As Database)
        End Sub
    End Class

    Public Class PropertySetDefinition
        Inherits DBObject
        Public Property Name As String
        Public Property Description As String
        Public ReadOnly Property Definitions As New List(Of PropertyDefinition)

        ''' <summary>Standard settings and database defaults: the stand-in has none to apply.</summary>
        Public Sub SetToStandard(db As Database)
        End Sub

        Public Sub SubSetDatabaseDefaults(db As Database)
        End Sub

        ''' <summary>The object classes it applies to: the stand-in attaches it to any entity.</summary>
        Public Sub SetAppliesToFilter(classNames As System.Collections.Specialized.StringCollection, isStyle As Boolean)
        End Sub
    End Class

    ''' <summary>The drawing's property set definitions by name, any case.</summary>
    Public Class DictionaryPropertySetDefinitions
        Private ReadOnly pDb As Database

        Public Sub New(db As Database)
            pDb = db
        End Sub

        Private Function Find(name As String) As PropertySetDefinition
            Return pDb.Objects.OfType(Of PropertySetDefinition).FirstOrDefault(Function(d) String.Equals(d.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function Has(name As String, tr As Transaction) As Boolean
            Return Find(name) IsNot Nothing
        End Function

        Public Function GetAt(name As String) As ObjectId
            Return Find(name).ObjectId
        End Function

        ''' <summary>Names the definition and makes it resident in the drawing.</summary>
        Public Sub AddNewRecord(name As String, definition As PropertySetDefinition)
            definition.Name = name
            pDb.AddObject(definition, ObjectId.Null)
        End Sub
    End Class

    ''' <summary>The values of one definition's properties on one entity, by property id (its index).</summary>
    Public Class PropertySet
        Inherits DBObject
        Private ReadOnly pDefinition As PropertySetDefinition
        Private ReadOnly pValues As Object()

        Friend Sub New(definition As PropertySetDefinition)
            pDefinition = definition
            pValues = definition.Definitions.Select(Function(d) d.DefaultData).ToArray
        End Sub

        Public ReadOnly Property PropertySetDefinitionName As String
            Get
                Return pDefinition.Name
            End Get
        End Property

        ''' <summary>The property's id, or -1 when the definition has no property of that name.</summary>
        Public Function PropertyNameToId(name As String) As Integer
            Return pDefinition.Definitions.FindIndex(Function(d) String.Equals(d.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Sub SetAt(id As Integer, value As Object)
            pValues(id) = value
        End Sub

        Public Function GetAt(id As Integer) As Object
            Return pValues(id)
        End Function
    End Class

    Public NotInheritable Class PropertyDataServices
        ''' <summary>Attaches a new property set of the definition to the entity.</summary>
        Public Shared Sub AddPropertySet(ent As Entity, definitionId As ObjectId)
            ent.Database.AddObject(New PropertySet(CType(definitionId.Database.Find(definitionId), PropertySetDefinition)), ent.ObjectId)
        End Sub

        ''' <summary>The property sets attached to the entity.</summary>
        Public Shared Function GetPropertySets(ent As Entity) As ObjectIdCollection
            Return New ObjectIdCollection(ent.Database.Objects.OfType(Of PropertySet).Where(Function(s) s.OwnerId = ent.ObjectId).Select(Function(s) s.ObjectId).ToArray)
        End Function
    End Class

End Namespace
