' Stand-in for AutoCAD's block references (Autodesk.AutoCAD.DatabaseServices): an insert at a
' position.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Class BlockReference
        Inherits Entity
        Public Property Position As Point3d

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "INSERT"
            End Get
        End Property
    End Class

End Namespace
