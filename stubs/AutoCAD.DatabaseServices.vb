' Stand-in for AutoCAD's drawing database (Autodesk.AutoCAD.DatabaseServices): objects kept by
' handle, transactions that roll back what they added or erased, the block and layer tables and
' the plain entities. The CAD host itself is not rebuilt.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
    End Enum

    Public Structure Handle
        Public ReadOnly Property Value As Long
        Public Sub New(value As Long)
            Me.Value = value
        End Sub
        Public Overrides Function ToString() As String
            Return Value.ToString("X")
        End Function
    End Structure

    Public Structure ObjectId
        Public ReadOnly Property Database As Database
        Private ReadOnly pHandle As Long

        Friend Sub New(db As Database, handle As Long)
            Database = db
            pHandle = handle
        End Sub

        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId
            End Get
        End Property

        Public ReadOnly Property IsNull As Boolean
            Get
                Return Database Is Nothing
            End Get
        End Property

        Public ReadOnly Property IsValid As Boolean
            Get
                Return Not IsNull AndAlso Database.Find(Me) IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property IsErased As Boolean
            Get
                Return IsValid AndAlso Database.Find(Me).IsErased
            End Get
        End Property

        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(pHandle)
            End Get
        End Property

        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Database Is b.Database AndAlso a.pHandle = b.pHandle
        End Operator

        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return Not a = b
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is ObjectId AndAlso CType(obj, ObjectId) = Me
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return pHandle.GetHashCode
        End Function

        Public Overrides Function ToString() As String
            Return "(" & pHandle & ")"
        End Function
    End Structure

    Public Class ObjectIdCollection
        Inherits ObjectModel.Collection(Of ObjectId)
        Public Sub New()
        End Sub
        Public Sub New(ids As ObjectId())
            For Each id As ObjectId In ids
                Add(id)
            Next
        End Sub
    End Class

    Public Class DBObjectCollection
        Inherits ObjectModel.Collection(Of DBObject)
    End Class

    ''' <summary>
    ''' The product root key here is a fixed string, not the key of an installed product as in
    ''' AutoCAD.
    ''' </summary>
    Public Class HostApplicationServices
        Public Shared ReadOnly Property Current As New HostApplicationServices
        ''' <summary>The registry key below HKEY_LOCAL_MACHINE where the host product keeps its name.</summary>
        Public ReadOnly Property MachineRegistryProductRootKey As String = "Software\Autodesk\AutoCAD\StandIn"
    End Class

    ''' <summary>A drawing: every object is stored by handle, in creation order.</summary>
    Public Class Database
        Implements IDisposable

        Private ReadOnly pObjects As New Dictionary(Of Long, DBObject)
        Private pNextHandle As Long = 1
        Public ReadOnly Property TransactionManager As TransactionManager
        Public ReadOnly Property BlockTableId As ObjectId
        Public ReadOnly Property LayerTableId As ObjectId
        Public Property Clayer As ObjectId
        ''' <summary>The Civil 3D view of this drawing.</summary>
        Friend ReadOnly Property Civil As Autodesk.Civil.ApplicationServices.CivilDocument

        ''' <summary>A new drawing with its standard tables: layer "0", model space and the Civil 3D styles.</summary>
        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            ' Both arguments are ignored, so every database here gets the default tables; AutoCAD
            ' builds an empty database when buildDefaultDrawing is False.
            TransactionManager = New TransactionManager(Me)
            BlockTableId = AddObject(New BlockTable, ObjectId.Null)
            LayerTableId = AddObject(New LayerTable, ObjectId.Null)
            Clayer = AddObject(New LayerTableRecord With {.Name = "0"}, LayerTableId)
            AddObject(New BlockTableRecord With {.Name = BlockTableRecord.ModelSpace}, BlockTableId)
            Civil = New Autodesk.Civil.ApplicationServices.CivilDocument(Me)
        End Sub

        ''' <summary>Makes the object resident; the running transaction removes it again on rollback.</summary>
        Friend Function AddObject(obj As DBObject, ownerId As ObjectId) As ObjectId
            If obj.Database Is Me Then Return obj.ObjectId
            Dim h As Long = pNextHandle
            pNextHandle += 1
            obj.Attach(New ObjectId(Me, h), ownerId)
            pObjects.Add(h, obj)
            TransactionManager.RecordUndo(Sub() pObjects.Remove(h))
            Return obj.ObjectId
        End Function

        Friend Function Find(id As ObjectId) As DBObject
            Dim obj As DBObject = Nothing
            pObjects.TryGetValue(id.Handle.Value, obj)
            Return obj
        End Function

        ''' <summary>The resident objects that are not erased, in creation order.</summary>
        Friend Function Objects() As IEnumerable(Of DBObject)
            Return pObjects.Values.Where(Function(o) Not o.IsErased).ToList
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class TransactionManager
        Private ReadOnly pDb As Database
        Private ReadOnly pStack As New List(Of Transaction)

        Friend Sub New(db As Database)
            pDb = db
        End Sub

        Public Function StartTransaction() As Transaction
            Dim tr As New Transaction(pDb, Me)
            pStack.Add(tr)
            Return tr
        End Function

        Public ReadOnly Property TopTransaction As Transaction
            Get
                Return pStack.LastOrDefault
            End Get
        End Property

        Friend Sub RecordUndo(undo As Action)
            If TopTransaction IsNot Nothing Then TopTransaction.Undo.Add(undo)
        End Sub

        ''' <summary>Ends a transaction: on commit its undo steps pass to the outer one, else they run.</summary>
        Friend Sub Finish(tr As Transaction, committed As Boolean)
            If Not pStack.Contains(tr) Then Return
            pStack.Remove(tr)
            If committed Then
                If TopTransaction IsNot Nothing Then TopTransaction.Undo.AddRange(tr.Undo)
            Else
                For i As Integer = tr.Undo.Count - 1 To 0 Step -1
                    tr.Undo(i)()
                Next
            End If
            tr.Undo.Clear()
        End Sub
    End Class

    Public Class Transaction
        Implements IDisposable

        Private ReadOnly pDb As Database
        Private ReadOnly pManager As TransactionManager
        Friend ReadOnly Undo As New List(Of Action)

        Friend Sub New(db As Database, manager As TransactionManager)
            pDb = db
            pManager = manager
        End Sub

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False)
        End Function

        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            If id.IsNull Then Throw New InvalidOperationException("eNullObjectId")
            Dim obj As DBObject = id.Database.Find(id)
            If obj Is Nothing Then Throw New InvalidOperationException("eUnknownHandle")
            If obj.IsErased AndAlso Not openErased Then Throw New InvalidOperationException("eWasErased")
            ' The mode is only recorded and nothing here checks it, so writes to an object opened
            ' for read succeed; AutoCAD throws eNotOpenForWrite unless the object was opened for
            ' write or upgraded.
            obj.IsWriteEnabled = (mode = OpenMode.ForWrite)
            Return obj
        End Function

        ''' <summary>Makes a new object resident in this transaction's drawing if it is not yet.</summary>
        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If add AndAlso obj.Database Is Nothing Then pDb.AddObject(obj, ObjectId.Null)
        End Sub

        Public Sub Commit()
            pManager.Finish(Me, True)
        End Sub

        ''' <summary>
        ''' Aborting here undoes only the objects added and erased in the transaction, and changed
        ''' properties keep their new values; AutoCAD restores every object the transaction
        ''' modified.
        ''' </summary>
        Public Sub Abort()
            pManager.Finish(Me, False)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Abort()
        End Sub
    End Class

    Public Class DBObject
        Implements IDisposable

        Public ReadOnly Property ObjectId As ObjectId
        Public ReadOnly Property OwnerId As ObjectId
        Public Property IsWriteEnabled As Boolean = True
        Private pErased As Boolean

        Friend Sub Attach(id As ObjectId, owner As ObjectId)
            _ObjectId = id
            _OwnerId = owner
        End Sub

        Public ReadOnly Property Id As ObjectId
            Get
                Return ObjectId
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                Return ObjectId.Database
            End Get
        End Property

        Public ReadOnly Property IsErased As Boolean
            Get
                Return pErased
            End Get
        End Property

        Public Sub UpgradeOpen()
            IsWriteEnabled = True
        End Sub

        ''' <summary>Erases the object; the running transaction brings it back on rollback.</summary>
        Public Sub [Erase]()
            If pErased Then Return
            pErased = True
            If Database IsNot Nothing Then Database.TransactionManager.RecordUndo(Sub() pErased = False)
        End Sub

        ''' <summary>An independent copy that is not yet in any drawing.</summary>
        Public Overridable Function Clone() As Object
            Dim copy As DBObject = CType(MemberwiseClone(), DBObject)
            copy._ObjectId = ObjectId.Null
            copy._OwnerId = ObjectId.Null
            Return copy
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Entity
        Inherits DBObject

        Private pLayer As String = "0"
        Public Property Color As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByLayer, 256)

        ''' <summary>The DXF type name that selection filters match.</summary>
        Friend Overridable ReadOnly Property DxfName As String
            Get
                Return ""
            End Get
        End Property

        Public Property Layer As String
            Get
                Return pLayer
            End Get
            Set(value As String)
                ' Any name is accepted here, even one with no layer record; AutoCAD throws
                ' eKeyNotFound when the name is not in the layer table.
                pLayer = value
            End Set
        End Property

        Public Property LayerId As ObjectId
            Get
                Dim db As Database = If(Database, ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database)
                Dim lt As LayerTable = CType(db.Find(db.LayerTableId), LayerTable)
                Return If(lt.Has(pLayer), lt(pLayer), ObjectId.Null)
            End Get
            Set(value As ObjectId)
                pLayer = CType(value.Database.Find(value), LayerTableRecord).Name
            End Set
        End Property

        Public Property ColorIndex As Integer
            Get
                Return Color.ColorIndex
            End Get
            Set(value As Integer)
                Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, CShort(value))
            End Set
        End Property

        ''' <summary>The corner points whose box is the extents.</summary>
        Friend Overridable Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {}
        End Function

        Public ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim pts As List(Of Point3d) = ExtentPoints().ToList
                If pts.Count = 0 Then Throw New InvalidOperationException("eNullExtents")
                Dim ext As New Extents3d(pts(0), pts(0))
                For Each p As Point3d In pts
                    ext.AddPoint(p)
                Next
                Return ext
            End Get
        End Property

        ''' <summary>Points that grips stretch; for curves their vertices.</summary>
        Public Overridable Sub GetStretchPoints(points As Point3dCollection)
        End Sub

        ''' <summary>
        ''' The body is empty, so nothing is moved, turned or scaled here; AutoCAD applies the
        ''' matrix to the entity's geometry.
        ''' </summary>
        Public Overridable Sub TransformBy(m As Matrix3d)
        End Sub
    End Class

    Public Structure Extents3d
        Public ReadOnly Property MinPoint As Point3d
        Public ReadOnly Property MaxPoint As Point3d

        Public Sub New(min As Point3d, max As Point3d)
            MinPoint = min
            MaxPoint = max
        End Sub

        Public Sub AddPoint(p As Point3d)
            _MinPoint = New Point3d(Math.Min(MinPoint.X, p.X), Math.Min(MinPoint.Y, p.Y), Math.Min(MinPoint.Z, p.Z))
            _MaxPoint = New Point3d(Math.Max(MaxPoint.X, p.X), Math.Max(MaxPoint.Y, p.Y), Math.Max(MaxPoint.Z, p.Z))
        End Sub
    End Structure

    Public Class SymbolTableRecord
        Inherits DBObject
        Public Property Name As String
    End Class

    ''' <summary>A table of named records: the resident records that it owns.</summary>
    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable(Of ObjectId)

        Private Function Records() As IEnumerable(Of SymbolTableRecord)
            Return Database.Objects.OfType(Of SymbolTableRecord).Where(Function(r) r.OwnerId = ObjectId)
        End Function

        Public Function Has(name As String) As Boolean
            Return Records.Any(Function(r) String.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim rec As SymbolTableRecord = Records.FirstOrDefault(Function(r) String.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase))
                If rec Is Nothing Then Throw New KeyNotFoundException(name)
                Return rec.ObjectId
            End Get
        End Property

        ''' <summary>
        ''' This stub does not check for a duplicate name; AutoCAD throws eDuplicateRecordName when
        ''' the table already has a record of that name.
        ''' </summary>
        Public Function Add(record As SymbolTableRecord) As ObjectId
            Return Database.AddObject(record, ObjectId)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Records.Select(Function(r) r.ObjectId).GetEnumerator
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class BlockTable
        Inherits SymbolTable
    End Class

    Public Class LayerTable
        Inherits SymbolTable
    End Class

    Public Class LayerTableRecord
        Inherits SymbolTableRecord
        Public Property Color As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7)
    End Class

    ''' <summary>A block definition or model space: the resident entities that it owns.</summary>
    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable(Of ObjectId)

        Public Const ModelSpace As String = "*Model_Space"

        Public Function AppendEntity(ent As Entity) As ObjectId
            Return Database.AddObject(ent, ObjectId)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Database.Objects.Where(Function(o) o.OwnerId = ObjectId).Select(Function(o) o.ObjectId).ToList.GetEnumerator
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class DBPoint
        Inherits Entity
        Public Property Position As Point3d

        Public Sub New()
        End Sub

        Public Sub New(position As Point3d)
            Me.Position = position
        End Sub

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "POINT"
            End Get
        End Property

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {Position}
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Colors

    Public Enum ColorMethod
        ByLayer = 192
        ByColor = 194
        ByAci = 195
    End Enum

    Public Class Color
        Public ReadOnly Property ColorMethod As ColorMethod
        Public ReadOnly Property ColorIndex As Short
        Public ReadOnly Property Red As Byte
        Public ReadOnly Property Green As Byte
        Public ReadOnly Property Blue As Byte

        Public Shared Function FromRgb(red As Byte, green As Byte, blue As Byte) As Color
            Return New Color With {._ColorMethod = ColorMethod.ByColor, ._ColorIndex = 256, ._Red = red, ._Green = green, ._Blue = blue}
        End Function

        Public Shared Function FromColorIndex(method As ColorMethod, index As Short) As Color
            Return New Color With {._ColorMethod = method, ._ColorIndex = index}
        End Function
    End Class

End Namespace
