' Creates Civil 3D TIN surfaces from points, blocks, lines and polylines that are selected by a
' layer-name filter, as one scripted function hosted by a larger tool. executeFunction checks
' activation and then calls createSurfaceFromEntities. That method validates the surface name and
' layer filter, resolves an optional surface style, selects the objects, and groups them either by
' layer or into one group. Each group goes to createSurface, which builds the surface, sets its
' layer and style, and adds the objects. All work runs inside one document lock and one
' transaction, which commits only if the run passes validation, finds objects and does not throw.
Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Civil = Autodesk.Civil.ApplicationServices
Imports Surf = Autodesk.Civil.DatabaseServices.Surface
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Acap = Autodesk.AutoCAD.Colors
Imports Actgm = Autodesk.AutoCAD.Geometry
Imports System.Reflection

Imports TORTERIO.TORTERIOAcadConn.ISHacTools
Imports TORTERIO.TORTERIOStringLib.TORTERIOStringTools
Imports CBoxToolsCAD
Imports CBoxToolsCAD.CBoxConstants

#If Not _TORTERIO_BoxVersion_ Then
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
#End If

''' <summary>
''' Derives from CBoxBase; the overridden members supply display texts, licensing identifiers and
''' the entry points initAssembly and executeFunction, and the browsable properties at the end
''' supply the inputs read during executeFunction.
''' </summary>
<Serializable()> Public Class AcScriptObjects__Civil_createSurfaceFromEntities
	Inherits CBoxBase

	Public Overrides ReadOnly Property AcScriptItemName As String
		Get
			' German texts are chosen when the short language code starts with DE in any casing,
			' for example de or DE; every other code falls back to English.
			If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
				Return "Civil3D DGM aus Geometrie erstellen"
			Else
				Return "Civil3D Surface creation from objects"
			End If
		End Get
	End Property
	Public Overrides ReadOnly Property AcScriptItemDescription As String
		Get
			If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
				' The group name comes first and is followed by a line break, so the description
				' reads as group and function name on two lines.
				Return AcScriptItemGroupName & ": " & vbCrLf & "Civil3D DGM aus Geometrie erstellen"
			Else
				Return AcScriptItemGroupName & ": " & vbCrLf & "Civil3D Surface creation from objects"
			End If
		End Get
	End Property
	Public Overrides ReadOnly Property AcScriptItemGroupName As String
		Get
			' The group name is looked up by the numeric language code rather than by the short
			' text code used elsewhere.
			Return CBoxConstants.CBoxGroupName_CIVIL(CBoxBase.LanguageCodeAsInt)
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
				Return "Civil3D DGM aus Geometrie erstellen"
			Else
				Return "Civil3D Surface creation from objects"
			End If
		End Get
	End Property
	''' <summary>
	''' create long description for function
	''' </summary>
	Public Overrides Function AcScriptItemDescriptionsLong() As String
		Dim res As String = ""
		If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
			res = "Diese Funktion erstellt ein DGM basierend auf Objekten eines bestimmten Layers (Punkt, Block, Linie, Polylinie, 3D-Polylinie)."
			res &= vbCrLf
		Else
			res = "This function creates a surface based on objects on a specific layer (Point, Block, Line, Polyline, 3D-Polyline)."
			res &= vbCrLf
		End If
		Return res
	End Function
	Public Overrides ReadOnly Property ModuleLimitedToCompanies As String
		Get
			Return "TORTERIO_*"
		End Get
	End Property
	''' <summary>
	''' define the start date of the function here (format: YYYY-MM-DD)
	''' </summary>
	Public Overrides ReadOnly Property DateFunctionIntroduction As String
		Get
			Return "2023-05-26"
		End Get
	End Property
	Public Overrides ReadOnly Property DateFunctionLastUpdate As String
		Get
			Return "2023-05-16"
		End Get

	End Property

	Public Overrides ReadOnly Property TORTERIORegAppName As String = "CBox_Advanced"
	Public Overrides ReadOnly Property TORTERIORegAppID As String = "5930"

	''' <summary>
	''' place init-code here that should run during VLX loading
	''' </summary>
	Public Overrides Function initAssembly(ByVal Path As String) As Boolean
		Dim result As Boolean = False

		Try

			' Nothing is initialised here, so loading always reports success.
			result = True

		Catch ex As Exception
			Debug.Print("initAssembly failed / " & ex.Message)
		End Try
		Return result
	End Function
	''' <summary>
	''' functional code goes here
	''' </summary>
	Public Overrides Function executeFunction(ByVal AcadDoc As Document) As Boolean
		Dim res As Boolean = True

		If Me.IsActivated(Assembly.GetExecutingAssembly) Then
			'IsActivated checks if company is allowed (current version ona all registed cboxentries and if registry value for module exists)

			res = createSurfaceFromEntities(AcadDoc)

		Else
			' Without activation the drawing is left untouched; an error naming the registration
			' app and the assembly is logged, and False is returned.
			If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
				TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Modul nicht aktiviert (" & Me.TORTERIORegAppName & "/" & Assembly.GetExecutingAssembly.GetName.Name & ").", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.MsgType_Error, False, Nothing)
			Else
				TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Module not activated (" & Me.TORTERIORegAppName & "/" & Assembly.GetExecutingAssembly.GetName.Name & ").", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.MsgType_Error, False, Nothing)
			End If
			res = False
		End If

		Return res
	End Function

	''' <summary>
	''' The command's work behind the licence check: the surfaces from the objects on the filtered layers.
	''' </summary>
	Friend Function createSurfaceFromEntities(ByVal AcadDoc As Document) As Boolean
		Dim res As Boolean = True

			' Each validation below runs only while no earlier check has failed, so only the first
			' problem is reported.
			If res Then
				' An empty name arises when the SurfaceName setter was given a blank value,
				' because it stores an empty string in that case.
				If String.IsNullOrWhiteSpace(pSurfaceName) Then
					If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
						TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Kein gültiger Wert für 'Surface Name'.", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.MsgType_Error, False, Nothing)
					Else
						TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("No valid value for 'Surface Name'.", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.MsgType_Error, False, Nothing)
					End If
					res = False
				End If
			End If

			' Semicolons are turned into commas because the selection filter takes comma-separated
			' wildcard patterns, so either separator works; for example 'Ter*;Pts' becomes
			' 'Ter*,Pts'.
			Dim LayerFilter As String = Me.pLayerNameFilter.Replace(";", ",")
			If res Then
				If String.IsNullOrWhiteSpace(LayerFilter) Then
					If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
						TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Kein gültiger Wert für 'Layername-Filter'.", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.MsgType_Error, False, Nothing)
					Else
						TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("No valid value for 'Layername-Filter'.", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.MsgType_Error, False, Nothing)
					End If
					res = False
				End If
			End If

			If res Then
				Dim TrAct As Transaction = Nothing
				Dim dLock As DocumentLock = Nothing
				Try
					' The lock is taken before the transaction and released after it in Finally,
					' which keeps the order lock, start, dispose, unlock.
					dLock = AcadDoc.LockDocument   'wg. Layer erstellen notwendig
					TrAct = AcadDoc.Database.TransactionManager.StartTransaction()

					Dim surfStyle As SurfaceStyle = Nothing
					If res Then
						' An empty style name skips the lookup and leaves surfStyle as Nothing, so
						' createSurface keeps whatever style the new surface was created with.
						If Not String.IsNullOrEmpty(pSurfaceStyleName) Then
							Dim rSurfStyle As SurfaceStyle = Nothing
							rSurfStyle = C3DTools.getSurfaceStyleByName(AcadDoc.Database, TrAct, pSurfaceStyleName)
							' A style name that is not found only produces a message; the run
							' continues with surfStyle Nothing and res unchanged.
							If rSurfStyle IsNot Nothing Then
								surfStyle = rSurfStyle
							Else
								If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
									TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("DGM-Stil existiert nicht, DGM's mit Vorgabestilen erstellt.", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.MsgType_Error, False, Nothing)
								Else
									TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Surface Style Name does not exist, surfaces will be created with default settings.", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.MsgType_Error, False, Nothing)
								End If
							End If
						End If
					End If

					' Object types are DXF names: INSERT selects block references, POLYLINE covers
					' old-style 2D and 3D polylines, and LWPOLYLINE covers lightweight ones.
					Dim SelSet As SelectionSet = getSelectionSet_ByObjectType(AcadDoc.Editor, "POINT,INSERT,LINE,LWPOLYLINE,POLYLINE", LayerFilter, True, False, "")
					Dim htObjects As New Dictionary(Of String, DBObjectCollection)
					If SelSet IsNot Nothing AndAlso SelSet.GetObjectIds.Length > 0 Then
						For Each ObjId As ObjectId In SelSet.GetObjectIds
							' Invalid or erased ids are skipped; if every id is skipped, the
							' dictionary stays empty, no surface is made and the transaction still
							' commits.
							If ObjId.IsValid AndAlso Not ObjId.IsErased Then
								Dim Obj As Entity = CType(TrAct.GetObject(ObjId, OpenMode.ForRead), Entity)
								Dim LayName As String = Obj.Layer
								If Me.pSurfaceByLayer = False Then LayName = "<nothing>"    'wenn nicht für Layer einzeln, dann alle unter gleichen Namen
								' With SurfaceByLayer on, objects on layers A and B end up in two
								' collections keyed A and B; a key is created on the first object
								' found for it.
								If Not htObjects.ContainsKey(LayName) Then
									htObjects.Add(LayName, New DBObjectCollection)
								End If
								htObjects(LayName).Add(Obj)
							End If
						Next
					Else
						If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
							TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Keine Objekte für DGM-Erstellung gefunden.", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.MsgType_Error, False, Nothing)
						Else
							TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("No objects found to create the surface.", Nothing, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.MsgType_Error, False, Nothing)
						End If
						res = False
					End If

					If res Then
						' Every collection holds at least one object, because a key is added only
						' just before an object is stored under it, so htVal(0) is always present.
						For Each htVal As DBObjectCollection In htObjects.Values
							Dim DGMName As String = Me.pSurfaceName
							' Example: name DGM01 with layers A and B gives surfaces DGM01_A and
							' DGM01_B; with SurfaceByLayer off, the single surface is named DGM01
							' and is placed on the layer of the first object collected.
							If Me.pSurfaceByLayer Then DGMName = Me.pSurfaceName & "_" & CType(htVal(0), Entity).Layer

							' The layer of the group's first object becomes the surface's layer; a
							' False result does not stop the loop, so the remaining groups are
							' still processed.
							If Not createSurface(AcadDoc.Database, TrAct, DGMName, htVal, CType(htVal(0), Entity).Layer, surfStyle) Then
								'Fehlermeldung kommt in Funktion
							End If
						Next
					End If
					' res is False here only when no objects were found; an uncommitted
					' transaction is rolled back when disposed, so nothing from this run stays in
					' the drawing.
					If res Then
						TrAct.Commit()
					End If

				Catch ex As Exception
					' Any exception, including one raised during a surface operation, ends the
					' whole run; because Commit is never reached, surfaces already built for
					' earlier groups are discarded along with the transaction.
					If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
						TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Fehler bei Funktionsablauf.", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.MsgType_Error, False, Nothing)
					Else
						TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error insides function call.", ex, TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes.MsgType_Error, False, Nothing)
					End If
					res = False

				Finally
					' Disposing without a prior Commit aborts the transaction; the lock is
					' disposed only after that.
					If TrAct IsNot Nothing Then
						TrAct.Dispose()
						TrAct = Nothing
					End If
					If dLock IsNot Nothing Then
						dLock.Dispose()
					End If
				End Try
			End If

		Return res
	End Function

	''' <summary>
	''' erstellt ein DGM mit vorgegebenem Namen und Objekten daraus
	''' </summary>
	''' <param name="AcadDocDB">aktuelle Acad-Datenbank</param>
	''' <param name="TrAct">aktuelle Transaction</param>
	''' <param name="Name">Name des DGM's</param>
	''' <param name="DbObjColl">Objekte, aus denen das DGM erstellt wird</param>
	''' <param name="SurfaceDestLayer">Layer in dem das DGM abgelegt werden soll</param>
	''' <param name="SurfaceStyle">Surface Style zur Zuweisung an das DGM oder <c>Nothing</c></param>
	Private Function createSurface(ByRef AcadDocDB As Database, ByRef TrAct As Transaction, Name As String, ByRef DbObjColl As DBObjectCollection, SurfaceDestLayer As String, ByRef SurfaceStyle As SurfaceStyle) As Boolean
		Dim res As Boolean = True

		' All changes go through the caller's transaction, so nothing made here persists unless
		' createSurfaceFromEntities commits.
		Dim SurfTIN As Autodesk.Civil.DatabaseServices.TinSurface = C3DTools.createDGM(AcadDocDB, TrAct, Name, Name, True)
		If SurfTIN IsNot Nothing Then
			' A blank layer name leaves the surface on whatever layer createDGM gave it; otherwise
			' the id that createLayer returns for that name is assigned.
			If Not String.IsNullOrWhiteSpace(SurfaceDestLayer) Then
				SurfTIN.LayerId = createLayer(TrAct, AcadDocDB, SurfaceDestLayer, CShort(7), -1, 0.0, "", True, True, CShort(0))
			End If
			If SurfaceStyle IsNot Nothing Then
				SurfTIN.StyleId = SurfaceStyle.Id
			End If
			' Whether the objects are added does not change the result: res becomes False only
			' when createDGM returns Nothing.
			If C3DTools.addObjectsToDGM(TrAct, SurfTIN, DbObjColl) Then
			Else
				'Fehlermeldung kommt in Funktion addObjectsToDGM
			End If
		Else
			res = False
			'Fehlermeldung kommt in Funktion createDGM
		End If
		Return res
	End Function
#Region "INPUT Parameters: Getter-Setter"

	''' <summary>
	''' Default surface name; the setter replaces it only with a valid value and clears it when
	''' given a blank one.
	''' </summary>
	Private pSurfaceName As String = "DGM01"
	<System.ComponentModel.Browsable(True)>
	<System.ComponentModel.DisplayName("Surface Name")>
	<System.ComponentModel.Description("Name of surface to be created. " & vbCrLf & "Name des zu erstellenden DGM's")>
	<System.ComponentModel.Category("Function-Details")>
	Public Property SurfaceName As String
		Get
			Return pSurfaceName
		End Get
		Set(value As String)
			' There are three outcomes: blank input warns and clears the name, which later stops
			' the run; input containing a disallowed character warns and keeps the previous name;
			' anything else is stored trimmed, so '  Base ' becomes 'Base'.
			If String.IsNullOrWhiteSpace(value) Then
				If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
					MsgBox("Name für DGM muss ausgefüllt sein (Surface-Name)")
				Else
					MsgBox("Name of surface has to be defined (Surface-Name)")
				End If
				Me.pSurfaceName = ""
			ElseIf value.Trim.IndexOfAny(CType(CBoxConstants.DisallowedCharForNAMES, Char())) >= 0 Then
				If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
					MsgBox("'Surface Name' enthält ungültige Zeichen (unzulässig: '" & CBoxConstants.DisallowedCharForNAMES & "').")
				Else
					MsgBox("'Surface Name' contains invalid characters (not allowed: '" & CBoxConstants.DisallowedCharForNAMES & "').")
				End If
			Else
				Me.pSurfaceName = value.Trim
			End If
		End Set
	End Property

	''' <summary>
	''' Default style name, looked up at run time; if the drawing has no style of that name, the
	''' surfaces keep the style they were created with.
	''' </summary>
	Private pSurfaceStyleName As String = "TORTERIO_SchichtUK"
	<System.ComponentModel.Browsable(True)>
	<System.ComponentModel.DisplayName("Surface Style Name")>
	<System.ComponentModel.Description("(only Civil 3D) Name of surface-style to be assigned to surface." & vbCrLf & "(nur Civil 3D) Name des DGM-Stils der dem zu erstellenden DGM zugewiesen werden soll.")>
	<System.ComponentModel.Category("Function-Details")>
	Public Property SurfaceStyleName As String
		Get
			Return pSurfaceStyleName
		End Get
		Set(value As String)
			' Unlike SurfaceName, a blank value is accepted without a message and stored as an
			' empty string, which disables the style lookup.
			If String.IsNullOrWhiteSpace(value) Then
				pSurfaceStyleName = ""
			ElseIf value.Trim.IndexOfAny(CType(CBoxConstants.DisallowedCharForNAMES, Char())) >= 0 Then
				If CBoxBase.LanguageCodeShort.ToUpper.StartsWith("DE") Then
					MsgBox("'Surface Style Name' enthält ungültige Zeichen (unzulässig: '" & CBoxConstants.DisallowedCharForNAMES & "').")
				Else
					MsgBox("'Surface Style Name' contains invalid characters (not allowed: '" & CBoxConstants.DisallowedCharForNAMES & "').")
				End If
			Else
				Me.pSurfaceStyleName = value.Trim
			End If
		End Set
	End Property

	''' <summary>
	''' The default '*' matches every layer; the value is stored unchecked and is validated only at
	''' run time, where a blank filter stops the run.
	''' </summary>
	Private pLayerNameFilter As String = "*"
	<System.ComponentModel.Browsable(True)>
	<System.ComponentModel.DisplayName("Layername-Filter")>
	<System.ComponentModel.Description("List of Layernames to get objects from (Wildchar allowed, multiple different blocknames separated with comma ',')" & vbCrLf & "Liste der Layernamen, die für DGM-Erstellung zu verwenden sind (WildChar zulässig, Trennung bei Mehrfachangaben durch Komma ',')")>
	<System.ComponentModel.Category("Function-Details")>
	Public Property LayerNameFilter As String
		Get
			Return pLayerNameFilter
		End Get
		Set(value As String)
			Me.pLayerNameFilter = value
		End Set
	End Property
	''' <summary>
	''' False puts all selected objects into one surface; True makes one surface per layer, each
	''' named with its layer appended.
	''' </summary>
	Private pSurfaceByLayer As Boolean = False
	<System.ComponentModel.Browsable(True)>
	<System.ComponentModel.DisplayName("Surface by Layer")>
	<System.ComponentModel.Description("If TRUE then for each layer one surface is created, if FALSE then only one surface will be created from all entities on all layers." & vbCrLf & "Wenn TRUE wird je Layer ein DGM angelegt, wenn FALSE wird nur ein DGM angelegt mit allen Elementen von allen Layern lt. Layername-Filter.")>
	<System.ComponentModel.Category("Function-Details")>
	Public Property SurfaceByLayer As Boolean
		Get
			Return pSurfaceByLayer
		End Get
		Set(value As Boolean)
			Me.pSurfaceByLayer = value
		End Set
	End Property
#End Region

End Class
