' Projects the points of a named Civil 3D point group onto a user-picked profile view, placing a
' block at each point's station and elevation and building a new layout profile through those
' points. executeFunction runs the licence check and hands over to projectObjectsToProfileView.
' That method checks the settings, locks the document and opens one transaction, checks the block
' definition, prompts for the profile view and creates the profile. It then calls
' addPntToProfileView once per group point. The settings live in the private p-fields, which are
' edited through the property-grid properties at the bottom; C3DObjectsToProjectConverter maps the
' object type between its internal value and a localized display text.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports CBox_BASEGlobalTools
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcTools
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices


''' <summary>
''' Marked serializable so that the private p-fields holding the user's settings are part of the
''' serialized instance.
''' </summary>
<System.Serializable>
Public Class AcScriptObjects__Civil_ProjectObjectsToProfileView : Inherits CBoxBase

    ''' <summary>
    ''' Internal (non-localized) value; it must equal an entry of the converter's pValuesToUse and a
    ''' Case label in projectObjectsToProfileView, or no work is done.
    ''' </summary>
    Private pSelectObjectType As String = "C3D-Point"
    ''' <summary>
    ''' Used both to look up the point group and as the name of the new profile created on the
    ''' alignment.
    ''' </summary>
    Private pSelectPointgroupName As String = ""
    ''' <summary>
    ''' Name of the block inserted once per projected point; projectObjectsToProfileView refuses to
    ''' run if it is blank or no matching definition is found.
    ''' </summary>
    Private pBlockName As String = ""
    ''' <summary>
    ''' Written into the first attribute (index 0) of every inserted block.
    ''' </summary>
    Private pFirstAttContent As String = ""
    ''' <summary>
    ''' Plan distance tolerance between a point and the alignment; points farther away are skipped.
    ''' The property setter keeps it at zero or above.
    ''' </summary>
    Private pMaxDist As Double = 0.001

    Public Overrides ReadOnly Property AcScriptItemName As String
        Get
            ' Every localized text follows the same rule: a short language code starting with "DE"
            ' selects German, any other code selects English.
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return "Civil3D Höhenplan Objekte projizieren"
            Else
                Return "Civil3D Profile-View project objects"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property AcScriptItemDescription As String
        Get
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return AcScriptItemGroupName & ": " & vbNewLine & "Civil3D Höhenplan Objekte projizieren"
            Else
                Return AcScriptItemGroupName & ": " & vbNewLine & "Civil3D Profile-View project objects"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property AcScriptItemGroupName As String
        Get
            ' The group name is taken from a per-language list indexed by LanguageCodeAsInt, so
            ' the index must lie within that list.
            Return CBoxConstants.CBoxGroupName_CIVIL.Item(LanguageCodeAsInt)
        End Get
    End Property

    Public Overrides ReadOnly Property AcScriptItemEnabled As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property AcScriptItemName_DISPLAY() As String
        Get
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                Return "Civil3D Höhenplan Objekte projizieren"
            Else
                Return "Civil3D Profile-View project objects"
            End If
        End Get
    End Property

    Public Overrides Function AcScriptItemDescriptionsLong() As String
        ' The text is assigned to the function's own name and then returned, so both give the same
        ' string, ending with a line break.
        Dim ResultText As String = ""

        If LanguageCodeShort.ToUpper.StartsWith("DE") Then
            ResultText = "Diese Funktion erstellt projiziert Objekte in einen Höhenplan."
            ResultText &= vbNewLine
        Else
            ResultText = "This function projects objects into a Profile-View."
            ResultText &= vbNewLine
        End If

        AcScriptItemDescriptionsLong = ResultText
        Return AcScriptItemDescriptionsLong
    End Function

    Public Overrides ReadOnly Property ModuleLimitedToCompanies As String
        Get
            Return "TORTERIO_*;ALROLIN"
        End Get
    End Property

    Public Overrides ReadOnly Property DateFunctionIntroduction As String ' "yyyy-mm-dd"
        Get
            Return "2020-04-19"
        End Get
    End Property

    Public Overrides ReadOnly Property DateFunctionLastUpdate As String ' "yyyy-mm-dd"
        Get
            Return "2020-04-19"
        End Get
    End Property

    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.ReadOnly(False)>
    <System.Xml.Serialization.XmlIgnore>
    <System.ComponentModel.Category("Global")>
    Public Overrides ReadOnly Property missingBaseSoftwareName() As String
        Get
            ' The default result names the required software; it is cleared only when the host's
            ' registry product name confirms Civil 3D is running.
            Dim ResSoftware As String = "Autodesk Civil 3D"
            Try
                Dim AcadRegKey As String = HostApplicationServices.Current.MachineRegistryProductRootKey
                ' Reads ProductName from HKEY_LOCAL_MACHINE under the host's product root key; a
                ' missing value gives "", which leaves the default result in place.
                Dim AcadProduct As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\" & AcadRegKey, "ProductName", "").ToString

                ' The match is case-insensitive and needs a space on both sides of " CIVIL 3D ".
                ' Any exception in the lookup is swallowed, so the default is returned.
                If AcadProduct.ToUpper.Contains(" CIVIL 3D ") Then ResSoftware = ""
            Catch ex As Exception
                'nix tun
            End Try

            Return ResSoftware
        End Get
    End Property

    Public Overrides ReadOnly Property TORTERIORegAppName As String = "CBox_Advanced"

    Public Overrides ReadOnly Property TORTERIORegAppID As String = "5930"


    Public Overrides Function initAssembly(ByVal Path As String) As Boolean
        Dim ResOK As Boolean = False

        Try
            ' Nothing can fail here, so initialization always reports success.
            ResOK = True
        Catch ex As Exception
            Debug.Print("")
        End Try

        initAssembly = ResOK
    End Function

    Public Overrides Function executeFunction(ByVal AcadDoc As Document) As Boolean

        Dim ResOK As Boolean = True

        ' The licence check runs against this assembly; when it fails, a warning names the
        ' registered app and the assembly, and False is returned without touching the drawing.
        If IsActivated(System.Reflection.Assembly.GetExecutingAssembly) Then
            ResOK = projectObjectsToProfileView(AcadDoc)
        Else
            'Modul nicht aktiviert
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                TORTERIOMessaging.MessageAdd2("Modul nicht aktiviert (" & TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName().Name & ").", Nothing, TORTERIOMessaging.MsgTypes.WarnungEinfach, False, Nothing)
            Else
                TORTERIOMessaging.MessageAdd2("Module not activated (" & TORTERIORegAppName & "/" & System.Reflection.Assembly.GetExecutingAssembly.GetName().Name & ").", Nothing, TORTERIOMessaging.MsgTypes.WarnungEinfach, False, Nothing)
            End If
            ResOK = False
        End If

        executeFunction = ResOK
    End Function

    ''' <summary>
    ''' The work behind the licence check: checks the settings, asks for the profile view and projects
    ''' the point group's points into it.
    ''' </summary>
    Friend Function projectObjectsToProfileView(ByRef AcadDoc As Document) As Boolean
        Dim ResOK As Boolean = True

            '####################################
            'Parameter prüfen.
            '####################################
            If ResOK Then
                ' The checks run in order and each runs only while ResOK is still True, so only
                ' the first failing setting is reported.
                If String.IsNullOrWhiteSpace(pSelectObjectType) Then
                    If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        TORTERIOMessaging.MessageAdd2("Kein gültiger Wert für 'Selection: Objecttype to project'.", Nothing, TORTERIOMessaging.MsgTypes.WarnungEinfach, False, Nothing)
                    Else
                        TORTERIOMessaging.MessageAdd2("No valid value for 'Selection: Objecttype to project'.", Nothing, TORTERIOMessaging.MsgTypes.WarnungEinfach, False, Nothing)
                    End If
                    ResOK = False
                End If
            End If

            If ResOK Then
                ' A point group name is needed only for the "C3D-Point" type; the block name below
                ' is needed for every type.
                If pSelectObjectType = "C3D-Point" Then
                    If String.IsNullOrWhiteSpace(pSelectPointgroupName) Then
                        If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                            TORTERIOMessaging.MessageAdd2("Kein gültiger Wert für 'Selection: C3D PointGroupName'.", Nothing, TORTERIOMessaging.MsgTypes.WarnungEinfach, False, Nothing)
                        Else
                            TORTERIOMessaging.MessageAdd2("No valid value for 'Selection: C3D PointGroupName'.", Nothing, TORTERIOMessaging.MsgTypes.WarnungEinfach, False, Nothing)
                        End If
                        ResOK = False
                    End If
                End If
            End If


            If ResOK Then
                If String.IsNullOrWhiteSpace(pBlockName) Then
                    If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        TORTERIOMessaging.MessageAdd2("Kein gültiger Wert für 'BlockName'.", Nothing, TORTERIOMessaging.MsgTypes.WarnungEinfach, False, Nothing)
                    Else
                        TORTERIOMessaging.MessageAdd2("No valid value for 'BlockName'.", Nothing, TORTERIOMessaging.MsgTypes.WarnungEinfach, False, Nothing)
                    End If
                    ResOK = False
                End If
            End If

            '####################################
            'Gültigkeit Blockdefinition prüfen
            '####################################
            If ResOK Then
                ' Both are declared outside the Try so the Finally block can release them even if
                ' locking or starting the transaction throws.
                Dim TrAct As Transaction = Nothing
                Dim DocLock As DocumentLock = Nothing

                Try
                    DocLock = AcadDoc.LockDocument
                    '###########################################################
                    'Für Datenbank-Transaktion starten
                    '###########################################################
                    TrAct = AcadDoc.Database.TransactionManager.StartTransaction
                    '###########################################################

                    Dim BlockDefID As ObjectId = getBlockDefByBlockName(pBlockName, True, True, AcadDoc.Database, TrAct)
                    ' An invalid id stops all later steps, and the transaction is disposed without
                    ' a commit.
                    If Not BlockDefID.IsValid Then
                        If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                            TORTERIOMessaging.MessageAdd2("Blockdefinition nicht gefunden '" & pBlockName & "'.", Nothing, TORTERIOMessaging.MsgTypes.WarnungEinfach, False, Nothing)
                        Else
                            TORTERIOMessaging.MessageAdd2("Block-Definition not available '" & pBlockName & "'.", Nothing, TORTERIOMessaging.MsgTypes.WarnungEinfach, False, Nothing)
                        End If

                        ResOK = False
                    End If


                    '####################################
                    'Höhenplan wählen
                    '####################################
                    Dim ProfileView As ProfileView = Nothing
                    Dim AlignmentAct As Alignment = Nothing

                    If ResOK Then
                        Dim promptText As String = ""
                        Dim promptTextErrorMessage As String = ""
                        If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                            promptText = "Höhenplan wählen: "
                            promptTextErrorMessage = "Kein Höhenplan selektiert."
                        Else
                            promptText = "Select Profile-View: "
                            promptTextErrorMessage = "Not a profile-view selected."
                        End If

                        ' AddAllowedClass with False also accepts types derived from ProfileView,
                        ' and the reject message is shown for any other picked entity.
                        Dim peo As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(promptText)
                        peo.SetRejectMessage(promptTextErrorMessage)
                        peo.AddAllowedClass(GetType(ProfileView), False)


                        ' The prompt repeats until the user picks a valid profile view (OK) or
                        ' cancels. Any other status, or an invalid id, simply asks again.
                        Do
                            Dim per As Autodesk.AutoCAD.EditorInput.PromptEntityResult = AcadDoc.Editor.GetEntity(peo)
                            If Not per Is Nothing AndAlso per.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                                If per.ObjectId.IsValid Then
                                    ProfileView = TrAct.GetObject(per.ObjectId, OpenMode.ForRead)

                                    ' The profile view's alignment is the reference for every
                                    ' station and for the plan distance test in
                                    ' addPntToProfileView.
                                    AlignmentAct = TrAct.GetObject(ProfileView.AlignmentId, OpenMode.ForRead)

                                    Exit Do
                                Else
                                    'nix tun
                                End If
                            ElseIf Not per Is Nothing AndAlso per.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Cancel Then
                                ResOK = False
                                Exit Do
                            End If
                        Loop
                    End If

                    If ResOK Then
                        ' Guards the processing step against the case where the loop ended without
                        ' both objects being opened.
                        ResOK = Not ProfileView Is Nothing AndAlso Not AlignmentAct Is Nothing
                    End If

                    '####################################
                    'Verarbeitungen starten
                    '####################################
                    If ResOK Then
                        Dim ModSp As BlockTableRecord
                        ' Model space is opened for write because every projected point adds a
                        ' block reference to it.
                        ModSp = getModelSpace(TrAct, AcadDoc.Database, OpenMode.ForWrite)

                        Select Case pSelectObjectType
                            Case "C3D-Point"
                                Dim CivilDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
                                Dim PntGroupCollect As PointGroupCollection = CivilDoc.PointGroups
                                ' Both style lookups use the fixed name "Standard". If either is
                                ' missing, the resulting exception goes to the Catch below, and
                                ' nothing is committed.
                                Dim ProfileStyleId As ObjectId = CivilDoc.Styles.ProfileStyles.Item("Standard")
                                Dim LabelSetStyleId As ObjectId = CivilDoc.Styles.LabelSetStyles.ProfileLabelSetStyles.Item("Standard")
                                ' The new layout profile is created on the current layer before
                                ' the point group is checked. If the group is later missing or
                                ' empty, ResOK turns False, the commit is skipped, and disposing
                                ' the uncommitted transaction discards the profile.
                                Dim NewProfileID As ObjectId = Autodesk.Civil.DatabaseServices.Profile.CreateByLayout(pSelectPointgroupName, AlignmentAct.ObjectId, AcadDoc.Database.Clayer, ProfileStyleId, LabelSetStyleId)
                                Dim Profile As Autodesk.Civil.DatabaseServices.Profile = TrAct.GetObject(NewProfileID, OpenMode.ForWrite)

                                ' The point group is looked up by the same name the new profile
                                ' was given.
                                If Not PntGroupCollect Is Nothing AndAlso PntGroupCollect.Contains(pSelectPointgroupName) Then
                                    Dim CogoPntGroup As PointGroup = TrAct.GetObject(PntGroupCollect(pSelectPointgroupName), OpenMode.ForWrite)
                                    ' The group is opened for write and refreshed so that
                                    ' GetPointNumbers reflects its current members.
                                    CogoPntGroup.Update()

                                    ' An empty group is treated as a failure and reported, so
                                    ' nothing is committed.
                                    If CogoPntGroup.PointsCount > 0 Then
                                        Dim PntNumbers As UInt32() = CogoPntGroup.GetPointNumbers

                                        ' Points are visited in the order returned by
                                        ' GetPointNumbers. The result of addPntToProfileView is
                                        ' not checked, so a point that is too far away or fails is
                                        ' skipped silently.
                                        For Each PntNumber As UInt32 In PntNumbers
                                            Dim GroupC3DPnt As CogoPoint = TrAct.GetObject(CivilDoc.CogoPoints.GetPointByPointNumber(PntNumber), OpenMode.ForRead)
                                            If Not GroupC3DPnt Is Nothing Then
                                                addPntToProfileView(TrAct, GroupC3DPnt, AlignmentAct, Profile, ProfileView, ModSp)
                                            End If
                                        Next

                                    Else
                                        If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                                            TORTERIOMessaging.MessageAdd2("Keine Objekte für Punktgruppe '" & pSelectPointgroupName & "' gefunden.", Nothing, TORTERIOMessaging.MsgTypes.WarnungEinfach, False, Nothing)
                                        Else
                                            TORTERIOMessaging.MessageAdd2("No objects available for pointgroup '" & pSelectPointgroupName & "'.", Nothing, TORTERIOMessaging.MsgTypes.WarnungEinfach, False, Nothing)
                                        End If
                                        ResOK = False
                                    End If
                                Else
                                    If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                                        TORTERIOMessaging.MessageAdd2("Keine Punktgruppe '" & pSelectPointgroupName & "' gefunden.", Nothing, TORTERIOMessaging.MsgTypes.WarnungEinfach, False, Nothing)
                                    Else
                                        TORTERIOMessaging.MessageAdd2("No pointgroup '" & pSelectPointgroupName & "' available.", Nothing, TORTERIOMessaging.MsgTypes.WarnungEinfach, False, Nothing)
                                    End If
                                    ResOK = False
                                End If

                            ' Any other object type does nothing, and ResOK stays True, so the
                            ' transaction is still committed.
                            Case Else
                        End Select
                    End If

                    '###########################################################
                    'Datenbank-Transaktion committen
                    '###########################################################
                    If ResOK Then
                        ' A commit happens only if every step succeeded; otherwise disposing the
                        ' transaction in Finally rolls back the profile, the blocks and the PVIs
                        ' together.
                        TrAct.Commit()
                    End If
                    '###########################################################

                Catch ex As Exception
                    'Transaktion nicht committen
                    If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        ' Any exception from the steps above is reported with its details, and the
                        ' transaction is left uncommitted.
                        TORTERIOMessaging.MessageAdd2("Fehler bei Funktionsablauf.", ex, TORTERIOMessaging.MsgTypes.WarnungEinfach, False, Nothing)
                    Else
                        TORTERIOMessaging.MessageAdd2("Error insides function call.", ex, TORTERIOMessaging.MsgTypes.WarnungEinfach, False, Nothing)
                    End If
                    ResOK = False
                Finally
                    ' The transaction is disposed before the document lock is released, so the
                    ' transaction ends while the document is still locked.
                    If Not TrAct Is Nothing Then
                        TrAct.Dispose()
                        TrAct = Nothing
                    End If
                    If Not DocLock Is Nothing Then DocLock.Dispose()
                End Try
            End If

            '####################################
            'ENDE
            '####################################

        Return ResOK
    End Function


    ''' <summary>
    ''' Projects a single COGO point. It tests the plan distance to the alignment, converts station
    ''' and elevation to drawing X/Y in the profile view, inserts the block there, fills its first
    ''' attribute and adds a PVI to the profile. It returns True only when all of these succeed. The
    ''' ByRef parameters are only read.
    ''' </summary>
    Private Function addPntToProfileView(ByRef TrAct As Transaction,
                                         ByRef C3DPnt As CogoPoint,
                                         ByRef Alignment As Alignment,
                                         ByRef Profile As Autodesk.Civil.DatabaseServices.Profile,
                                         ByRef ProfileView As Autodesk.Civil.DatabaseServices.ProfileView,
                                         ByRef ModSp As BlockTableRecord) As Boolean
        Dim ResOK As Boolean = False

        If Not C3DPnt Is Nothing Then
            ' Z is dropped so that the distance to the alignment is measured in plan only, and the
            ' point's height does not count against pMaxDist.
            Dim C3DPntPos2D As New Point3d(C3DPnt.Location.X, C3DPnt.Location.Y, 0)

            ' With extend False, a point beyond either end of the alignment is measured to the
            ' nearest end. Example: with pMaxDist 0.001, a point 0.0005 off the alignment is used
            ' and one 0.002 off is skipped.
            If Alignment.GetClosestPointTo(C3DPntPos2D, False).DistanceTo(C3DPntPos2D) <= pMaxDist Then
                Dim PntAtCurve As Point3d = Alignment.GetClosestPointTo(C3DPntPos2D, False)
                ' This second limit only matters when pMaxDist is 10 or more; then points 10 or
                ' more units away are still skipped.
                If C3DPntPos2D.DistanceTo(PntAtCurve) < 10 Then
                    '#############################################################
                    Dim AlignmentStation As Double = Alignment.GetDistAtPoint(PntAtCurve) + Alignment.StartingStation
                    Dim C3DPntElev As Double = C3DPnt.Elevation
                    Dim newPntX As Double = 0
                    Dim newPntY As Double = 0

                    'Ziel-Koordinaten im Höhenplan ermitteln.
                    Try
                        ' A False result means the station or elevation lies outside the profile
                        ' view, so no block or PVI is created for this point.
                        If ProfileView.FindXYAtStationAndElevation(AlignmentStation, C3DPntElev, newPntX, newPntY) Then
                            Dim PntInsert As New Point3d(newPntX, newPntY, 0)
                            Dim InsScale As New Scale3d(1, 1, 1)
                            Dim InsRotation As Double = 0

                            ' The block is inserted into model space at the computed view
                            ' coordinates, on the current layer, with scale 1 and rotation 0.
                            Dim BlockRefID As ObjectId = BlockRefInsert(TrAct, ModSp, pBlockName, PntInsert, ModSp.Database.Clayer, InsScale, InsRotation, True, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.WarnungEinfach)
                            If BlockRefID.IsValid Then
                                Dim BlockRef As BlockReference = TrAct.GetObject(BlockRefID, OpenMode.ForRead)
                                ' Index 0 selects the first attribute, which is opened for write
                                ' so its text can be replaced.
                                Dim AttRef As AttributeReference = BlockRefGetAttRef(TrAct, BlockRef.AttributeCollection, 0, OpenMode.ForWrite)

                                ' Multiline attributes get their text through the MText object,
                                ' which is assigned back to the attribute; single-line ones use
                                ' TextString.
                                If AttRef.IsMTextAttribute Then
                                    Dim Text As MText = AttRef.MTextAttribute
                                    Text.Contents = pFirstAttContent
                                    AttRef.MTextAttribute = Text
                                Else
                                    AttRef.TextString = pFirstAttContent
                                End If

                                ' The PVI uses the point's own station and elevation, so the new
                                ' profile passes through every projected point.
                                Profile.PVIs.AddPVI(AlignmentStation, C3DPntElev)

                                ResOK = True
                            End If
                        End If
                    Catch ex As Exception
                        'nix tun
                    End Try
                End If
            Else
                'nix
            End If
        End If

        ' Any exception in the insertion, attribute or PVI steps is swallowed, so the point counts
        ' as not projected and the loop continues.
        Return ResOK
    End Function


    ''' <summary>
    ''' Holds a point whose X/Y come from the given point and whose Z comes from the second curve.
    ''' createC3DPnt turns it into a COGO point described by that curve's layer name.
    ''' </summary>
    Private Class myIntPnt
        Friend pPnt As Point3d
        Private pCurve1 As Curve = Nothing
        Private pCurve2 As Curve = Nothing

        Friend Sub New(ByRef Pnt As Point3d, ByRef Curve1 As Curve, ByRef Curve2 As Curve)
            pCurve1 = Curve1
            pCurve2 = Curve2

            'Z-Value mittels Ziellayer festlegen
            Dim ClosestPnt As Point3d = Curve2.GetClosestPointTo(Pnt, Vector3d.ZAxis, False)

            ' The Z value comes from the closest point on Curve2 found along the Z axis, so only
            ' the height is taken from the target curve. Curve2 must not be Nothing.
            pPnt = New Point3d(Pnt.X, Pnt.Y, ClosestPnt.Z)
        End Sub

        Friend Sub createC3DPnt(ByRef CogoPnts As CogoPointCollection, ByRef TrAct As Transaction)
            Dim newDescription As String = getDescriptionFromLayername(pCurve2.Layer)
            ' The point is added at pPnt with the layer-derived description; the returned point
            ' number is only held in a local.
            Dim PntNumber As UInteger = CogoPnts.Add(pPnt, newDescription, True)
        End Sub

        Friend Shared Function getDescriptionFromLayername(ByVal Layername As String) As String
            ' The layer name is returned unchanged as the description.
            Return Layername
        End Function

        Private Function getPointGroupNameFromLayerName(ByVal Layername As String) As String
            Return Layername
        End Function

    End Class

    ''' <summary>
    ''' Lets the property grid offer the object type as a fixed, localized drop-down while the
    ''' internal value stays language-independent.
    ''' </summary>
    Friend Class C3DObjectsToProjectConverter : Inherits System.ComponentModel.StringConverter

        ''' <summary>
        ''' Parallel arrays: the entry at the same index in each array belongs together, so all
        ''' three must keep the same length and order.
        ''' </summary>
        Dim pValuesToUse() As String = {"C3D-Point"}
        Dim pValuesToShowDE() As String = {"C3D-Punkt"}
        Dim pValuesToShowEN() As String = {"C3D-Point"}

        Dim pColl As Collection

        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            ' True here and in GetStandardValuesExclusive limits the grid to the listed values.
            Return True
        End Function

        Public Overrides Function GetStandardValuesExclusive(context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function


        Public Overloads Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As StandardValuesCollection
            ' Internal values are offered; the grid shows them through ConvertTo.
            Return New StandardValuesCollection(pValuesToUse)
        End Function

        ''' <summary>
        ''' Maps a display text back to its internal value. Example: in German "C3D-Punkt" gives
        ''' "C3D-Point". Text not in the current language's list gives "", which the parameter check
        ''' later rejects.
        ''' </summary>
        Public Overloads Overrides Function ConvertFrom(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object) As Object
            Dim ResStr As String = ""
            Dim FoundIt As Boolean = False

            Dim BezValues() As String = pValuesToShowEN
            If LanguageCodeShort.ToUpper.StartsWith("DE") Then BezValues = pValuesToShowDE

            ' The bounds come from pValuesToUse, but the display array is indexed with the same
            ' counter, which relies on the parallel arrays having equal length.
            For tmpCtr As Integer = pValuesToUse.GetLowerBound(0) To pValuesToUse.GetUpperBound(0)
                If BezValues(tmpCtr) = CType(value, String) Then
                    ResStr = pValuesToUse(tmpCtr)
                    FoundIt = True
                    Exit For
                End If
            Next

            Return ResStr
        End Function

        Public Overloads Overrides Function ConvertTo(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As System.Type) As Object
            Dim ResStr As String = ""
            Dim FoundIt As Boolean = False

            ' The reverse mapping: an internal value is turned into the current language's display
            ' text, and an unknown value is shown as "".
            For tmpCtr As Integer = pValuesToUse.GetLowerBound(0) To pValuesToUse.GetUpperBound(0)

                If pValuesToUse(tmpCtr) = CType(value, String) Then

                    If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                        ResStr = pValuesToShowDE(tmpCtr)
                    Else
                        ResStr = pValuesToShowEN(tmpCtr)
                    End If

                    FoundIt = True

                    Exit For
                End If
            Next

            Return ResStr
        End Function

    End Class


#Region " Parameters "

    ''' <summary>
    ''' The grid shows and accepts the localized text through C3DObjectsToProjectConverter, while
    ''' the stored value is the internal one.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.DisplayName("Selection: Objecttype to project")>
    <System.ComponentModel.Description("Objecttype to be projected. " & vbNewLine &
            "Objekttyp, der projiziert werden soll.")>
    <System.ComponentModel.Category("Function-Details")>
    <System.ComponentModel.TypeConverter(GetType(C3DObjectsToProjectConverter))>
    Public Property SelectionObjectType() As String
        Get
            Return pSelectObjectType
        End Get
        Set(ByVal value As String)
            ' Trimming means a whitespace-only entry is stored as "" and rejected by the first
            ' parameter check.
            pSelectObjectType = value.Trim
        End Set
    End Property


    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.DisplayName("Selection: C3D PointGroupName")>
    <System.ComponentModel.Description("Name of pointgroup to project to profileview. " & vbNewLine &
            "Punktgruppenname der Punkte, die in den Höhenplan zu projizieren sind.")>
    <System.ComponentModel.Category("Function-Details")>
    Public Property SelectPointgroupName() As String
        Get
            Return pSelectPointgroupName
        End Get
        Set(ByVal value As String)
            ' Stored trimmed; the same name is used for the point group lookup and for the new
            ' profile.
            pSelectPointgroupName = value.Trim
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.DefaultValue(0.001)>
    <System.ComponentModel.DisplayName("Selection: max. Distance")>
    <System.ComponentModel.Description("Maximum distance between point object to alignment to be used for projection. " & vbNewLine &
            "Maximalabstand zwischen Punkt und Achse um für die Projektion verwendet zu werden.")>
    <System.ComponentModel.Category("Function-Details")>
    Public Property MaxDist As Double
        Get
            Return pMaxDist
        End Get
        Set(ByVal value As Double)
            ' A negative value is refused with a message box and the previous value is kept; zero
            ' is allowed and then keeps only points lying exactly on the alignment.
            If value < 0.0 Then
                If LanguageCodeShort.ToUpper.StartsWith("DE") Then
                    MsgBox("Wert für 'Selection: max. Distance' muss >= 0.0 sein")
                Else
                    MsgBox("Value of 'Selection: max. Distance' has to be >= 0.0")
                End If
            Else
                pMaxDist = value
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.DisplayName("BlockName")>
    <System.ComponentModel.Description("Blockname to be used for inserting into profile-view. " & vbNewLine &
            "Blockname des Blocks, der im Höhenplan einzufügen ist.")>
    <System.ComponentModel.Category("Function-Details")>
    Public Property BlockName() As String
        Get
            Return pBlockName
        End Get
        Set(ByVal value As String)
            ' Stored trimmed; it must name an existing block definition when the function runs.
            pBlockName = value.Trim
        End Set
    End Property


    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.DisplayName("Attribute Content")>
    <System.ComponentModel.Description("Content of first attribute inside the block" & vbNewLine &
            "Inhalt des ersten Attributs im Block")>
    <System.ComponentModel.Category("Function-Details")>
    <System.ComponentModel.Editor(GetType(CBoxEditors.FTextEditor3),
                                  GetType(System.Drawing.Design.UITypeEditor))>
    Public Property FirstAttContent() As String
        Get
            Return pFirstAttContent
        End Get
        Set(ByVal value As String)
            ' Trimmed before storing, so leading and trailing spaces never reach the attribute
            ' text.
            pFirstAttContent = value.Trim
        End Set
    End Property

#End Region

End Class
