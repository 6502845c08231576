' Stand-in for the CBox host's tool module CBoxToolsCAD, its constants and its property-grid
' editors. Written from the project's calls; the editors are types only.
Imports System.Drawing.Design
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace CBox_BASEGlobalTools

    Public Module CBoxToolsCAD

        ''' <summary>The layer's id; it is created first when missing.</summary>
        Public Function createLayer(Tr As Transaction, Db As Database, LayerName As String, Optional Flag As Boolean = False) As ObjectId
            Return createLayer(Tr, Db, LayerName, CShort(7), -1, 0.0, "", Flag, False, CShort(0))
        End Function

        ''' <summary>The layer's id; when missing it is created with the colour index given.</summary>
        Public Function createLayer(Tr As Transaction, Db As Database, LayerName As String, ColorIndex As Short, IntArg As Integer,
                                    DblArg As Double, StrArg As String, Flag1 As Boolean, Flag2 As Boolean, ShortArg As Short) As ObjectId
            Dim lt As LayerTable = Tr.GetObject(Db.LayerTableId, OpenMode.ForRead)
            If lt.Has(LayerName) Then Return lt(LayerName)
            Dim ltr As New LayerTableRecord With {.Name = LayerName, .Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, ColorIndex)}
            Dim id As ObjectId = lt.Add(ltr)
            Tr.AddNewlyCreatedDBObject(ltr, True)
            Return id
        End Function

        ''' <summary>The id of the block definition of that name; ObjectId.Null when there is none.</summary>
        Public Function getBlockDefByBlockName(BlockName As String, Flag1 As Boolean, Flag2 As Boolean, Db As Database, Tr As Transaction) As ObjectId
            Dim bt As BlockTable = Tr.GetObject(Db.BlockTableId, OpenMode.ForRead)
            Return If(bt.Has(BlockName), bt(BlockName), ObjectId.Null)
        End Function

        ''' <summary>
        ''' Appends a reference of the definition to the space, with one attribute reference per attribute
        ''' definition; ObjectId.Null when the definition is not valid.
        ''' </summary>
        Public Function insertBlockRef(BlockDefId As ObjectId, Space As BlockTableRecord, Position As Point3d, Rotation As Double,
                                       Scale As Scale3d, LayerId As ObjectId, Db As Database, Tr As Transaction) As ObjectId
            If Not BlockDefId.IsValid Then Return ObjectId.Null
            Dim bref As New BlockReference(Position, BlockDefId) With {.Rotation = Rotation, .ScaleFactors = Scale, .LayerId = LayerId}
            Dim id As ObjectId = Space.AppendEntity(bref)
            Tr.AddNewlyCreatedDBObject(bref, True)
            For Each entId As ObjectId In CType(Tr.GetObject(BlockDefId, OpenMode.ForRead), BlockTableRecord)
                Dim def As AttributeDefinition = TryCast(Tr.GetObject(entId, OpenMode.ForRead), AttributeDefinition)
                If def Is Nothing Then Continue For
                Dim att As New AttributeReference With {.Tag = def.Tag, .TextString = def.TextString, .Position = bref.ToWorld(def.Position),
                                                        .Height = def.Height * Scale.Y, .LayerId = LayerId, .IsMTextAttribute = def.IsMTextAttributeDefinition}
                bref.AttributeCollection.AppendAttribute(att)
                Tr.AddNewlyCreatedDBObject(att, True)
            Next
            Return id
        End Function

        ''' <summary>True when the value matches any entry of the list; entries may hold wildcards.</summary>
        Public Function isStringPartOfList(Value As String, List As String(), Optional CaseSensitive As Boolean = False) As Boolean
            For Each entry As String In List
                If CaseSensitive AndAlso Value Like entry Then Return True
                If Not CaseSensitive AndAlso Value.ToUpperInvariant Like entry.ToUpperInvariant Then Return True
            Next
            Return False
        End Function

        Public NotInheritable Class CBoxConstants
            ''' <summary>The name of the Civil group, indexed by CBoxBase.LanguageCodeAsInt.</summary>
            Public Shared ReadOnly CBoxGroupName_CIVIL As New List(Of String) From {"Civil 3D", "Civil 3D"}
            ''' <summary>Characters that a name of a layer, surface or group may not hold.</summary>
            Public Shared ReadOnly DisallowedCharForNAMES As Char() = "<>/\"":;?*|,=`".ToCharArray
        End Class

        Public NotInheritable Class CBoxTypeConverters
            Public Class FTextEditor
                Inherits UITypeEditor
            End Class
            Public Class FileSelectTypeEditor_XLSX_OPEN
                Inherits UITypeEditor
            End Class
        End Class

    End Module

    Public NotInheritable Class CBoxEditors
        Public Class FTextEditor3
            Inherits UITypeEditor
        End Class
    End Class

End Namespace
