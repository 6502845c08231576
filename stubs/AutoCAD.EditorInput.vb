' Stand-in for AutoCAD's editor (Autodesk.AutoCAD.EditorInput): the command line is the console,
' selection by filter runs over model space, and a pick is a handle typed on standard input.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum DxfCode
        Start = 0
        LayerName = 8
    End Enum

    Public Structure TypedValue
        Public ReadOnly Property TypeCode As Short
        Public ReadOnly Property Value As Object
        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = CShort(typeCode)
            Me.Value = value
        End Sub
    End Structure

End Namespace

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        OK = 5100
        [Error] = -5001
        Cancel = -5002
    End Enum

    Public Class SelectionFilter
        Friend ReadOnly Values As TypedValue()
        Public Sub New(values As TypedValue())
            Me.Values = values
        End Sub
    End Class

    Public Class SelectionSet
        Private ReadOnly pIds As ObjectId()
        Friend Sub New(ids As ObjectId())
            pIds = ids
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return pIds.Length
            End Get
        End Property
        Public Function GetObjectIds() As ObjectId()
            Return CType(pIds.Clone(), ObjectId())
        End Function
    End Class

    Public Class PromptSelectionResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet
        Friend Sub New(status As PromptStatus, value As SelectionSet)
            Me.Status = status
            Me.Value = value
        End Sub
    End Class

    Public Class PromptEntityOptions
        Public Property Message As String
        Friend RejectMessage As String = ""
        Private ReadOnly pAllowed As New List(Of Tuple(Of Type, Boolean))

        Public Sub New(message As String)
            Me.Message = message
        End Sub

        Public Sub SetRejectMessage(message As String)
            RejectMessage = message
        End Sub

        ''' <summary>Allows the class; without exactMatch its subclasses too.</summary>
        Public Sub AddAllowedClass(type As Type, exactMatch As Boolean)
            pAllowed.Add(Tuple.Create(type, exactMatch))
        End Sub

        ''' <summary>True when no class is named or the object's class is allowed.</summary>
        Friend Function Allows(obj As Object) As Boolean
            Return pAllowed.Count = 0 OrElse pAllowed.Any(Function(a) If(a.Item2, obj.GetType Is a.Item1, a.Item1.IsInstanceOfType(obj)))
        End Function
    End Class

    Public Class PromptEntityResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property ObjectId As ObjectId
        Friend Sub New(status As PromptStatus, id As ObjectId)
            Me.Status = status
            ObjectId = id
        End Sub
    End Class

    Public Class Editor
        Private ReadOnly pDoc As Document

        Friend Sub New(doc As Document)
            pDoc = doc
        End Sub

        ''' <summary>
        ''' The model space entities that match every group of the filter: DXF type names (code 0) and
        ''' layer names (code 8), each a comma list of wildcards. Nothing found gives Error.
        ''' </summary>
        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            Dim db As Database = pDoc.Database
            Dim ms As BlockTableRecord = CType(db.Find(CType(db.Find(db.BlockTableId), BlockTable)(BlockTableRecord.ModelSpace)), BlockTableRecord)
            Dim found As New List(Of ObjectId)
            For Each id As ObjectId In ms
                Dim ent As Entity = TryCast(db.Find(id), Entity)
                If ent Is Nothing Then Continue For
                Dim ok As Boolean = True
                For Each tv As TypedValue In If(filter?.Values, {})
                    If tv.TypeCode = DxfCode.Start Then ok = ok AndAlso WildcardMatch(ent.DxfName, tv.Value.ToString)
                    If tv.TypeCode = DxfCode.LayerName Then ok = ok AndAlso WildcardMatch(ent.Layer, tv.Value.ToString)
                Next
                If ok Then found.Add(id)
            Next
            If found.Count = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(found.ToArray))
        End Function

        ''' <summary>
        ''' Prints the prompt and reads the picked entity's handle (hex) from standard input. Anything but an
        ''' entity of an allowed class prints the reject message and asks again; an empty line cancels.
        ''' </summary>
        Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
            Do
                Console.Write(options.Message)
                Dim line As String = Console.In.ReadLine()
                If String.IsNullOrWhiteSpace(line) Then Return New PromptEntityResult(PromptStatus.Cancel, ObjectId.Null)
                Dim handle As Long = 0
                Long.TryParse(line.Trim, Globalization.NumberStyles.HexNumber, Nothing, handle)
                Dim ent As Entity = TryCast(pDoc.Database.Find(New ObjectId(pDoc.Database, handle)), Entity)
                If ent IsNot Nothing AndAlso Not ent.IsErased AndAlso options.Allows(ent) Then Return New PromptEntityResult(PromptStatus.OK, ent.ObjectId)
                Console.WriteLine(options.RejectMessage)
            Loop
        End Function

        ''' <summary>AutoCAD's wildcard match, case-insensitive: '*', '?', '#' and comma lists.</summary>
        Friend Shared Function WildcardMatch(value As String, patterns As String) As Boolean
            For Each pattern As String In patterns.Split(","c)
                If value.ToUpperInvariant Like pattern.Trim.ToUpperInvariant Then Return True
            Next
            Return False
        End Function
    End Class

End Namespace
