' Turns the triangles of a named Civil 3D TIN surface into drawing geometry in the active
' document. Depending on the create-solid setting, each triangle becomes either a 3D face shifted
' along its own normal by the offset distance, or an extruded prism plus cylinders on its edges
' and spheres on its vertices. Those pieces are then united into three solids in three separate
' passes. executeFunction runs the activation check and then calls offsetTriangles, which does all
' the database work inside one document lock and one transaction. The surface name, offset
' distance and create-solid flag are held in private fields that the browsable properties at the
' end read and write.
Imports System.ComponentModel
Imports CBox_BASE.CBoxBase
Imports CBox_BASEGlobalTools.GlobalTools

Imports TORTERIO.TORTERIOTools

Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcConn
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcTools

Imports TORTERIO.CBox.C3DTools

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices


''' <summary>
''' Marked serializable. Its only instance state is the three private fields behind the browsable
''' properties; the overridden metadata members describe the item, and executeFunction is where the
''' work starts.
''' </summary>
<Serializable()>
Public Class AcScriptObjects__Civil_SurfaceToFaceWithOffset
    Inherits CBoxBase
    ''input parameters as defined here:

    ''' <summary>
    ''' Surface name (source)
    ''' </summary>
    Dim pSurfaceSourceName As String = "URGELAENDE"


    ''' <summary>
    ''' Offset-Dist
    ''' </summary>
    Dim pOffsetDist As Double = 1.0


    ''' <summary>
    ''' Create solid
    ''' </summary>
    Dim pCreateSolid As Boolean = False


    'Name of the Macro/Function (display strongs in Scripting Area)
    Public Overrides ReadOnly Property AcScriptItemName() As String
        Get
            ' Every user-facing text in this class picks German when LanguageCodeShort starts with
            ' "DE" in any letter case, and English otherwise.
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return "Civil3D DGM Dreiecke auslesen und versetzen"
            Else
                Return "Civil3D Surface to 3D-Face and offset"
            End If
        End Get
    End Property


    'describe the Macro/Function ... some lines of description displayed in Dialog (multi-language??)
    Public Overrides ReadOnly Property AcScriptItemDescription() As String
        Get
            ' The description is the group name, a colon and a line break, followed by the same
            ' title used for the item name.
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                'German
                Return AcScriptItemGroupName & ": " + vbCrLf +
                       "Civil3D DGM Dreiecke auslesen und versetzen"

            Else
                'English (as default)
                Return AcScriptItemGroupName & ": " + vbCrLf +
                       "Civil3D Surface to 3D-Face and offset"
            End If

        End Get
    End Property


    'describe the Macro/Function ... some lines of description displayed in Dialog (multi-language??)
    Public Overrides ReadOnly Property AcScriptItemGroupName() As String
        Get
            ' The group name comes from a table in the shared constants, indexed by the numeric
            ' language code.
            Return CBoxToolsCAD.CBoxConstants.CBoxGroupName_CIVIL(LanguageCodeAsInt)
        End Get
    End Property


    'shows, if function is enabled
    Public Overrides ReadOnly Property AcScriptItemEnabled() As Boolean
        Get
            ' The item is always reported as enabled; whether it may actually run is decided later
            ' by the activation check in executeFunction.
            Return True
        End Get
    End Property


    'Name of the Macro/Function (display strongs in Scripting Area)
    Public Overrides ReadOnly Property AcScriptItemName_DISPLAY() As String
        Get
            ' Returns the same texts as AcScriptItemName, so the display name and the internal
            ' name are identical in both languages.
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return "Civil3D DGM Dreiecke auslesen und versetzen"
            Else
                Return "Civil3D Surface to 3D-Face and offset"
            End If
        End Get
    End Property




    ''' <summary>
    ''' Builds a single sentence followed by one newline, in German or English.
    ''' </summary>
    Public Overrides Function AcScriptItemDescriptionsLong() As String
        Dim mStr As String = ""

        If LanguageCodeShort.ToUpper.StartsWith("DE") Then
            'German
            mStr = "Diese Funktion erstellt Dreiecke von DGM und versetzt diese nach außen (oder innen)."
            mStr = mStr & vbNewLine

        Else
            'English (as default)
            mStr = "This function creates triangles from surface and offsets them to the outside (or inside)"
            mStr = mStr & vbNewLine

        End If


        Return mStr
    End Function


    'returns, if the Function is designed for a specific Company
    Public Overrides ReadOnly Property ModuleLimitedToCompanies() As String
        Get
            ' Returns a name pattern ending in a wildcard; how the pattern is matched is left to
            ' the code that reads this property.
            Return "TORTERIO_*"
        End Get
    End Property

    Public Overrides ReadOnly Property DateFunctionIntroduction() As String
        Get
            Return "2023-05-22"   'yyyy-MM-dd
        End Get
    End Property


    Public Overrides ReadOnly Property DateFunctionLastUpdate() As String
        Get
            Return "2023-05-22"   'yyyy-MM-dd
        End Get
    End Property


    ''' <summary>
    ''' (Depending on the Function/Module) Ensure, that the accoremgd.dll is not loaded before ntbe limited Software (Civil, AEC, etc) has been started
    ''' </summary>
    ''' <remarks>e.g. "Autodesk Civil 3D"</remarks>
    <Browsable(True), [ReadOnly](False), System.Xml.Serialization.XmlIgnore, CategoryAttribute("Global")>
    Public Overrides ReadOnly Property missingBaseSoftwareName() As String
        Get
            ' The default result names the required host. An empty string is returned only when
            ' the registry shows that Civil 3D is installed.
            Dim mStr As String = "Autodesk Civil 3D"

            Try
                'may check more details HERE, if function is availible in full version
                Dim mRegValueName As String = HostApplicationServices.Current.MachineRegistryProductRootKey
                ' Reads ProductName under the host's machine root key in HKEY_LOCAL_MACHINE. If
                ' the value is missing, the empty default is used. If the key itself is absent,
                ' GetValue returns Nothing and the ToString call throws, which the empty Catch
                ' absorbs, so the default name is kept.
                Dim mKey As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\" & mRegValueName, "ProductName", "").ToString
                ' The match is case-insensitive but needs a space on both sides of "CIVIL 3D", so
                ' a product name that ends directly after "3D" does not count.
                If mKey.ToUpper.Contains(" CIVIL 3D ") Then
                    mStr = ""
                End If

            Catch ex As Exception

            End Try


            Return mStr
        End Get
    End Property


    ''' <summary>
    ''' initialize assembly
    ''' </summary>
    ''' <param name="Path">optional path of assembly to be added</param>
    Public Overrides Function initAssembly(ByVal Path As String) As Boolean
        'Init ASSEMBLIES
        Dim mRet As Boolean = False

        ' Nothing needs to be loaded for this item, so the result is always True.
        Try

            '###################################################################
            '###################################################################
            mRet = True
            '###################################################################
            '###################################################################

        Catch ex As Exception
            Debug.Print("")
        End Try

        Return mRet
    End Function


    ''' <summary>
    ''' Extract surface triangles as 3D faces or solids in current/active Drawing
    ''' </summary>
    Public Overrides Function executeFunction(AcadDoc As Document) As Boolean
        ' Starts as True; it becomes False either when activation fails or when offsetTriangles
        ' reports a failure.
        Dim mRetBool As Boolean = True

        Dim thisFunction As AcScriptObjects__Civil_SurfaceToFaceWithOffset = Me   'via thisFunction... the properties can be called
        Dim thisAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly

        ' The activation check is done against this assembly. If it fails, only a message is
        ' logged and the drawing is not touched.
        If thisFunction.IsActivated(thisAssembly) Then 'verifies, if function can be used
            'SUB start
            mRetBool = offsetTriangles(AcadDoc)
            'SUB Ende
        Else
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                'German
                TORTERIOMessaging.MessageAdd2("Modul nicht aktiviert (" & TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ").", Nothing, TORTERIOMessaging.MsgTypes.Auto, False, Nothing)
            Else
                'English (as default)
                TORTERIOMessaging.MessageAdd2("Module not activated (" & TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ").", Nothing, TORTERIOMessaging.MsgTypes.Auto, False, Nothing)
            End If
            ' A non-activated module counts as a failed run for the caller.
            mRetBool = False
        End If


        Return mRetBool
    End Function

    ''' <summary>
    ''' The work behind the licence check: the named surface's triangles as offset 3D faces or as three union solids.
    ''' </summary>
    Friend Function offsetTriangles(AcadDoc As Document) As Boolean
        ' mRetBool gates every later stage. Once a check sets it to False, the remaining stages
        ' are skipped and the transaction is never committed.
        Dim mRetBool As Boolean = True

            '##########################################################################################
            'check parameters HERE

            'CHECK VALUES of properties
            If mRetBool Then
                ' A blank name can reach this point because the property setter stores an empty
                ' string when it is given a blank value.
                If String.IsNullOrWhiteSpace(pSurfaceSourceName) Then
                    If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        'German
                        TORTERIOMessaging.MessageAdd2("Kein gültiger Wert für 'Surface Name (source)'.", Nothing, TORTERIOMessaging.MsgTypes.Auto, False, Nothing)
                    Else
                        'English (as default)
                        TORTERIOMessaging.MessageAdd2("No valid value for 'Surface Name (source)'.", Nothing, TORTERIOMessaging.MsgTypes.Auto, False, Nothing)
                    End If
                    mRetBool = False
                End If
            End If

            If mRetBool Then
                ' This is an exact comparison with zero. A tiny non-zero offset passes and would
                ' produce faces moved almost nowhere, or cylinders and spheres of almost zero
                ' radius.
                If pOffsetDist = 0.0 Then
                    If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        'German
                        TORTERIOMessaging.MessageAdd2("'Offset Dist' darf nicht 0.0 sein.", Nothing, TORTERIOMessaging.MsgTypes.Auto, False, Nothing)
                    Else
                        'English (as default)
                        TORTERIOMessaging.MessageAdd2("'Offset Dist' has to be <> 0.0", Nothing, TORTERIOMessaging.MsgTypes.Auto, False, Nothing)
                    End If
                    mRetBool = False
                End If
            End If

            If mRetBool Then
                'transaction for DB
                Dim mActTrans As Transaction = Nothing
                ' The document is locked before the transaction starts. The Finally block releases
                ' them in reverse order: it disposes the transaction first, then the lock.
                Dim mLock As DocumentLock = Nothing

                Try
                    'should protect against crash
                    mLock = AcadDoc.LockDocument

                    'started transaction
                    mActTrans = AcadDoc.Database.TransactionManager.StartTransaction

                    'get Details here

                    'core function here
                    'get SurfaceSource
                    Dim mC3Dsource As TinSurface = Nothing

                    If mRetBool Then
                        'get source
                        mC3Dsource = getDGM(AcadDoc.Database, mActTrans, pSurfaceSourceName)
                        If mC3Dsource Is Nothing Then
                            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                                'German
                                TORTERIOMessaging.MessageAdd2("Basis-DGM nicht gefunden ('" & pSurfaceSourceName & "').", Nothing, TORTERIOMessaging.MsgTypes.Auto, False, Nothing)
                            Else
                                'English (as default)
                                TORTERIOMessaging.MessageAdd2("No source surface found ('" & pSurfaceSourceName & "').", Nothing, TORTERIOMessaging.MsgTypes.Auto, False, Nothing)
                            End If
                            mRetBool = False
                        End If
                    End If

                    'Program structure

                    Dim mOpt As New SweepOptions

                    ' This block is reached only when a surface was found, so mC3Dsource is not
                    ' Nothing inside it.
                    If mRetBool Then
                        ' Model space is opened for write because faces, the union results and
                        ' failed pieces are all appended to it.
                        Dim mBlockRec As BlockTableRecord = getModelSpace(mActTrans, AcadDoc.Database, OpenMode.ForWrite)
                        Dim mTINTris As TinSurfaceTriangleCollection = mC3Dsource.Triangles

                        'Alternative vorher gesucht
                        Dim mVertexDict As Dictionary(Of String, Solid3d) = New Dictionary(Of String, Solid3d) 'solids for vertices
                        ' Edge cylinders and vertex spheres are keyed so that an edge or vertex
                        ' shared by neighbouring triangles gets only one solid, as long as the key
                        ' functions return the same string for it from each triangle.
                        Dim mEdgeDict As Dictionary(Of String, Solid3d) = New Dictionary(Of String, Solid3d) 'solids for lines
                        ' Holds one solid per triangle. Triangles are keyed by their running number,
                        ' while edges and vertices use the string keys built by getEdgeKey and
                        ' getVertexKey.
                        Dim mTriangleDict As Dictionary(Of Integer, Solid3d) = New Dictionary(Of Integer, Solid3d) 'solids for triangles

                        ' A surface without triangles is reported and sets mRetBool to False, so
                        ' nothing is committed.
                        If mTINTris IsNot Nothing AndAlso mTINTris.Count > 0 Then

                            Dim mVec As Vector3d
                            Dim mMatrix As Matrix3d
                            Dim mFace As Face

                            ' One pass over all triangles builds either the offset faces, which go
                            ' straight into model space, or the separate solid pieces, which are
                            ' kept in the three dictionaries for the unions that follow.
                            For Each mTriangle As TinSurfaceTriangle In mTINTris

                                Dim mPnt1 As Point3d = mTriangle.Vertex1.Location
                                Dim mPnt2 As Point3d = mTriangle.Vertex2.Location
                                Dim mPnt3 As Point3d = mTriangle.Vertex3.Location

                                ' The normal of the triangle depends on the order of its vertices.
                                ' For example, (0,0,0), (1,0,0), (1,1,0) gives (1,0,0)×(0,1,0) =
                                ' (0,0,1), pointing up; reversing the order points it down.
                                mVec = getCrossProduct(mPnt1, mPnt2, mPnt3)

                                ' This is the shift used for the plain faces. A normal of (0,0,1)
                                ' with an offset of 1.0 moves the face up by 1, and an offset of
                                ' -1.0 moves it down by 1.
                                mMatrix = Matrix3d.Displacement(mVec * pOffsetDist)

                                ' The triangle constructor of Face repeats the third corner as the
                                ' fourth; the four True flags make every edge visible.
                                mFace = New Face(mTriangle.Vertex1.Location, mTriangle.Vertex2.Location, mTriangle.Vertex3.Location, True, True, True, True)

                                If pCreateSolid Then
                                    'prepare for union later

                                    Dim mSolid As New Solid3d
                                    ' History is not recorded, so each piece keeps only its body
                                    ' and carries no creation history into the unions.
                                    mSolid.RecordHistory = False
                                    ' The untransformed face is extruded along normal × offset.
                                    ' The prism therefore spans from the surface to the offset
                                    ' position; for a normal of (0,0,1) and an offset of -2, it is
                                    ' 2 units thick and lies below the triangle.
                                    mSolid.CreateExtrudedSolid(mFace, mVec * pOffsetDist, New SweepOptions())
                                    ' In solid mode the face is never added to the database, so it
                                    ' has to be disposed here once the prism exists.
                                    mFace.Dispose()
                                    'store SID to verify union at the end
                                    mTriangleDict.Add(mTriangleDict.Count, mSolid)

                                    'prepare corrosponding 3D Objects for Union later

                                    'Create Solid3D for Edge 1
                                    If Not mEdgeDict.ContainsKey(getEdgeKey(mTriangle.Edge1)) Then
                                        ' Each cylinder has radius |offset| and rounds off one
                                        ' triangle edge. A cylinder is built only the first time
                                        ' its edge key is seen.
                                        Dim mSldSide As Solid3d = getCylinderByEdge(mTriangle.Edge1, mOpt)
                                        mEdgeDict.Add(getEdgeKey(mTriangle.Edge1), mSldSide)
                                    End If

                                    'Create Solid3D for Edge 2
                                    If Not mEdgeDict.ContainsKey(getEdgeKey(mTriangle.Edge2)) Then
                                        Dim mSldSide As Solid3d = getCylinderByEdge(mTriangle.Edge2, mOpt)
                                        mEdgeDict.Add(getEdgeKey(mTriangle.Edge2), mSldSide)
                                    End If

                                    'Create Solid3D for Edge 3
                                    If Not mEdgeDict.ContainsKey(getEdgeKey(mTriangle.Edge3)) Then
                                        Dim mSldSide As Solid3d = getCylinderByEdge(mTriangle.Edge3, mOpt)
                                        mEdgeDict.Add(getEdgeKey(mTriangle.Edge3), mSldSide)
                                    End If


                                    'Create Solid3D for Vertex 1
                                    If Not mVertexDict.ContainsKey(getVertexKey(mTriangle.Vertex1)) Then
                                        ' Each sphere has radius |offset| and fills the corner
                                        ' where cylinders meet. As with the edges, a sphere is
                                        ' built only the first time its vertex key is seen.
                                        Dim mSldSphere As Solid3d = getSphereByVertex(mTriangle.Vertex1, mOpt)
                                        mVertexDict.Add(getVertexKey(mTriangle.Vertex1), mSldSphere)
                                    End If

                                    'Create Solid3D for Vertex 2
                                    If Not mVertexDict.ContainsKey(getVertexKey(mTriangle.Vertex2)) Then
                                        Dim mSldSphere As Solid3d = getSphereByVertex(mTriangle.Vertex2, mOpt)
                                        mVertexDict.Add(getVertexKey(mTriangle.Vertex2), mSldSphere)
                                    End If

                                    'Create Solid3D for Vertex 3
                                    If Not mVertexDict.ContainsKey(getVertexKey(mTriangle.Vertex3)) Then
                                        Dim mSldSphere As Solid3d = getSphereByVertex(mTriangle.Vertex3, mOpt)
                                        mVertexDict.Add(getVertexKey(mTriangle.Vertex3), mSldSphere)
                                    End If


                                Else
                                    'populate ModelSpace
                                    mFace.TransformBy(mMatrix)
                                    ' In face mode the moved face is owned by model space and the
                                    ' transaction from here on, so it must not be disposed by this
                                    ' code.
                                    mBlockRec.AppendEntity(mFace)
                                    mActTrans.AddNewlyCreatedDBObject(mFace, True)
                                End If
                            Next

                            'make solid union

                            'create union of DICT-Solids TrinangleVertext 3D-Object
                            Dim mUnionCount As Integer = 0
                            Dim mUnionCountError As Integer = 0
                            ' The meter limit is the number of pieces in all three dictionaries,
                            ' and each of the three union loops advances it once per piece. In
                            ' face mode all three dictionaries are empty, so the total is 0.
                            Dim mTotalCount As Integer = mTriangleDict.Count + mEdgeDict.Count + mVertexDict.Count
                            Dim mPr As ProgressMeter = New ProgressMeter
                            mPr.Start("Processing ...")
                            mPr.SetLimit(mTotalCount)


                            ' The triangle prisms are united into this body-less solid one by one.
                            Dim mSumSolid1 As Solid3d = New Solid3d 'make solid3D without bodies
                            For Each mSolid3D As Solid3d In mTriangleDict.Values
                                ' Both the piece and the current running union are cloned before
                                ' the boolean operation. If the union fails, the piece can still
                                ' be shown and the running union can be restored to its earlier
                                ' state.
                                Dim mSldClone As Solid3d = mSolid3D.Clone
                                Dim mSldNewClone As Solid3d = mSumSolid1.Clone

                                Try
                                    ' On success the clones are not needed and are disposed, and
                                    ' only this triangle pass counts successful unions.
                                    mSumSolid1.BooleanOperation(BooleanOperationType.BoolUnite, mSolid3D)
                                    mSldClone.Dispose()
                                    mSldNewClone.Dispose()

                                    'is ok
                                    mUnionCount = mUnionCount + 1
                                Catch ex As Exception
                                    ' ACI colour 1 is red. The failed piece stays in the drawing
                                    ' as a separate solid, matching the message at the end.
                                    mSldClone.ColorIndex = 1
                                    mBlockRec.AppendEntity(mSldClone)
                                    mActTrans.AddNewlyCreatedDBObject(mSldClone, True)
                                    ' The running union may be left in an undefined state by the
                                    ' failed operation, so it is replaced by the copy made before
                                    ' the attempt.
                                    mSumSolid1.Dispose()
                                    mSumSolid1 = mSldNewClone

                                    'failed
                                    mUnionCountError = mUnionCountError + 1
                                End Try
                                ' Each original piece is disposed whether or not the union worked,
                                ' because none of them is ever added to the database.
                                mSolid3D.Dispose()

                                mPr.MeterProgress()
                            Next

                            'populate ModelSpace
                            If pCreateSolid Then
                                ' The triangle union goes into model space only in solid mode; in
                                ' face mode the empty accumulators are not added.
                                mBlockRec.AppendEntity(mSumSolid1)
                                mActTrans.AddNewlyCreatedDBObject(mSumSolid1, True)
                            End If


                            'second run with edges
                            Dim mSumSolid2 As Solid3d = New Solid3d 'make solid3D without bodies
                            ' The edge pass works the same way as the triangle pass, with the same
                            ' clone-and-restore handling on failure, but it does not count
                            ' failures.
                            For Each mSolid3D As Solid3d In mEdgeDict.Values
                                Dim mSldClone As Solid3d = mSolid3D.Clone
                                Dim mSldNewClone As Solid3d = mSumSolid2.Clone

                                Try
                                    mSumSolid2.BooleanOperation(BooleanOperationType.BoolUnite, mSolid3D)
                                    mSldClone.Dispose()
                                    mSldNewClone.Dispose()
                                Catch ex As Exception
                                    mSldClone.ColorIndex = 1
                                    mBlockRec.AppendEntity(mSldClone)
                                    mActTrans.AddNewlyCreatedDBObject(mSldClone, True)
                                    mSumSolid2.Dispose()
                                    mSumSolid2 = mSldNewClone
                                End Try
                                mSolid3D.Dispose()

                                mPr.MeterProgress()
                            Next

                            'populate ModelSpace
                            If pCreateSolid Then
                                mBlockRec.AppendEntity(mSumSolid2)
                                mActTrans.AddNewlyCreatedDBObject(mSumSolid2, True)
                            End If


                            'thrid run with vertex
                            Dim mSumSolid3 As Solid3d = New Solid3d 'make solid3D without bodies
                            ' The vertex pass is the third of the three separate unions. The
                            ' triangle, edge and vertex unions are never merged into one solid.
                            For Each mSolid3D As Solid3d In mVertexDict.Values
                                Dim mSldClone As Solid3d = mSolid3D.Clone
                                Dim mSldNewClone As Solid3d = mSumSolid3.Clone

                                Try
                                    mSumSolid3.BooleanOperation(BooleanOperationType.BoolUnite, mSolid3D)
                                    mSldClone.Dispose()
                                    mSldNewClone.Dispose()
                                Catch ex As Exception
                                    mSldClone.ColorIndex = 1
                                    mBlockRec.AppendEntity(mSldClone)
                                    mActTrans.AddNewlyCreatedDBObject(mSldClone, True)
                                    mSumSolid3.Dispose()
                                    mSumSolid3 = mSldNewClone
                                End Try
                                mSolid3D.Dispose()

                                mPr.MeterProgress()
                            Next

                            'populate ModelSpace
                            If pCreateSolid Then
                                mBlockRec.AppendEntity(mSumSolid3)
                                mActTrans.AddNewlyCreatedDBObject(mSumSolid3, True)
                            End If


                            ' The meter is stopped only after all three passes have finished.
                            mPr.Stop()

                            ' Only failures from the triangle pass are counted, so red pieces from
                            ' the edge or vertex passes do not raise this message.
                            If mUnionCountError > 0 Then
                                If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                                    'German
                                    AcSendMessage("Vereinigung Volumenkörper fehlgeschlagen für " & mUnionCountError.ToString & " Objekte (rot dargestellt)", True, False, True)
                                Else
                                    'English (as default)
                                    AcSendMessage("Solid unification failed for " & mUnionCountError.ToString & " objects (displayed in red)", True, False, True)
                                End If
                            End If
                        Else
                            'no triangles
                            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                                'German
                                TORTERIOMessaging.MessageAdd2("Keine Dreicke extrahierbar.", Nothing, TORTERIOMessaging.MsgTypes.Auto, False, Nothing)
                            Else
                                'English (as default)
                                TORTERIOMessaging.MessageAdd2("No Triangles extracted.", Nothing, TORTERIOMessaging.MsgTypes.Auto, False, Nothing)
                            End If
                            mRetBool = False
                        End If

                    End If

                    ' An error inside the Try block skips this line. A transaction that is
                    ' disposed without a commit is aborted, so none of the faces or solids stay in
                    ' the drawing.
                    If mRetBool Then mActTrans.Commit()
                Catch ex As Exception
                    ' Any exception from the database or geometry work ends up here; it is logged
                    ' with its details and the run is marked as failed.
                    If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        'German
                        TORTERIOMessaging.MessageAdd2("Fehler bei Funktionsablauf.", ex, TORTERIOMessaging.MsgTypes.Auto, False, Nothing)
                    Else
                        'English (as default)
                        TORTERIOMessaging.MessageAdd2("Error insides function call.", ex, TORTERIOMessaging.MsgTypes.Auto, False, Nothing)
                    End If
                    mRetBool = False
                Finally
                    ' The transaction is disposed in every case, which rolls it back if it was not
                    ' committed. The lock is released afterwards.
                    If Not mActTrans Is Nothing Then
                        mActTrans.Dispose()
                        mActTrans = Nothing
                    End If
                    If Not mLock Is Nothing Then mLock.Dispose()
                End Try
            End If

        Return mRetBool
    End Function

    ''' <summary>
    ''' Builds a cylinder of radius |pOffsetDist| from Vertex1 to Vertex2. The circle is placed at
    ''' Vertex1 with its normal along the edge and extruded by the edge length. Example: edge
    ''' (0,0,0)-(3,4,0) gives a normal of (0.6,0.8,0), a length of 5 and an extrusion of (3,4,0).
    ''' </summary>
    Private Function getCylinderByEdge(ByRef Edge As TinSurfaceEdge, ByRef SweepOpts As SweepOptions) As Solid3d

        'get vector of Edge and get normal
        Dim vec As Vector3d = Edge.Vertex1.Location.GetVectorTo(Edge.Vertex2.Location).GetNormal
        ' A negative offset still gives a positive radius because of Math.Abs. Only the triangle
        ' prisms and the plain faces depend on the sign.
        Dim c As New Circle(Edge.Vertex1.Location, vec, Math.Abs(pOffsetDist))

        Dim mSolid3D As New Solid3d
        ' The circle is disposed right after extrusion because it is only a profile and is never
        ' added to the database.
        mSolid3D.CreateExtrudedSolid(c, vec * Edge.Vertex1.Location.DistanceTo(Edge.Vertex2.Location), SweepOpts)
        c.Dispose()

        Return mSolid3D
    End Function


    ''' <summary>
    ''' The sphere of radius |pOffsetDist| is created at the origin and then moved by the vertex
    ''' position vector, so it ends up centred on the vertex.
    ''' </summary>
    Private Function getSphereByVertex(ByRef Vert As TinSurfaceVertex, ByRef SweepOpts As SweepOptions) As Solid3d
        Dim mSolid3D As New Solid3d

        ' As with the cylinders, the radius is |offset|, so spheres from a positive offset and
        ' from a negative offset of the same size are identical.
        mSolid3D.CreateSphere(Math.Abs(pOffsetDist))
        mSolid3D.TransformBy(Matrix3d.Displacement(Vert.Location.GetAsVector))

        Return mSolid3D
    End Function


    ''' <summary>
    ''' Returns the unit normal of a triangle from the edges P1→P2 and P2→P3. For example, P1
    ''' (0,0,0), P2 (2,0,0) and P3 (2,3,0) give (2,0,0)×(0,3,0) = (0,0,6), which normalizes to
    ''' (0,0,1).
    ''' </summary>
    Private Function getCrossProduct(ByRef Pnt1 As Point3d, ByRef Pnt2 As Point3d, ByRef Pnt3 As Point3d) As Vector3d
        'calculate vector (from point1 to point2) and (point2 to point3)
        Dim Vec1 As Vector3d = Pnt1.GetVectorTo(Pnt2)
        Dim Vec2 As Vector3d = Pnt2.GetVectorTo(Pnt3)

        ' Normalizing makes the face offset and the prism height equal to exactly the offset
        ' distance, however large the triangle is.
        Return Vec1.CrossProduct(Vec2).GetNormal
    End Function

    '######################################################################################################### 
    '######################################################################################################### 
    '#########################################################################################################   
    'namespace BLOCK
    '######################################################################################################### 
    '######################################################################################################### 
    '######################################################################################################### 


    <CategoryAttribute("Function-Details"), Browsable(True)>
        <Description("Name of surface to be used for extracting triangles." & vbNewLine &
                     "Name des DGM's, aus welchem Dreiecke zu extrudieren sind (Quell-DGM)")>
    <DisplayName("Surface Name (source)")>
    Public Property SurfaceSourceName As String
        Get
            Return pSurfaceSourceName
        End Get
        Set(value As String)
            ' A blank value shows a message box and also clears the stored name, so
            ' offsetTriangles will then refuse to run.
            If String.IsNullOrWhiteSpace(value) Then
                If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                    'German
                    MsgBox("Name für DGM muss ausgefüllt sein (Surface Name (source))")
                Else
                    'English (as default)
                    MsgBox("Name of surface has to be defined (Surface Name (source))")
                End If
                pSurfaceSourceName = ""
            Else
                ' IndexOfAny returns -1 when none of the disallowed characters appear, so only
                ' such names are stored. They are stored trimmed of surrounding spaces.
                If value.Trim.IndexOfAny(CBoxToolsCAD.CBoxConstants.DisallowedCharForNAMES) < 0 Then
                    pSurfaceSourceName = value.Trim
                Else
                    ' A name with disallowed characters shows a message and leaves the previous
                    ' name unchanged.
                    If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        'German
                        MsgBox("'Surface Name' enthält ungültige Zeichen " &
                               "(unzulässig: '" & CBoxToolsCAD.CBoxConstants.DisallowedCharForNAMES & "').")
                    Else
                        'English (as default)
                        MsgBox("'Surface Name' contains invalid characters " &
                               "(not allowed: '" & CBoxToolsCAD.CBoxConstants.DisallowedCharForNAMES & "').")
                    End If
                End If
            End If
        End Set
    End Property
    '######################################################################################################### 
    <CategoryAttribute("Function-Details"), Browsable(True)>
        <Description("Distance to offset (positive value for outside, negative for inside)" & vbNewLine &
                     "Versatzwert (positiv für Versatz nach außen, negativ für Versatz nach innen)")>
    <DisplayName("Offset Dist")>
    Public Property OffsetDist As Double
        Get
            Return pOffsetDist
        End Get
        Set(value As Double)
            ' Zero is rejected with a message and the previous value is kept. The same check is
            ' repeated at run time in offsetTriangles.
            If value = 0.0 Then
                If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                    'German
                    MsgBox("'Offset Dist' darf nicht 0.0 sein.")
                Else
                    'English (as default)
                    MsgBox("'Offset Dist' has to be <> 0.0")
                End If
            Else
                ' Any non-zero value is accepted. Its sign selects the side along the triangle
                ' normal, and its absolute value sets the cylinder and sphere radius.
                pOffsetDist = value
            End If
        End Set
    End Property
    '######################################################################################################### 
    <CategoryAttribute("Function-Details"), Browsable(True)>
        <Description("Create Solid from extracted Surface" & vbNewLine &
                     "Volumenkörper erstellen aus extrahierten Flächen")>
    <DisplayName("Create SOLID")>
    Public Property CreateSolid As Boolean
        Get
            Return pCreateSolid
        End Get
        Set(value As Boolean)
            ' No validation is done; True switches offsetTriangles from offset faces to the three
            ' united solids.
            pCreateSolid = value
        End Set
    End Property
End Class
