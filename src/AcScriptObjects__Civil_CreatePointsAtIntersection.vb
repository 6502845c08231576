' Adds a Civil 3D function that places COGO points where pipe curves cross other curves in plan,
' taking each point's elevation from the crossing curve. executeFunction checks activation and
' then calls createPointsAtIntersections. That method selects both curve sets by the layer
' patterns in PipeCurveLayers and CrossingCurveLayers, then intersects every pipe curve with every
' crossing curve inside one transaction. Each hit becomes a myIntPnt, which fixes its 3D position
' and writes its COGO point. One point group is then made per distinct crossing layer, and after
' the commit all point groups are updated in a second transaction.
Imports CBox_BASE.CBoxToolsCAD
Imports CBox_BASEGlobalTools

Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOAcadConn

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices


Imports System.Xml.Serialization

<Serializable>
Public Class AcScriptObjects__Civil_CreatePointsAtIntersection
    Inherits CBoxBase

#Region "module specific member variables, enums and constants"

    ''' <summary>
    ''' Raw layer pattern text for the pipe curves, with several patterns separated by semicolons;
    ''' the PipeCurveLayers setter keeps it trimmed and turns Nothing into an empty string.
    ''' </summary>
    Private pPipeCurveLayers As String = ""
    ''' <summary>
    ''' Raw layer pattern text for the crossing curves, with the same format and setter rules as
    ''' pPipeCurveLayers.
    ''' </summary>
    Private pCrossingCurveLayers As String = ""

#End Region

#Region "needed Properties"

    Public Overrides ReadOnly Property AcScriptItemName As String
        Get
            ' Any short language code that starts with DE, in any letter case, selects the German
            ' text; every other code falls back to English.
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return "Civil3D Punkte an Schnittpunkten erstellen"
            Else
                Return "Civil3D points to be created on intersection points"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property AcScriptItemDescription As String
        Get
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return AcScriptItemGroupName & ": " & ControlChars.NewLine & "Civil3D Punkte an Schnittpunkten erstellen"
            Else
                Return AcScriptItemGroupName & ": " & ControlChars.NewLine & "Civil3D points to be created on intersection points"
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
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return "Civil3D Punkte an Schnittpunkten erstellen"
            Else
                Return "Civil3D points to be created on intersection points"
            End If
        End Get
    End Property

#End Region

#Region "Basic Overrides"

    Public Overrides Function AcScriptItemDescriptionsLong() As String
        Dim tmpStr As String = ""
        If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
            tmpStr = "Diese Funktion erstellt Civil3D Punkte an Kreuzungspunkten von Linienzügen, wobei die Höhe vom querenden Element verwendet wird."
            tmpStr &= ControlChars.NewLine
            tmpStr &= ControlChars.NewLine & "Beispiel: Linienzug für Rohrleitung und querende Stromleitungen ... es werden XY-Position des Schnittpunkts ermittelt, dann die Höhe der querenden Stromleitung als Z evaluiert"
            tmpStr &= ControlChars.NewLine & "An dieser Position wird ein C3D-Punkt erstellt mit Punktgruppe, deren Name sich aus dem Layer des querenden Elements ergibt"
        Else
            tmpStr = "This function creates Civil3D points on crossing points between curves. The elevation will be evaulated from the second/crossing curve object."
            tmpStr &= ControlChars.NewLine
            tmpStr &= ControlChars.NewLine & "Example: given is one curve of a pipe and many power-lines (curves) crossing this pipe. This function first evaluates the XY positions of the crossings."
            tmpStr &= ControlChars.NewLine & "Then at the position of XY the Z value will be used from the elevation of the power-line at this point. Now a Civil3D point will be added with the pointgroup name 'power-line' in this case."
        End If
        Return tmpStr
    End Function

    Public Overrides ReadOnly Property ModuleLimitedToCompanies As String
        Get
            Return "TORTERIO_*;ALROLIN"
        End Get
    End Property

    Public Overrides ReadOnly Property DateFunctionIntroduction As String
        Get
            Return "2020-04-18"
        End Get
    End Property

    Public Overrides ReadOnly Property DateFunctionLastUpdate As String
        Get
            Return "2020-04-22"
        End Get
    End Property

    <System.ComponentModel.Browsable(True)>
    <System.Xml.Serialization.XmlIgnore()>
    <System.ComponentModel.ReadOnly(False)>
    <System.ComponentModel.Category("Global")>
    Public Overrides ReadOnly Property missingBaseSoftwareName As String
        Get
            ' Starts by assuming Civil 3D is missing and clears the name only when the host's
            ' registry product name proves otherwise, so an empty result means the required
            ' software is present.
            Dim strPu As String = "Autodesk Civil 3D"
            Try
                ' The host's machine product root key is read under HKEY_LOCAL_MACHINE, and its
                ' ProductName value is compared; a read failure is swallowed and leaves the
                ' default name in place.
                Dim strRootPhysical As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.MachineRegistryProductRootKey
                Dim FullName As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\" & strRootPhysical, "ProductName", "").ToString
                ' The search text is padded with spaces, so the product name must contain the
                ' words with a space on each side; a name that ends in "Civil 3D" with nothing
                ' after it still counts as missing.
                If FullName.ToUpper.Contains(" CIVIL 3D ") Then
                    strPu = ""
                End If
            Catch ex As System.Exception
            End Try
            Return strPu
        End Get
    End Property

    Public Overrides ReadOnly Property TORTERIORegAppName As String = "CBox_Advanced"

    Public Overrides ReadOnly Property TORTERIORegAppID As String = "5930"

    Public Overrides Function initAssembly(Path As String) As Boolean
        Dim bOK As Boolean = False
        Try
            ' No per-path set-up is done, so reaching this line is the whole success condition.
            bOK = True
        Catch ex As System.Exception
            Debug.Print("")
        End Try
        Return bOK
    End Function

#End Region

#Region "enums and constants"

#End Region

#Region "menuCommand-function"

    Public Overrides Function executeFunction(AcadDoc As Document) As Boolean

        Dim bOK As Boolean = True

        ' The licence check runs against this assembly; only an activated module reaches the point
        ' creation, and its result becomes the return value.
        If Me.IsActivated(System.Reflection.Assembly.GetExecutingAssembly()) Then
            bOK = createPointsAtIntersections(AcadDoc)
        Else
            If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Modul nicht aktiviert (" & TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ").")
            Else
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Module not activated (" & TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & ").")
            End If
            ' A module that is not activated reports its registered app name and assembly name and
            ' returns False without touching the drawing.
            bOK = False
        End If




        Return bOK
    End Function

    ''' <summary>
    ''' The work behind the licence check: COGO points at the plan crossings of the pipe curves with
    ''' the crossing curves, and one point group per crossing layer.
    ''' </summary>
    Friend Function createPointsAtIntersections(AcadDoc As Document) As Boolean
        ' bOK gates each stage in turn, so the first failing stage (no pipe curves, no crossing
        ' curves, no intersections or an exception) skips all later work and becomes the result.
        Dim bOK As Boolean = True

        Dim selectPipeCurves As ObjectIdCollection = Nothing
        If bOK Then
            ' The user separates layer patterns with semicolons, but the selection helper is given
            ' the comma-separated form, e.g. "PIPE*; GAS" becomes "PIPE*, GAS".
            Dim lName As String = pPipeCurveLayers.Trim.Replace(";", ",")
            ' Both selections use the same arguments apart from the last flag, which is True here
            ' and False for the crossing curves.
            selectPipeCurves = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.selectMultipleCurves(AcadDoc, "", lName, True, False, False, False, False, True)
            If selectPipeCurves Is Nothing OrElse selectPipeCurves.Count = 0 Then
                If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Keine (gültigen) Objekte auf Layer '" & pPipeCurveLayers & "' gefunden.")
                Else
                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("No (valid) objects found on layer '" & pPipeCurveLayers & "'.")
                End If
                ' An empty pipe selection ends the run before the crossing curves are asked for.
                bOK = False
            End If
        End If

        Dim selectCrossingCurves As ObjectIdCollection = Nothing
        If bOK Then
            Dim lName As String = pCrossingCurveLayers.Trim.Replace(";", ",")
            selectCrossingCurves = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.selectMultipleCurves(AcadDoc, "", lName, True, False, False, False, False, False)
            If selectCrossingCurves Is Nothing OrElse selectCrossingCurves.Count = 0 Then
                If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Keine (gültigen) Objekte auf Layer '" & pCrossingCurveLayers & "' gefunden.")
                Else
                    TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("No (valid) objects found on layer '" & pCrossingCurveLayers & "'.")
                End If
                bOK = False
            End If
        End If


        If bOK Then
            Dim tr As Transaction = Nothing
            Dim lock As DocumentLock = Nothing
            Try
                ' Intersections are computed as seen on the XY plane, so curves at different
                ' heights still meet where they cross in plan.
                Dim tmpPlane As New Plane(Point3d.Origin, Vector3d.ZAxis)


                ' The document is locked before the transaction starts, and both are released in
                ' Finally on every exit path.
                lock = AcadDoc.LockDocument()

                tr = AcadDoc.Database.TransactionManager.StartTransaction()


                Dim mSpace As BlockTableRecord = TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.getModelSpace(tr, AcadDoc.Database, OpenMode.ForWrite)
                Dim myPipeCurves As New DBObjectCollection
                For Each myId As ObjectId In selectPipeCurves
                    If myId.IsValid AndAlso Not myId.IsErased Then
                        Dim tmpCurve As Curve = TryCast(tr.GetObject(myId, OpenMode.ForRead), Curve)
                        ' Only curves with a positive end parameter are kept, which drops objects
                        ' that are not curves and curves with no parameter range.
                        If tmpCurve IsNot Nothing AndAlso tmpCurve.EndParam > 0 Then
                            myPipeCurves.Add(tmpCurve)
                        End If
                    End If
                Next

                Dim myCrossingCurves As New DBObjectCollection
                ' Keys are the upper-cased layer names, so layers differing only in case give one
                ' entry, and the first spelling met is stored as the value. Example: POWER then
                ' Power gives a single entry holding POWER, and the groups are later made in
                ' sorted key order.
                Dim myCrossingCurvesLayers As New SortedDictionary(Of String, String)
                For Each myId As ObjectId In selectCrossingCurves
                    If myId.IsValid AndAlso Not myId.IsErased Then
                        Dim tmpCurve As Curve = TryCast(tr.GetObject(myId, OpenMode.ForRead), Curve)
                        If tmpCurve IsNot Nothing AndAlso tmpCurve.EndParam > 0 Then
                            myCrossingCurves.Add(tmpCurve)
                            If Not myCrossingCurvesLayers.ContainsKey(tmpCurve.Layer.ToUpper) Then
                                myCrossingCurvesLayers.Add(tmpCurve.Layer.ToUpper, tmpCurve.Layer)
                            End If
                        End If
                    End If
                Next

                Dim myIntPnts As New List(Of myIntPnt)
                ' Every pipe curve is tested against every crossing curve, e.g. 2 pipes and 3
                ' crossing lines give 6 tests; a pair crossing twice adds two entries, and nothing
                ' here removes points that coincide.
                For Each myPipeCurve As Curve In myPipeCurves
                    For Each myCrossingCurve As Curve In myCrossingCurves
                        Dim tmpIntersections As New Point3dCollection
                        ' OnBothOperands keeps only crossings that lie on both curves as drawn,
                        ' without extending either one; the two IntPtr.Zero values pass no
                        ' graphics-system markers.
                        myPipeCurve.IntersectWith(myCrossingCurve, Intersect.OnBothOperands, tmpPlane, tmpIntersections, IntPtr.Zero, IntPtr.Zero)
                        If tmpIntersections IsNot Nothing AndAlso tmpIntersections.Count > 0 Then
                            For Each tmpPnt As Point3d In tmpIntersections
                                ' Each hit keeps both curves, because the crossing curve later
                                ' supplies the elevation, the layer and the description.
                                myIntPnts.Add(New myIntPnt(tmpPnt, myPipeCurve, myCrossingCurve))
                            Next
                        End If
                    Next
                Next

                If myIntPnts IsNot Nothing AndAlso myIntPnts.Count > 0 Then

                    Dim ACivilDocument As CivilDocument = CivilApplication.ActiveDocument
                    Dim ACivilCogoPoints As CogoPointCollection = ACivilDocument.CogoPoints
                    'draw pnts
                    For Each tmpIntPnt As myIntPnt In myIntPnts
                        ' Every intersection becomes its own COGO point inside the still-open
                        ' first transaction.
                        tmpIntPnt.createC3DPnt(ACivilDocument, tr)
                    Next
                    ' One point group is made per distinct crossing layer, not per point, so many
                    ' points on the same layer share one group.
                    For Each tmpLayer As String In myCrossingCurvesLayers.Values
                        Dim pointGroupName As String = getPointGroupNameFromLayerName(tmpLayer)
                        ' The group name and its description filter both come from the layer name
                        ' unchanged, which matches the description each point receives in
                        ' createC3DPnt, so the group collects the points of its own layer.
                        C3DTools.createC3DPointGroup_byDescription(tr, ACivilDocument, pointGroupName, myIntPnt.getDescriptionFromLayername(tmpLayer))
                    Next
                Else
                    If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Keine Schnittpunkte gefunden.")
                    Else
                        TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("No intersection points found.")
                    End If
                    ' With no intersections the transaction is never committed, and Finally
                    ' disposes it, so nothing from this run stays in the drawing.
                    bOK = False
                End If

                If bOK Then
                    ' The points and groups are committed first, and the first transaction is
                    ' disposed before the second one starts, so only one transaction is open at a
                    ' time.
                    tr.Commit()
                    tr.Dispose()

                    'find point groups
                    tr = AcadDoc.Database.TransactionManager.StartTransaction
                    Dim ACivilDocument2 As CivilDocument = CivilApplication.ActiveDocument
                    ' Get the Point group collection
                    For Each pGroupId As ObjectId In ACivilDocument2.PointGroups
                        If pGroupId.IsValid AndAlso Not pGroupId.IsErased Then
                            Dim ACivilPointGroup As PointGroup = tr.GetObject(pGroupId, OpenMode.ForWrite)
                            ACivilPointGroup.Update()
                        End If
                    Next

                    tr.Commit()
                End If

            Catch ex As System.Exception
                If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
                    TORTERIOMessaging.MessageAdd2("Fehler bei Funktionsablauf.", ex)
                Else
                    TORTERIOMessaging.MessageAdd2("Error insides function call.", ex)
                End If
                bOK = False
            Finally
                ' Finally disposes whichever transaction is current, either the one left
                ' uncommitted after a failure or the second one, and then releases the document
                ' lock.
                If tr IsNot Nothing Then
                    tr.Dispose()
                    tr = Nothing
                End If

                If lock IsNot Nothing Then
                    lock.Dispose()
                End If
            End Try

        End If

        Return bOK
    End Function

    ''' <summary>
    ''' Returns the layer name unchanged; it must stay in step with
    ''' myIntPnt.getDescriptionFromLayername, because each group filters on the description given to
    ''' its points.
    ''' </summary>
    Private Function getPointGroupNameFromLayerName(ByVal Layername As String) As String
        Return Layername
    End Function

    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.DisplayName("Layernames Pipes")>
    <System.ComponentModel.Description("Layernames of Pipes which are crossed by other lines (wildchar allowed, multiple names separated by ;). " & ControlChars.NewLine &
                                       "Layername von Leitungen, die von Objekten gekreuzt werden (WildChar zulässig, Mehrfachangaben durch ; getrennt).")>
    <System.ComponentModel.Category("Function-Details")>
    <System.ComponentModel.Editor(GetType(CBoxTypeConverters.FTextEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property PipeCurveLayers As String
        Get
            Return pPipeCurveLayers
        End Get
        Set(ByVal value As String)
            ' Nothing and empty both store an empty string, and other values are trimmed, so the
            ' field is never Nothing when it is split into patterns.
            If String.IsNullOrEmpty(value) Then
                pPipeCurveLayers = ""
            Else
                pPipeCurveLayers = value.Trim()
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.DisplayName("Layernames crossing lines")>
    <System.ComponentModel.Description("Layernames of crossing lines (wildchar allowed, multiple names separated by ;). " & ControlChars.NewLine &
                                       "Layername der kreuzenden Linien (WildChar zulässig, Mehrfachangaben durch ; getrennt).")>
    <System.ComponentModel.Category("Function-Details")>
    <System.ComponentModel.Editor(GetType(CBoxTypeConverters.FTextEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property CrossingCurveLayers As String
        Get
            Return pCrossingCurveLayers
        End Get
        Set(ByVal value As String)
            ' Same normalisation as PipeCurveLayers: Nothing or empty becomes an empty string, and
            ' other values are trimmed.
            If String.IsNullOrEmpty(value) Then
                pCrossingCurveLayers = ""
            Else
                pCrossingCurveLayers = value.Trim()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Holds one crossing: the XY position from the plan intersection, the Z value from the
    ''' crossing curve, and both curves for later use by createC3DPnt.
    ''' </summary>
    Private Class myIntPnt
        Friend pPnt As Point3d
        Private pCurve1 As Curve = Nothing
        Private pCurve2 As Curve = Nothing

        Friend Sub New(ByRef Pnt As Point3d, ByRef Curve1 As Curve, ByRef Curve2 As Curve)
            pCurve1 = Curve1
            pCurve2 = Curve2
            'For the 3rd coordinate (Z) I ask for the position on curve2: this is the crossing object!
            Dim tmpPnt As Point3d = Curve2.GetClosestPointTo(Pnt, Autodesk.AutoCAD.Geometry.Vector3d.ZAxis, False)
            ' Only Z is replaced. Example: a plan hit at (100, 50, 0) and a crossing curve at
            ' height 12.5 there give (100, 50, 12.5), whatever the pipe curve's own height.
            pPnt = New Point3d(Pnt.X, Pnt.Y, tmpPnt.Z)
        End Sub

        ''' <summary>
        ''' The point is written on the crossing curve's layer, with an empty string passed in the
        ''' fourth argument and the crossing layer name as its description; this description is what
        ''' the point groups select on.
        ''' </summary>
        Friend Sub createC3DPnt(ByRef C3DDoc As CivilDocument, ByRef TrAct As Transaction)
            'Point-No is not used yet!
            C3DTools.createC3DPoint(TrAct, C3DDoc, pPnt, pCurve2.LayerId, "", getDescriptionFromLayername(pCurve2.Layer))
        End Sub

        ''' <summary>
        ''' Shared so that createPointsAtIntersections can build a group's description filter from
        ''' the same layer name without needing an instance.
        ''' </summary>
        Friend Shared Function getDescriptionFromLayername(ByVal Layername As String) As String
            Return Layername
        End Function

    End Class

#End Region

End Class
