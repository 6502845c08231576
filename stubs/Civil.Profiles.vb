' Stand-in for Civil 3D's profiles and profile views (Autodesk.Civil.DatabaseServices): layout
' profiles of an alignment hold PVIs in station order; a profile view maps station and elevation
' to drawing XY.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil.DatabaseServices

    Public Class ProfilePVI
        Public ReadOnly Property Station As Double
        Public ReadOnly Property Elevation As Double
        Friend Sub New(station As Double, elevation As Double)
            Me.Station = station
            Me.Elevation = elevation
        End Sub
    End Class

    ''' <summary>A profile's PVIs, kept in station order.</summary>
    Public Class ProfilePVICollection
        Inherits ObjectModel.ReadOnlyCollection(Of ProfilePVI)

        Friend Sub New()
            MyBase.New(New List(Of ProfilePVI))
        End Sub

        Public Function AddPVI(station As Double, elevation As Double) As ProfilePVI
            Dim pvi As New ProfilePVI(station, elevation)
            Dim i As Integer = Items.TakeWhile(Function(p) p.Station <= station).Count
            Items.Insert(i, pvi)
            Return pvi
        End Function
    End Class

    Public Class Profile
        Inherits Entity
        Public Property Name As String
        Public Property AlignmentId As ObjectId
        Public Property StyleId As ObjectId
        Public Property LabelSetId As ObjectId
        Public ReadOnly Property PVIs As New ProfilePVICollection

        ''' <summary>A new layout profile of the alignment, without PVIs, in the alignment's drawing.</summary>
        Public Shared Function CreateByLayout(profileName As String, alignmentId As ObjectId, layerId As ObjectId,
                                              styleId As ObjectId, labelSetId As ObjectId) As ObjectId
            Dim prof As New Profile With {.Name = profileName, .AlignmentId = alignmentId, .LayerId = layerId,
                                          .StyleId = styleId, .LabelSetId = labelSetId}
            Return alignmentId.Database.AddObject(prof, alignmentId)
        End Function
    End Class

    ''' <summary>
    ''' A profile view of an alignment: its grid's lower left corner, Location, stands for StationStart
    ''' and ElevationMin. One station unit is one drawing unit across, one elevation unit is
    ''' VerticalExaggeration drawing units up.
    ''' </summary>
    Public Class ProfileView
        Inherits Entity
        Public Property AlignmentId As ObjectId
        Public Property Location As Point3d
        Public Property StationStart As Double
        Public Property StationEnd As Double
        Public Property ElevationMin As Double
        Public Property ElevationMax As Double
        Public Property VerticalExaggeration As Double = 1

        Public Sub New(alignmentId As ObjectId, location As Point3d, stationStart As Double, stationEnd As Double,
                       elevationMin As Double, elevationMax As Double)
            Me.AlignmentId = alignmentId
            Me.Location = location
            Me.StationStart = stationStart
            Me.StationEnd = stationEnd
            Me.ElevationMin = elevationMin
            Me.ElevationMax = elevationMax
        End Sub

        ''' <summary>The drawing XY of the station and elevation; False when they lie outside the view.</summary>
        Public Function FindXYAtStationAndElevation(station As Double, elevation As Double, ByRef x As Double, ByRef y As Double) As Boolean
            If station < StationStart OrElse station > StationEnd OrElse elevation < ElevationMin OrElse elevation > ElevationMax Then Return False
            x = Location.X + (station - StationStart)
            y = Location.Y + (elevation - ElevationMin) * VerticalExaggeration
            Return True
        End Function
    End Class

End Namespace
