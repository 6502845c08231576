' Stand-in for the maker's AutoCAD helper library TORTERIOAcadConn: model space, selections,
' layers, block references and the command line. Written from the project's calls.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace TORTERIO.TORTERIOAcadConn

    Public Module TORTERIOAcTools

        Public Function getModelSpace(Tr As Transaction, Db As Database, Mode As OpenMode) As BlockTableRecord
            Dim bt As BlockTable = Tr.GetObject(Db.BlockTableId, OpenMode.ForRead)
            Return Tr.GetObject(bt(BlockTableRecord.ModelSpace), Mode)
        End Function

        ''' <summary>The objects of the DXF types on the layers (comma lists of wildcards); Nothing when none.</summary>
        Public Function getSelectionSet_ByObjectType(Ed As Editor, DxfTypes As String, LayerNames As String,
                                                     Flag1 As Boolean, Flag2 As Boolean, Str As String) As SelectionSet
            Dim res As PromptSelectionResult = Ed.SelectAll(New SelectionFilter({New TypedValue(DxfCode.Start, DxfTypes), New TypedValue(DxfCode.LayerName, LayerNames)}))
            Return res.Value
        End Function

        ''' <summary>Everything on the layers; Nothing when none.</summary>
        Public Function getSelectionSet(Ed As Editor, LayerNames As String, Optional Flag1 As Boolean = True,
                                        Optional Flag2 As Boolean = False, Optional Str As String = "") As SelectionSet
            Return Ed.SelectAll(New SelectionFilter({New TypedValue(DxfCode.LayerName, LayerNames)})).Value
        End Function

        ''' <summary>Opens every selected object; Nothing for no selection.</summary>
        Public Function SelectionSet_to_DBObjectCollection(SSet As SelectionSet, Tr As Transaction,
                                                           Optional Mode As OpenMode = OpenMode.ForRead) As DBObjectCollection
            If SSet Is Nothing Then Return Nothing
            Dim objs As New DBObjectCollection
            For Each id As ObjectId In SSet.GetObjectIds
                objs.Add(Tr.GetObject(id, Mode))
            Next
            Return objs
        End Function

        ''' <summary>The ids of the curves on the layers (comma list of wildcards); empty when none.</summary>
        Public Function selectMultipleCurves(Doc As Document, Str As String, LayerNames As String, F1 As Boolean, F2 As Boolean,
                                             F3 As Boolean, F4 As Boolean, F5 As Boolean, F6 As Boolean) As ObjectIdCollection
            Dim ids As New ObjectIdCollection
            Dim sset As SelectionSet = getSelectionSet(Doc.Editor, LayerNames)
            If sset Is Nothing Then Return ids
            Using tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
                For Each id As ObjectId In sset.GetObjectIds
                    If TypeOf tr.GetObject(id, OpenMode.ForRead) Is Curve Then ids.Add(id)
                Next
                tr.Commit()
            End Using
            Return ids
        End Function

        Public Function getLayerDef(Tr As Transaction, Db As Database, LayerName As String, Mode As OpenMode) As LayerTableRecord
            Dim lt As LayerTable = Tr.GetObject(Db.LayerTableId, OpenMode.ForRead)
            If Not lt.Has(LayerName) Then Return Nothing
            Return Tr.GetObject(lt(LayerName), Mode)
        End Function

        ''' <summary>Sets the text of the attribute with that tag (any case); False when no attribute has it.</summary>
        <Extension>
        Public Function BlockRefSetAttValue(Atts As AttributeCollection, Tr As Transaction, Tag As String, Value As String,
                                            F1 As Boolean, F2 As Boolean) As Boolean
            For Each id As ObjectId In Atts
                Dim att As AttributeReference = Tr.GetObject(id, OpenMode.ForWrite)
                If String.Equals(att.Tag, Tag, StringComparison.OrdinalIgnoreCase) Then
                    att.TextString = Value
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function BlockRefSetAttValue(Tr As Transaction, Atts As AttributeCollection, Tag As String, Value As String,
                                            F1 As Boolean, F2 As Boolean) As Boolean
            Return Atts.BlockRefSetAttValue(Tr, Tag, Value, F1, F2)
        End Function

        ''' <summary>Inserts the named block with its attribute references; ObjectId.Null and a message when it is not defined.</summary>
        Public Function BlockRefInsert(Tr As Transaction, Space As BlockTableRecord, BlockName As String, Position As Point3d, LayerId As ObjectId,
                                       Scale As Scale3d, Rotation As Double, Flag As Boolean, MsgType As TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes) As ObjectId
            Dim id As ObjectId = CBox_BASEGlobalTools.insertBlockRef(CBox_BASEGlobalTools.getBlockDefByBlockName(BlockName, True, True, Space.Database, Tr),
                                                                      Space, Position, Rotation, Scale, LayerId, Space.Database, Tr)
            If id.IsNull Then TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Block-Definition not available '" & BlockName & "'.", Nothing, MsgType)
            Return id
        End Function

        ''' <summary>The block reference's Index-th attribute reference, counted from 0.</summary>
        Public Function BlockRefGetAttRef(Tr As Transaction, Atts As AttributeCollection, Index As Integer, Mode As OpenMode) As AttributeReference
            Return Tr.GetObject(Atts(Index), Mode)
        End Function

        ''' <summary>The point at the distance from the base point in the direction of the angle (radians, in XY).</summary>
        Public Function PolarPoint3D(BasePoint As Point3d, Angle As Double, Distance As Double) As Point3d
            Return New Point3d(BasePoint.X + Distance * Math.Cos(Angle), BasePoint.Y + Distance * Math.Sin(Angle), BasePoint.Z)
        End Function

    End Module

    Public Class TORTERIOAcConn
        ''' <summary>Writes the message to the command line, which is the console here.</summary>
        Public Shared Sub AcSendMessage(Message As String, F1 As Boolean, F2 As Boolean, F3 As Boolean)
            Console.WriteLine(Message)
        End Sub
    End Class

End Namespace
