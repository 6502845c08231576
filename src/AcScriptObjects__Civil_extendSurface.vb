' Builds an outward extension of the border of a named Civil 3D TIN surface. The border edges are
' chained into polylines, and each one is flattened and offset outward by ExtendDistance. The
' offset is drawn in model space together with a 3D polyline whose vertex elevations are
' extrapolated from the surface slope just inside the border. The read-only item properties return
' German or English texts chosen by LanguageCodeShort, and missingBaseSoftwareName reports whether
' Civil 3D is present. executeFunction calls extendSurface only after the module activation check
' passes, and extendSurface reads the two fields that the SurfaceName and ExtendDistance setters
' validate.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TORTERIO.CBox.CBoxToolsCAD
Imports System.ComponentModel
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcTools

<Serializable()> Public Class AcScriptObjects__Civil_extendSurface
    Inherits CBoxBase

    ''' <summary>
    ''' Name of the TIN surface looked up in extendSurface. The SurfaceName setter trims it or
    ''' clears it to an empty string, and extendSurface refuses a blank name before opening any
    ''' transaction.
    ''' </summary>
    Private pSurfaceName As String = "DGM01"
    ''' <summary>
    ''' Offset distance for the extension, kept above zero by the ExtendDistance setter. It also
    ''' caps the ray length at 1.1 times its value when elevations are sampled.
    ''' </summary>
    Private pExtendDistance As Double = 1.0

#Region "Custom AcScriptObject properties (cannot be overwritten)"
    Public Overrides ReadOnly Property AcScriptItemName As String
        Get
            ' The language test is case-insensitive, so any short code beginning with "de" or "DE"
            ' selects the German text; every other code falls back to English.
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return "DGM nach außen erweitern (extrabolieren)"
            Else
                Return "Surface extend outside (extrabolate)"
            End If
        End Get
    End Property
    Public Overrides ReadOnly Property AcScriptItemDescription As String
        Get
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                ' The group name from AcScriptItemGroupName is put in front, so the description
                ' carries the CIVIL group label in the current language.
                Return AcScriptItemGroupName & ": " & vbCrLf & "DGM nach außen erweitern (extrabolieren)"
            Else
                Return AcScriptItemGroupName & ": " & vbCrLf & "Surface extend outside (extrabolate)"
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
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return "DGM nach außen erweitern (extrabolieren)"
            Else
                Return "Surface extend outside (extrabolate)"
            End If
        End Get
    End Property
    ''' <summary>
    ''' Long help text in the same two languages. Each branch ends with a line break.
    ''' </summary>
    Public Overrides Function AcScriptItemDescriptionsLong() As String
        Dim tmpTxt As String = ""

        If LanguageCodeShort.ToUpper.StartsWith("DE") Then
            tmpTxt = "Diese Funktion erweitert das gegebene DGM nach außen."
            tmpTxt += vbCrLf
        Else
            tmpTxt = "This function extends the surface to the outside)."
            tmpTxt += vbCrLf
        End If

        Return tmpTxt
    End Function
    Public Overrides ReadOnly Property DateFunctionIntroduction As String
        Get
            Return "2023-05-26"
        End Get
    End Property
    Public Overrides ReadOnly Property DateFunctionLastUpdate As String
        Get
            Return "2023-05-26"
        End Get
    End Property
#End Region 'Custom AcScriptObject properties (cannot be overwritten)

#Region "general global properies (if 'missingBaseSoftwareName' does not return a value, otherwise they get overwritten by the ones of AcScriptObjects__General)"
    <Browsable(True)> _
    <[ReadOnly](False)> _
    <System.Xml.Serialization.XmlIgnore()> _
    <Category("Global")> _
    Public Overrides ReadOnly Property missingBaseSoftwareName() As String
        Get

            ' Starts by assuming the requirement is unmet and clears it only when the registry
            ' product name proves Civil 3D is installed.
            Dim tmpReq As String = "Autodesk Civil 3D"

            '### check if Civil is installed, otherwise do not start rule
            Try
                ' Reads ProductName under the running host's machine product root key in HKLM. A
                ' missing value yields the empty default, while a missing key makes GetValue
                ' return Nothing, so ToString throws and the catch keeps the requirement text.
                Dim strKey As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.MachineRegistryProductRootKey
                Dim ProductName As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\" & strKey, "ProductName", "").ToString()
                ' The match needs spaces on both sides of "CIVIL 3D" inside the upper-cased
                ' product name.
                If ProductName.ToUpper.Contains(" CIVIL 3D ") Then
                    tmpReq = ""
                End If
            Catch ex As Exception

            End Try

            Return tmpReq

        End Get
    End Property

#End Region

    ''' <summary>
    ''' Performs no initialisation: retVal is set to True inside the Try, so the function returns
    ''' True unless that assignment fails.
    ''' </summary>
    Public Overrides Function initAssembly(ByVal Path As String) As Boolean

        Dim retVal As Boolean = False

        Try
            retVal = True
        Catch ex As Exception
            Debug.Print("initAssembly failed / " & ex.Message)
        End Try

        Return retVal

    End Function

    Public Overrides Function executeFunction(ByVal AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document) As Boolean

        Dim retVal As Boolean = True

        ' The activation check decides per executing assembly. When it fails, nothing is opened or
        ' changed in the drawing and the message names the registered app and this assembly.
        If Me.IsActivated(System.Reflection.Assembly.GetExecutingAssembly) Then

            retVal = extendSurface(AcadDoc)

        Else

            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                MessageAdd2("Modul nicht aktiviert (" & TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ").")
            Else
                MessageAdd2("Module not activated (" & TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ").")
            End If
            retVal = False

        End If

        Return retVal
    End Function
    ''' <summary>
    ''' The command's work behind the licence check: the surface's boundary offset outward and a 3D
    ''' polyline with extrapolated elevations.
    ''' </summary>
    Friend Function extendSurface(ByVal AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document) As Boolean

        Dim retVal As Boolean = True

            If retVal Then
                ' Guards against the empty name that the SurfaceName setter stores when given
                ' blank input.
                If String.IsNullOrWhiteSpace(pSurfaceName) Then
                    If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        MessageAdd2("Kein gültiger Wert für '" & "Surface Name" & "'.")
                    Else
                        MessageAdd2("No valid value for '" & "Surface Name" & "'.")
                    End If
                    retVal = False
                End If
            End If

            If retVal Then
                Dim AcadTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
                Dim AcadDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Nothing
                Try
                    ' The lock is taken before the transaction starts. The Finally block disposes
                    ' the transaction first and the lock afterwards, so a transaction that was not
                    ' committed is rolled back while the document is still locked.
                    AcadDocLock = AcadDoc.LockDocument()
                    AcadTrans = AcadDoc.Database.TransactionManager.StartTransaction

                    ' C3DTools.getDGM is expected to return Nothing when no TIN surface of that
                    ' name exists. That case is reported and skips every later step, and nothing
                    ' is committed.
                    Dim dgm As Autodesk.Civil.DatabaseServices.TinSurface = C3DTools.getDGM(AcadDoc.Database, AcadTrans, pSurfaceName)
                    If dgm Is Nothing Then
                        If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                            MessageAdd2("DGM nicht gefunden, Name: " & pSurfaceName)
                        Else
                            MessageAdd2("Surface not found, name: " & pSurfaceName)
                        End If
                        retVal = False
                    End If

                    If retVal Then
                        Dim DbgPrintEnabled As Boolean = False

                        Dim ModelSpace As BlockTableRecord = getModelSpace(AcadTrans, AcadDoc.Database, OpenMode.ForWrite)

                        ' An edge lies on the surface border when one of its two neighbouring
                        ' triangles is Nothing. Each such edge is stored under the key from
                        ' C3DTools.getEdgeKey, and the ContainsKey check keeps every edge only
                        ' once even if it is reached again.
                        Dim Triangles As Autodesk.Civil.DatabaseServices.TinSurfaceTriangleCollection = dgm.GetTriangles(False)
                        Dim Edges As New Dictionary(Of String, Autodesk.Civil.DatabaseServices.TinSurfaceEdge)
                        For Each tri As Autodesk.Civil.DatabaseServices.TinSurfaceTriangle In Triangles
                            If tri.Edge1.Triangle1 Is Nothing OrElse tri.Edge1.Triangle2 Is Nothing Then
                                If Not Edges.ContainsKey(C3DTools.getEdgeKey(tri.Edge1)) Then
                                    Edges.Add(C3DTools.getEdgeKey(tri.Edge1), tri.Edge1)
                                End If
                            End If
                            If tri.Edge2.Triangle1 Is Nothing OrElse tri.Edge2.Triangle2 Is Nothing Then
                                If Not Edges.ContainsKey(C3DTools.getEdgeKey(tri.Edge2)) Then
                                    Edges.Add(C3DTools.getEdgeKey(tri.Edge2), tri.Edge2)
                                End If
                            End If
                            If tri.Edge3.Triangle1 Is Nothing OrElse tri.Edge3.Triangle2 Is Nothing Then
                                If Not Edges.ContainsKey(C3DTools.getEdgeKey(tri.Edge3)) Then
                                    Edges.Add(C3DTools.getEdgeKey(tri.Edge3), tri.Edge3)
                                End If
                            End If
                        Next

                        Dim plines As New List(Of myPline)

                        Dim plCurr As myPline = Nothing
                        ' Chains border edges into polylines. Each pass either starts a new chain
                        ' from the first remaining edge or grows the current chain at both ends.
                        ' The loop ends only when every edge has been consumed.
                        While Edges.Count > 0
                            Dim Edge As Autodesk.Civil.DatabaseServices.TinSurfaceEdge = Edges.Values(0)
                            ' A new chain begins with both vertices of one edge appended in order.
                            ' It therefore has a start and an end point that later edges can
                            ' attach to.
                            If plines.Count = 0 OrElse plCurr Is Nothing Then
                                plCurr = New myPline
                                plines.Add(plCurr)
                                plCurr.addVertex(Edge.Vertex1.Location, True)
                                plCurr.addVertex(Edge.Vertex2.Location, True)
                                Edges.Remove(C3DTools.getEdgeKey(Edge))
                            Else
                                Dim addedEdge As Boolean = False
                                ' Runs backwards so that removing a matched edge does not skip the
                                ' entries still to be checked. Several edges can be attached in
                                ' one pass, because the chain ends move as edges are added.
                                For ictr As Integer = Edges.Count - 1 To 0 Step -1
                                    Dim eCheck As Autodesk.Civil.DatabaseServices.TinSurfaceEdge = Edges.Values(ictr)

                                    ' An edge touching the chain start puts its far vertex in
                                    ' front (toTheEnd False). An edge touching the chain end
                                    ' appends its far vertex. Both edge orientations are tried.
                                    If plCurr.matchesStartPnt(eCheck.Vertex1.Location) Then
                                        plCurr.addVertex(eCheck.Vertex2.Location, False)
                                        Edges.Remove(C3DTools.getEdgeKey(eCheck))
                                        addedEdge = True
                                    ElseIf plCurr.matchesEndPnt(eCheck.Vertex1.Location) Then
                                        plCurr.addVertex(eCheck.Vertex2.Location, True)
                                        Edges.Remove(C3DTools.getEdgeKey(eCheck))
                                        addedEdge = True
                                    ElseIf plCurr.matchesStartPnt(eCheck.Vertex2.Location) Then
                                        plCurr.addVertex(eCheck.Vertex1.Location, False)
                                        Edges.Remove(C3DTools.getEdgeKey(eCheck))
                                        addedEdge = True
                                    ElseIf plCurr.matchesEndPnt(eCheck.Vertex2.Location) Then
                                        plCurr.addVertex(eCheck.Vertex1.Location, True)
                                        Edges.Remove(C3DTools.getEdgeKey(eCheck))
                                        addedEdge = True
                                    End If
                                Next
                                ' A pass that attached nothing means the chain cannot grow
                                ' further. Clearing plCurr makes the next iteration start a new
                                ' chain, so separate border loops, for example around holes,
                                ' become separate polylines.
                                If Not addedEdge Then
                                    plCurr = Nothing
                                End If
                            End If
                        End While

                        Dim polys As New DBObjectCollection
                        If plines.Count > 0 Then
                            For Each pl In plines
                                ' The chain points are already in path order because getPoints
                                ' follows myPline's keys. The closed flag is set when the chain's
                                ' two ends met within tolerance.
                                Dim plBoundary As New Polyline3d(Poly3dType.SimplePoly, pl.getPoints(), pl.isClosed)
                                polys.Add(plBoundary)
                            Next
                        End If

                        If Not polys Is Nothing AndAlso polys.Count > 0 Then
                            For Each p As Polyline3d In polys
                                ' Flattens the border onto the default Plane so that offsetting
                                ' and closest-point searches work in 2D. The 3D chain polyline is
                                ' disposed at the end of the iteration without being added to the
                                ' drawing.
                                Dim crv As Curve = p.GetOrthoProjectedCurve(New Autodesk.AutoCAD.Geometry.Plane())
                                Dim pts As New Point3dCollection
                                crv.GetStretchPoints(pts)
                                ' Trial offset used only to learn which sign of the distance
                                ' points away from the surface. Its result depends on the
                                ' direction in which the chain was built.
                                Dim offsetDist As Double = 0.2

                                Dim offsetOutside As DBObjectCollection = crv.GetOffsetCurves(offsetDist)
                                Dim tstPnt As Point3d = (CType(offsetOutside(0), Curve)).GetPointAtDist(0)
                                Dim inOutFactor As Double = 1.0
                                ' If the start of the trial offset curve lies on no surface
                                ' feature, a positive distance goes outward. Otherwise the sign is
                                ' flipped. The trial curves are then disposed before the real
                                ' offset at ExtendDistance is made.
                                If dgm.IdentifyFeatureTypeAtXY(tstPnt.X, tstPnt.Y) Is Nothing Then
                                    inOutFactor = 1.0 'outside
                                Else
                                    inOutFactor = -1.0 'inside
                                End If
                                For Each trial As DBObject In offsetOutside
                                    trial.Dispose()
                                Next
                                offsetOutside = crv.GetOffsetCurves(pExtendDistance * inOutFactor)
                                For Each c As Curve In offsetOutside
                                    ' Each offset curve is kept in model space as a flat outline.
                                    ' A new empty Polyline3d is added next to it and receives one
                                    ' vertex per stretch point of that curve.
                                    ModelSpace.AppendEntity(c)
                                    AcadTrans.AddNewlyCreatedDBObject(c, True)

                                    Dim cPnts As New Point3dCollection
                                    c.GetStretchPoints(cPnts)
                                    Dim plne3d As New Polyline3d

                                    ModelSpace.AppendEntity(plne3d)
                                    AcadTrans.AddNewlyCreatedDBObject(plne3d, True)

                                    For Each pnt As Point3d In cPnts
                                        Dim rayLines As New DBObjectCollection
                                        ' Finds where the offset vertex projects onto the
                                        ' flattened border. On a polyline, whole parameters fall
                                        ' on vertices and segment i runs from parameter i to i +
                                        ' 1.
                                        Dim cpto As Point3d = crv.GetClosestPointTo(pnt, False)
                                        Dim prmAtCpto As Double = crv.GetParameterAtPoint(cpto)
                                        ' When the closest point is a border vertex (parameter
                                        ' within 0.0001 of a whole number), a single ray to that
                                        ' vertex is used.
                                        If Math.Abs(prmAtCpto - CInt(prmAtCpto)) < 0.0001 Then
                                            Dim linex As New Line(pnt, cpto)
                                            linex.ColorIndex = 1 'interferes borders
                                            rayLines.Add(linex)
                                        Else
                                            ' Otherwise the parameter is rounded to the nearest
                                            ' whole number, so 2.4 gives 2 and 2.6 gives 3. Rays
                                            ' are then built to the closest points on the segments
                                            ' just before, at and after that index.
                                            Dim cio As Integer = CType(crv.GetParameterAtPoint(cpto), Integer)
                                            Dim lineIO As New Line(pnt, findPntOnSegment(crv, cio - 1, pnt))
                                            Dim lineO As New Line(pnt, findPntOnSegment(crv, cio, pnt))
                                            Dim lineIU As New Line(pnt, findPntOnSegment(crv, cio + 1, pnt))
                                            Dim cntr As Integer = 0
                                            ' Keeps only rays no longer than 1.1 × ExtendDistance
                                            ' (1.1 for the default 1.0), so that segments far from
                                            ' this vertex do not contribute. Rejected lines are
                                            ' disposed at once.
                                            If lineIO.Length <= pExtendDistance * 1.1 Then
                                                cntr += 1
                                                rayLines.Add(lineIO)
                                            Else
                                                lineIO.Dispose()
                                            End If
                                            If lineO.Length <= pExtendDistance * 1.1 Then
                                                cntr += 1
                                                rayLines.Add(lineO)
                                            Else
                                                lineO.Dispose()
                                            End If
                                            If lineIU.Length <= pExtendDistance * 1.1 Then
                                                cntr += 1
                                                rayLines.Add(lineIU)
                                            Else
                                                lineIU.Dispose()
                                            End If
                                        End If

                                        Dim dSampleDist As Double = 0.02
                                        Dim cumElev As Double = 0
                                        Dim cumElevcntr As Integer = 0
                                        For Each rayLine As Line In rayLines
                                            Try
                                                ' Both samples run from the offset point along the
                                                ' ray and past its end on the original boundary.
                                                ' PtNo lies dSampleDist (0.02) inside the surface and PtO
                                                ' lies 2 * dSampleDist (0.04) inside, so both can be read
                                                ' with FindElevationAtXY.
                                                Dim PtNo As Point3d = PolarPoint3D(pnt, pnt.GetVectorTo(rayLine.EndPoint).AngleOnPlane(New Plane()), rayLine.Length + dSampleDist)
                                                Dim PtO As Point3d = PolarPoint3D(pnt, pnt.GetVectorTo(rayLine.EndPoint).AngleOnPlane(New Plane()), rayLine.Length + dSampleDist * 2)

                                                Dim PntNo As New Point3d(PtNo.X, PtNo.Y, dgm.FindElevationAtXY(PtNo.X, PtNo.Y))
                                                Dim PntO As New Point3d(PtO.X, PtO.Y, dgm.FindElevationAtXY(PtO.X, PtO.Y))

                                                Dim dElevNo As Double = PntO.Z - PntNo.Z
                                                ' Linear extrapolation back to the offset point.
                                                ' dElevNo / dSampleDist is the slope per unit length along
                                                ' the ray, and the distance from the PtO sample back
                                                ' to pnt is rayLine.Length + 2 * dSampleDist. Example: ray
                                                ' length 1.0, elevation 10.00 at PtNo and 10.01 at
                                                ' PtO gives a slope of 0.01 / 0.02 = 0.5, so Z =
                                                ' 10.01 - 0.5 * 1.04 = 9.49.
                                                Dim pntINT As New Point3d(pnt.X, pnt.Y, PntO.Z - dElevNo / dSampleDist * (rayLine.Length + dSampleDist * 2))
                                                cumElev += pntINT.Z
                                                cumElevcntr += 1
                                            Catch ex As Exception
                                                MessageAdd2("Fehler bei Punkt " & rayLine.StartPoint.ToString & " to " & rayLine.EndPoint.ToString & vbCrLf & "Dieser Bereich muss ev. manuell ausgebessert werden.", ex)
                                            End Try
                                            rayLine.Dispose()
                                        Next
                                        ' The vertex elevation is the mean of all successful rays.
                                        ' If no ray succeeded, the vertex is left out.
                                        If cumElevcntr = 0 Then Continue For
                                        ' Vertices are appended in stretch-point order after
                                        ' plne3d is in the database. Each new vertex must also be
                                        ' registered with the transaction.
                                        Dim vtx As New PolylineVertex3d(New Point3d(pnt.X, pnt.Y, cumElev / cumElevcntr))
                                        plne3d.AppendVertex(vtx)
                                        AcadTrans.AddNewlyCreatedDBObject(vtx, True)
                                    Next
                                Next
                                crv.Dispose()
                                p.Dispose()
                            Next
                        End If

                    End If
                    If retVal Then
                        ' Commits only on success. On any earlier failure the transaction is
                        ' disposed without a commit, so the offset curves and 3D polylines added
                        ' so far are discarded.
                        AcadTrans.Commit()
                    End If

                Catch ex As Exception
                    If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        MessageAdd2("Fehler bei Funktionsablauf.", ex)
                    Else
                        MessageAdd2("Error insides function call.", ex)
                    End If
                    retVal = False
                Finally
                    If Not AcadTrans Is Nothing Then
                        AcadTrans.Dispose()
                        AcadTrans = Nothing
                    End If
                    If Not AcadDocLock Is Nothing Then
                        AcadDocLock.Dispose()
                    End If
                End Try

            End If

        Return retVal
    End Function
    ''' <summary>
    ''' Ordered list of points that can grow at either end, used to chain border edges into one path
    ''' and to detect when the path closes.
    ''' </summary>
    Private Class myPline
        ''' <summary>
        ''' Keys are positions along the path: the first vertex gets key 0, appending uses pIndexMax
        ''' + 1 and prepending uses pIndexMin − 1. The sorted keys therefore always give path order,
        ''' for example −2, −1, 0, 1.
        ''' </summary>
        Private pVertices As SortedList(Of Integer, Point3d)
        Private pIsClosed As Boolean = False
        Private pIndexMin As Integer = 0
        Private pIndexMax As Integer = 0
        ''' <summary>
        ''' Two points closer than this (0.0001) count as the same point, both for attaching edges
        ''' and for closing the chain.
        ''' </summary>
        Private Const Tolerance As Double = 0.0001 'smallest true NOT-SAME distance

        Sub New()
            pVertices = New SortedList(Of Integer, Point3d)
        End Sub

        Public Function addVertex(ByVal Pnt As Point3d, ByVal toTheEnd As Boolean) As Integer

            Dim retVal As Integer = 0

            ' The first vertex is stored under key 0 and both index bounds stay 0, so it is both
            ' start and end. This is why toTheEnd is ignored for it.
            If pVertices.Count = 0 Then
                pVertices.Add(0, Pnt)
            Else
                If toTheEnd Then
                    pIndexMax += 1
                    pVertices.Add(pIndexMax, Pnt)
                Else
                    pIndexMin -= 1
                    pVertices.Add(pIndexMin, Pnt)
                End If
            End If

            ' After every addition the chain is marked closed once its start and end points
            ' coincide within Tolerance. The flag is never reset.
            If pVertices.Count > 1 AndAlso pVertices(pIndexMin).DistanceTo(pVertices(pIndexMax)) <= myPline.Tolerance Then
                pIsClosed = True
            End If

            Return retVal

        End Function
        Public ReadOnly Property PointFirst() As Point3d
            Get
                ' Looks up key 0, which is the first vertex that was added, not necessarily the
                ' one with the lowest key.
                Return pVertices(0)
            End Get
        End Property
        Public ReadOnly Property PointLast() As Point3d
            Get
                Return pVertices(pVertices.Count - 1)
            End Get
        End Property
        Public ReadOnly Property isClosed() As Boolean
            Get
                Return pIsClosed
            End Get
        End Property
        Public Function matchesStartPnt(ByVal Pnt As Point3d) As Boolean
            ' Compares against the vertex at the lowest key, the current start of the path. An
            ' empty chain never matches.
            Return 0 < pVertices.Count AndAlso pVertices(pIndexMin).DistanceTo(Pnt) <= myPline.Tolerance
        End Function

        Public Function matchesEndPnt(ByVal Pnt As Point3d) As Boolean
            ' Compares against the vertex at the highest key, the current end of the path.
            Return 0 < pVertices.Count AndAlso pVertices(pIndexMax).DistanceTo(Pnt) <= myPline.Tolerance
        End Function

        Public Function getPoints() As Point3dCollection
            Dim objRetVal As New Point3dCollection
            ' SortedList returns its values in key order, so the points come out from the start of
            ' the path to its end.
            For Each p In pVertices.Values
                objRetVal.Add(p)
            Next

            Return objRetVal
        End Function
    End Class
    ''' <summary>
    ''' Returns the point on one segment of Curve closest to Pnt, without extending the segment. A
    ''' negative index or one at or past EndParam wraps to the closing segment from the end point
    ''' back to the start. For example, with EndParam 4 both −1 and 4 give the segment from
    ''' parameter 4 to parameter 0.
    ''' </summary>
    Private Function findPntOnSegment(ByRef Curve As Curve, ByVal SegIndex As Integer, ByVal Pnt As Point3d) As Point3d
        Dim pntA As Point3d
        Dim pntB As Point3d
        If SegIndex < 0 Then
            pntA = Curve.GetPointAtParameter(Curve.EndParam)
            pntB = Curve.GetPointAtParameter(0)
        ElseIf SegIndex < Curve.EndParam Then
            pntA = Curve.GetPointAtParameter(SegIndex)
            pntB = Curve.GetPointAtParameter(SegIndex + 1)
        Else
            pntA = Curve.GetPointAtParameter(Curve.EndParam)
            pntB = Curve.GetPointAtParameter(0)
        End If
        Dim linex As New Line(pntA, pntB)
        Dim pntC As Point3d = linex.GetClosestPointTo(Pnt, False)
        linex.Dispose()
        Return pntC
    End Function
    ''' <summary>
    ''' Point-list counterpart of the curve overload: segment i joins Pnts(i) and Pnts(i + 1), and a
    ''' negative index uses the closing segment from the last point to the first.
    ''' </summary>
    Private Function findPntOnSegment(ByRef Pnts As Point3dCollection, ByVal SegIndex As Integer, ByVal Pnt As Point3d) As Point3d
        Dim pntA As Point3d
        Dim pntB As Point3d
        If SegIndex < 0 Then
            pntA = Pnts(Pnts.Count - 1)
            pntB = Pnts(0)
        ElseIf SegIndex < Pnts.Count Then
            pntA = Pnts(SegIndex)
            pntB = Pnts(SegIndex + 1)
        Else
            pntA = Pnts(SegIndex)
            pntB = Pnts(0)
        End If
        Dim linex As New Line(pntA, pntB)
        Dim pntC As Point3d = linex.GetClosestPointTo(Pnt, False)
        linex.Dispose()
        Return pntC
    End Function

#Region "Rule related properies (class members)"

    <Browsable(True)>
    <DisplayName("Surface Name")>
    <Description("Name of surface to be created. " & vbCrLf & "Name des zu erstellenden DGM's")>
    <Category("Function-Details")>
    Public Property SurfaceName() As String
        Get
            Return pSurfaceName
        End Get
        Set(ByVal value As String)
            ' Blank input is reported and stored as an empty string, which extendSurface then
            ' rejects.
            If String.IsNullOrWhiteSpace(value) Then
                If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                    MsgBox("Name für DGM muss ausgefüllt sein (Surface-Name)")
                Else
                    MsgBox("Name of surface has to be defined (Surface-Name)")
                End If
                pSurfaceName = ""
            ElseIf value.Trim.IndexOfAny(CBoxConstants.DisallowedCharForNAMES) >= 0 Then
                If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                    MsgBox("'Surface Name' enthält ungültige Zeichen (unzulässig: '" & CBoxConstants.DisallowedCharForNAMES & "').")
                Else
                    MsgBox("'Surface Name' contains invalid characters (not allowed: '" & CBoxConstants.DisallowedCharForNAMES & "').")
                End If
            Else
                pSurfaceName = value.Trim
            End If
        End Set
    End Property
    <Browsable(True)>
    <DisplayName("Extend Distance")>
    <Description("Distance to extend surface to outside." & vbCrLf & "Abstand, um den das DGM nach außen zu erweitern wäre.")>
    <Category("Function-Details")>
    Public Property ExtendDistance() As Double
        Get
            Return pExtendDistance
        End Get
        Set(ByVal value As Double)
            ' Zero or negative values are reported and ignored, keeping the previous distance.
            ' This keeps the offset direction from the inside/outside test valid and the 1.1 ×
            ' distance ray limit positive.
            If value > 0 Then
                pExtendDistance = value
            Else
                If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                    MsgBox("'Extend Distance' muss > 0.0 sein.")
                Else
                    MsgBox("'Extend Distance' has to be > 0.0")
                End If
            End If
        End Set
    End Property
#End Region 'Rule related properies (class members)

End Class
