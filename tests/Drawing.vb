' Test helpers: a fresh active drawing, drawing surfaces and defining blocks in it, its model space, and the
' console output of a call.
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

' The active drawing and the console are shared by all tests: run them one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

Public Module Drawing

    ''' <summary>Makes a fresh drawing the active one and returns it.</summary>
    Public Function NewDrawing() As Document
        Dim doc As New Document(New Database(True, False))
        Application.DocumentManager.MdiActiveDocument = doc
        Return doc
    End Function

    ''' <summary>Appends the entities to model space in their own committed transaction.</summary>
    Public Function Draw(doc As Document, ParamArray entities As Entity()) As ObjectId()
        Dim ids As New List(Of ObjectId)
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead)
            Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            For Each ent As Entity In entities
                ids.Add(ms.AppendEntity(ent))
                tr.AddNewlyCreatedDBObject(ent, True)
            Next
            tr.Commit()
        End Using
        Return ids.ToArray
    End Function

    ''' <summary>Draws a TIN surface from the points, committed.</summary>
    Public Function MakeSurface(doc As Document, name As String, layer As String, points As Point3d()) As TinSurface
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim surf As TinSurface = tr.GetObject(TinSurface.Create(doc.Database, name), OpenMode.ForWrite)
            surf.Layer = layer
            surf.AddVertices(New Point3dCollection(points))
            tr.Commit()
            Return surf
        End Using
    End Function

    ''' <summary>Runs the action and returns what it wrote to the console.</summary>
    Public Function Output(action As Action) As String
        Dim old As TextWriter = Console.Out
        Dim sw As New StringWriter
        Console.SetOut(sw)
        Try
            action()
        Finally
            Console.SetOut(old)
        End Try
        Return sw.ToString
    End Function

    ''' <summary>Runs the call in en-US (messages and number formats); its result and what it wrote.</summary>
    Public Function RunInEnglish(f As Func(Of Boolean)) As (Ok As Boolean, Text As String)
        Return RunIn("en-US", f)
    End Function

    ''' <summary>Runs the call in the culture (messages and number formats); its result and what it wrote.</summary>
    Public Function RunIn(culture As String, f As Func(Of Boolean)) As (Ok As Boolean, Text As String)
        Dim ui As CultureInfo = Thread.CurrentThread.CurrentUICulture, cu As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentUICulture = New CultureInfo(culture)
        Thread.CurrentThread.CurrentCulture = New CultureInfo(culture)
        Try
            Dim ok As Boolean
            Dim text As String = Output(Sub() ok = f())
            Return (ok, text)
        Finally
            Thread.CurrentThread.CurrentUICulture = ui
            Thread.CurrentThread.CurrentCulture = cu
        End Try
    End Function

    ''' <summary>The model space entities of the type, in creation order.</summary>
    Public Function InModelSpace(Of T As Entity)(doc As Document) As List(Of T)
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = TORTERIO.TORTERIOAcadConn.getModelSpace(tr, doc.Database, OpenMode.ForRead)
            Return ms.Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of T).ToList
        End Using
    End Function

    ''' <summary>Defines a block with the entities, as a user would.</summary>
    Public Sub DefineBlock(doc As Document, name As String, ParamArray entities As Entity())
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim btr As New BlockTableRecord With {.Name = name}
            CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForWrite), BlockTable).Add(btr)
            tr.AddNewlyCreatedDBObject(btr, True)
            For Each ent As Entity In entities
                btr.AppendEntity(ent)
                tr.AddNewlyCreatedDBObject(ent, True)
            Next
            tr.Commit()
        End Using
    End Sub

End Module
