' Geology from Excel. Lower edges (SchichtUnterkanten.layerLowerEdge), contamination
' (SchichtKontamination.executeFunction, which has no licence check) and contamination table blocks
' (SchichtKontaminationTabellenBlock.layerContamination). Each test writes its .xlsx with EPPlus.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports OfficeOpenXml
Imports TORTERIO.TORTERIOAcadConn
Imports Xunit

''' <summary>
''' Drives three geology modules against Excel workbooks built on the fly and checks the AutoCAD
''' drawing they leave behind. Each test writes its sheets through Workbook into a temporary folder
''' for this instance, builds a drawing with GeologyDrawing, and runs a module inside RunInEnglish
''' or RunIn. It then reads model space back through Blocks, InModelSpace, AssertSquare and
''' getLayerDef. The constructor creates the folder in pDir and Dispose removes it with every file
''' in it, so the workbooks a test writes go away with the test. The error cases check both the
''' reported text and that the drawing still holds only the grid line.
''' </summary>
Public Class GeologyTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder from a fresh
    ''' GUID and no two tests share workbook files.
    ''' </summary>
    Private ReadOnly pDir As String = Path.Combine(Path.GetTempPath, "geo_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(pDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive flag deletes the folder along with every workbook written into it; without
        ' it the call would fail on a folder that isn't empty.
        Directory.Delete(pDir, True)
    End Sub

    ''' <summary>Writes a workbook with the named sheets; Nothing leaves a cell empty.</summary>
    Private Function Workbook(ParamArray sheets As (Name As String, Cells As Object(,))()) As String
        ' Each workbook gets its own GUID name, so one test can write several files into the
        ' shared folder without overwriting any of them.
        Dim file As String = Path.Combine(pDir, Guid.NewGuid.ToString("N") & ".xlsx")
        Using pck As New ExcelPackage
            For Each s In sheets
                Dim ws As ExcelWorksheet = pck.Workbook.Worksheets.Add(s.Name)
                For r As Integer = 0 To s.Cells.GetUpperBound(0)
                    For c As Integer = 0 To s.Cells.GetUpperBound(1)
                        ' The array is zero-based while EPPlus cells are one-based, hence the +1:
                        ' Cells(0, 4) lands in E1 and Cells(2, 0) in A3. Skipping Nothing leaves
                        ' the cell truly empty, which is how a test models a missing value such as
                        ' P2's Ton lower edge.
                        If s.Cells(r, c) IsNot Nothing Then ws.Cells(r + 1, c + 1).Value = s.Cells(r, c)
                    Next
                Next
            Next
            pck.SaveAs(New FileInfo(file))
        End Using
        Return file
    End Function

    ''' <summary>A fresh drawing with the blocks HMK13 and GeoSchuerfTabelle and a grid line at 30° on "Raster".</summary>
    Private Shared Function GeologyDrawing(Optional withBlocks As Boolean = True) As Document
        Dim doc As Document = NewDrawing()
        If withBlocks Then
            ' HMK13 carries the attributes BEZ and HOEHE that the lower-edge and contamination
            ' tests read back through Blocks.
            DefineBlock(doc, "HMK13", New Line(New Point3d(-1, 0, 0), New Point3d(1, 0, 0)), Att("BEZ", 1.5, 0.5), Att("HOEHE", 1.5, -1))
            ' The lowest attribute of GeoSchuerfTabelle, S04, sits 2.5 below its top line, which
            ' is the step the table-block test expects between stacked blocks.
            DefineBlock(doc, "GeoSchuerfTabelle", New Line(Point3d.Origin, New Point3d(20, 0, 0)),
                        Att("S01", 0.5, -1), Att("S02", 5, -1), Att("S03", 10, -1), Att("S04", 0.5, -2.5))
        End If
        ' The grid line runs from the origin at 30° (cos 30° ≈ 0.866, sin 30° = 0.5, length 100)
        ' on the layer the modules get as LayerNameGrid, and AssertSquare expects squares turned
        ' by the same angle. When blocks are left out it is the only entity drawn, which the error
        ' test counts on.
        Draw(doc, New Line(Point3d.Origin, New Point3d(100 * Math.Cos(Math.PI / 6), 100 * Math.Sin(Math.PI / 6), 0)) With {.Layer = "Raster"})
        Return doc
    End Function

    Private Shared Function Att(tag As String, x As Double, y As Double) As AttributeDefinition
        Return New AttributeDefinition With {.Tag = tag, .Position = New Point3d(x, y, 0), .Height = 0.8}
    End Function

    ''' <summary>Each block reference as "layer position TAG=value ...".</summary>
    Private Shared Function Blocks(doc As Document) As List(Of String)
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            ' Point3d.ToString supplies the "(x,y,z)" part and the attributes follow the
            ' reference's own order, so the expected strings depend on both. The transaction is
            ' only read from and is never committed.
            Return InModelSpace(Of BlockReference)(doc).Select(Function(b) b.Layer & " " & b.Position.ToString & " " &
                String.Join(" ", b.AttributeCollection.Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), AttributeReference)).
                                 Select(Function(a) a.Tag & "=" & a.TextString))).ToList
        End Using
    End Function

    ''' <summary>Asserts a closed square of the size around the centre, turned 30°.</summary>
    Private Shared Sub AssertSquare(sq As Polyline3d, layer As String, center As Point3d, size As Double)
        Assert.Equal(layer, sq.Layer)
        Assert.True(sq.Closed)
        Dim pts As New Point3dCollection
        sq.GetStretchPoints(pts)
        Assert.Equal(4, pts.Count)
        Dim a As Double = Math.PI / 6, h As Double = size / 2
        ' The first corner is the square's offset (-h, +h) from the centre, rotated by 30°. For
        ' size 10, h = 5 gives (cx - 4.33 - 2.5, cy - 2.5 + 4.33) = (cx - 6.83, cy + 1.83).
        Dim first As New Point3d(center.X - h * Math.Cos(a) - h * Math.Sin(a), center.Y - h * Math.Sin(a) + h * Math.Cos(a), center.Z)
        Assert.True(pts(0).DistanceTo(first) < 0.000001, pts(0).ToString)
        ' The third stretch point must be the first corner mirrored through the centre, (cx +
        ' 6.83, cy - 1.83) for size 10. Together with the count of four, this fixes both the size
        ' and the turn of the square.
        Assert.True(pts(2).DistanceTo(center + center.GetVectorTo(first) * -1) < 0.000001, pts(2).ToString)
    End Sub

    Private Function LowerEdgeSheet() As String
        ' Row 1 names a soil layer above each OK/UK column pair and row 2 labels the pair. Each
        ' data row holds the name, X, Y, ground level, and then the pairs.
        Return Workbook(("Punkte", New Object(,) {
            {Nothing, Nothing, Nothing, Nothing, "Sand", Nothing, "Ton", Nothing},
            {Nothing, Nothing, Nothing, Nothing, "OK", "UK", "OK", "UK"},
            {"P1", 100, 200, 50, 49, 48, 48, 45},
            {"P2", 130, 200, 51, 50, 49.5, 49.5, Nothing}}))
    End Function

    Private Shared Function LowerEdgeModule(file As String) As AcScriptObjects__Civil_Geologie_SchichtUnterkanten
        ' GridSize sets the side of each square (10 here, as AssertSquare checks), and the filter
        ' "S*" admits Sand but not Ton.
        Return New AcScriptObjects__Civil_Geologie_SchichtUnterkanten With {
            .ExcelFilePath = file, .ExcelSheetName = "Punkte", .ExcelLayerFilter = "S*", .LayerNameGrid = "Raster", .GridSize = 10}
    End Function

    <Fact>
    Public Sub LowerEdgesGiveBaseBlocksAndLowerEdgeBlocksWithTurnedSquares()
        Dim doc As Document = GeologyDrawing()
        Dim m = LowerEdgeModule(LowerEdgeSheet())
        Dim res = RunInEnglish(Function() m.layerLowerEdge(doc))
        Assert.True(res.Ok, res.Text)
        ' "Ton" fails the filter "S*": only the Sand lower edges are placed.
        Assert.Equal({"Gelände (100,200,50) BEZ=P1 HOEHE=50", "Gelände (130,200,51) BEZ=P2 HOEHE=51",
                      "UK_Sand (100,200,48) BEZ=Sand HOEHE=48", "UK_Sand (130,200,49.5) BEZ=Sand HOEHE=49.5"}, Blocks(doc))
        ' Each placed lower edge also gets one square, centred on it at the UK height and on the
        ' same UK_ layer as its block. The blocks themselves come first as one ground block on
        ' Gelände per point and then one per lower edge, with BEZ holding the layer name and HOEHE
        ' the UK value.
        Dim squares As List(Of Polyline3d) = InModelSpace(Of Polyline3d)(doc)
        Assert.Equal(2, squares.Count)
        AssertSquare(squares(0), "UK_Sand", New Point3d(100, 200, 48), 10)
        AssertSquare(squares(1), "UK_Sand", New Point3d(130, 200, 49.5), 10)

        ' A description written right above the lower-edge column names that column's layer.
        Dim doc2 As Document = GeologyDrawing()
        ' Ton stands above the OK column only, so it gives neither a layer nor a square. The
        ' expected list holds just the ground block and one Sand block.
        Dim m2 = LowerEdgeModule(Workbook(("Punkte", New Object(,) {
            {Nothing, Nothing, Nothing, Nothing, "Ton", "Sand"},
            {Nothing, Nothing, Nothing, Nothing, "OK", "UK"},
            {"P1", 100, 200, 50, 49, 48}})))
        res = RunInEnglish(Function() m2.layerLowerEdge(doc2))
        Assert.True(res.Ok, res.Text)
        Assert.Equal({"Gelände (100,200,50) BEZ=P1 HOEHE=50", "UK_Sand (100,200,48) BEZ=Sand HOEHE=48"}, Blocks(doc2))
    End Sub

    <Fact>
    Public Sub ContaminationGivesABlockAndSquarePerDepthCellOnColouredLayers()
        Dim doc As Document = GeologyDrawing()
        ' Row 1 of Daten gives a depth per column, and each data cell names a contamination code
        ' at that depth. Farben maps each code to RGB text, split by commas in one row and by
        ' semicolons in the other.
        Dim file As String = Workbook(
            ("Daten", New Object(,) {{Nothing, Nothing, Nothing, Nothing, -0.5, -1.5},
                                     {"P1", 100, 200, 50, "A", "B"},
                                     {"P2", 130, 200, 51, "A", Nothing}}),
            ("Farben", New Object(,) {{"A", "255,0,0"}, {"B", "0;128;255"}}))
        Dim m As New AcScriptObjects__Civil_Geologie_SchichtKontamination With {
            .ExcelFilePath = file, .ExcelSheetName = "Daten", .ExcelSheetNameColors = "Farben", .LayerNameGrid = "Raster", .GridSize = 4}
        Dim res = RunInEnglish(Function() m.executeFunction(doc))
        Assert.True(res.Ok, res.Text)
        ' Each block sits at ground level plus the column depth: P1 at 50 gives 49.5 and 48.5, and
        ' P2 at 51 gives 50.5, while P2's empty second cell gives no block. The layer is UK_, the
        ' code, and the depth without its sign as two integer digits, "_" and two decimals, so 1.5
        ' becomes 01_50.
        Assert.Equal({"UK_A_00_50 (100,200,49.5) BEZ=P1 HOEHE=49.5", "UK_B_01_50 (100,200,48.5) BEZ=P1 HOEHE=48.5",
                      "UK_A_00_50 (130,200,50.5) BEZ=P2 HOEHE=50.5"}, Blocks(doc))
        Dim squares As List(Of Polyline3d) = InModelSpace(Of Polyline3d)(doc)
        Assert.Equal(3, squares.Count)
        ' GridSize 4 sets the square side; the second square belongs to P1's B cell at 48.5.
        AssertSquare(squares(1), "UK_B_01_50", New Point3d(100, 200, 48.5), 4)
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim a As LayerTableRecord = getLayerDef(tr, doc.Database, "UK_A_00_50", OpenMode.ForRead)
            Dim b As LayerTableRecord = getLayerDef(tr, doc.Database, "UK_B_01_50", OpenMode.ForRead)
            ' CInt on Red makes the array infer Integer, so the Byte channels widen and compare
            ' with the expected {255, 0, 0}.
            Assert.Equal({255, 0, 0}, {CInt(a.Color.Red), a.Color.Green, a.Color.Blue})
            Assert.Equal({0, 128, 255}, {CInt(b.Color.Red), b.Color.Green, b.Color.Blue})
        End Using
        ' Under de-DE the layers get the same names: "_" for the decimal separator, never ",".
        Dim docDe As Document = GeologyDrawing()
        ' The same module instance runs again on a fresh drawing, this time under the German
        ' culture.
        Dim resDe = RunIn("de-DE", Function() m.executeFunction(docDe))
        Assert.True(resDe.Ok, resDe.Text)
        Assert.Equal({"UK_A_00_50", "UK_B_01_50", "UK_A_00_50"}, InModelSpace(Of BlockReference)(docDe).Select(Function(b) b.Layer))
    End Sub

    <Fact>
    Public Sub TableBlocksPerRangeAreStackedByHeightAndColoured()
        Dim doc As Document = GeologyDrawing()
        ' Row 1 holds depths from 0.5 to 2.0 in steps of 0.5. P1's codes A, A, B, B form two runs
        ' and P2's single C forms one.
        Dim file As String = Workbook(
            ("Daten", New Object(,) {{Nothing, Nothing, Nothing, Nothing, 0.5, 1.0, 1.5, 2.0},
                                     {"P1", 100, 200, 50, "A", "A", "B", "B"},
                                     {"P2", 130, 200, 51, "C", Nothing, Nothing, Nothing}}),
            ("Farben", New Object(,) {{"A", "255,0,0"}, {"B", "0,0,255"}}))
        Dim m As New AcScriptObjects__Civil_Geologie_SchichtKontaminationTabellenBlock With {
            .ExcelFilePath = file, .ExcelSheetName = "Daten", .ExcelSheetNameColors = "Farben"}
        Dim res = RunInEnglish(Function() m.layerContamination(doc))
        ' Equal neighbouring codes merge into one block. S01 is the point, S02 the depth before
        ' the run (0.0 for the first), S03 the run's last depth and S04 the code, so A covers 0.0
        ' to 1 and B covers 1 to 2.
        Assert.True(res.Ok, res.Text)
        ' The block is 2.5 high: from its top line down to the S04 attribute, so P1's second block sits 2.5 lower.
        Assert.Equal({"Gelände (100,200,0) S01=P1 S02=0.0 S03=1 S04=A", "Gelände (100,197.5,0) S01=P1 S02=1 S03=2 S04=B",
                      "Gelände (130,200,0) S01=P2 S02=0.0 S03=0.5 S04=C"}, Blocks(doc))
        ' C has no colour entry: black.
        Assert.Equal({"255,0,0", "0,0,255", "0,0,0"},
                     InModelSpace(Of BlockReference)(doc).Select(Function(b) b.Color.Red & "," & b.Color.Green & "," & b.Color.Blue))
    End Sub

    <Fact>
    Public Sub MissingFileSheetOrBlockIsReportedAndChangesNothing()
        Dim file As String = LowerEdgeSheet()
        ' Each case is (workbook path, sheet name, whether the blocks are defined, expected
        ' message): a missing file, a missing sheet, and a drawing without HMK13.
        Dim cases = {(Path.Combine(pDir, "missing.xlsx"), "Punkte", True, "Excel file at '" & Path.Combine(pDir, "missing.xlsx") & "' doesn't exist, function stopped."),
                     (file, "Nope", True, "Sheet 'Nope' not found."),
                     (file, "Punkte", False, "The block 'HMK13' doesn't exist, function stopped.")}
        For Each c In cases
            ' Item3 False leaves both blocks undefined, so only the grid line is drawn.
            Dim doc As Document = GeologyDrawing(c.Item3)
            Dim m = LowerEdgeModule(c.Item1)
            m.ExcelSheetName = c.Item2
            Dim res = RunInEnglish(Function() m.layerLowerEdge(doc))
            Assert.False(res.Ok)
            Assert.Contains(c.Item4, res.Text)
            ' The single entity is the grid line from GeologyDrawing, so the failed run added
            ' nothing to model space.
            Assert.Single(InModelSpace(Of Entity)(doc))
            Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                ' getLayerDef yields Nothing for a layer that doesn't exist, so this shows that no
                ' lower-edge layer was created either.
                Assert.Null(getLayerDef(tr, doc.Database, "UK_Sand", OpenMode.ForRead))
            End Using
        Next
        ' A missing colour sheet is only reported: the contamination layers are then black.
        Dim doc2 As Document = GeologyDrawing()
        Dim k As New AcScriptObjects__Civil_Geologie_SchichtKontamination With {
            .ExcelFilePath = Workbook(("Daten", New Object(,) {{Nothing, Nothing, Nothing, Nothing, -1.0}, {"P1", 100, 200, 50, "A"}})),
            .ExcelSheetName = "Daten", .ExcelSheetNameColors = "Nope", .LayerNameGrid = "Raster"}
        Dim res2 = RunInEnglish(Function() k.executeFunction(doc2))
        Assert.True(res2.Ok, res2.Text)
        Assert.Contains("Found no colortable with the name'Nope'.", res2.Text)
        Using tr As Transaction = doc2.Database.TransactionManager.StartTransaction()
            Dim c As Autodesk.AutoCAD.Colors.Color = getLayerDef(tr, doc2.Database, "UK_A_01_00", OpenMode.ForRead).Color
            Assert.Equal({0, 0, 0}, {CInt(c.Red), c.Green, c.Blue})
        End Using
    End Sub

    <Fact>
    Public Sub RowsThatCannotBeReadAreNamed()
        Dim doc As Document = GeologyDrawing()
        ' After the two header rows the data sit in Excel rows 3 to 5. P2's UK cell holds text and
        ' so does P3's X.
        Dim m = LowerEdgeModule(Workbook(("Punkte", New Object(,) {
            {Nothing, Nothing, Nothing, Nothing, "Sand", Nothing},
            {Nothing, Nothing, Nothing, Nothing, "OK", "UK"},
            {"P1", 100, 200, 50, 49, 48},
            {"P2", 130, 200, 51, 50, "tief"},
            {"P3", "abc", 200, 51, 50, 49}})))
        Dim res = RunInEnglish(Function() m.layerLowerEdge(doc))
        Assert.True(res.Ok, res.Text)
        ' P3 in Excel row 5 can't be read as a point at all, so it gets neither a ground block nor
        ' a lower-edge block.
        Assert.Contains("Points in rows '5' could not be read correctly.", res.Text)
        ' P2 in row 4 keeps its ground block but loses its Sand lower edge, and the message names
        ' the column by its layer.
        Assert.Contains("Cell in row4 and column Sand could not be parsed.", res.Text)
        Assert.Equal({"Gelände (100,200,50) BEZ=P1 HOEHE=50", "Gelände (130,200,51) BEZ=P2 HOEHE=51",
                      "UK_Sand (100,200,48) BEZ=Sand HOEHE=48"}, Blocks(doc))
    End Sub

End Class
