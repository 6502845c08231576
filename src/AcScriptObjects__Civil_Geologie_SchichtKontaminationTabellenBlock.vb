' Reads sampling points and their per-depth contamination types from an Excel workbook through
' EPPlus, and draws each point as a column of attributed block references in AutoCAD model space.
' executeFunction calls getModuleIsEnabled and, only if that passes, calls layerContamination,
' which holds one document lock and one transaction for the whole run. Within that run,
' getColumnNumbers maps header columns to depths and getColorsFromExcel maps contamination names
' to RGB colors. getTableRows then folds each point's row into contiguous depth ranges, and
' insertBlock turns each range into one block placed below the previous one. The property-grid
' properties supply the workbook, sheet names, header row, block name and layer that the run
' reads, and the transaction is committed only when bReturn is still True.
Imports System.ComponentModel
Imports System.Drawing.Design

Imports Autodesk.Aec.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOAcadConn.Extensions_ClassDocument.AcadDocExt
Imports TORTERIO.TORTERIOAcadConn.Extensions_ClassDatabase.AcadDatabaseExt
Imports TORTERIO.TORTERIOAcadConn.Extensions_ClassPoint3d
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcTools
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOTools.TORTERIOStringLib
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging

Imports OfficeOpenXml
Imports System.Drawing
Imports System.Runtime.InteropServices

Imports TORTERIO.CBox.COntstant

Imports CBoxToolsCAD

<Serializable()>
Public Class AcScriptObjects__Civil_Geologie_SchichtKontaminationTabellenBlock
    Inherits CBoxBase
    '=================================================================================================================
    '
    '   Refers to CBoxBase, correct usage see there
    '
    '=================================================================================================================

    Private pBlockNameInsert As String = "GeoSchuerfTabelle"
    ''' <summary>
    ''' These four attribute tags are also the keys of every range dictionary built by getTableRows,
    ''' so insertBlock writes point name, start depth, end depth and contamination name to the tags
    ''' of the same names.
    ''' </summary>
    Private pAttNameColName As String = "S01"
    Private pAttNameColStart As String = "S02"
    Private pAttNameColEnd As String = "S03"
    Private pAttNameColColorName As String = "S04"
    Private pFilePathExcel As String = ""
    Private pExcelSheetName As String = ""
    Private pExcelSheetNameColors As String = ""
    Private pExcelLayerFIlter As String = "*"
    Private pColumnHeaderZ As String = "Z"
    Private pColumnHeaderLowerEdge As String = "UK"
    ''' <summary>
    ''' The header row whose numeric cells hold the depth of each column; it is exposed as
    ''' RowLayerHeader.
    ''' </summary>
    Private pRowNumberLayerHeader As Integer = 1
    Private pRowNumberUKHeader As Integer = 2
    Private pFirstColumn As Integer = 1
    Private pLayerNameGrid As String = ""
    Private pLayerPrefix As String = "UK_"
    ''' <summary>
    ''' The layer for the inserted blocks, set through SurfaceName.
    ''' </summary>
    Private pLayerNameBaseBlocks As String = "Gelände"
    Private pGridSquareSize As Double = 18.0

    Public Overrides ReadOnly Property AcScriptItemName As String
        Get
            If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                Return "Geologie Schichtkontamination Tabellen"
            Else
                Return "Geologie Schichtkontamination Tabellen"
            End If
        End Get
    End Property
    Public Overrides ReadOnly Property AcScriptItemDescription As String
        Get
            If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                Return AcScriptItemGroupName & ": " & vbNewLine &
                        "Geologie Schichtkontamination Tabellen"
            Else
                Return AcScriptItemGroupName & ": " & vbNewLine &
                        "Geologie Schichtkontamination Tabellen"
            End If
        End Get
    End Property
    Public Overrides ReadOnly Property AcScriptItemGroupName As String
        Get
            Return CBoxToolsCAD.CBoxConstants.CBoxGroupName_CIVIL(LanguageCodeAsInt)
        End Get
    End Property
    Public Overrides ReadOnly Property AcScriptItemEnabled As Boolean
        Get
            Return True
        End Get
    End Property
    Public Overrides ReadOnly Property AcScriptItemName_DISPLAY As String
        Get
            If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                Return "Geologie Schichtkontamination Tabellen"
            Else
                Return "Geologie Schichtkontamination Tabellen"
            End If
        End Get
    End Property
    ''' <summary>
    ''' Only the German branch builds text; any other language gets an empty string.
    ''' </summary>
    Public Overrides Function AcScriptItemDescriptionsLong() As String
        Dim strReturn As String = ""
        If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
            strReturn = "Liest Messpunktdaten aus einer Excel Tabelle aus, und fügt für jeden Messpunkt jeweils Blöcke ein. Die Blöcke enthalten "
            strReturn &= vbNewLine & "die Minimal- und Maximaltiefe und dazugehörige Art aller der an dieser Position vorkommenden Kontaminationsarten "
        Else
            strReturn = ""
        End If
        Return strReturn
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

    Public Overrides ReadOnly Property TORTERIORegAppName As String = "CBox_Advanced"

    Public Overrides ReadOnly Property TORTERIORegAppID As String = "5930"

    ''' <summary>
    ''' Nothing inside the Try can throw, so this always returns True.
    ''' </summary>
    Public Overrides Function initAssembly(Path As String) As Boolean
        Dim bReturn As Boolean = False

        Try

            bReturn = True

        Catch ex As System.Exception
            Debug.Print("")
        End Try

        Return bReturn
    End Function
    Public Overrides Function executeFunction(AcadDoc As Document) As Boolean
        Dim bReturn As Boolean = True

        '   Zulassen basierend auf der Firma unter welcher die Anwendung läuft:
        If getModuleIsEnabled(TORTERIORegAppName, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name) = True Then

            ' Both resources are Nothing here, so these Using blocks dispose nothing; the real
            ' lock and transaction are taken and released inside layerContamination.
            Using lockDoc As DocumentLock = Nothing

                Using tr As Transaction = Nothing

                    Try

                        ' The result of layerContamination is passed straight through; an
                        ' exception escaping it is reported and turned into False.
                        bReturn = layerContamination(AcadDoc)

                    Catch ex As System.Exception
                        If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                            TORTERIOMessaging.MessageAdd2("Fehler", ex, TORTERIOMessaging.MsgTypes.Critical_STOPP, False, Nothing)
                        Else
                            TORTERIOMessaging.MessageAdd2("Error", ex, TORTERIOMessaging.MsgTypes.Critical_STOPP, False, Nothing)
                        End If
                        bReturn = False
                    End Try

                End Using

            End Using
        Else
            ' Both messages carry the same app name and assembly name pair that was passed to
            ' getModuleIsEnabled.
            Dim strGermanMessage As String = "Modul nicht aktiviert (" & TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName().Name & ")."
            Dim strEnglischMessage As String = "Module not activated (" & TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName().Name & ")."

            If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                TORTERIOMessaging.MessageAdd2(strGermanMessage, Nothing, TORTERIOMessaging.MsgTypes.Critical_STOPP, False, Nothing)
            Else
                TORTERIOMessaging.MessageAdd2(strEnglischMessage, Nothing, TORTERIOMessaging.MsgTypes.Critical_STOPP, False, Nothing)
            End If

            bReturn = False
        End If

        Return bReturn
    End Function


    ''' <summary>
    ''' Runs the whole import in one transaction. The steps are: check the file, lock, start the
    ''' transaction, find the block definition, read the points, depth columns and colors, then
    ''' insert one stacked block per depth range of each point. Every failure is reported through
    ''' messages rather than thrown, and the returned Boolean says whether the changes were
    ''' committed.
    ''' </summary>
    Friend Function layerContamination(ByRef AcadDoc As Document) As Boolean
        Dim bReturn As Boolean = True

        'Check if the selected file exists
        If String.IsNullOrWhiteSpace(ExcelFilePath) = True OrElse System.IO.File.Exists(ExcelFilePath) = False Then
            If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                TORTERIOMessaging.MessageAdd2("Excel Datei '" & ExcelFilePath & "' existiert nicht, Funktion abgebrochen", Nothing, TORTERIOMessaging.MsgTypes.Critical_STOPP, False, Nothing)
            Else
                TORTERIOMessaging.MessageAdd2("Excel file at '" & ExcelFilePath & "' doesn't exist, function stopped.", Nothing, TORTERIOMessaging.MsgTypes.Critical_STOPP, False, Nothing)
            End If
            ' With bReturn False the rest of the method is skipped, so no lock is taken and no
            ' workbook is opened.
            bReturn = False
        End If

        If bReturn = True Then

            Dim Database As Database = AcadDoc.Database
            Dim lockDoc As DocumentLock = Nothing
            Dim tr As Transaction = Nothing
            Dim edActive As Editor = AcadDoc.Editor

            Try

                ' The lock is taken before the transaction and, in Finally, released after it, so
                ' the database is never changed unlocked.
                lockDoc = AcadDoc.LockDocument()


                '   Start transaction
                tr = AcadDoc.Database.TransactionManager.StartTransaction()
                ' Model space is opened for write because insertBlock appends the new block
                ' references to it.
                Dim Space As BlockTableRecord = TORTERIOAcTools.getModelSpace(tr, Database, OpenMode.ForWrite)


                '   Check for block definiton - if existing
                Dim idBlockDef As ObjectId = ObjectId.Null

                ' If the definition is missing, bReturn becomes False; the loop below still runs,
                ' but the commit further down is then skipped.
                idBlockDef = CBoxToolsCAD.getBlockDefByBlockName(pBlockNameInsert, True, True, Database, tr)
                If idBlockDef = ObjectId.Null OrElse idBlockDef.IsValid = False Then
                    If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                        TORTERIOMessaging.MessageAdd2("Der Block '" & pBlockNameInsert & "' existiert nicht, Funktion abgebrochen", Nothing, TORTERIOMessaging.MsgTypes.Critical_STOPP, False, Nothing)
                    Else
                        TORTERIOMessaging.MessageAdd2("Block '" & pBlockNameInsert & "' doesn't exist, function stopped.", Nothing, TORTERIOMessaging.MsgTypes.Critical_STOPP, False, Nothing)
                    End If
                    bReturn = False
                End If


                '   Open and read the excel file
                Using ExcelFile As ExcelPackage = New ExcelPackage(New System.IO.FileInfo(ExcelFilePath))
                ' The shared reader returns the points from the same sheet, each with Name, X, Y
                ' and its sheet Row; getTableRows later reads the contamination cells of that row.
                Dim samples As List(Of AcScriptObjects__Civil_Geologie_SchichtUnterkanten.ExcelSchichtTestPunkt) = AcScriptObjects__Civil_Geologie_SchichtUnterkanten.getSamplePoints(ExcelFile, ExcelSheetName, FirstColumn)

                ' With no points, only a message is shown, and the transaction is still committed
                ' without changes.
                If samples.Count > 0 Then
                    '   Get the column numbers
                    Dim dicColumns As Dictionary(Of Integer, Double) = getColumnNumbers(ExcelFile, ExcelSheetName, RowLayerHeader)

                    Dim sheet As ExcelWorksheet = ExcelFile.Workbook.Worksheets(ExcelSheetName)


                    '   Get colors from excel
                    Dim dicColors As Dictionary(Of String, System.Drawing.Color) = getColorsFromExcel(ExcelFile)


                    ' Each point becomes its own column of blocks, with the top block at the
                    ' point's X and Y and Z forced to 0.
                    For Each sample In samples
                        Dim PointText As String = sample.Name
                        Dim PointCoord As Point3d = New Point3d(sample.X, sample.Y, 0.0)

                        'Get a list of all layers with the matching sample.Name
                        Dim sampleDatarows As List(Of Dictionary(Of String, Object)) = getTableRows(sheet, sample.Row, sample.Name, dicColumns)

                        'Insert blocks
                        Dim rowOffset As Double = 0.00
                        ' rowOffset stacks the ranges downward by the measured height of each
                        ' inserted block. For example, with blocks 18 units tall, the first sits
                        ' at Y, the second at Y-18 and the third at Y-36.
                        For Each row In sampleDatarows
                            '   insert block for current text-entity
                            Dim ptBlockOrigin As Point3d = New Point3d(PointCoord.X, PointCoord.Y - rowOffset, PointCoord.Z)
                            Dim insertedBlock As ObjectId = insertBlock(tr, Space, idBlockDef, row, ptBlockOrigin, pLayerNameBaseBlocks)

                            ' The new reference is reopened so that its color can be set and its
                            ' extents measured for the offset.
                            Dim blockRef As BlockReference = tr.GetObject(insertedBlock, OpenMode.ForWrite)

                            'color blockRef in contamination color
                            If dicColors.ContainsKey(row(pAttNameColColorName).ToString) Then
                                'color blocks
                                blockRef.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(dicColors(row(pAttNameColColorName).ToString).R, dicColors(row(pAttNameColColorName).ToString).G, dicColors(row(pAttNameColColorName).ToString).B)

                            Else
                                ' The color lookup is an exact, case-sensitive key match, unlike
                                ' the case-insensitive grouping in getTableRows. So "sand" in the
                                ' data with only "Sand" in the color sheet falls back to black.
                                blockRef.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(0, 0, 0)
                            End If

                            'increment the offset for drawing the next block
                            rowOffset += blockRef.GeometricExtents.MaxPoint.Y - blockRef.GeometricExtents.MinPoint.Y
                        Next
                    Next
                Else
                    If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                        TORTERIOMessaging.MessageAdd2("Keine Werte in der Excel Tabelle gefunden.", Nothing, TORTERIOMessaging.MsgTypes.Critical_STOPP, False, Nothing)
                    Else
                        TORTERIOMessaging.MessageAdd2("Could not find valid values in the Excel file.", Nothing, TORTERIOMessaging.MsgTypes.Critical_STOPP, False, Nothing)
                    End If
                End If
                End Using

                '   commit databast transaction
                If bReturn = True Then tr.Commit()

            Catch ex As System.Exception

                If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                    TORTERIOMessaging.MessageAdd2("Funktion fehlgeschlagen", ex, TORTERIOMessaging.MsgTypes.Critical_STOPP, False, Nothing)
                Else
                    TORTERIOMessaging.MessageAdd2("Error running function", ex, TORTERIOMessaging.MsgTypes.Critical_STOPP, False, Nothing)
                End If

                bReturn = False

            Finally

                ' Disposing an uncommitted transaction aborts it, so on any error or failed check
                ' every block inserted in this run is rolled back before the lock is released.
                If tr IsNot Nothing Then
                    tr.Dispose()
                    tr = Nothing
                End If

                If lockDoc IsNot Nothing Then
                    lockDoc.Dispose()
                    lockDoc = Nothing
                End If

            End Try
        End If

        Return bReturn
    End Function

    ''' <summary>
    ''' Maps column index to depth for every numeric cell in the header row and skips text cells.
    ''' For example, with header cells Name, X, Y, 0.5, 1.0 in columns 1 to 5, the result is {4:
    ''' 0.5, 5: 1.0}. Only these columns are later read as contamination cells.
    ''' </summary>
    Private Function getColumnNumbers(ExcelFile As ExcelPackage, WorkSheetName As String, RowNumber As Integer) As Dictionary(Of Integer, Double)
        Dim dicReturn As Dictionary(Of Integer, Double) = New Dictionary(Of Integer, Double)


        Dim sheet As ExcelWorksheet = ExcelFile.Workbook.Worksheets(WorkSheetName)
        If sheet Is Nothing = False Then

            ' Dimension describes the used range of the sheet, so columns after the last used one
            ' are never visited.
            Dim lastColumn As Integer = sheet.Dimension.End.Column
            For iC As Integer = 1 To lastColumn


                Try
                    Dim cellValue As Object = sheet.GetValue(RowNumber, iC)
                    If cellValue IsNot Nothing Then
                        Dim strV As String = cellValue.ToString
                        ' IsNumeric and Double.Parse both use the current culture, so the decimal
                        ' separator written in the header must match it.
                        If IsNumeric(strV) = True Then
                            dicReturn.Add(iC, Double.Parse(strV))
                        End If
                    End If
                Catch ex As System.Exception
                    ' A failure on one cell is reported, and the loop goes on with the next
                    ' column, so one bad header cell does not stop the whole row.
                    If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                        TORTERIOMessaging.MessageAdd2("Fehler beim Auslesen der Excel Tabelle.", ex, TORTERIOMessaging.MsgTypes.Critical_STOPP, False, Nothing)
                    Else
                        TORTERIOMessaging.MessageAdd2("An Error occurred while reading the Excel file.", ex, TORTERIOMessaging.MsgTypes.Critical_STOPP, False, Nothing)
                    End If
                End Try


            Next
        End If

        Return dicReturn
    End Function
    ''' <summary>
    ''' Inserts one reference of the given definition on the named layer, then writes each
    ''' dictionary entry to the attribute whose tag matches the key. It returns the new ObjectId, or
    ''' ObjectId.Null if the reference could not be inserted or opened.
    ''' </summary>
    Private Function insertBlock(ByRef TrAct As Transaction, Space As BlockTableRecord, BlockDefID As ObjectId, Attributes As Dictionary(Of String, Object), Position As Point3d, LayerName As String) As ObjectId
        Dim idReturn As ObjectId = ObjectId.Null

        'Insert the specified block in the specified layer with the specified attributes
        Dim idNewLayer As ObjectId = CBoxToolsCAD.createLayer(TrAct, Space.Database, LayerName, False)

        ' The block is inserted with no rotation and unit scale, so its drawn height equals the
        ' definition's height, which the caller uses for stacking.
        Dim idNewBlockRef As ObjectId = CBoxToolsCAD.insertBlockRef(BlockDefID, Space, Position, 0.0, New Scale3d(1.0, 1.0, 1.0), idNewLayer, Space.Database, TrAct)

        '   Apply Block attribute definitions
        If idNewBlockRef.IsValid = True Then

            Dim BlockRefNew As BlockReference = TrAct.GetObject(idNewBlockRef, OpenMode.ForWrite, False)

            If BlockRefNew Is Nothing = False AndAlso BlockRefNew.IsErased = False Then

                idReturn = BlockRefNew.ObjectId

                '   Write attributes:
                Dim atts_n As Autodesk.AutoCAD.DatabaseServices.AttributeCollection = BlockRefNew.AttributeCollection
                ' Each value is written through ToString, so depths arrive as the strings built in
                ' getTableRows and the contamination name as read from the cell.
                For Each attr In Attributes
                    TORTERIOAcTools.BlockRefSetAttValue(TrAct, atts_n, attr.Key, attr.Value.ToString, False, False)
                Next

            Else
                idReturn = ObjectId.Null
            End If

        Else
            idReturn = ObjectId.Null
        End If


        Return idReturn
    End Function

    ''' <summary>
    ''' Builds the name-to-color lookup from the color sheet: the name is in column A and the color
    ''' in column B as "R,G,B" or "R;G;B". A row with a name but an empty column B maps to black.
    ''' </summary>
    Private Function getColorsFromExcel(ExcelFile As ExcelPackage) As Dictionary(Of String, System.Drawing.Color)
        Dim dicReturn As Dictionary(Of String, System.Drawing.Color) = New Dictionary(Of String, System.Drawing.Color)

        Dim sheet As ExcelWorksheet = ExcelFile.Workbook.Worksheets(ExcelSheetNameColors)

        ' Every used row from 1 on is read, so any row with text in column A must also have a
        ' parseable column B; otherwise Integer.Parse throws and the run ends in the caller's
        ' Catch.
        Dim lastRow As Integer = sheet.Dimension.End.Row
        For sR As Integer = 1 To lastRow
            If sheet.GetValue(sR, 1) IsNot Nothing Then
                Dim cColor As System.Drawing.Color = System.Drawing.Color.Black
                If sheet.GetValue(sR, 2) IsNot Nothing Then
                    ' Commas are turned into semicolons before splitting, so "255,128,0" and
                    ' "255;128;0" both give 255, 128 and 0. Parts after the third are ignored, and
                    ' values outside 0 to 255 make FromArgb throw.
                    Dim arrColorValues As String() = sheet.GetValue(sR, 2).ToString.Replace(",", ";").Split(";"c)
                    cColor = System.Drawing.Color.FromArgb(Integer.Parse(arrColorValues(0)), Integer.Parse(arrColorValues(1)), Integer.Parse(arrColorValues(2)))
                End If

                ' A name that appears twice in column A makes Add throw, which also ends the run
                ' through the caller's Catch.
                dicReturn.Add(sheet.GetValue(sR, 1).ToString, cColor)
            End If
        Next


        Return dicReturn
    End Function
    ''' <summary>
    ''' Turns one point's row into depth ranges: consecutive depth columns with the same
    ''' contamination text form one range, named by that text. Each range runs from the end of the
    ''' previous range to the header depth of its own last column, and each range becomes one
    ''' dictionary keyed by the attribute tags.
    ''' </summary>
    Private Function getTableRows(ExcelSheet As OfficeOpenXml.ExcelWorksheet, Row As Integer, PointName As String, Columns As Dictionary(Of Integer, Double)) As List(Of Dictionary(Of String, Object))
        Dim lstReturn As List(Of Dictionary(Of String, Object)) = New List(Of Dictionary(Of String, Object))

        Dim lastValue As String = ""
        Dim curValue As String = ""
        ' The first range always starts at depth 0, whatever the first header depth is. Like
        ' all other depths, which come from Double.ToString, its decimal separator follows
        ' the current culture.
        Dim StartDepth As String = Format(0, "0.0")
        Dim EndDepth As String = ""

        ' Example with columns at depths 0.5, 1, 1.5 and 2 holding A, A, B and an empty cell. A
        ' runs from 0.0 to 1. At the B column, A is emitted and B starts at 1. At the empty
        ' column, B is emitted as 1 to 1.5, and nothing is emitted after it.
        For Each col In Columns

            'read value in cell
            Dim cellValue As Object = ExcelSheet.GetValue(Row, col.Key)

            If cellValue Is Nothing = False Then
                curValue = cellValue.ToString
            Else
                curValue = ""
            End If

            If String.IsNullOrWhiteSpace(StartDepth) Then
                StartDepth = col.Value.ToString
            End If

            If String.IsNullOrWhiteSpace(EndDepth) Then
                EndDepth = col.Value.ToString
            End If

            ' lastValue is also refilled after an empty run, so leading or gap cells join the next
            ' non-empty run. For example, an empty cell at 0.5 followed by A at 1 yields a single
            ' A range from 0.0 to 1.
            If String.IsNullOrWhiteSpace(lastValue) Then
                lastValue = curValue
            End If

            ' The comparison ignores case, so "Sand" and "SAND" in neighbouring columns form one
            ' range, named after the first spelling seen.
            If curValue.ToUpper = lastValue.ToUpper Then
                EndDepth = col.Value.ToString
                Continue For
            End If

            'add values to to the list
            If String.IsNullOrWhiteSpace(lastValue) = False Then
                Dim dicRow As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                dicRow.Add(pAttNameColName, PointName)
                dicRow.Add(pAttNameColStart, StartDepth)
                dicRow.Add(pAttNameColEnd, EndDepth)
                dicRow.Add(pAttNameColColorName, lastValue)
                lstReturn.Add(dicRow)

                ' The next range starts exactly where this one ended, so the stacked ranges leave
                ' no depth gaps.
                StartDepth = EndDepth
                EndDepth = col.Value.ToString
                lastValue = curValue
            End If
        Next

        ' The last non-empty run has no following change to trigger it and is emitted here; a
        ' trailing empty run is dropped.
        If String.IsNullOrWhiteSpace(lastValue) = False Then
            Dim dicRow As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
            dicRow.Add(pAttNameColName, PointName)
            dicRow.Add(pAttNameColStart, StartDepth)
            dicRow.Add(pAttNameColEnd, EndDepth)
            dicRow.Add(pAttNameColColorName, lastValue)
            lstReturn.Add(dicRow)
        End If

        Return lstReturn
    End Function

    ''' <summary>
    ''' The path is checked for existence at the start of layerContamination and then opened with
    ''' ExcelPackage for reading.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Exceldatei Pfad")>
    <Description("Absoluter Pfad der auszuwertenden Excel Datei." & vbNewLine)>
    <Category("Function-Details")>
    <EditorAttribute(GetType(CBoxToolsCAD.CBoxTypeConverters.FileSelectTypeEditor_XLSX_OPEN), GetType(UITypeEditor))>
    Public Property ExcelFilePath As String
        Get
            Return pFilePathExcel
        End Get
        Set(value As String)
            pFilePathExcel = value
        End Set
    End Property
    ''' <summary>
    ''' This one sheet supplies the sample points, the depth header row and the contamination cells
    ''' of every point row.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Excel Arbeitsblatt Name")>
    <Description("Name des auszuwertenden Arbeitsblatts in der Excel Datei." & vbNewLine)>
    <Category("Function-Details")>
    Public Property ExcelSheetName As String
        Get
            Return pExcelSheetName
        End Get
        Set(value As String)
            pExcelSheetName = value
        End Set
    End Property
    ''' <summary>
    ''' The sheet read by getColorsFromExcel, with names in column A and RGB values in column B.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Excel Arbeitsblatt Farben Name")>
    <Description("Name des Arbeitsblatts welches die Farbwärte enthält." & vbNewLine)>
    <Category("Function-Details")>
    Public Property ExcelSheetNameColors As String
        Get
            Return pExcelSheetNameColors
        End Get
        Set(value As String)
            pExcelSheetNameColors = value
        End Set
    End Property
    ''' <summary>
    ''' The value is passed only to the shared sample point reader.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Excelspalte: Punktbezeichnung")>
    <Description("Spalte im Arbeitsblatt, welche die Bezeichnung der Messpunkte beinhaltet." & vbNewLine)>
    <Category("Function-Details")>
    Public Property FirstColumn As Integer
        Get
            Return pFirstColumn
        End Get
        Set(value As Integer)
            pFirstColumn = value
        End Set
    End Property
    ''' <summary>
    ''' The row scanned by getColumnNumbers; only its numeric cells become depth columns.
    ''' </summary>
    <Browsable(True)>
    <DisplayName("Excelzeile: Tiefenversatz")>
    <Description("Zeile im Arbeitsblatt, welche die Werte der Tiefenversätze enthält" & vbNewLine)>
    <Category("Function-Details")>
    Public Property RowLayerHeader As Integer
        Get
            Return pRowNumberLayerHeader
        End Get
        Set(value As Integer)
            pRowNumberLayerHeader = value
        End Set
    End Property


    '----- BLOCKNAME ------------------------
    <Browsable(True)>
    <DisplayName("Blockname")>
    <Description("Name of block to be inserted. " & vbNewLine &
                 "Name des Blocks für Blockeinfügung")>
    <Category("Function-Details")>
    Public Property BlockName As String
        Get
            Return pBlockNameInsert
        End Get
        Set(value As String)
            ' An empty value clears the name after a message, a value with disallowed characters
            ' keeps the previous name, and anything else is stored trimmed.
            If String.IsNullOrWhiteSpace(value) = True Then
                If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                    MsgBox("'Blockname' muss ausgefüllt sein.")
                Else
                    MsgBox("'Blockname' has to be defined.")
                End If
                pBlockNameInsert = ""
            Else
                If value.Trim.IndexOfAny(CBoxConstants.DisallowedCharForNAMES) >= 0 Then
                    If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                        MsgBox("'Blockname' enthält ungültige Zeichen (unzulässig: '" & CBoxConstants.DisallowedCharForNAMES & "').")
                    Else
                        MsgBox("'Blockname' contains invalid characters (not allowed: '" & CBoxConstants.DisallowedCharForNAMES & "').")
                    End If
                Else
                    pBlockNameInsert = value.Trim
                End If
            End If
        End Set
    End Property


    '----- LAYERNAME ------------------------
    <Browsable(True)>
    <DisplayName("Layername")>
    <Description("Name of layer for block-insertion. " & vbNewLine &
                 "Name des Layers für Blockeinfügung")>
    <Category("Function-Details")>
    Public Property SurfaceName As String
        Get
            Return pLayerNameBaseBlocks
        End Get
        Set(value As String)
            ' Despite the property name, this sets the layer that insertBlock creates or uses for
            ' every inserted block. Its checks match those of BlockName: empty clears, invalid
            ' characters keep the old value, and a valid value is trimmed.
            If String.IsNullOrWhiteSpace(value) = True Then
                If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                    MsgBox("'Layername' muss ausgefüllt sein.")
                Else
                    MsgBox("'Layername' has to be defined.")
                End If
                pLayerNameBaseBlocks = ""
            Else
                If value.Trim.IndexOfAny(CBoxConstants.DisallowedCharForNAMES) >= 0 Then
                    If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                        MsgBox("'Layername' enthält ungültige Zeichen (unzulässig: '" & CBoxConstants.DisallowedCharForNAMES & "').")
                    Else
                        MsgBox("'Layername' contains invalid characters (not allowed: '" & CBoxConstants.DisallowedCharForNAMES & "').")
                    End If
                Else
                    pLayerNameBaseBlocks = value.Trim
                End If
            End If
        End Set
    End Property

End Class
