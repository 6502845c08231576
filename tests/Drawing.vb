' Test helpers: a fresh active drawing, model space, and the console output of a call.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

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

End Module
