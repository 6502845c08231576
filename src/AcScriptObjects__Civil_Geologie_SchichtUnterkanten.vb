' Reads measurement points from an Excel worksheet with EPPlus and places attributed blocks and
' rotated squares for them in the drawing's model space. executeFunction checks module
' registration and then hands off to layerLowerEdge, which holds one document lock and one
' transaction for the whole run. getSamplePoints yields one ExcelSchichtTestPunkt per named row,
' and insertBaseBlocks places a block at each point's ground height. getColumnNumbers picks the
' lower-edge columns whose layer description passes the filter, and insertLowerEdgeBlock places a
' block and a square per point and column. A shared list of row numbers collects failures across
' these steps so they are reported once at the end.
Imports System.Reflection
Imports System.ComponentModel

#If ZWCAD Then
Imports GrxCAD.DatabaseServices
Imports GrxCAD.EditorInput
Imports GrxCAD.ApplicationServices
Imports GrxCAD.Runtime
Imports GrxCAD.Geometry
#Else
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
#End If

Imports System.IO
Imports OfficeOpenXml
Imports System.Runtime.InteropServices

Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcTools
Imports TORTERIO.TORTERIOString
Imports TORTERIO.TORTERIOTools

Imports CBoxToolsCAD.CBoxConstants
Imports CBoxToolsCAD.CBoxTypeConverters.CBoxTypeConverter
Imports CBoxToolsCAD.CBoxTypeConverters
Imports CBoxToolsCAD.AcDocument
Imports CBoxToolsCAD.SupportFunctions
Imports CBoxToolsCAD

''' <summary>
''' Configured through the browsable properties below. The worksheet layout they describe is a name
''' column followed by X, Y and ground-height columns, plus a layer-description row whose next row
''' labels each lower-edge column.
''' </summary>
<Serializable()>
Public Class AcScriptObjects__Civil_Geologie_SchichtUnterkanten
    Inherits CBoxBase


    ' Ändern
    Private pFilePathExcel As String = ""
    ''' <summary>
    ''' Every step looks the worksheet up by this name; if no sheet has this name, getSamplePoints
    ''' reports it and returns Nothing.
    ''' </summary>
    Private pExcelSheetName As String = ""
    ''' <summary>
    ''' Comma- or semicolon-separated patterns that are checked against each column's layer
    ''' description; the property text documents '*' as selecting all descriptions.
    ''' </summary>
    Private pExcelLayerFIlter As String = "*"
    ''' <summary>
    ''' Compared case-insensitively with the cells of the row just below the layer header row, so a
    ''' cell holding 'uk' also matches the default 'UK'.
    ''' </summary>
    Private pColumnHeaderLowerEdge As String = "UK"
    ''' <summary>
    ''' 1-based worksheet row holding the layer descriptions, since EPPlus cell indices start at 1.
    ''' </summary>
    Private pRowNumberLayerHeader As Integer = 1
    ''' <summary>
    ''' 1-based column of the point names; X, Y and ground height are read from the next three
    ''' columns, so with 1 they come from columns 2, 3 and 4.
    ''' </summary>
    Private pFirstColumn As Integer = 1
    ''' <summary>
    ''' Only the first plain Line on this layer is used, and its angle rotates every square; without
    ''' such a line insertLowerEdgeBlock places nothing for a column.
    ''' </summary>
    Private pLayerNameGrid As String = ""
    ''' <summary>
    ''' Prepended to each layer description to name the lower-edge layers, e.g. 'UK_' and 'Sand'
    ''' give 'UK_Sand'.
    ''' </summary>
    Private pLayerPrefix As String = "UK_"
    ''' <summary>
    ''' All ground-height blocks go to this one layer, whatever the layer descriptions are.
    ''' </summary>
    Private pLayerNameBaseBlocks As String = "Gelände"
    ''' <summary>
    ''' Side length of each square in drawing units; drawSquare offsets each corner by half of it,
    ''' 9.0 for the default.
    ''' </summary>
    Private pGridSquareSize As Double = 18.0
    ''' <summary>
    ''' Shared so that the Shared insertBlock can read it; all instances use the same block name and
    ''' attribute tags.
    ''' </summary>
    Friend Shared pBlockNameInsert As String = "HMK13"
    Friend Shared pAttNameLabel As String = "BEZ"
    Friend Shared pAttNameHeight As String = "HOEHE"

    ''' <summary>
    ''' One named worksheet row: its name, the row number kept so lower-edge cells of the same row
    ''' can be read later, the plan coordinates X and Y, and the ground height.
    ''' </summary>
    Friend Class ExcelSchichtTestPunkt
        Private Property pName As String
        Private Property pRowNumber As Integer
        Private Property pX As Double
        Private Property pY As Double
        Private Property pBaseZ As Double

        Public Sub New(ByVal Name As String, ByVal Row As Integer, ByVal X As Double,
                       ByVal Y As Double, BaseZ As Double)
            pName = Name
            pRowNumber = Row
            pX = X
            pY = Y
            pBaseZ = BaseZ
        End Sub

        Friend Property Name As String
            Get
                Name = pName
            End Get
            Set(value As String)
                pName = value
            End Set
        End Property

        Friend Property Row As Integer
            Get
                Row = pRowNumber
            End Get
            Set(value As Integer)
                pRowNumber = value
            End Set
        End Property

        Friend Property X As Double
            Get
                X = pX
            End Get
            Set(value As Double)
                pX = value
            End Set
        End Property

        Friend Property Y As Double
            Get
                Y = pY
            End Get
            Set(value As Double)
                pY = value
            End Set
        End Property

        Friend Property BaseZ As Double
            Get
                BaseZ = pBaseZ
            End Get
            Set(value As Double)
                pBaseZ = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Checked for being non-blank and existing on disk before the drawing is touched;
    ''' layerLowerEdge stops with a message otherwise.
    ''' </summary>
    <CATEGORY("Function-Details")>
    <Browsable(True)>
    <DisplayName("Exceldatei Pfad")>
    <Description("Absoluter Pfad der auszuwertenden Excel Datei." & vbNewLine)>
    <Editor(GetType(CBoxToolsCAD.CBoxTypeConverters.FileSelectTypeEditor_XLSX_OPEN), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property ExcelFilePath As String
        Get
            ExcelFilePath = pFilePathExcel
        End Get
        Set(value As String)
            pFilePathExcel = value
        End Set
    End Property

    <CATEGORY("Function-Details")>
    <Browsable(True)>
    <DisplayName("Excel Arbeitsblatt Name")>
    <Description("Name des auszuwertenden Arbeitsblatts in der Excel Datei." & vbNewLine)>
    Public Property ExcelSheetName As String
        Get
            ExcelSheetName = pExcelSheetName
        End Get
        Set(value As String)
            pExcelSheetName = value
        End Set
    End Property

    <CATEGORY("Function-Details")>
    <Browsable(True)>
    <DisplayName("Excelspalte: Punktbezeichnung")>
    <Description("Spalte im Arbeitsblatt, welche die Bezeichnung der Messpunkte beinhaltet." & vbNewLine)>
    Public Property FirstColumn As Integer
        Get
            FirstColumn = pFirstColumn
        End Get
        Set(value As Integer)
            pFirstColumn = value
        End Set
    End Property

    ''' <summary>
    ''' The description is read from this row, while the lower-edge header is searched for in the
    ''' row after it.
    ''' </summary>
    <CATEGORY("Function-Details")>
    <Browsable(True)>
    <DisplayName("Excelzeile: Schichtbezeichnung")>
    <Description("Zeile im Arbeitsblatt, welche die Schichtbezeichnungen enthält. (z.B. 'Sand')" & vbNewLine)>
    Public Property RowLayerHeader As Integer
        Get
            RowLayerHeader = pRowNumberLayerHeader
        End Get
        Set(value As Integer)
            pRowNumberLayerHeader = value
        End Set
    End Property

    <CATEGORY("Function-Details")>
    <Browsable(True)>
    <DisplayName("Schichten Filter")>
    <Description("Filter für Schichtbezeichnungen deren Spalten ausgewertet werden soll. " & vbNewLine &
                 "'*' um alle auszuwerten oder kombiniert mit Text als Wildcard" & vbNewLine &
                 " Mehrere Filter mit ',' oder ';' getrennt." & vbNewLine)>
    Public Property ExcelLayerFilter As String
        Get
            ExcelLayerFilter = pExcelLayerFIlter
        End Get
        Set(value As String)
            pExcelLayerFIlter = value
        End Set
    End Property

    <CATEGORY("Function-Details")>
    <Browsable(True)>
    <DisplayName("Spaltenbezeichnung Unterkante")>
    <Description("Überschrift der Spalte in der Werte der Schichtunterkanten eingetragen sind." & vbNewLine)>
    Public Property ColumnHeaderLowerEdge As String
        Get
            ColumnHeaderLowerEdge = pColumnHeaderLowerEdge
        End Get
        Set(value As String)
            pColumnHeaderLowerEdge = value
        End Set
    End Property

    <CATEGORY("Function-Details")>
    <Browsable(True)>
    <DisplayName("Layername Grundraster")>
    <Description("Layer auf dem sich der Grundraster der Zeichnung befindet." & vbNewLine &
                 "Es wird angenommen, dass der Raster aus Linien besteht und alle Elemente " &
                 "auf dem Layer Teil des Rasters sind." & vbNewLine)>
    Public Property LayerNameGrid As String
        Get
            LayerNameGrid = pLayerNameGrid
        End Get
        Set(value As String)
            pLayerNameGrid = value
        End Set
    End Property

    <CATEGORY("Function-Details")>
    <Browsable(True)>
    <DisplayName("Quadratgroesse")>
    <Description("Größe der Quadrate welche für die DGM Erstellung an jedem Punkt eingesetzt werden." & vbNewLine)>
    Public Property GridSize As Double
        Get
            GridSize = pGridSquareSize
        End Get
        Set(value As Double)
            pGridSquareSize = value
        End Set
    End Property

    <CATEGORY("Function-Details")>
    <Browsable(True)>
    <DisplayName("Layer Prefix Unterkanten Blöcke")>
    <Description("Layer Prefix für Layer in welche Blöcke für Schichtunterkanten eingesetzt werden." & vbNewLine)>
    Public Property LayerPrefix As String
        Get
            LayerPrefix = pLayerPrefix
        End Get
        Set(value As String)
            pLayerPrefix = value
        End Set
    End Property

    <CATEGORY("Function-Details")>
    <Browsable(True)>
    <DisplayName("Layer Name Urgelaende Bloecke")>
    <Description("Layername für den Layer in dem Blöcke für die Höhe des Urgeländes eingesetzt werden." & vbNewLine)>
    Public Property LayerNameBaseBlocks As String
        Get
            LayerNameBaseBlocks = pLayerNameBaseBlocks
        End Get
        Set(value As String)
            pLayerNameBaseBlocks = value
        End Set
    End Property

#Region "Function Base Properties"
    Public Overrides ReadOnly Property AcScriptItemName As String
        Get
            ' Both language branches return the same text, so the result does not depend on
            ' LanguageCodeShort.
            If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                Return "Geologie Schichtunterkanten"
            Else
                Return "Geologie Schichtunterkanten"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property AcScriptItemDescription As String
        Get
            If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                Return AcScriptItemGroupName & ": " & vbNewLine & "Geologie Schichtunterkanten"
            Else
                Return AcScriptItemGroupName & ": " & vbNewLine & "Geologie Schichtunterkanten"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property AcScriptItemGroupName As String
        Get
            Return CBoxConstants.CBoxGroupName_CIVIL(LanguageCodeAsInt)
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
                Return "Geologie Schichtunterkanten"
            Else
                Return "Geologie Schichtunterkanten"
            End If
        End Get
    End Property

    Public Overrides Function AcScriptItemDescriptionsLong() As String
        Dim tStr As String = ""

        If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
            tStr = "Liest Messpunktdaten aus einer Excel Tabelle aus, und fügt für jeden Messpunkt jeweils Blöcke ein. " &
                "Die Blöcke werden für jeden Punkt an der Oberfläche "
            tStr &= "und jeder dem Schichtfilter entsprechenden Schichtunterkante eingefügt." &
                " Zusätzlich wird um jeden Block ein Quadrat gezeichnet, dessen Rotation der"
            tStr &= "Rotation von gegebenen Rasterlinien in der Zeichnung entspricht."
            tStr &= vbNewLine &
                "Die Blöcke und Quadrate werden auf Layer gesetzt, deren Namen die " &
                "Schichtenbezeichnung enthalten."
        Else
            tStr = ""
        End If

        Return tStr
    End Function

    Public Overrides ReadOnly Property ModuleLimitedToCompanies As String
        Get
            Return "TORTERIO_*,NORDELIN"
        End Get
    End Property
    Public Overrides ReadOnly Property DateFunctionIntroduction As String
        Get
            Return "2023-04-25"
        End Get
    End Property

    Public Overrides ReadOnly Property DateFunctionLastUpdate As String
        Get
            Return "2023-04-25"
        End Get
    End Property

    Private _TORTERIORegAppName As String = "CBox_Advanced"
    ''' <summary>
    ''' Also used in executeFunction's message when the registration check fails.
    ''' </summary>
    Public Overrides ReadOnly Property TORTERIORegAppName As String
        Get
            Return _TORTERIORegAppName
        End Get
    End Property

    Private _TORTERIORegAppID As String = "5930"
    Public Overrides ReadOnly Property TORTERIORegAppID As String
        Get
            Return _TORTERIORegAppID
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Initialisierungs-Funktionen für das Modul
    ''' </summary>
    ''' <param name="Path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function initAssembly(ByVal Path As String) As Boolean
        ' The Try body cannot throw, so this always returns True.
        Dim tBoolReturn As Boolean = False

        Try

            tBoolReturn = True
        Catch ex As Exception
            Debug.Print("")
        End Try

        Return tBoolReturn
    End Function

    ''' <summary>
    ''' Returns False both when the registration check fails and when layerLowerEdge throws or
    ''' reports failure; every outcome is reported through TORTERIOMessaging instead of being thrown
    ''' to the caller.
    ''' </summary>
    Public Overrides Function executeFunction(AcadDoc As Document) As Boolean
        Dim tBoolReturn As Boolean = True

        'Prüfen ob das Modul für die Ausführung registriert wurde.
        'Kann über den Parameter TORTERIORegAppName der AcScriptItem Funktion gesteuert werden
        If TORTERIOMemoryAdminModulesRegistryCheck(Me.Database) = True Then

            Using TrAct As Transaction = Nothing,
                    tDocLock As DocumentLock = Nothing

                Try

                    ' layerLowerEdge opens and disposes its own lock and transaction.
                    tBoolReturn = layerLowerEdge(AcadDoc)

                Catch ex As Exception
                    If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                        TORTERIOMessaging.MessageAdd2("Fehler", ex, TORTERIOMessaging.MsgTypes.Err)
                    Else
                        TORTERIOMessaging.MessageAdd2("Error", ex, TORTERIOMessaging.MsgTypes.Err)
                    End If
                    tBoolReturn = False
                End Try

            End Using

        Else
            If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                TORTERIOMessaging.MessageAdd2("Modul nicht aktiviert (" & TORTERIORegAppName & "/" &
                                         Reflection.Assembly.GetExecutingAssembly().GetName().Name & ").")
            Else
                TORTERIOMessaging.MessageAdd2("Module not activated (" & TORTERIORegAppName & "/" &
                                         Reflection.Assembly.GetExecutingAssembly().GetName().Name & ").")
            End If

            tBoolReturn = False
        End If

        Return tBoolReturn

    End Function

    ''' <summary>
    ''' Runs the whole import inside one document lock and one transaction. Any step may add
    ''' messages, but the drawing changes only if the transaction is committed at the end, which
    ''' happens only while tBoolReturn is still True.
    ''' </summary>
    Friend Function layerLowerEdge(ByRef AcadDoc As Document) As Boolean
        Dim tBoolReturn As Boolean = True

        ' Checked before the document is locked, so a bad path leaves the drawing untouched.
        If String.IsNullOrWhiteSpace(ExcelFilePath) = True OrElse File.Exists(ExcelFilePath) = False Then
            If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                TORTERIOMessaging.MessageAdd2("Excel Datei '" & ExcelFilePath & "' existiert nicht, Funktion abgebrochen")
            Else
                TORTERIOMessaging.MessageAdd2("Excel file at '" & ExcelFilePath & "' doesn't exist, function stopped.")
            End If
            tBoolReturn = False
        End If

        If tBoolReturn = True Then
            Dim tDB As Database = AcadDoc.Database
            Dim tDocLock As DocumentLock = Nothing
            Dim TrAct As Transaction = Nothing
            Dim tEd = AcadDoc.Editor
            Dim tModelSpace As BlockTableRecord
            Try
                ' The lock is taken before the transaction, and Finally disposes them in the
                ' reverse order.
                tDocLock = AcadDoc.LockDocument()
                TrAct = AcadDoc.Database.TransactionManager.StartTransaction()
                'Rufe ModelSpace ab um den Block einbindungs-Layer zu prüfen
                tModelSpace = TORTERIOAcTools.getModelSpace(TrAct, tDB, OpenMode.ForWrite)

                'Lade Block-Definition
                Dim tBlkDefOId As ObjectId = ObjectId.Null
                ' The definition is looked up once, and its id is reused for every insertion in
                ' both passes.
                tBlkDefOId = getBlockDefByBlockName(pBlockNameInsert, True, True, tDB, TrAct)
                ' A failed lookup only clears tBoolReturn, so the remaining steps still run inside
                ' the transaction, but nothing is committed at the end.
                If tBlkDefOId = Nothing OrElse tBlkDefOId.IsValid = False Then 'Block nicht gefunden
                    If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                        TORTERIOMessaging.MessageAdd2("Der Block '" & pBlockNameInsert & "' existiert nicht, Funktion abgebrochen")
                    Else
                        TORTERIOMessaging.MessageAdd2("The block '" & pBlockNameInsert & "' doesn't exist, function stopped.")
                    End If
                    tBoolReturn = False
                End If

                ' Load Excel And worksheet
                Using tExcelPck As ExcelPackage = New ExcelPackage(New FileInfo(ExcelFilePath))
                ' The package is disposed when reading ends, before the transaction is committed.
                Dim tSamplePoints As List(Of ExcelSchichtTestPunkt) = getSamplePoints(tExcelPck, ExcelSheetName,
                                                                        FirstColumn)
                If tSamplePoints.Count > 0 Then
                    Dim tRowError As New List(Of Integer)
                    ' Ground-height blocks are placed before the columns are searched, so they are
                    ' created even if no column passes the filter.
                    insertBaseBlocks(TrAct, tModelSpace,
                                     tBlkDefOId, tExcelPck,
                                     tSamplePoints, tRowError)
                    ' The row searched is the one below RowLayerHeader: with RowLayerHeader = 1,
                    ' the 'UK' cells are looked for in row 2 and the descriptions in row 1.
                    Dim tColumnsWithLowerEdges As List(Of Integer) = getColumnNumbers(tExcelPck, ExcelSheetName,
                                                                   RowLayerHeader + 1, ColumnHeaderLowerEdge, True,
                                                                   ExcelLayerFilter)
                    ' An empty list only produces a message; the loop below then does nothing.
                    If tColumnsWithLowerEdges.Count > 0 Then 'else Fehlermeldung
                    Else
                        If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                            TORTERIOMessaging.MessageAdd2("Keine Schichtenbezeichnungen in Zeile '" & RowLayerHeader & "' welche dem Filter '" & ExcelLayerFilter & "'entsprechen gefunden.")
                        Else
                            TORTERIOMessaging.MessageAdd2("No layer descriptions matching the filter '" & ExcelLayerFilter & "' found in row '" & RowLayerHeader & "'.")
                        End If
                    End If
                    ' Each matching column is handled in turn with the same points, so a point
                    ' gets one block and one square for every column that has a value in its row.
                    For Each tColumnNumber As Integer In tColumnsWithLowerEdges
                        insertLowerEdgeBlock(TrAct, tModelSpace, tEd, tBlkDefOId, tExcelPck,
                                         tColumnNumber, tSamplePoints, tRowError)
                    Next
                    ' Rows are gathered from the base and lower-edge passes alike, so a row can
                    ' appear several times if it fails in more than one column.
                    If tRowError.Count > 0 Then
                        If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                            TORTERIOMessaging.MessageAdd2("Attribute für Zeilen '" & String.Join(",", tRowError) & "' konnten nicht korrekt ausgefüllt werden.")
                        Else
                            TORTERIOMessaging.MessageAdd2("Attributes for rows '" & String.Join(",", tRowError) & "' could not be filled correctly.")
                        End If
                    End If
                Else
                    If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                        TORTERIOMessaging.MessageAdd2("Keine Werte in der Excel Tabelle gefunden.")
                    Else
                        TORTERIOMessaging.MessageAdd2("Could not find valid values in the Excel file.")
                    End If
                End If
                End Using
                If tBoolReturn = True Then
                    TrAct.Commit()
                End If
            Catch ex As Exception
                If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                    TORTERIOMessaging.MessageAdd2("Funktion fehlgeschlagen", ex, TORTERIOMessaging.MsgTypes.Err)
                Else
                    TORTERIOMessaging.MessageAdd2("Error running function", ex, TORTERIOMessaging.MsgTypes.Err)
                End If
                tBoolReturn = False
            Finally
                ' Disposing an uncommitted transaction discards its changes, so any path that
                ' skipped Commit leaves the drawing as it was.
                If IsNothing(TrAct) = False Then
                    TrAct.Dispose()
                    TrAct = Nothing
                End If
                If IsNothing(tDocLock) = False Then
                    tDocLock.Dispose()
                    tDocLock = Nothing
                End If
            End Try
        End If
        Return tBoolReturn
    End Function

    ''' <summary>
    ''' Scans every row up to the sheet's last used row and turns each row with a non-blank name
    ''' cell into a point; rows with a blank name are skipped without any message. Returns Nothing
    ''' rather than an empty list when the worksheet is not found.
    ''' </summary>
    Friend Shared Function getSamplePoints(ByVal ExcelFile As ExcelPackage, ByVal WorksheetName As String,
                                           ByVal FirstColumn As Integer) As List(Of ExcelSchichtTestPunkt)
        Dim tList_SampPoints As New List(Of ExcelSchichtTestPunkt)
        Dim tList_ErrorLine As New List(Of Integer)
        Dim tExcelWorkSheetValues As ExcelWorksheet = ExcelFile.Workbook.Worksheets(WorksheetName)
        If IsNothing(tExcelWorkSheetValues) = False Then
            Dim tLastLine As Integer = tExcelWorkSheetValues.Dimension.End.Row
            For tLineNum As Integer = 1 To tLastLine
                Try
                    ' The null-conditional ToString yields Nothing for an empty cell, which the
                    ' next check treats like a blank name.
                    Dim tName As String = tExcelWorkSheetValues.GetValue(tLineNum, FirstColumn)?.ToString()
                    If IsNothing(tName) = False AndAlso
                            Not String.IsNullOrWhiteSpace(tName) Then
                        ' Double.Parse uses the current culture, so the decimal separator in text
                        ' cells must match it. An empty or non-numeric X, Y or height throws here
                        ' and sends the row to the error list.
                        Dim tX As Double = Double.Parse(tExcelWorkSheetValues.GetValue(tLineNum, FirstColumn + 1).ToString)
                        Dim tY As Double = Double.Parse(tExcelWorkSheetValues.GetValue(tLineNum, FirstColumn + 2).ToString)
                        Dim tZBase As Double = Double.Parse(tExcelWorkSheetValues.GetValue(tLineNum, FirstColumn + 3).ToString)
                        tList_SampPoints.Add(New ExcelSchichtTestPunkt(tName, tLineNum, tX, tY, tZBase))
                    End If
                Catch ex As Exception
                    tList_ErrorLine.Add(tLineNum)
                End Try
            Next
            ' Unreadable rows are reported once as a comma-joined list, and the points read so far
            ' are still returned.
            If tList_ErrorLine.Count > 0 Then
                If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                    TORTERIOMessaging.MessageAdd2("Punkte in Zeilen '" & String.Join(",", tList_ErrorLine) & "' konnten nicht ausgewertet werden.")
                Else
                    TORTERIOMessaging.MessageAdd2("Points in rows '" & String.Join(",", tList_ErrorLine) & "' could not be read correctly.")
                End If

            End If
        Else
            If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                TORTERIOMessaging.MessageAdd2("Datenblatt '" & WorksheetName & "' nicht gefunden.")
            Else
                TORTERIOMessaging.MessageAdd2("Sheet '" & WorksheetName & "' not found.")
            End If
            tList_SampPoints = Nothing
        End If

        Return tList_SampPoints
    End Function


    ''' <summary>
    ''' Returns the 1-based numbers of the columns whose cell in RowNumber equals ColumnHeader,
    ''' ignoring case. When Filter is True, the column's layer description must also pass
    ''' ColumnFilter. A missing worksheet gives an empty list.
    ''' </summary>
    Private Function getColumnNumbers(ByVal ExcelFile As ExcelPackage, ByVal WorkSheetName As String,
                                      ByVal RowNumber As Integer, ByVal ColumnHeader As String,
                                      ByVal Filter As Boolean, Optional ByVal ColumnFilter As String = "*") As List(Of Integer)
        Dim tList_ColNum As New List(Of Integer)
        Dim tExcelWorkSheetValues As ExcelWorksheet = ExcelFile.Workbook.Worksheets(WorkSheetName)
        If IsNothing(tExcelWorkSheetValues) = False Then
            Dim tLastColumn As Integer = tExcelWorkSheetValues.Dimension.End.Column
            For tColNum As Integer = 1 To tLastColumn
                Try
                    Dim tValueName As Object = tExcelWorkSheetValues.GetValue(RowNumber, tColNum)
                    If IsNothing(tValueName) = False Then
                        Dim tName As String = tValueName.ToString
                        If tName.ToUpper = ColumnHeader.ToUpper Then
                            Dim tFilterPassed As Boolean = True
                            If Filter = True Then
                                Dim tLayerDesc As String = ""
                                ' The description comes from the row above, in the same column or
                                ' else in the column to its left. Example: with 'Sand' in C1, 'UK'
                                ' in D2 and D1 empty, column 4 uses 'Sand'.
                                If IsNothing(tExcelWorkSheetValues.GetValue(RowNumber - 1, tColNum)) = False Then
                                    tLayerDesc = tExcelWorkSheetValues.GetValue(RowNumber - 1, tColNum).ToString()
                                ElseIf IsNothing(tExcelWorkSheetValues.GetValue(RowNumber - 1, tColNum - 1)) = False Then
                                    tLayerDesc = tExcelWorkSheetValues.GetValue(RowNumber - 1, tColNum - 1).ToString()
                                Else
                                    ' With both cells empty the column is rejected, and AndAlso
                                    ' then skips the filter test.
                                    tFilterPassed = False
                                End If
                                ' Commas are turned into semicolons before splitting, so
                                ' 'Sand*,Ton;Kies' becomes the three entries 'Sand*', 'Ton' and
                                ' 'Kies'.
                                tFilterPassed = tFilterPassed AndAlso isStringPartOfList(tLayerDesc, ColumnFilter.Replace(",", ";").Split(";"c))
                            End If
                            If tFilterPassed = True Then
                                tList_ColNum.Add(tColNum)
                            End If

                        End If
                    End If
                Catch ex As Exception
                    ' The failure is reported for this column, and the scan goes on with the next
                    ' one.
                    If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                        TORTERIOMessaging.MessageAdd2("Fehler beim Auslesen der Excel Tabelle.", ex, TORTERIOMessaging.MsgTypes.Err)
                    Else
                        TORTERIOMessaging.MessageAdd2("An Error occurred while reading the Excel file.", ex, TORTERIOMessaging.MsgTypes.Err)
                    End If

                End Try
            Next
        End If

        Return tList_ColNum
    End Function

    ''' <summary>
    ''' Places one block per point at its ground height on LayerNameBaseBlocks, labelled with the
    ''' point name. Returns True only if this call added no rows to ErrorRows; the count is taken
    ''' first because the list may already hold rows from earlier calls.
    ''' </summary>
    Private Function insertBaseBlocks(ByRef TrAct As Transaction, ByRef Space As BlockTableRecord,
                                     ByVal BlockDefID As ObjectId, ByVal ExcelFile As ExcelPackage,
                                     ByVal tSamplePoints As List(Of ExcelSchichtTestPunkt),
                                     Optional ByRef ErrorRows As List(Of Integer) = Nothing) As Boolean
        Dim tExcelWorkSheetValues As ExcelWorksheet = ExcelFile.Workbook.Worksheets(ExcelSheetName)
        If IsNothing(ErrorRows) Then
            ErrorRows = New List(Of Integer)
        End If
        Dim tErrorRowsAmount As Integer = ErrorRows.Count
        If IsNothing(tExcelWorkSheetValues) = False Then
            For Each tSamplePoint As ExcelSchichtTestPunkt In tSamplePoints
                Try
                    Dim tLayerName As String = Me.LayerNameBaseBlocks
                    If insertBlock(TrAct, Space, BlockDefID,
                                   tSamplePoint.Name, tSamplePoint.BaseZ,
                                      New Point3d(tSamplePoint.X, tSamplePoint.Y, tSamplePoint.BaseZ), tLayerName) = False Then
                        ErrorRows.Add(tSamplePoint.Row)
                    End If
                Catch ex As Exception
                    ErrorRows.Add(tSamplePoint.Row)
                End Try
            Next
        End If
        Return (ErrorRows.Count = tErrorRowsAmount)
    End Function

    ''' <summary>
    ''' For one lower-edge column, places a block and a square at each point whose cell in that
    ''' column is filled, using the parsed cell value as Z. Returns True only if this call added no
    ''' rows to ErrorRows.
    ''' </summary>
    Private Function insertLowerEdgeBlock(ByRef TrAct As Transaction, ByRef Space As BlockTableRecord,
                                  ByRef Editor As Editor, ByVal BlockDefID As ObjectId,
                                  ByVal ExcelFile As ExcelPackage, ByVal ColumnNumber As Integer,
                                  ByVal SamplePoints As List(Of ExcelSchichtTestPunkt),
                                  Optional ByRef ErrorRows As List(Of Integer) = Nothing) As Boolean
        Dim tExcelWorkSheetValues As ExcelWorksheet = ExcelFile.Workbook.Worksheets(ExcelSheetName)
        Dim tBoolreturn As Boolean = True

        Dim tErrorRowsAmount As Integer = ErrorRows.Count

        ' The description is read from the layer header row, in the lower-edge column or else in
        ' the column to its left, as the filter does. If both cells are empty, the whole column is
        ' skipped with a single message.
        Dim tdescriptionObj As Object = tExcelWorkSheetValues.GetValue(RowLayerHeader, ColumnNumber)
        If IsNothing(tdescriptionObj) = True Then tdescriptionObj = tExcelWorkSheetValues.GetValue(RowLayerHeader, ColumnNumber - 1)
        Dim tLayerDescription As String = ""
        If IsNothing(tdescriptionObj) = False Then
            tLayerDescription = tdescriptionObj.ToString
        End If
        If String.IsNullOrWhiteSpace(tLayerDescription) = True Then
            If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                TORTERIOMessaging.MessageAdd2("Keine Schichtenbezeichnung in Spalte '" & ColumnNumber & "' gefunden, Blöcke wurden nicht eingefügt.")
            Else
                TORTERIOMessaging.MessageAdd2("No layerdescription in column '" & ColumnNumber & "'. Blocks were not created.")
            End If

            tBoolreturn = False
        End If

        If tBoolreturn = True Then
            If IsNothing(ErrorRows) Then
                ErrorRows = New List(Of Integer)
            End If
            If IsNothing(tExcelWorkSheetValues) = False Then
                Dim tGridRotationAngle As Double = 0.0
                ' The grid angle is looked up afresh for every column; when no Line is found on
                ' the grid layer, this column gets neither blocks nor squares.
                If getGridRotation(TrAct, Editor, LayerNameGrid, tGridRotationAngle) = True Then
                    For Each tSamplePoint As ExcelSchichtTestPunkt In SamplePoints
                        Try
                            ' An empty cell is skipped without a message and without an error row.
                            If IsNothing(tExcelWorkSheetValues.GetValue(tSamplePoint.Row, ColumnNumber)) = False Then
                                ' A value that cannot be parsed lands in the Catch below, which
                                ' reports it but does not add the row to ErrorRows.
                                Dim tZVal As Double = Double.Parse(tExcelWorkSheetValues.GetValue(tSamplePoint.Row, ColumnNumber).ToString())
                                Dim tPosition As Point3d = New Point3d(tSamplePoint.X, tSamplePoint.Y, tZVal)
                                'Zeichne Block in ebene
                                Dim tLayerName As String = Me.LayerPrefix & tLayerDescription
                                ' Unlike the base blocks, the label attribute here gets the layer
                                ' description rather than the point name, and the height attribute
                                ' gets the lower-edge value.
                                If insertBlock(TrAct, Space, BlockDefID,
                                           tLayerDescription, tZVal,
                                              tPosition, tLayerName) = False Then
                                    ErrorRows.Add(tSamplePoint.Row)
                                End If
                                'Zeichne Quadrate
                                Dim tSquare As Polyline3d = drawSquare(TrAct, Space, tPosition, Me.GridSize, tGridRotationAngle)
                                tSquare.LayerId = createLayer(TrAct, ((Space).Database), tLayerName)
                            Else 'Nothing to be evaluated , One way Or the other,
                                'Can't write base blocks here... only lower edgey blocks
                            End If
                        Catch ex As Exception
                            If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                                TORTERIOMessaging.MessageAdd2("Zelle in Zeile " & tSamplePoint.Row & " und Spalte " & tLayerDescription & " konnte nicht ausgelesen werden.")
                            Else
                                TORTERIOMessaging.MessageAdd2("Cell in row" & tSamplePoint.Row & " and column " & tLayerDescription & " could not be parsed.")
                            End If
                        End Try
                    Next
                Else
                    If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                        TORTERIOMessaging.MessageAdd2("Keine Elemente auf Layer '" & LayerNameGrid & "' gefunden. Es wurden keine Rechtecke erstellt.")
                    Else
                        TORTERIOMessaging.MessageAdd2("Found no elements on layer '" & LayerNameGrid & "'. Squares were not drawn.")
                    End If
                End If
            End If
        End If
        Return (ErrorRows.Count = tErrorRowsAmount)
    End Function

    ''' <summary>
    ''' Gets a layer id from createLayer, inserts an unrotated block at scale 1, and then fills the
    ''' label and height attributes. Returns False when the new reference is invalid or erased, or
    ''' when either attribute could not be set.
    ''' </summary>
    Friend Shared Function insertBlock(ByRef TrAct As Transaction, ByVal Space As BlockTableRecord,
                                       ByVal BlockDefID As ObjectId, ByVal AttrValName As String,
                                       ByVal AttrValHeight As Double, ByVal Position As Point3d,
                                       ByVal LayerName As String) As Boolean
        Dim tBoolreturn As Boolean = True
        Dim tLayer As ObjectId
        Dim tBlkRef As ObjectId
        ' createLayer is called again for every insertion, even when the layer name repeats.
        tLayer = createLayer(TrAct, Space.Database, LayerName)
        tBlkRef = insertBlockRef(BlockDefID, Space, Position, 0.0, New Scale3d(1.0, 1.0, 1.0), tLayer, Space.Database, TrAct)
        If tBlkRef.IsValid = True Then
            Dim tBlkRefDBO As BlockReference = DirectCast(TrAct.GetObject(tBlkRef, OpenMode.ForWrite), BlockReference)
            If IsNothing(tBlkRefDBO) = False AndAlso tBlkRefDBO.IsErased = False Then
                tBoolreturn = tBlkRefDBO.AttributeCollection.BlockRefSetAttValue(TrAct, pAttNameLabel, AttrValName, False, False)
                ' Uses And, not AndAlso, so the height is set even when the label failed, and the
                ' result is True only if both succeeded. Double.ToString follows the current
                ' culture, so 12.5 may be written as '12,5'.
                tBoolreturn = tBlkRefDBO.AttributeCollection.BlockRefSetAttValue(TrAct, pAttNameHeight, AttrValHeight.ToString, False, False) And tBoolreturn
            Else
                tBoolreturn = False
                If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                    TORTERIOMessaging.MessageAdd2("Block konnte an Position '" & AttrValName & "' nicht erstellt werden.")
                Else
                    TORTERIOMessaging.MessageAdd2("Could Not create Blockreference at position'" & AttrValName & "'.")
                End If

            End If
        Else
            tBoolreturn = False
            If LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                TORTERIOMessaging.MessageAdd2("Block konnte an Position '" & AttrValName & "' nicht erstellt werden.")
            Else
                TORTERIOMessaging.MessageAdd2("Could Not create Blockreference at position'" & AttrValName & "'.")
            End If
        End If
        Return tBoolreturn
    End Function

    ''' <summary>
    ''' Sets ReturnAngle to the angle of the first object in the selection that is exactly of type
    ''' Line, and returns True. All other entity types are ignored, and ReturnAngle stays untouched
    ''' when no Line is found.
    ''' </summary>
    Private Function getGridRotation(ByRef TrAct As Transaction, ByRef Editor As Editor, ByVal GridLayerName As String, ByRef ReturnAngle As Double) As Boolean
        Dim tBoolReturn As Boolean = False
        Dim tSSetRaster As SelectionSet = getSelectionSet(Editor, GridLayerName)
        Dim tDBOs As DBObjectCollection = SelectionSet_to_DBObjectCollection(tSSetRaster, TrAct)
        If IsNothing(tDBOs) = False Then
            For Each tDBO As DBObject In tDBOs
                ' Type equality requires exactly Line, so a type derived from Line would not
                ' count.
                If tDBO.[GetType].Equals(GetType(Line)) Then
                    Dim tline As Line = DirectCast(tDBO, Line)
                    ' Line.Angle is in radians, measured in the XY plane from the X axis, which is
                    ' the unit Matrix3d.Rotation in drawSquare takes.
                    ReturnAngle = tline.Angle
                    tBoolReturn = True
                    Exit For
                End If
            Next
        End If

        Return tBoolReturn

    End Function

    ''' <summary>
    ''' Builds a closed 3D polyline square with side Size, centred on Position at Position.Z and
    ''' turned by Rotation radians about the Z axis through Position. Returns Nothing if building
    ''' the vertices throws.
    ''' </summary>
    Private Function drawSquare(ByRef TrAct As Transaction, ByRef Space As BlockTableRecord, ByVal Position As Point3d,
                                ByVal Size As Double, ByVal Rotation As Double) As Polyline3d
        Dim tPoly3D As New Polyline3d
        ' The polyline is added to the space and the transaction before any vertices are appended,
        ' since Polyline3d.AppendVertex requires a database-resident polyline.
        Space.AppendEntity(tPoly3D)
        TrAct.AddNewlyCreatedDBObject(tPoly3D, True)

        Try
            Dim tPointCol As Point3dCollection = New Point3dCollection
            ' Before rotation the corners run top-left, top-right, bottom-right, bottom-left. For
            ' example, Position (100, 200) with Size 18 and Rotation 0 gives (91, 209), (109,
            ' 209), (109, 191) and (91, 191).
            tPointCol.Add(New Point3d(Position.X - (Size / 2.0), Position.Y + (Size / 2.0), Position.Z).
                          TransformBy(Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Position)))
            tPointCol.Add(New Point3d(Position.X + (Size / 2.0), Position.Y + (Size / 2.0), Position.Z).
                          TransformBy(Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Position)))
            tPointCol.Add(New Point3d(Position.X + (Size / 2.0), Position.Y - (Size / 2.0), Position.Z).
                          TransformBy(Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Position)))
            tPointCol.Add(New Point3d(Position.X - (Size / 2.0), Position.Y - (Size / 2.0), Position.Z).
                          TransformBy(Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Position)))

            tPoly3D.AppendVertex(New PolylineVertex3d(tPointCol(0)))
            tPoly3D.AppendVertex(New PolylineVertex3d(tPointCol(1)))
            tPoly3D.AppendVertex(New PolylineVertex3d(tPointCol(2)))
            tPoly3D.AppendVertex(New PolylineVertex3d(tPointCol(3)))
            ' Closed adds the fourth edge, from the last vertex back to the first.
            tPoly3D.Closed = True
        Catch ex As Exception
            If tPoly3D.IsErased = False Then
                tPoly3D.Dispose()
            End If
            tPoly3D = Nothing
        End Try


        Return tPoly3D
    End Function

End Class
