' Stand-in for Civil 3D's COGO points and point groups (Autodesk.Civil.DatabaseServices): points
' numbered from 1 in model space, groups by name whose query picks their points on Update.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices

Namespace Autodesk.Civil.DatabaseServices

    Public Class CogoPoint
        Inherits Entity
        Public Property PointNumber As UInteger
        Public Property PointName As String = ""
        Public Property RawDescription As String = ""
        Public Property Location As Point3d
        Public Property StyleId As ObjectId
        Public Property LabelStyleId As ObjectId

        Public ReadOnly Property Elevation As Double
            Get
                Return Location.Z
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "AECC_COGO_POINT"
            End Get
        End Property
    End Class

    Public Class CogoPointCollection
        Private ReadOnly pDoc As CivilDocument

        Friend Sub New(doc As CivilDocument)
            pDoc = doc
        End Sub

        Friend Function Points() As IEnumerable(Of CogoPoint)
            Return pDoc.Database.Objects.OfType(Of CogoPoint)
        End Function

        ''' <summary>A new point in model space with the next free point number.</summary>
        Public Function Add(location As Point3d, useNextPointNumSetting As Boolean) As ObjectId
            Dim number As UInteger = If(Points.Any, Points.Max(Function(p) p.PointNumber), 0UI) + 1UI
            Return pDoc.Database.AddObject(New CogoPoint With {.PointNumber = number, .Location = location}, pDoc.ModelSpaceId)
        End Function

        ''' <summary>A new point with the raw description, as above; its point number.</summary>
        Public Function Add(location As Point3d, description As String, useNextPointNumSetting As Boolean) As UInteger
            Dim pnt As CogoPoint = CType(pDoc.Database.Find(Add(location, useNextPointNumSetting)), CogoPoint)
            pnt.RawDescription = description
            Return pnt.PointNumber
        End Function

        Public Function GetPointByPointNumber(pointNumber As UInteger) As ObjectId
            Return Points.First(Function(p) p.PointNumber = pointNumber).ObjectId
        End Function
    End Class

    ''' <summary>
    ''' Includes points by raw description and by name (comma lists of wildcards, any case) and by
    ''' number (comma lists of numbers and ranges such as "1-10,15"). A point matching any one is in.
    ''' </summary>
    Public Class StandardPointGroupQuery
        Public Property IncludeRawDescriptions As String = ""
        Public Property IncludeNames As String = ""
        Public Property IncludeNumbers As String = ""

        Friend Function Includes(p As CogoPoint) As Boolean
            If IncludeRawDescriptions <> "" AndAlso Editor.WildcardMatch(p.RawDescription, IncludeRawDescriptions) Then Return True
            If IncludeNames <> "" AndAlso Editor.WildcardMatch(p.PointName, IncludeNames) Then Return True
            For Each part As String In IncludeNumbers.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                Dim range As String() = part.Split("-"c)
                If p.PointNumber >= CUInt(range(0)) AndAlso p.PointNumber <= CUInt(range.Last) Then Return True
            Next
            Return False
        End Function
    End Class

    Public Class PointGroup
        Inherits DBObject
        Public Property Name As String
        Private pQuery As StandardPointGroupQuery
        Private pNumbers As UInteger() = {}

        Public Sub SetQuery(query As StandardPointGroupQuery)
            pQuery = query
        End Sub

        ''' <summary>The group's query; Nothing before one is set.</summary>
        Public Function GetQuery() As StandardPointGroupQuery
            Return pQuery
        End Function

        ''' <summary>Works out the members: the drawing's points that the query includes. The group must be open for write.</summary>
        Public Sub Update()
            If Not IsWriteEnabled Then Throw New InvalidOperationException("eNotOpenForWrite")
            pNumbers = Database.Civil.CogoPoints.Points.Where(Function(p) pQuery IsNot Nothing AndAlso pQuery.Includes(p)).
                Select(Function(p) p.PointNumber).OrderBy(Function(n) n).ToArray
        End Sub

        ''' <summary>The members' numbers as of the last Update.</summary>
        Public Function GetPointNumbers() As UInteger()
            Return CType(pNumbers.Clone(), UInteger())
        End Function

        Public ReadOnly Property PointsCount As Integer
            Get
                Return pNumbers.Length
            End Get
        End Property
    End Class

    ''' <summary>The drawing's point groups by name, any case.</summary>
    Public Class PointGroupCollection
        Implements IEnumerable(Of ObjectId)

        Private ReadOnly pDoc As CivilDocument

        Friend Sub New(doc As CivilDocument)
            pDoc = doc
        End Sub

        Private Function Find(name As String) As PointGroup
            Return pDoc.Database.Objects.OfType(Of PointGroup).FirstOrDefault(Function(g) String.Equals(g.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function Contains(name As String) As Boolean
            Return Find(name) IsNot Nothing
        End Function

        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Return Find(name).ObjectId
            End Get
        End Property

        Public Function Add(name As String) As ObjectId
            Return pDoc.Database.AddObject(New PointGroup With {.Name = name}, ObjectId.Null)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return pDoc.Database.Objects.OfType(Of PointGroup).Select(Function(g) g.ObjectId).GetEnumerator
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
