' Stand-in for AutoCAD's text and multileader entities (Autodesk.AutoCAD.DatabaseServices).
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Class MText
        Inherits Entity
        Public Property Contents As String = ""
        Public Property Location As Point3d

        ''' <summary>The text without formatting; here the contents as they are.</summary>
        Public ReadOnly Property Text As String
            Get
                Return Contents
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "MTEXT"
            End Get
        End Property
    End Class

    ''' <summary>A multileader: leader lines, each known by its first vertex (the arrow head), and its MText.</summary>
    Public Class MLeader
        Inherits Entity

        Private ReadOnly pFirstVertices As New List(Of Point3d)
        Public Property MText As MText

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "MULTILEADER"
            End Get
        End Property

        Public Function AddLeaderLine(point As Point3d) As Integer
            pFirstVertices.Add(point)
            Return pFirstVertices.Count - 1
        End Function

        Public Function GetFirstVertex(leaderLineIndex As Integer) As Point3d
            Return pFirstVertices(leaderLineIndex)
        End Function

        Public Overrides Sub GetStretchPoints(points As Point3dCollection)
            For Each p As Point3d In pFirstVertices
                points.Add(p)
            Next
            If MText IsNot Nothing Then points.Add(MText.Location)
        End Sub
    End Class

End Namespace
