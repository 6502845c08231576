' Reads measuring points from an Excel worksheet and, for each depth column with a filled cell,
' inserts a labelled block at the point's base elevation plus that depth and draws a square around
' it. Both go on a layer named after the cell's contamination type and the depth.
' layerContamination drives the whole run inside one document lock and transaction.
' getColumnNumbers supplies each column's depth, getColorsFromExcel each type's layer color, and
' getGridRotation the square rotation taken from a grid line; drawSquare and convertOffsetString
' build the geometry and layer names. Sample points and block insertion come from helpers of
' AcScriptObjects__Civil_Geologie_SchichtUnterkanten, and the transaction is committed only when
' the run ends with Result still True.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports CBox_BASEGlobalTools.CBoxToolsCAD
Imports Autodesk.AutoCAD.Runtime
Imports System.ComponentModel
Imports System.Drawing.Design
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOAcadConn
Imports CBoxToolsCivil3D
Imports OfficeOpenXml
Imports System.IO

''' <summary>
''' Function helps to detect Contamination levels in the ground. Approach new.
''' </summary>
<Serializable()> Public Class AcScriptObjects__Civil_Geologie_SchichtKontamination
    Inherits CBoxBase

#Region "BASE Module Infos"

    ''' <summary>
    ''' Both language branches return the same text, so the name shown does not change with the UI
    ''' language.
    ''' </summary>
    Public Overrides ReadOnly Property AcScriptItemName As String
        Get
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return "Geologie Schichtkontamination"
            Else
                Return "Geologie Schichtkontamination"
            End If
        End Get
    End Property
    Public Overrides ReadOnly Property AcScriptItemDescription As String
        Get
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return Me.AcScriptItemGroupName & ": " & vbCrLf & "Geologie Schichtkontamination"
            Else
                Return Me.AcScriptItemGroupName & ": " & vbCrLf & "Geologie Schichtkontamination"
            End If
        End Get
    End Property
    Public Overrides ReadOnly Property AcScriptItemGroupName As String
        Get
            ' The group name is looked up by the numeric language code, so this module is listed
            ' in the same group as the other civil modules.
            Return CBox_BASEGlobalTools.CBoxToolsCAD.CBoxConstants.CBoxGroupName_CIVIL(CBoxBase.LanguageCodeAsInt)
        End Get
    End Property
    Public Overrides ReadOnly Property AcScriptItemEnabled As Boolean
        Get
            Return True
        End Get
    End Property
    Public Overrides ReadOnly Property AcScriptItemName_DISPLAY As String
        Get
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return "Geologie Schichtkontamination"
            Else
                Return "Geologie Schichtkontamination"
            End If
        End Get
    End Property
    ''' <summary>
    ''' Only the German branch carries a description; every other language gets an empty string.
    ''' </summary>
    Public Overrides Function AcScriptItemDescriptionsLong() As String
        Dim TmpText As String = ""
        If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
            TmpText = "Liest Messpunktdaten aus einer Excel Tabelle aus, und fügt für jeden Messpunkt jeweils Blöcke ein. Die Blöcke werden für jeden Punk "
            TmpText += vbCrLf & "an jedem in der Tabelle angegebenen Tiefenversatz eingefügt. Zusätzlich wird um jeden Block ein Quadrat gezeichnet, dessen Rotation der "
            TmpText += vbCrLf & "Rotation von gegebenen Rasterlinien in der Zeichnung entspricht."
            TmpText += vbCrLf & "Die Blöcke und Quadrate werden auf Layer gesetzt, deren Namen die Tiefe und Kontaminationsart enthalten."
        Else
            TmpText = ""
        End If
        Return TmpText
    End Function
    Public Overrides ReadOnly Property ModuleLimitedToCompanies As String
        Get
            Return "TORTERIO_*,NORDELIN"
        End Get
    End Property
    Public Overrides ReadOnly Property DateFunctionIntroduction As String
        Get
            Return "2023-04-27"
        End Get
    End Property
    Public Overrides ReadOnly Property DateFunctionLastUpdate As String
        Get
            Return "2023-04-27"
        End Get
    End Property
#End Region

#Region "BASE Module Init"
    ''' <summary>
    ''' No setup is done here: the Try only wraps an assignment, so the result is always True.
    ''' </summary>
    Public Overrides Function initAssembly(Path As String) As Boolean
        Dim Result As Boolean = False
        Try
            Result = True
        Catch ex As System.Exception
            Debug.Print("")
        End Try
        Return Result
    End Function
#End Region

#Region "BASE Module Main-Function"
    ''' <summary>
    ''' TmpResult starts as True, so the call to layerContamination is the path that actually runs.
    ''' </summary>
    Public Overrides Function executeFunction(ByVal AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document) As Boolean
        Dim TmpResult As Boolean = True
        If TmpResult = True Then
            Using TrAct As Transaction = Nothing,
                        DocLock As DocumentLock = Nothing
                Try
                    ' The lock and transaction used for drawing are opened inside
                    ' layerContamination; any exception escaping it is reported here and makes the
                    ' result False.
                    TmpResult = layerContamination(AcadDoc)
                Catch ex As System.Exception
                    If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        TORTERIOMessaging.MessageAdd2("Fehler", ex, TORTERIOMessaging.MsgTypes.Err)
                    Else
                        TORTERIOMessaging.MessageAdd2("Error", ex, TORTERIOMessaging.MsgTypes.Err)
                    End If
                    TmpResult = False
                End Try
            End Using
        Else
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                TORTERIOMessaging.MessageAdd2("Modul nicht aktiviert (" & Me.TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ").", , TORTERIOMessaging.MsgTypes.Err)
            Else
                TORTERIOMessaging.MessageAdd2("Module not activated (" & Me.TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ").", , TORTERIOMessaging.MsgTypes.Err)
            End If
            TmpResult = False
        End If
        Return TmpResult
    End Function
#End Region

    ''' <summary>
    ''' The block name is fixed and not exposed as a property, so every run inserts this block
    ''' definition.
    ''' </summary>
    Private pBlockNameInsert As String = "HMK13"
    Private pAttNameLabel As String = "BEZ"
    Private pAttNameHeight As String = "HOEHE"
    Private pFilePathExcel As String = ""
    Private pExcelSheetName As String = ""
    Private pExcelSheetNameColors As String = ""
    Private pExcelLayerFIlter As String = "*"
    Private pColumnHeaderZ As String = "Z"
    Private pColumnHeaderLowerEdge As String = "UK"
    ''' <summary>
    ''' Row of the main worksheet whose numeric cells give the depth offset of each column; exposed
    ''' as RowLayerHeader.
    ''' </summary>
    Private pRowNumberLayerHeader As Integer = 1
    Private pRowNumberUKHeader As Integer = 2
    ''' <summary>
    ''' Column passed to getSamplePoints to locate the point labels; exposed as FirstColumn.
    ''' </summary>
    Private pFirstColumn As Integer = 1
    Private pLayerNameGrid As String = ""
    Private pLayerPrefix As String = "UK_"
    Private pLayerNameBaseBlocks As String = "Gelände"
    ''' <summary>
    ''' Full edge length of each square in drawing units, not half of it; exposed as GridSize.
    ''' </summary>
    Private pGridSquareSize As Double = 18

    Private Function layerContamination(ByRef AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document) As Boolean
        Dim Result As Boolean = True

        ' A blank or missing path stops the run before the document is locked, so nothing is
        ' opened or drawn.
        If String.IsNullOrWhiteSpace(Me.ExcelFilePath) OrElse Not File.Exists(Me.ExcelFilePath) Then
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                TORTERIOMessaging.MessageAdd2("Excel Datei '" & Me.ExcelFilePath & "' existiert nicht, Funktion abgebrochen", , TORTERIOMessaging.MsgTypes.Err)
            Else
                TORTERIOMessaging.MessageAdd2("Excel file at '" & Me.ExcelFilePath & "' doesn't exist, function stopped.", , TORTERIOMessaging.MsgTypes.Err)
            End If
            Result = False
        End If

        If Result = True Then
            Dim TmpDb As Database = AcadDoc.Database
            Using DocLock As DocumentLock = AcadDoc.LockDocument,
                        TrAct As Transaction = AcadDoc.Database.TransactionManager.StartTransaction
                Dim Edi As Editor = AcadDoc.Editor

                Try

                    Dim MS As BlockTableRecord = TORTERIOAcTools.getModelSpace(TrAct, TmpDb, OpenMode.ForWrite)
                    Dim BlockId As ObjectId = ObjectId.Null

                    BlockId = CBoxToolsCAD.getBlockDefByBlockName(Me.pBlockNameInsert, True, True, TmpDb, TrAct)

                    ' A missing block only sets Result to False: the sheet is still processed, but
                    ' the commit below is skipped, so nothing created in this run is kept.
                    If BlockId = Nothing OrElse BlockId.IsValid = False Then
                        If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                            TORTERIOMessaging.MessageAdd2("Der Block '" & Me.pBlockNameInsert & "' existiert nicht, Funktion abgebrochen", , TORTERIOMessaging.MsgTypes.Err)
                        Else
                            TORTERIOMessaging.MessageAdd2("Block '" & Me.pBlockNameInsert & "' doesn't exist, function stopped.", , TORTERIOMessaging.MsgTypes.Err)
                        End If
                        Result = False
                    End If

                    Using ExcelFile As ExcelPackage = New ExcelPackage(New FileInfo(Me.ExcelFilePath))
                    ' Each sample point supplies the Name, Row, X, Y and BaseZ used below; when
                    ' none are found, only a message is written and the empty transaction is still
                    ' committed.
                    Dim SamplePoints As List(Of AcScriptObjects__Civil_Geologie_SchichtUnterkanten.ExcelSchichtTestPunkt) = AcScriptObjects__Civil_Geologie_SchichtUnterkanten.getSamplePoints(ExcelFile, Me.ExcelSheetName, Me.FirstColumn)

                    If SamplePoints.Count > 0 Then

                        ' Maps worksheet column index to depth offset, e.g. a header cell of -1.5
                        ' in column 5 gives the entry 5 -> -1.5.
                        Dim ColumnNumbers As Dictionary(Of Integer, Double) = Me.getColumnNumbers(ExcelFile, Me.ExcelSheetName, Me.RowLayerHeader)
                        Dim WorkSheet As ExcelWorksheet = ExcelFile.Workbook.Worksheets(Me.ExcelSheetName)
                        ' Maps contamination type text to an RGB color; an empty map makes every
                        ' layer black.
                        Dim TextColors As Dictionary(Of String, System.Drawing.Color) = Me.getColorsFromExcel(ExcelFile)
                        Dim Rotation As Double = 0
                        ' When no grid line is found, Rotation keeps its initial 0, the squares
                        ' stay axis-aligned, and the run goes on after the message.
                        If Me.getGridRotation(TrAct, Edi, Me.LayerNameGrid, Rotation) = False Then
                            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                                TORTERIOMessaging.MessageAdd2("Keine Elemente auf Layer '" & Me.LayerNameGrid & "' gefunden. Quadrate werden ohne Rotation erstellt.", , TORTERIOMessaging.MsgTypes.Err)
                            Else
                                TORTERIOMessaging.MessageAdd2("Found no elements on layer '" & Me.LayerNameGrid & "'. Squares will not be rotated.", , TORTERIOMessaging.MsgTypes.Err)
                            End If
                        End If
                        ' Collects each sheet row whose block insertion failed, once per row, for
                        ' a single summary message after the loop.
                        Dim FailedRows As New List(Of Integer)
                        For Each SP As AcScriptObjects__Civil_Geologie_SchichtUnterkanten.ExcelSchichtTestPunkt In SamplePoints

                            For Each Layer As KeyValuePair(Of Integer, Double) In ColumnNumbers
                                Dim TypeLayerString As String = ""
                                Dim LabelText As String = SP.Name

                                ' An empty cell means no contamination at that depth for this
                                ' point, so neither a block nor a square is created there.
                                If WorkSheet.GetValue(SP.Row, Layer.Key) IsNot Nothing Then
                                    TypeLayerString = WorkSheet.GetValue(SP.Row, Layer.Key).ToString
                                    ' The depth offset is added to the point's base elevation:
                                    ' BaseZ 35.20 with offset -1.5 gives Z 33.70 and, with prefix
                                    ' "UK_" and cell text "Z2", the layer "UK_Z2_01_50".
                                    Dim TmpPos As Point3d = New Point3d(SP.X, SP.Y, SP.BaseZ + Layer.Value)
                                    Dim TmpOffsetString As String = Me.convertOffsetString(Layer.Value)
                                    Dim TmpLayerName As String = Me.LayerPrefix & TypeLayerString & "_" & TmpOffsetString
                                    ' The point name is passed as the label and the computed
                                    ' elevation as the height value. A False result only records
                                    ' the row, and the square is still drawn.
                                    If AcScriptObjects__Civil_Geologie_SchichtUnterkanten.insertBlock(TrAct, MS, BlockId, LabelText, TmpPos.Z, TmpPos, TmpLayerName) = False Then
                                        If FailedRows.Contains(SP.Row) = False Then
                                            FailedRows.Add(SP.Row)
                                        End If
                                    End If
                                    ' The square is centred on the block position, at the same
                                    ' elevation, and rotated to match the grid.
                                    Dim TestSquare As Polyline3d = Me.drawSquare(TrAct, MS, TmpPos, Me.GridSize, Rotation)

                                    With TestSquare
                                        ' createLayer is called for the square's layer after
                                        ' insertBlock has received the same layer name; the layer
                                        ' record is then reopened for write to set its color.
                                        .LayerId = CBoxToolsCAD.createLayer(TrAct, MS.Database, TmpLayerName, False)
                                        Dim TmpLayerRecord As LayerTableRecord = TORTERIOAcTools.getLayerDef(TrAct, TmpDb, TmpLayerName, OpenMode.ForWrite)
                                        ' The lookup matches the cell text exactly. Because the
                                        ' layer name contains that text, every pass that recolors
                                        ' one layer applies the same color.
                                        If TextColors.ContainsKey(TypeLayerString) Then
                                            TmpLayerRecord.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(TextColors(TypeLayerString).R, TextColors(TypeLayerString).G, TextColors(TypeLayerString).B)
                                        Else
                                            TmpLayerRecord.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(0, 0, 0)
                                        End If

                                    End With
                                End If
                            Next
                        Next
                        ' Failed rows are reported once as a comma-separated list after all points
                        ' are done.
                        If FailedRows.Count > 0 Then
                            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                                TORTERIOMessaging.MessageAdd2("Attribute für Zeilen '" & String.Join(",", FailedRows) & "' konnten nicht korrekt ausgefüllt werden.", , TORTERIOMessaging.MsgTypes.Err)
                            Else
                                TORTERIOMessaging.MessageAdd2("Attributes for rows '" & String.Join(",", FailedRows) & "' could not be filled correctly.", , TORTERIOMessaging.MsgTypes.Err)
                            End If
                        End If


                    Else
                        If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                            TORTERIOMessaging.MessageAdd2("Keine Werte in der Excel Tabelle gefunden.", , TORTERIOMessaging.MsgTypes.Err)
                        Else
                            TORTERIOMessaging.MessageAdd2("Could not find valid values in the Excel file.", , TORTERIOMessaging.MsgTypes.Err)
                        End If
                    End If
                    End Using

                    ' The commit depends only on Result, which is False only when the block was
                    ' not found. Skipping the commit lets the transaction abort on disposal.
                    If Result = True Then
                        TrAct.Commit()
                    End If

                Catch ex As System.Exception
                    ' Any exception lands here before the commit, so the transaction is disposed
                    ' uncommitted and all entities and layers from this run are rolled back.
                    If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        TORTERIOMessaging.MessageAdd2("Funktion fehlgeschlagen", ex, TORTERIOMessaging.MsgTypes.Err)
                    Else
                        TORTERIOMessaging.MessageAdd2("Error running function", ex, TORTERIOMessaging.MsgTypes.Err)
                    End If
                    Result = False
                End Try
            End Using

        End If
        Return Result
    End Function

    ''' <summary>
    ''' Scans every used column of one row and keeps the columns whose cell parses as a number, so
    ''' the label column and text headers drop out. A missing worksheet returns an empty map, and
    ''' then no blocks are inserted.
    ''' </summary>
    Private Function getColumnNumbers(ByVal ExcelFile As ExcelPackage, ByVal WorkSheetName As String, ByVal RowNumber As Integer) As Dictionary(Of Integer, Double)
        Dim Result As New Dictionary(Of Integer, Double)

        Dim WorkSheet As ExcelWorksheet
        WorkSheet = ExcelFile.Workbook.Worksheets(WorkSheetName)
        If WorkSheet Is Nothing = False Then
            ' The column count comes from the sheet's used range, so depth columns past the last
            ' used cell are never read.
            Dim NumCols As Integer = WorkSheet.Dimension.End.Column
            For ColNumber As Integer = 1 To NumCols
                Try
                    Dim CellValue As Object = WorkSheet.GetValue(RowNumber, ColNumber)

                    If CellValue IsNot Nothing Then
                        Dim CellText As String = CellValue.ToString
                        ' IsNumeric and Double.Parse use the current culture, so whether "1,5" or
                        ' "1.5" is read as a depth depends on the system's number format.
                        If IsNumeric(CellText) Then
                            Result.Add(ColNumber, Double.Parse(CellText))
                        End If
                    End If

                Catch ex As System.Exception
                    ' An error in one cell is reported, and the scan continues with the next
                    ' column.
                    If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        TORTERIOMessaging.MessageAdd2("Fehler beim Auslesen der Excel Tabelle.", ex, TORTERIOMessaging.MsgTypes.Err)
                    Else
                        TORTERIOMessaging.MessageAdd2("An Error occurred while reading the Excel file.", ex, TORTERIOMessaging.MsgTypes.Err)
                    End If
                End Try
            Next
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Returns True and sets ReturnAngle from the first plain Line found on the grid layer;
    ''' otherwise ReturnAngle is left as the caller passed it. A square looks the same after a
    ''' quarter turn, so a line from either grid direction gives the same outline.
    ''' </summary>
    Private Function getGridRotation(ByRef TrAct As Transaction, ByRef Editor As Editor, GridLayerName As String, ByRef ReturnAngle As Double) As Boolean
        Dim Found As Boolean = False
        Dim TmpSSet As SelectionSet = TORTERIOAcTools.getSelectionSet(Editor, GridLayerName, True, False, "")
        Dim TmpObjectCollection As DBObjectCollection = TORTERIOAcTools.SelectionSet_to_DBObjectCollection(TmpSSet, TrAct, OpenMode.ForRead)
        If TmpObjectCollection Is Nothing = False Then
            For Each TmpEnt As DBObject In TmpObjectCollection
                ' The exact-type comparison skips classes derived from Line as well as polylines,
                ' arcs and other entities on the layer.
                If TmpEnt.GetType.Equals(GetType(Line)) Then
                    Dim TmpLine As Line = TmpEnt
                    ' Line.Angle is the direction in the XY plane in radians, measured
                    ' counterclockwise from the X axis.
                    ReturnAngle = TmpLine.Angle
                    Found = True
                    Exit For
                End If
            Next
        End If
        Return Found
    End Function

    ''' <summary>
    ''' Builds a closed, flat 3D polyline square of edge length Size around Position, turned by
    ''' Rotation about the vertical axis through Position, and returns it already added to Space and
    ''' the transaction.
    ''' </summary>
    Private Function drawSquare(ByRef TrAct As Transaction, ByRef Space As BlockTableRecord, Position As Point3d, Size As Double, Rotation As Double) As Polyline3d

        Dim Rectangle As Polyline3d = New Polyline3d
        ' The polyline is added to the space and the transaction before any vertex is appended, so
        ' the vertices are created as database-resident children of it.
        Space.AppendEntity(Rectangle)
        TrAct.AddNewlyCreatedDBObject(Rectangle, True)
        Try
            Dim VertexCollection As Point3dCollection = New Point3dCollection
            ' Corners go top-left, top-right, bottom-right, bottom-left. Position (100,200), Size
            ' 18 and Rotation 0 give (91,209), (109,209), (109,191), (91,191); at a quarter turn,
            ' (91,209) moves to (91,191).
            VertexCollection.Add(New Point3d(Position.X - Size / 2, Position.Y + Size / 2, Position.Z).TransformBy(Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Position)))
            VertexCollection.Add(New Point3d(Position.X + Size / 2, Position.Y + Size / 2, Position.Z).TransformBy(Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Position)))
            VertexCollection.Add(New Point3d(Position.X + Size / 2, Position.Y - Size / 2, Position.Z).TransformBy(Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Position)))
            VertexCollection.Add(New Point3d(Position.X - Size / 2, Position.Y - Size / 2, Position.Z).TransformBy(Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Position)))

            Rectangle.AppendVertex(New PolylineVertex3d(VertexCollection.Item(0)))
            Rectangle.AppendVertex(New PolylineVertex3d(VertexCollection.Item(1)))
            Rectangle.AppendVertex(New PolylineVertex3d(VertexCollection.Item(2)))
            Rectangle.AppendVertex(New PolylineVertex3d(VertexCollection.Item(3)))
            Rectangle.Closed = True
        Catch ex As System.Exception
            ' On failure the partly built polyline is disposed and Nothing is returned to the
            ' caller.
            If Rectangle.IsErased = False Then
                Rectangle.Dispose()
            End If
            Rectangle = Nothing
        End Try

        Return Rectangle
    End Function

    Private Function convertOffsetString(Offset As Double) As String
        ' The sign is dropped and two decimals are kept, with at least two integer digits.
        ' The invariant culture's dot becomes "_" in every language: -1.5 and +1.5 both give
        ' "01_50", 0.25 gives "00_25" and 123.4 gives "123_40".
        Return Math.Abs(Offset).ToString("00.00", Globalization.CultureInfo.InvariantCulture).Replace(".", "_")
    End Function


    ''' <summary>
    ''' Reads the colors worksheet: column 1 holds the type text and column 2 an "R,G,B" or "R;G;B"
    ''' triple. Rows with an empty first cell are skipped, and a missing worksheet yields an empty
    ''' map with a message.
    ''' </summary>
    Private Function getColorsFromExcel(ByVal ExcelFile As OfficeOpenXml.ExcelPackage) As Dictionary(Of String, System.Drawing.Color)
        Dim Result As New Dictionary(Of String, System.Drawing.Color)
        Dim WorkSheet As ExcelWorksheet
        WorkSheet = ExcelFile.Workbook.Worksheets(ExcelSheetNameColors)
        If WorkSheet Is Nothing = False Then
            Dim MaxRow As Integer = WorkSheet.Dimension.End.Row

            For RowNumber As Integer = 1 To MaxRow
                If WorkSheet.GetValue(RowNumber, 1) IsNot Nothing Then
                    ' A type without a color cell gets black.
                    Dim Color As System.Drawing.Color = System.Drawing.Color.Black
                    If WorkSheet.GetValue(RowNumber, 2) IsNot Nothing Then
                        ' Commas are turned into semicolons before splitting, so "255,128,0" and
                        ' "255;128;0" both give orange. Non-integer parts or values outside 0 to
                        ' 255 throw.
                        Dim RGBStrings As String() = WorkSheet.GetValue(RowNumber, 2).ToString.Replace(",", ";").Split(";"c)
                        Color = System.Drawing.Color.FromArgb(Integer.Parse(RGBStrings(0)), Integer.Parse(RGBStrings(1)), Integer.Parse(RGBStrings(2)))
                    End If
                    ' A type listed twice makes Add throw. Nothing here catches it, so the error
                    ' ends the whole run in layerContamination's handler without a commit.
                    Result.Add(WorkSheet.GetValue(RowNumber, 1).ToString, Color)
                End If
            Next

        Else
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                TORTERIOMessaging.MessageAdd2("Keine Farbtabelle unter dem Namen '" & ExcelSheetNameColors & "' gefunden.", , TORTERIOMessaging.MsgTypes.Err)
            Else
                TORTERIOMessaging.MessageAdd2("Found no colortable with the name'" & ExcelSheetNameColors & "'.", , TORTERIOMessaging.MsgTypes.Err)
            End If
        End If

        Return Result
    End Function


#Region "BASE Module Properties"
    ''' <summary>
    ''' Only existence is checked before opening, so any file that exists is passed to the Excel
    ''' reader.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Exceldatei Pfad")>
    <Description("Absoluter Pfad der auszuwertenden Excel Datei." & vbCrLf)>
    <Category("Function-Details")>
    <Editor(GetType(CBoxTypeConverters.FileSelectTypeEditor_XLSX_OPEN), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property ExcelFilePath As String
        Get
            Return Me.pFilePathExcel
        End Get
        Set(ByVal value As String)
            Me.pFilePathExcel = value
        End Set
    End Property
    ''' <summary>
    ''' The same sheet supplies the sample points, the depth header row and the contamination cells.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Excel Arbeitsblatt Name")>
    <Description("Name des auszuwertenden Arbeitsblatts in der Excel Datei." & vbCrLf)>
    <Category("Function-Details")>
    Public Property ExcelSheetName As String
        Get
            Return Me.pExcelSheetName
        End Get
        Set(ByVal value As String)
            Me.pExcelSheetName = value
        End Set
    End Property

    ''' <summary>
    ''' Its type names must match the contamination cell texts exactly for a layer to get a color
    ''' other than black.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Excel Arbeitsblatt Farben Name")>
    <Description("Name des Arbeitsblatts welches die Farbwärte enthält." & vbCrLf)>
    <Category("Function-Details")>
    Public Property ExcelSheetNameColors As String
        Get
            Return Me.pExcelSheetNameColors
        End Get
        Set(ByVal value As String)
            Me.pExcelSheetNameColors = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to getSamplePoints as the column holding point labels.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Excelspalte: Punktbezeichnung")>
    <Description("Spalte im Arbeitsblatt, welche die Bezeichnung der Messpunkte beinhaltet." & vbCrLf)>
    <Category("Function-Details")>
    Public Property FirstColumn As Integer
        Get
            Return Me.pFirstColumn
        End Get
        Set(ByVal value As Integer)
            Me.pFirstColumn = value
        End Set
    End Property

    ''' <summary>
    ''' Only numeric cells in this row count as depth columns; each one is parsed as a depth offset.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Excelzeile: Tiefenversatz")>
    <Description("Zeile im Arbeitsblatt, welche die Werte der Tiefenversätze enthält" & vbCrLf)>
    <Category("Function-Details")>
    Public Property RowLayerHeader As Integer
        Get
            Return Me.pRowNumberLayerHeader
        End Get
        Set(ByVal value As Integer)
            Me.pRowNumberLayerHeader = value
        End Set
    End Property

    ''' <summary>
    ''' Only the first plain Line on this layer is used for the rotation.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Layername Grundraster")>
    <Description("Layer auf dem sich der Grundraster der Zeichnung befindet." & vbCrLf &
                 "Es wird angenommen, dass der Raster aus Linien besteht und alle Elemente auf dem Layer Teil des Rasters sind." & vbCrLf)>
    <Category("Function-Details")>
    Public Property LayerNameGrid As String
        Get
            Return Me.pLayerNameGrid
        End Get
        Set(value As String)
            Me.pLayerNameGrid = value
        End Set
    End Property
    ''' <summary>
    ''' Full edge length of each square around a sample point.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Quadratgroesse")>
    <Description("Größe der Quadrate welche für die DGM Erstellung an jedem Punkt eingesetzt werden." & vbCrLf)>
    <Category("Function-Details")>
    Public Property GridSize As Double
        Get
            Return Me.pGridSquareSize
        End Get
        Set(value As Double)
            Me.pGridSquareSize = value
        End Set
    End Property

    ''' <summary>
    ''' Placed in front of the contamination type and depth string in every layer name created by
    ''' the run.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Layer Prefix")>
    <Description("Layer Prefix für Layer in welche Blöcke eingesetzt werden." & vbCrLf)>
    <Category("Function-Details")>
    Public Property LayerPrefix As String
        Get
            Return Me.pLayerPrefix
        End Get
        Set(value As String)
            Me.pLayerPrefix = value
        End Set
    End Property
#End Region

End Class
