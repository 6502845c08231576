' Stand-in for the AutoCAD application layer (Autodesk.AutoCAD.ApplicationServices): one active
' drawing with its database and editor. The CAD host itself is not rebuilt.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Autodesk.AutoCAD.ApplicationServices

    Public NotInheritable Class Application
        Private Shared ReadOnly pManager As New DocumentCollection
        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return pManager
            End Get
        End Property
    End Class

    Public Class DocumentCollection
        Private pActive As Document
        ''' <summary>The active drawing; a fresh one is made on first use. Tests may set another.</summary>
        Public Property MdiActiveDocument As Document
            Get
                If pActive Is Nothing Then pActive = New Document(New Database(True, False))
                Return pActive
            End Get
            Set(value As Document)
                pActive = value
            End Set
        End Property
    End Class

    Public Class Document
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Editor

        Public Sub New(Db As Database)
            Database = Db
            Editor = New Editor(Me)
        End Sub

        Public Function LockDocument() As DocumentLock
            Return New DocumentLock
        End Function
    End Class

    Public Class DocumentLock
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
