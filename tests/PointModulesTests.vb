' COGO points from multileaders with Z from a surface, points at curve crossings, and
' point groups by alignment, each through the module's work behind the licence check.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Xunit

''' <summary>
''' Runs three Civil 3D point modules on drawings built within each test and checks the COGO points
''' and point groups they leave. NewDrawingWithLayers prepares the layers a test selects, and the
''' drawing helpers add surfaces, multileaders, 3D polylines or an alignment. Each test then calls
''' the module's work method inside RunInEnglish and checks the returned text. CogoPoints reads the
''' points back in model-space order and Groups summarises the point groups. The expected lists
''' therefore depend on creation order and on point numbers counting from 1 in each new drawing.
''' </summary>
Public Class PointModulesTests

    Private Shared Function NewDrawingWithLayers(ParamArray names As String()) As Document
        Dim doc As Document = NewDrawing()
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            ' Layers must exist before anything is drawn on them or selected by name; the table is
            ' opened for write to add them, and the commit keeps them.
            Dim lt As LayerTable = tr.GetObject(doc.Database.LayerTableId, OpenMode.ForWrite)
            For Each name As String In names
                lt.Add(New LayerTableRecord With {.Name = name})
            Next
            tr.Commit()
        End Using
        Return doc
    End Function

    ''' <summary>The COGO points in model space, in creation order.</summary>
    Private Shared Function CogoPoints(doc As Document) As List(Of CogoPoint)
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            ' getModelSpace yields object ids, and OfType keeps only the CogoPoints, dropping the
            ' surfaces, leaders and curves that share model space.
            Return TORTERIO.TORTERIOAcadConn.getModelSpace(tr, doc.Database, OpenMode.ForRead).
                Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of CogoPoint).ToList
        End Using
    End Function

    ''' <summary>Each point group as "name: point numbers", ordered by name.</summary>
    Private Shared Function Groups(doc As Document) As String()
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            ' The groups come from CivilApplication.ActiveDocument rather than from doc, so the
            ' result describes doc only while it is the active drawing. Ordinal sorting orders
            ' names by character code, so GAS comes before POWER.
            Return CivilApplication.ActiveDocument.PointGroups.Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), PointGroup)).
                Select(Function(g) g.Name & ": " & String.Join(",", g.GetPointNumbers)).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray
        End Using
    End Function

    ' ---- C3DPoint_FromObject_ZfromSurface ----

    ''' <summary>Surface "Other", flat at 50, then "DGM", the plane z = 10 + 0.1 x + 0.05 y, both over 0..100.</summary>
    Private Shared Sub DrawSurfaces(doc As Document)
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            For Each s As (Name As String, Z As Func(Of Double, Double, Double)) In {("Other", Function(x As Double, y As Double) 50.0),
                                                                                   ("DGM", Function(x As Double, y As Double) 10 + 0.1 * x + 0.05 * y)}
                ' "Other" is made first, which makes it the surface taken when no name is given;
                ' the empty-name case expects its Z of 50.
                Dim surf As TinSurface = C3DTools.createDGM(doc.Database, tr, s.Name, "")
                ' The corners (0,0), (0,100), (100,0) and (100,100) get their Z from the surface's
                ' function, so DGM is exactly the plane over the square. Points outside the square
                ' have no elevation.
                surf.AddVertices(New Point3dCollection({0, 100}.SelectMany(Function(x) {0, 100}.Select(Function(y) New Point3d(x, y, s.Z(x, y)))).ToArray))
            Next
            tr.Commit()
        End Using
    End Sub

    Private Shared Function Leader(layer As String, text As String, x As Double, y As Double) As MLeader
        ' The text sits 5 to the right of and 5 above the arrowhead, and the expected points lie
        ' at the arrowhead (10, 20), not at the text.
        Dim ml As New MLeader With {.Layer = layer, .MText = New MText With {.Contents = text, .Location = New Point3d(x + 5, y + 5, 0)}}
        ml.AddLeaderLine(New Point3d(x, y, 0))
        Return ml
    End Function

    <Fact>
    Public Sub PointsFromLeaders_LeadersBecomeNamedPointsWithSurfaceElevationInTheGroup()
        Dim doc As Document = NewDrawingWithLayers("ML")
        DrawSurfaces(doc)
        ' The leader on layer 0 isn't on a selection layer and must produce no point.
        Draw(doc, Leader("ML", "Valve 1", 10, 20), Leader("0", "not selected", 50, 50), Leader("ML", "Valve 2", 30, 40))
        ' SurfaceName "dgm" is lower case while the surface is named DGM, yet the test still
        ' expects DGM's heights.
        Dim m As New AcScriptObjects__Civil_C3DPoint_FromObject_ZfromSurface With {.SelectionLayers = "ML", .SurfaceName = "dgm", .PointGroupName = "PG"}
        Assert.True(RunInEnglish(Function() m.createPointsFromObjects(doc)).Ok)
        Dim pts As List(Of CogoPoint) = CogoPoints(doc)
        ' Point names are the group name with a running number in brackets; the description is the
        ' leader's text and the layer is the leader's layer.
        Assert.Equal({"PG (1)", "PG (2)"}, pts.Select(Function(p) p.PointName))
        ' Z comes from the plane: at (10, 20) it is 10 + 1 + 1 = 12, and at (30, 40) it is 10 + 3
        ' + 2 = 15.
        Assert.Equal({New Point3d(10, 20, 12), New Point3d(30, 40, 15)}, pts.Select(Function(p) p.Location))
        Assert.Equal({"Valve 1", "Valve 2"}, pts.Select(Function(p) p.RawDescription))
        Assert.Equal({"ML", "ML"}, pts.Select(Function(p) p.Layer))
        Assert.Equal({"PG: 1,2"}, Groups(doc))
    End Sub

    <Fact>
    Public Sub PointsFromLeaders_NoLeadersOrNoSurfaceStopsAndLeaderOffTheSurfaceIsSkipped()
        Dim doc As Document = NewDrawingWithLayers("ML")
        DrawSurfaces(doc)
        Draw(doc, Leader("ML", "off", 200, 200), Leader("ML", "on", 10, 20))
        Dim m As New AcScriptObjects__Civil_C3DPoint_FromObject_ZfromSurface With {.SelectionLayers = "TXT", .SurfaceName = "NONE", .PointGroupName = "PG"}
        ' Layer TXT holds no leader, so the run stops with the layer message before any surface
        ' message.
        Dim r As (Ok As Boolean, Text As String) = RunInEnglish(Function() m.createPointsFromObjects(doc))
        Assert.False(r.Ok)
        Assert.Contains("No (valid) objects found on layer 'TXT'.", r.Text)
        m.SelectionLayers = "ML"
        r = RunInEnglish(Function() m.createPointsFromObjects(doc))
        Assert.False(r.Ok)
        ' With leaders found, the unknown surface name stops the run, and neither failure leaves a
        ' point behind.
        Assert.Contains("No (valid) surface found 'NONE'.", r.Text)
        Assert.Empty(CogoPoints(doc))
        ' Without a name the first surface is taken; the leader off it is reported, the other one still made.
        m.SurfaceName = ""
        r = RunInEnglish(Function() m.createPointsFromObjects(doc))
        Assert.True(r.Ok)
        Assert.Contains("Error evaluating elevation from surface at point (object handle: &h", r.Text)
        Dim pt As CogoPoint = Assert.Single(CogoPoints(doc))
        ' The remaining leader at (10, 20) takes Z 50 from Other, the first surface, and is still
        ' numbered 1.
        Assert.Equal(("PG (1)", "on", New Point3d(10, 20, 50)), (pt.PointName, pt.RawDescription, pt.Location))
    End Sub

    ' ---- CreatePointsAtIntersection ----

    Private Shared Function Poly(layer As String, ParamArray xyz As Double()) As Polyline3d
        Dim pts As New Point3dCollection
        ' Values are read in triples, so xyz must hold a multiple of three numbers.
        For i As Integer = 0 To xyz.Length - 1 Step 3
            pts.Add(New Point3d(xyz(i), xyz(i + 1), xyz(i + 2)))
        Next
        ' The False argument leaves the polyline open.
        Return New Polyline3d(Poly3dType.SimplePoly, pts, False) With {.Layer = layer}
    End Function

    ''' <summary>A pipe at Z 0 along the X axis; POWER crosses it once, GAS twice, WATER not at all.</summary>
    Private Shared Function PipeDrawing() As Document
        Dim doc As Document = NewDrawingWithLayers("PIPE", "POWER", "GAS", "WATER")
        ' POWER rises from Z 5 to 7 and crosses Y 0 halfway, at Z 6. Each of GAS's two segments
        ' crosses at its midpoint, (55, 0) and (65, 0), at Z -3. WATER stays between Y 10 and 20.
        Draw(doc, Poly("PIPE", 0, 0, 0, 100, 0, 0), Poly("POWER", 20, -10, 5, 20, 10, 7),
             Poly("GAS", 50, -10, -2, 60, 10, -4, 70, -10, -2), Poly("WATER", 0, 10, 1, 100, 20, 1))
        Return doc
    End Function

    <Fact>
    Public Sub PointsAtIntersection_PointPerCrossingWithTheCrossingCurvesZGroupedByItsLayer()
        Dim doc As Document = PipeDrawing()
        ' The crossing layers are given as one semicolon-separated string.
        Dim m As New AcScriptObjects__Civil_CreatePointsAtIntersection With {.PipeCurveLayers = "PIPE", .CrossingCurveLayers = "POWER;GAS"}
        Assert.True(RunInEnglish(Function() m.createPointsAtIntersections(doc)).Ok)
        Dim pts As List(Of CogoPoint) = CogoPoints(doc)
        ' Each point takes the Z of the crossing curve, not the pipe's Z of 0.
        Assert.Equal({New Point3d(20, 0, 6), New Point3d(55, 0, -3), New Point3d(65, 0, -3)}, pts.Select(Function(p) p.Location))
        Assert.Equal({"POWER", "GAS", "GAS"}, pts.Select(Function(p) p.RawDescription))
        Assert.Equal({"POWER", "GAS", "GAS"}, pts.Select(Function(p) p.Layer))
        ' There is one group per crossing layer: POWER holds point 1 and GAS holds points 2 and 3.
        Assert.Equal({"GAS: 2,3", "POWER: 1"}, Groups(doc))
    End Sub

    <Fact>
    Public Sub PointsAtIntersection_NoCrossingOrNoPipeLeavesNothing()
        Dim doc As Document = PipeDrawing()
        Dim m As New AcScriptObjects__Civil_CreatePointsAtIntersection With {.PipeCurveLayers = "PIPE", .CrossingCurveLayers = "WATER"}
        Dim r As (Ok As Boolean, Text As String) = RunInEnglish(Function() m.createPointsAtIntersections(doc))
        Assert.False(r.Ok)
        ' WATER never meets the pipe, so the run fails and leaves no points.
        Assert.Contains("No intersection points found.", r.Text)
        m.PipeCurveLayers = "SEWER"
        r = RunInEnglish(Function() m.createPointsAtIntersections(doc))
        Assert.False(r.Ok)
        ' No SEWER layer exists, so no pipe curve is selected.
        Assert.Contains("No (valid) objects found on layer 'SEWER'.", r.Text)
        Assert.Empty(CogoPoints(doc))
        Assert.Empty(Groups(doc))
    End Sub

    ' ---- C3DPointGroupAddAlignmentName ----

    ''' <summary>The alignment "ROAD" on layer "ALIGN" from (0,0) to (100,0), and layers for points.</summary>
    Private Shared Function RoadDrawing() As Document
        Dim doc As Document = NewDrawingWithLayers("ALIGN", "PTS", "OTHER")
        ' The alignment runs along the X axis from 0 to 100, so a point's offset is its Y and
        ' anything past X 100 lies beyond its end.
        Draw(doc, New Alignment("ROAD", New Point3dCollection({New Point3d(0, 0, 0), New Point3d(100, 0, 0)})) With {.Layer = "ALIGN"})
        Return doc
    End Function

    Private Shared Sub AddPoints(doc As Document, layer As String, ParamArray pts As (Desc As String, X As Double, Y As Double)())
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim lt As LayerTable = tr.GetObject(doc.Database.LayerTableId, OpenMode.ForRead)
            For Each p As (Desc As String, X As Double, Y As Double) In pts
                ' Every point gets Z 5 and the layer looked up by name, which must already exist;
                ' Desc becomes the point's raw description.
                C3DTools.createC3DPoint(tr, CivilApplication.ActiveDocument, New Point3d(p.X, p.Y, 5), lt(layer), "", p.Desc)
            Next
            tr.Commit()
        End Using
    End Sub

    <Fact>
    Public Sub AlignmentPointGroups_OnlyPointsWithinTheToleranceJoinTheGroup()
        Dim doc As Document = RoadDrawing()
        ' On it, within 0.001 (+0.0001), just outside, past the end; then one on a layer not selected.
        AddPoints(doc, "PTS", ("WATER", 10, 0), ("WATER", 20, 0.001), ("WATER", 25, 0.0015), ("WATER", 150, 0))
        ' This point is at offset 0, yet it must stay out because only PTS is selected.
        AddPoints(doc, "OTHER", ("WATER", 30, 0))
        Dim m As New AcScriptObjects__Civil_C3DPointGroupAddAlignmentName With {.AlignmentLayers = "ALIGN", .C3DPointtLayers = "PTS"}
        Dim r As (Ok As Boolean, Text As String) = RunInEnglish(Function() m.addPointsToAlignmentGroups(doc))
        Assert.True(r.Ok)
        ' Only the first two points, at offsets 0 and 0.001, count, and the group name joins the
        ' raw description and the alignment name with "_".
        Assert.Contains("Points matching to alignments: 2", r.Text)
        Assert.Equal({"WATER_ROAD: 1,2"}, Groups(doc))
    End Sub

    <Fact>
    Public Sub AlignmentPointGroups_NamingChoicesGiveTheGroupNamesTheyPromise()
        Dim doc As Document = RoadDrawing()
        ' Point 1 has the description WATER and point 2 an empty one.
        AddPoints(doc, "PTS", ("WATER", 10, 0), ("", 20, 0))
        Dim m As New AcScriptObjects__Civil_C3DPointGroupAddAlignmentName With {.AlignmentLayers = "ALIGN", .C3DPointtLayers = "PTS"}
        ' All four namings run on the same drawing, so their groups accumulate and the final list
        ' shows every one of them.
        For Each naming As String In {"Point-RawDescription + Alignment-Name", "Point-Layer + Alignment-Name",
                                      "Point-RawDescription + Alignment-Layer", "Point-Layer + Alignment-Layer"}
            ' Description plus alignment name gives WATER_ROAD for point 1 and ROAD for point 2.
            ' The layer-based choices use PTS for both points, so PTS_ROAD and PTS_ALIGN each hold
            ' 1 and 2.
            m.C3DPointGroupLayerNaming = naming
            Assert.True(RunInEnglish(Function() m.addPointsToAlignmentGroups(doc)).Ok)
        Next
        ' An empty raw description leaves the other part alone, without the separator.
        Assert.Equal({"ALIGN: 2", "PTS_ALIGN: 1,2", "PTS_ROAD: 1,2", "ROAD: 2", "WATER_ALIGN: 1", "WATER_ROAD: 1"}, Groups(doc))
    End Sub

End Class
