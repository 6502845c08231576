''' <summary>
''' Script Class
''' </summary>
''' <remarks>Do not modify base class definition!</remarks>
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports CBoxToolsCAD.CBoxConstants
Imports TORTERIO.CBox.CBoxToolsGlobal
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports CBoxToolsCAD
Imports System.ComponentModel
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcTools
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Imports System.Drawing.Design
Imports System.Xml.Serialization
''' <summary>
''' Script item that puts Civil 3D points lying near alignments into point groups. The metadata
''' properties give localized texts, licence data and the activation check. executeFunction runs
''' addPointsToAlignmentGroups only when the module is activated. The layer filters, the naming rule
''' and the distance tolerance come from the browsable properties at the end of the class.
''' </summary>
<Serializable()> _
Public Class AcScriptObjects__Civil_C3DPointGroupAddAlignmentName
      Inherits CBoxBase
#Region "ScriptObject definition"
      ''' <summary>
      ''' The language is chosen by a case-insensitive check of whether the short language code
      ''' starts with "DE". Every other language code falls back to the English text.
      ''' </summary>
      Public Overrides ReadOnly Property AcScriptItemName() As String
            Get
                  If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                        Return "Civil3D Punkte - Achsname zu Kurzbeschreibung hinzufügen"
                  Else
                        Return "Civil3D points - add alignment name to raw-description"
                  End If
            End Get
      End Property
      ''' <summary>
      ''' The description is the group name, a colon and a line break, followed by the same
      ''' localized text that AcScriptItemName returns.
      ''' </summary>
      Public Overrides ReadOnly Property AcScriptItemDescription() As String
            Get
                  If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                        Return Me.AcScriptItemGroupName & ": " & vbCrLf &
                               "Civil3D Punkte - Achsname zu Kurzbeschreibung hinzufügen"
                  Else
                        Return Me.AcScriptItemGroupName & ": " & vbCrLf &
                               "Civil3D points - add alignment name to raw-description"
                  End If
            End Get
      End Property
      Public Overrides ReadOnly Property AcScriptItemGroupName() As String
            Get
                  ' The group name is looked up by indexing the shared CIVIL group-name table with
                  ' the numeric language code, so the index must be valid for that table.
                  Return CBoxConstants.CBoxGroupName_CIVIL(CBoxBase.LanguageCodeAsInt)
            End Get
      End Property
      Public Overrides ReadOnly Property AcScriptItemEnabled() As Boolean
            Get
                  Return True
            End Get
      End Property
      ''' <summary>
      ''' Returns the same localized string as AcScriptItemName.
      ''' </summary>
      Public Overrides ReadOnly Property AcScriptItemName_DISPLAY() As String
            Get
                  If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                        Return "Civil3D Punkte - Achsname zu Kurzbeschreibung hinzufügen"
                  Else
                        Return "Civil3D points - add alignment name to raw-description"
                  End If
            End Get
      End Property
      ''' <summary>
      ''' Builds the help text as an intro paragraph and an example paragraph, separated by one
      ''' blank line (two CrLf).
      ''' </summary>
      Public Overrides Function AcScriptItemDescriptionsLong() As String
            Dim tStr As String = ""
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                  tStr = "Diese Funktion sucht Civil3D Punkte über/in der Nähe von Achsen und fügt den Achsname zur " &
                         "Kurzbeschreibung hinzu."
                  tStr &= vbCrLf
                  tStr &= vbCrLf &
                          "Beispiel: Punkt hat Kurzbezeichnung 'WASSER' und liegt auf Achse 'STR', " &
                          "wird ihm die Kurzbeschreibung 'WASSER_STR' zugewiesen."
            Else
                  tStr = "This function searches C3D-points which are close to alignments (defined by tolerance) and combines " &
                         "the existing point raw-description with the alignment name."
                  tStr &= vbCrLf
                  tStr &= vbCrLf &
                          "Example: a point has raw-description 'WATER' and is close to the alignment 'ROAD' " &
                          "(maximum distance defined by tolerance), this points gets then " &
                          "the raw-description 'WATER_ROAD'"
            End If
            'returning function description
            Return tStr
      End Function
#End Region 'ScriptObject definition

#Region "Module Limit settings"
      ''' <summary>
      ''' list of companies this script is limited to, separated by ; (TORTERIO_*;ALROLIN)
      ''' </summary>
      Public Overrides ReadOnly Property ModuleLimitedToCompanies() As String
            Get
                  ' Semicolon-separated list of name patterns; the first entry ends in a "*"
                  ' wildcard.
                  Return "TORTERIO_*;ALROLIN"
            End Get
      End Property
      Public Overrides ReadOnly Property DateFunctionIntroduction() As String
            Get
                  Return "2020-04-22"
            End Get
      End Property
      Public Overrides ReadOnly Property DateFunctionLastUpdate() As String
            Get
                  Return "2020-04-22"
            End Get
      End Property
#End Region 'Module Limit settings

      'mandantory variables
      <Browsable(True), [ReadOnly](False), XmlIgnore(), Category("Global")>
      Public Overrides ReadOnly Property missingBaseSoftwareName As String
            Get
                  ' The default value reports Civil 3D as missing. It is cleared to "" only when
                  ' the registry ProductName under the host's product root key contains " CIVIL 3D
                  ' " with surrounding spaces. Any failure keeps the default, for example a
                  ' missing key, where GetValue returns Nothing and ToString throws.
                  Dim Value As String = "Autodesk Civil 3D"
                  Try
                        Dim AutoCADlocation As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.MachineRegistryProductRootKey
                        Dim ProductName As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\" & AutoCADlocation, "ProductName", "").ToString()
                        If ProductName.ToUpper.Contains(" CIVIL 3D ") = True Then
                              Value = ""
                        End If
                  Catch ex As Exception

                  End Try
                  Return Value
            End Get
      End Property
      'Module support for TORTERIO-License modules
      Private _TORTERIORegAppName As String = "CBox_Advanced"
      ''' <summary>
      ''' The registration app name and ID are returned by the two overrides below; the name also
      ''' appears in the "not activated" message.
      ''' </summary>
      Private _TORTERIORegAppID As String = "5930"
      Public Overrides ReadOnly Property TORTERIORegAppName As String
            Get
                  Return _TORTERIORegAppName
            End Get
      End Property
      Public Overrides ReadOnly Property TORTERIORegAppID As String
            Get
                  Return _TORTERIORegAppID
            End Get
      End Property
      'Override Function defnition to ensure friend function call
      Public Overrides Function initAssembly(ByVal Path As String) As Boolean
            'Liefert initial true
            Dim tBoolWork As Boolean = False
            ' Always ends with True, whatever Path is given.
            Try
                  tBoolWork = True
            Catch ex As Exception
                  System.Diagnostics.Debug.Print("")
            End Try
            Return tBoolWork
      End Function

      ''' <summary>
      ''' Overwrite execute function of basis class
      ''' </summary>
      ''' <param name="AcadDoc"></param>
      ''' <returns>Boolean</returns>
      ''' <remarks>Basis executeFunction Liefert initial true/ false bei Exception</remarks>
      Public Overrides Function executeFunction(AcadDoc As Document) As Boolean
            'Liefert initial true
            Dim tBoolWork As Boolean = True
            ' Activation is checked against this executing assembly. If it is not activated, the
            ' user gets a message naming the registration app and the assembly, and the function
            ' returns False without touching the drawing.
            If Me.IsActivated(System.Reflection.Assembly.GetExecutingAssembly()) = True Then
                  tBoolWork = addPointsToAlignmentGroups(AcadDoc)
            Else
                  'the application is not activated
                  If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                        MessageAdd2("Modul nicht aktiviert (" & Me.TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & ").", Nothing, MsgTypes.Undefined, False, Nothing)
                  Else
                        MessageAdd2("Module not activated (" & Me.TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & ").", Nothing, MsgTypes.Undefined, False, Nothing)
                  End If
                  tBoolWork = False
            End If
            Return tBoolWork
      End Function
      ''' <summary>
      ''' The work behind the licence check: the points near alignments, in point groups named from
      ''' point and alignment.
      ''' </summary>
      Friend Function addPointsToAlignmentGroups(AcadDoc As Document) As Boolean
            ' Runs as staged steps, and each stage runs only while tBoolWork is still True. If no
            ' alignments are found, the point selection and the transaction are both skipped, and
            ' the function returns False.
            Dim tBoolWork As Boolean = True
                  Dim tAlignments As ObjectIdCollection = Nothing

                  Dim tSelLayers_Alignment As String

                  If tBoolWork = True Then
                        'get all alignments per selected layers
                        tSelLayers_Alignment = Me.pAlignmentLayerNames.Trim.Replace(";", ",")

                        ' Selects entities whose object type is "AECC_ALIGNMENT" on the given
                        ' layers. A Nothing or empty result counts as "no alignments".
                        Dim AlnmntSets As SelectionSet = getSelectionSet_ByObjectType(AcadDoc.Editor, "AECC_ALIGNMENT", tSelLayers_Alignment, True, False, "")
                        If AlnmntSets IsNot Nothing AndAlso
                              AlnmntSets.Count > 0 Then
                              ' The ids are copied into an ObjectIdCollection so the later loop
                              ' does not depend on the selection set.
                              tAlignments = New ObjectIdCollection(AlnmntSets.GetObjectIds)
                        Else
                              If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                                    MessageAdd2("Keine (gültigen) Achsen auf Layer '" & Me.pAlignmentLayerNames & "' gefunden.", Nothing, MsgTypes.Undefined, False, Nothing)
                              Else
                                    MessageAdd2("No (valid) alignments found on layer '" & Me.pAlignmentLayerNames & "'.", Nothing, MsgTypes.Undefined, False, Nothing)
                              End If
                              tBoolWork = False
                        End If
                  End If

                  Dim tPoints As ObjectIdCollection = Nothing
                  If tBoolWork = True Then
                        'get all point per selected layers

                        Dim SelLayers As String = Me.pC3DPointtLayers.Trim.Replace(";", ",")
                        ' Same selection pattern as for alignments, here for "AECC_COGO_POINT"
                        ' objects on the point layers.
                        Dim tPntSets As SelectionSet = getSelectionSet_ByObjectType(AcadDoc.Editor, "AECC_COGO_POINT", SelLayers, True, False, "")
                        If tPntSets IsNot Nothing AndAlso
                              tPntSets.Count > 0 Then
                              tPoints = New ObjectIdCollection(tPntSets.GetObjectIds)
                        Else
                              If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                                    MessageAdd2("Keine (gültigen) C3D-Punkte auf Layer '" & Me.pC3DPointtLayers & "' gefunden.", Nothing, MsgTypes.Undefined, False, Nothing)
                              Else
                                    MessageAdd2("No (valid) C3D-points found on layer '" & Me.pC3DPointtLayers & "'.", Nothing, MsgTypes.Undefined, False, Nothing)
                              End If
                              tBoolWork = False
                        End If
                  End If

                  If tBoolWork = True Then
                        Dim tTransAct As Transaction = Nothing
                        Dim tDocLock As DocumentLock = Nothing
                        ' The document is locked before the transaction starts because point
                        ' groups are written. The Finally block disposes the transaction first and
                        ' then the lock.
                        Try
                              'Projektionsebene definieren
                              Dim tProjectionPlane As New Plane(Point3d.Origin, Vector3d.ZAxis)

                              'im Document sperren
                              tDocLock = AcadDoc.LockDocument
                              'eine neue Transaktion starten
                              tTransAct = AcadDoc.Database.TransactionManager.StartTransaction()
                              Dim MSpace As BlockTableRecord = getModelSpace(tTransAct, AcadDoc.Database, OpenMode.ForWrite)

                              'Collect the alignments
                              Dim DBO_Alignments As New DBObjectCollection
                              ' Keeps only ids that are valid, not erased, open as a Curve and
                              ' have EndParam > 0, so degenerate curves are left out. The
                              ' nearest-alignment loop below treats every entry as an Alignment,
                              ' so only alignment objects may be added here.
                              For Each ObjId As ObjectId In tAlignments
                                    If ObjId.IsValid = True AndAlso
                                          ObjId.IsErased = False Then
                                          Dim tmpAlignmentCurve As Curve = TryCast(tTransAct.GetObject(ObjId, OpenMode.ForRead), Curve)
                                          If tmpAlignmentCurve IsNot Nothing AndAlso
                                                tmpAlignmentCurve.EndParam > 0 Then
                                                DBO_Alignments.Add(tmpAlignmentCurve)
                                          End If
                                    End If
                              Next

                              'Collect the points
                              Dim DBP_Points As New DBObjectCollection
                              ' TryCast drops any selected object that is not a CogoPoint, so
                              ' DBP_Points holds only points.
                              For Each ObjId As ObjectId In tPoints
                                    If ObjId.IsValid = True AndAlso
                                          ObjId.IsErased = False Then
                                          Dim tmpC3dPnt As CogoPoint = TryCast(tTransAct.GetObject(ObjId, OpenMode.ForRead), CogoPoint)
                                          If tmpC3dPnt IsNot Nothing Then
                                                DBP_Points.Add(tmpC3dPnt)
                                          End If
                                    End If
                              Next

                              'check each point for distance to alignment
                              Dim tmpDic As New SortedDictionary(Of String, List(Of String))
                              ' A small margin is added so that distances exactly at the tolerance
                              ' still pass despite rounding. For example, a tolerance of 0.001
                              ' gives an effective limit of 0.0011, and a tolerance of 0 gives
                              ' 0.0001.
                              Dim tMaxDist As Double = Me.pToleranceMaxDist + 0.0001

                              Dim CntPointForAlignment As Integer = 0
                              For Each C3Dpnt As CogoPoint In DBP_Points
                                    'get closest alignment for point
                                    Dim dMin As Double = Double.MaxValue
                                    Dim minAlignment As Alignment = Nothing
                                    For Each tmpAlignment As Alignment In DBO_Alignments
                                          'get distance to alignment
                                          Dim pnt2D As Point3d = New Point3d(C3Dpnt.Location.X, C3Dpnt.Location.Y, 0)
                                          ' The extend flag is False, so the curve is not
                                          ' lengthened. A point beyond an alignment's end is
                                          ' measured to that end point.
                                          Dim tDist As Double = CType(tmpAlignment, Curve).GetClosestPointTo(pnt2D, False).DistanceTo(pnt2D)
                                          ' The strict '<' keeps the earlier alignment on a tie.
                                          ' If a point is 0.0005 from both A and B, and A comes
                                          ' first in DBO_Alignments, A wins.
                                          If tDist <= tMaxDist AndAlso
                                                tDist < dMin Then
                                                'found closer alignmnt
                                                dMin = tDist
                                                minAlignment = tmpAlignment
                                          End If
                                    Next
                                    ' Only points with an alignment inside the limit are counted
                                    ' and grouped. All other points are left out of every group.
                                    If dMin <= tMaxDist AndAlso
                                          minAlignment IsNot Nothing Then
                                          CntPointForAlignment += 1
                                          'process c3d-point to dictionary
                                          Dim tNewRawDesc As String = ""
                                          ' The cases must match the internal values of
                                          ' C3DPointgroupCalcConverter exactly. Any other setting
                                          ' sends all matched points into the single fallback
                                          ' group name from Case Else.
                                          Select Case Me.pC3DPointGroupLayerNaming
                                                Case "Point-RawDescription + Alignment-Name"
                                                      ' A point with raw description 'WATER' next to
                                                      ' alignment 'ROAD' goes into group 'WATER_ROAD'.
                                                      tNewRawDesc = C3Dpnt.RawDescription & "_" & minAlignment.Name
                                                Case "Point-Layer + Alignment-Name"
                                                      tNewRawDesc = C3Dpnt.Layer & "_" & minAlignment.Name
                                                Case "Point-RawDescription + Alignment-Layer"
                                                      tNewRawDesc = C3Dpnt.RawDescription & "_" & minAlignment.Layer
                                                Case "Point-Layer + Alignment-Layer"
                                                      tNewRawDesc = C3Dpnt.Layer & "_" & minAlignment.Layer
                                                Case Else
                                                      tNewRawDesc = "unkown"
                                          End Select
                                          ' Handles an empty first part. For example, an empty raw
                                          ' description with alignment 'ROAD' gives '_ROAD', which
                                          ' becomes 'ROAD'. Only one leading underscore is
                                          ' removed.
                                          If tNewRawDesc.StartsWith("_") = True Then
                                                tNewRawDesc = Mid(tNewRawDesc, 2)
                                          End If
                                          ' Handles an empty second part the same way. For
                                          ' example, 'WATER_' becomes 'WATER'. Only one trailing
                                          ' underscore is removed.
                                          If tNewRawDesc.EndsWith("_") = True Then
                                                tNewRawDesc = Microsoft.VisualBasic.Left(tNewRawDesc, tNewRawDesc.Length - 1)
                                          End If
                                          ' Reuses the list of an existing group name, so points
                                          ' from different alignments that produce the same name
                                          ' share one group.
                                          Dim tmpLst As List(Of String) = Nothing
                                          If tmpDic.ContainsKey(tNewRawDesc) = False Then
                                                tmpLst = New List(Of String)
                                                tmpDic.Add(tNewRawDesc, tmpLst)
                                          Else
                                                tmpLst = tmpDic.Item(tNewRawDesc)
                                          End If
                                          tmpLst.Add(C3Dpnt.PointNumber.ToString)
                                    End If
                              Next

                              'Add point group(s)
                              For Each tGroupEntry As KeyValuePair(Of String, List(Of String)) In tmpDic
                                    Dim tNewRawDesc As String = tGroupEntry.Key
                                    C3DTools.createC3DPointGroup_AddPointNumbers(tTransAct, Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument,
                                                      tNewRawDesc, Join(tGroupEntry.Value.ToArray, ","))
                              Next

                              ' The group changes are committed and the first transaction is
                              ' disposed before a fresh one starts, so the update pass works on
                              ' committed groups. Because tTransAct is reassigned, the Finally
                              ' block disposes only the second transaction.
                              If tBoolWork = True Then
                                    tTransAct.Commit()
                                    tTransAct.Dispose()
                                    tTransAct = AcadDoc.Database.TransactionManager.StartTransaction()

                                    'update all point groups
                                    Dim CivilDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
                                    ' Every point group in the active Civil document is updated,
                                    ' not only the groups created above. Each group is opened for
                                    ' write, as Update requires.
                                    For Each PntGrpId As ObjectId In CivilDoc.PointGroups
                                          If PntGrpId.IsValid = True AndAlso
                                                PntGrpId.IsErased = False Then
                                                Dim TmpPntGrp As PointGroup = CType(tTransAct.GetObject(PntGrpId, OpenMode.ForWrite), PointGroup)
                                                TmpPntGrp.Update()
                                          End If
                                    Next
                                    ' The reported count is the number of points matched to an
                                    ' alignment, not the number of groups.
                                    tTransAct.Commit()
                                    If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                                          TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage("Punkte passend zu Achsen: " & CntPointForAlignment.ToString, True, False, True)
                                    Else
                                          TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage("Points matching to alignments: " & CntPointForAlignment.ToString, True, False, True)
                                    End If

                              End If
                        Catch ex As Exception
                              'error handling
                              If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                                    MessageAdd2("Fehler bei Funktionsablauf.", ex, MsgTypes.Undefined, False, Nothing)
                              Else
                                    MessageAdd2("Error insides function call.", ex, MsgTypes.Undefined, False, Nothing)
                              End If
                              tBoolWork = False
                        Finally
                              ' Disposing clears whichever transaction is still open; it is a
                              ' no-op effect for one already committed.
                              If tTransAct IsNot Nothing Then
                                    tTransAct.Dispose()
                                    tTransAct = Nothing
                              End If
                              ' The document lock is released last, after the transaction,
                              ' matching the order of acquisition in reverse.
                              If tDocLock IsNot Nothing Then
                                    tDocLock.Dispose()
                              End If
                        End Try
                  End If
            Return tBoolWork
      End Function
      ''' <summary>
      ''' Returns the layer name unchanged as the point group name.
      ''' </summary>
      Private Function getPointGroupNameFromLayerName(Layername As String) As String
            Return Layername
      End Function

      ''' <summary>
      ''' Holds a point with X and Y from Pnt and Z from Curve2, plus the two curves. createC3DPnt
      ''' adds a COGO point at that location, described by Curve2's layer.
      ''' </summary>
      Private Class myIntPnt
            Friend pPnt As Point3d
            Private pCurve1 As Curve = Nothing
            Private pCurve2 As Curve = Nothing
            Friend Sub New(ByRef Pnt As Point3d, ByRef Curve1 As Curve, ByRef Curve2 As Curve)
                  pCurve1 = Curve1
                  pCurve2 = Curve2
                  'get map point (use Z from converted/lower object)
                  Dim IntPnt2 As Point3d = Curve2.GetClosestPointTo(Pnt, Vector3d.ZAxis, False)

                  pPnt = New Point3d(Pnt.X, Pnt.Y, IntPnt2.Z)
            End Sub
            Friend Sub createC3DPnt(ByRef CogoPnts As CogoPointCollection, ByRef TrAct As Transaction)
                  ' The description passed to the new COGO point is Curve2's layer name, unchanged
                  ' by getDescriptionFromLayername.
                  CogoPnts.Add(Me.pPnt, myIntPnt.getDescriptionFromLayername(Me.pCurve2.Layer), True)
            End Sub
            Friend Shared Function getDescriptionFromLayername(Layername As String) As String
                  Return Layername
            End Function

      End Class
#Region "properties"
#Region "Function Details"

      ''' <summary>
      ''' The setter trims the value, so surrounding spaces never reach the selection filter.
      ''' </summary>
      <Browsable(True), DisplayName("Selection: Layernames Alignments"),
      Description("Layernames of Alignments (wildchar allowed, multiple names separated by ;). " & vbCrLf &
                  "Layername der Achsen (WildChar zulässig, Mehrfachangaben durch ; getrennt)."),
      Category("Function-Details")>
      <EditorAttribute(GetType(CBoxToolsCAD.CBoxTypeConverters.FTextEditor), GetType(System.Drawing.Design.UITypeEditor))>
      Public Property AlignmentLayers As String
            Get
                  Return Me.pAlignmentLayerNames
            End Get
            Set(value As String)
                  Me.pAlignmentLayerNames = value.Trim
            End Set
      End Property
      ''' <summary>
      ''' Read directly by addPointsToAlignmentGroups. The empty default is passed to the selection
      ''' helper as is.
      ''' </summary>
      Private pAlignmentLayerNames As String = ""

      <Browsable(True), DisplayName("Selection: Layernames C3d-Points"),
      Description("Layernames of Civil 3D points (wildchar allowed, multiple names separated by ;). " & vbCrLf &
                  "Layername der Civil 3D Punkte (WildChar zulässig, Mehrfachangaben durch ; getrennt)."),
      Category("Function-Details")>
      <EditorAttribute(GetType(CBoxToolsCAD.CBoxTypeConverters.FTextEditor), GetType(System.Drawing.Design.UITypeEditor))>
      Public Property C3DPointtLayers As String
            Get
                  Return Me.pC3DPointtLayers
            End Get
            Set(value As String)
                  Me.pC3DPointtLayers = value.Trim
            End Set
      End Property
      Private pC3DPointtLayers As String = ""


      ''' <summary>
      ''' The TypeConverter limits this property to the four internal naming keys. The grid shows
      ''' them as localized text, while the stored value stays the English key that
      ''' addPointsToAlignmentGroups compares against.
      ''' </summary>
      <Browsable(True), DisplayName("PointGroup Naming"),
      Description("Calculation to be used to define the Pointgroup-Name. " & vbCrLf &
                  "Definition, wie der Punktgruppen-Name zusammengesetzt werden soll."),
      Category("Function-Details"),
      TypeConverter(GetType(C3DPointgroupCalcConverter))>
      Public Property C3DPointGroupLayerNaming As String
            Get
                  Return Me.pC3DPointGroupLayerNaming
            End Get
            Set(value As String)
                  Me.pC3DPointGroupLayerNaming = value.Trim
            End Set
      End Property
      ''' <summary>
      ''' The default is the first key, so the grouping is raw description plus alignment name
      ''' unless the user changes it.
      ''' </summary>
      Private pC3DPointGroupLayerNaming As String = "Point-RawDescription + Alignment-Name"

      ''' <summary>
      ''' A negative value is rejected with a message box and the previous value is kept. Zero is
      ''' accepted; with the added margin it still allows distances up to 0.0001.
      ''' </summary>
      <Browsable(True), DefaultValue(0.001), DisplayName("Selection: max. Distance"),
      Description("Maximum distance between point object to alignment to be used for projection. " & vbCrLf &
                  "Maximalabstand zwischen Punkt und Achse um für die Projektion verwendet zu werden."),
      Category("Function-Details")>
      Public Property ToleranceMaxDist As Double
            Get
                  Return Me.pToleranceMaxDist
            End Get
            Set(value As Double)
                  If value < 0.0 Then
                        If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                              MsgBox("Wert für 'Selection: max. Distance' muss >= 0.0 sein")
                        Else
                              MsgBox("Value of 'Selection: max. Distance' has to be >= 0.0")
                        End If
                  Else
                        Me.pToleranceMaxDist = value
                  End If
            End Set
      End Property
      Private pToleranceMaxDist As Double = 0.001

#End Region 'Function Details

      ''' <summary>
      ''' Translates between the internal naming keys and localized display texts. The three arrays
      ''' are parallel, matched by index.
      ''' </summary>
      Friend Class C3DPointgroupCalcConverter
            Inherits StringConverter
            ''' <summary>
            ''' Entry i must mean the same choice in all three arrays. Reordering one array without
            ''' the others would map a displayed choice to the wrong key.
            ''' </summary>
            Private pValuesToUse() As String = {"Point-RawDescription + Alignment-Name",
                                                 "Point-Layer + Alignment-Name",
                                                 "Point-RawDescription + Alignment-Layer",
                                                 "Point-Layer + Alignment-Layer"}
            ''' <summary>
            ''' German display texts, in the same order as pValuesToUse.
            ''' </summary>
            Private pValuesToShowDE() As String = {"Punkt-Kurzbeschreibung + Achs-Name",
                                                    "Punkt-Layer + Achs-Name",
                                                    "Punkt-Kurzbeschreibung + Achs-Layer",
                                                    "Point-Layer + Achs-Layer"}
            Private pValuesToShowEN() As String = {"Point-RawDescription + Alignment-Name",
                                                     "Point-Layer + Alignment-Name",
                                                     "Point-RawDescription + Alignment-Layer",
                                                     "Point-Layer + Alignment-Layer"}
            Private pColl As Microsoft.VisualBasic.Collection
            Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
                  Return True
            End Function
            ''' <summary>
            ''' Exclusive standard values make the property grid offer only the listed choices, with
            ''' no free text.
            ''' </summary>
            Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
                  Return True
            End Function
            ''' <summary>
            ''' The standard values are the internal keys. The grid shows each one through
            ''' ConvertTo.
            ''' </summary>
            Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
                  Return New System.ComponentModel.TypeConverter.StandardValuesCollection(pValuesToUse)
            End Function
            ''' <summary>
            ''' Looks up the displayed text in the list for the current language and returns the key
            ''' at the same index. Text that matches no entry returns "", which then falls into Case
            ''' Else in the naming switch.
            ''' </summary>
            Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
                  Dim tmpback As String = ""
                  Dim found As Boolean = False

                  Dim tListShow As String() = pValuesToShowEN
                  If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                        tListShow = pValuesToShowDE
                  End If
                  For i As Integer = pValuesToUse.GetLowerBound(0) To pValuesToUse.GetUpperBound(0)
                        If tListShow(i) = CStr(value) Then
                              tmpback = pValuesToUse(i)
                              found = True
                              Exit For
                        End If
                  Next
                  Return tmpback
            End Function
            ''' <summary>
            ''' Returns the display text for a stored key in the current language, whatever
            ''' destinationType is asked for. A key that matches nothing returns "".
            ''' </summary>
            Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
                  Dim tmpback As String = ""
                  Dim found As Boolean = False
                  For i As Integer = pValuesToUse.GetLowerBound(0) To pValuesToUse.GetUpperBound(0)
                        If pValuesToUse(i) = CStr(value) Then
                              If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") = True Then
                                    tmpback = pValuesToShowDE(i)
                              Else
                                    tmpback = pValuesToShowEN(i)
                              End If

                              found = True
                              Exit For
                        End If
                  Next
                  Return tmpback
            End Function

      End Class


#End Region 'properties
End Class
