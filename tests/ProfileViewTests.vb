' A point group's points projected into a picked profile view
' (ProjectObjectsToProfileView.projectObjectsToProfileView). The pick is the view's handle, typed on
' standard input.
Imports System.Globalization
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports TORTERIO.TORTERIOAcadConn
Imports Xunit

Public Class ProfileViewTests

    ''' <summary>
    ''' A fresh drawing: alignment A through (0,0) (60,0) (60,40) from station 100, its profile view at
    ''' (200,300) for stations 100-200 and elevations 40-60, ten times exaggerated; blocks MARK (one
    ''' attribute) and MMARK (one multiline attribute); point group PG with points 1 and 2 on the
    ''' alignment, 3 five off it and 4 on it but above the view.
    ''' </summary>
    Private Shared Function ProfileDrawing() As (Doc As Document, Align As ObjectId, View As ObjectId)
        Dim doc As Document = NewDrawing()
        Dim align As New Alignment("A", New Point3dCollection({Point3d.Origin, New Point3d(60, 0, 0), New Point3d(60, 40, 0)})) With {.StartingStation = 100}
        Dim alignId As ObjectId = Draw(doc, align)(0)
        Dim viewId As ObjectId = Draw(doc, New ProfileView(alignId, New Point3d(200, 300, 0), 100, 200, 40, 60) With {.VerticalExaggeration = 10})(0)
        DefineBlock(doc, "MARK", New AttributeDefinition With {.Tag = "NR", .TextString = "?", .Height = 1})
        DefineBlock(doc, "MMARK", New AttributeDefinition With {.Tag = "NR", .TextString = "?", .Height = 1, .IsMTextAttributeDefinition = True})
        Dim civil As CivilDocument = CivilApplication.ActiveDocument
        For Each p As Point3d In {New Point3d(30, 0, 45), New Point3d(60, 25, 52), New Point3d(30, 5, 50), New Point3d(10, 0, 70)}
            civil.CogoPoints.Add(p, True)
        Next
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            CType(tr.GetObject(civil.PointGroups.Add("PG"), OpenMode.ForWrite), PointGroup).SetQuery(New StandardPointGroupQuery With {.IncludeNumbers = "1-4"})
            tr.Commit()
        End Using
        Return (doc, alignId, viewId)
    End Function

    ''' <summary>Runs the module's work in English with the lines typed on standard input; its result and messages.</summary>
    Private Shared Function Run(doc As Document, typed As String, block As String, Optional group As String = "PG") As (Ok As Boolean, Text As String)
        Dim m As New AcScriptObjects__Civil_ProjectObjectsToProfileView With {.SelectPointgroupName = group, .BlockName = block, .FirstAttContent = "Well 7"}
        Dim oldIn As TextReader = Console.In
        Console.SetIn(New StringReader(typed))
        Try
            Return RunInEnglish(Function() m.projectObjectsToProfileView(doc))
        Finally
            Console.SetIn(oldIn)
        End Try
    End Function

    ''' <summary>Each profile of the alignment as "name station/elevation ..." of its PVIs.</summary>
    Private Shared Function Profiles(doc As Document, alignId As ObjectId) As List(Of String)
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Return CType(tr.GetObject(alignId, OpenMode.ForRead), Alignment).GetProfileIds.Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), Profile)).
                Select(Function(p) p.Name & String.Concat(p.PVIs.Select(Function(v) String.Format(CultureInfo.InvariantCulture, " {0}/{1}", v.Station, v.Elevation)))).ToList
        End Using
    End Function

    ''' <summary>Each block reference as "block position first attribute".</summary>
    Private Shared Function Marks(doc As Document) As List(Of String)
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Return getModelSpace(tr, doc.Database, OpenMode.ForRead).Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of BlockReference).
                Select(Function(b) CType(tr.GetObject(b.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Name & " " & b.Position.ToString & " " &
                                   CType(tr.GetObject(b.AttributeCollection(0), OpenMode.ForRead), AttributeReference).TextString).ToList
        End Using
    End Function

    <Fact>
    Public Sub PointGroupProjectedIntoPickedProfileViewAsLayoutProfileAndBlocks()
        Dim d = ProfileDrawing()
        ' The alignment is picked first: refused, and the prompt asks again.
        Dim res = Run(d.Doc, d.Align.Handle.ToString & vbLf & d.View.Handle.ToString & vbLf, "MARK")
        Assert.True(res.Ok, res.Text)
        Assert.Equal("Select Profile-View: Not a profile-view selected." & Environment.NewLine & "Select Profile-View: ", res.Text)
        ' Station = distance along + 100; view XY = (200 + station - 100, 300 + (elevation - 40) * 10).
        ' Point 3 lies 5 off the alignment and point 4 above the view: both are left out.
        Assert.Equal({"PG 130/45 185/52"}, Profiles(d.Doc, d.Align))
        Assert.Equal({"MARK (230,350,0) Well 7", "MARK (285,420,0) Well 7"}, Marks(d.Doc))
    End Sub

    <Fact>
    Public Sub MissingBlockGroupOrCancelCommitNothing_MultilineAttributeSetThroughMText()
        Dim d = ProfileDrawing()
        Dim res = Run(d.Doc, d.View.Handle.ToString & vbLf, "NOPE")
        Assert.False(res.Ok)
        ' It stops before the prompt.
        Assert.Equal("Block-Definition not available 'NOPE'." & Environment.NewLine, res.Text)
        ' The profile is made before the group is looked for, and rolled back.
        res = Run(d.Doc, d.View.Handle.ToString & vbLf, "MARK", "XX")
        Assert.False(res.Ok)
        Assert.Contains("No pointgroup 'XX' available.", res.Text)
        res = Run(d.Doc, vbLf, "MARK")
        Assert.False(res.Ok, res.Text)
        Assert.Empty(Profiles(d.Doc, d.Align))
        Assert.Empty(Marks(d.Doc))

        res = Run(d.Doc, d.View.Handle.ToString & vbLf, "MMARK")
        Assert.True(res.Ok, res.Text)
        Assert.Equal({"MMARK (230,350,0) Well 7", "MMARK (285,420,0) Well 7"}, Marks(d.Doc))
    End Sub

End Class
