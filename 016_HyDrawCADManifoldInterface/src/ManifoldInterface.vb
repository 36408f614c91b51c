' Collects hydraulic schematic symbols from the active AutoCAD drawing and turns them into a
' manifold object, which the EXpManifold command then saves as an XML file. Three entry points run
' the same pipeline and differ only in how symbols are selected. The pipeline builds a net list,
' checks item IDs, reads the drawing, warns about unconnected ports, adds component, port and
' orifice cavities, assigns nets and finishes the manifold's properties. Each step reads instance
' fields that earlier steps fill, so the order of calls matters, and a False from any step ends
' the whole run.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_CommonFunction
Imports SelsaRen
Imports HyDrawSystem
Imports HyDrawCAD_InsertSymbol
Imports RenneRo
Imports VESTManifoldObject
Imports System.IO

Partial Public Class ManifoldInterface

	Const NetNamesAttribTag As String = "FREE8"

	Private HyDrawInsertSymb As SymbolProperty
	Private hydSysComp As HyDrawSystem.Components
	Private hydSysPort As HyDrawSystem.Ports
	Private hydSysOrifice As HyDrawSystem.Components
	Private hydSysPropSpecs As HyDrawSystem.PropertySpec
	Private ObjManifold As Manifold

	Private msgBoxCaption As String
	''' <summary>
	''' Shared across all instances of the class, but each export replaces it with a new dialog
	''' before use.
	''' </summary>
	Private Shared WithEvents dlgSaveFile As SaveFileDialog
	Private NetCreated As Boolean = False
	Private oNet As CNetList
	Private NetLists As SelsaRen.NetLists
	Private NetList As SelsaRen.NetList

	Friend Const SelectedBackColor As Integer = 6936057

	Private acDoc As Document
	Private SelectedsymolId As ObjectIdCollection
	''' <summary>
	''' A 1-based VB Collection of the names of unconnected ports, filled by ReadDrawing. The names
	''' are read back as strings to build the warning text.
	''' </summary>
	Private FreePortColl As New Collection
	Private CheckedSymbol As New Collection
	Private UnconnectedsymolId As ObjectIdCollection
	Private ManifoldLists As ObjectIdCollection
	Private oResManager As RenneRo.ResManager

	Private drgSettig As Settings

	''' <summary>
	''' The instance that AutoCAD makes for the EXpManifold command, which takes no arguments.
	''' </summary>
	Public Sub New()
		' Forwards the default title, so the overload below swaps it for the localized resource
		' string.
		Me.New("Export to MDTools")
	End Sub

	''' <summary>
	''' A caller-supplied title is kept as it is, unless it is exactly the default text.
	''' </summary>
	Public Sub New(Optional ByVal msgBoxTitle As String = "Export to MDTools")

		msgBoxCaption = msgBoxTitle

		hydSysComp = New HyDrawSystem.Components
		hydSysPort = New HyDrawSystem.Ports
		hydSysOrifice = New HyDrawSystem.Components
		hydSysPropSpecs = New PropertySpec

		ObjManifold = New VESTManifoldObject.Manifold

		' The document is captured once, here. Every later step works on this document even if
		' another drawing becomes active afterwards.
		acDoc = Core.Application.DocumentManager.MdiActiveDocument

		oResManager = New RenneRo.ResManager
		' The default English caption is replaced by the localized "ExportToMdtools" resource. Any
		' other title stays verbatim.
		If msgBoxTitle = "Export to MDTools" Then
			msgBoxCaption = oResManager.GetString("ExportToMdtools")
		End If

	End Sub

	''' <summary>
	''' The save dialog never opens if data gathering fails or the manifold has no cavities. In
	''' either case nothing is written.
	''' </summary>
	<CommandMethod("EXpManifold")>
	Public Sub ExportManifold()

		Dim ObjVESTManifold As VESTManifoldObject.Manifold = Nothing

		If (Me.GetManifoldData(ObjVESTManifold)) Then

			If ObjVESTManifold.NumberOfCavities > 0 Then

				dlgSaveFile = New SaveFileDialog()
				dlgSaveFile.Filter = " (.xml)|*.xml"

				' The last used folder is remembered in user settings. When that setting is empty,
				' the dialog starts on the Desktop instead.
				If My.Settings.InitialDirectoryPath = String.Empty Then
					dlgSaveFile.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
				Else
					dlgSaveFile.InitialDirectory = My.Settings.InitialDirectoryPath
				End If


				If (dlgSaveFile.ShowDialog() = DialogResult.OK) Then

					' The folder is stored and saved before the write, so it is remembered even if
					' WriteToXML then fails.
					My.Settings.InitialDirectoryPath = Path.GetDirectoryName(dlgSaveFile.FileName)
					My.Settings.Save()

					' Only these three exception types are caught and shown to the user. Any other
					' exception propagates out of the command.
					Try

						ObjVESTManifold.WriteToXML(dlgSaveFile.FileName)

					Catch ex As Autodesk.AutoCAD.Runtime.Exception

						MsgBox(ex.Message)

					Catch ex As IOException

						MsgBox(ex.Message)

					Catch ex As UnauthorizedAccessException

						MsgBox(ex.Message)

					End Try

				End If

			End If
		End If
	End Sub

	''' <summary>
	''' Selects symbols by envelope and builds the manifold. The ByRef argument is assigned only on
	''' success, just before returning True. On any early False it keeps whatever value the caller
	''' passed in.
	''' </summary>
	Public Function GetManifoldData(ByRef ObjVESTManifold As VESTManifoldObject.Manifold) As Boolean
		Dim FreePortslst As String
		Dim FreePortsCount As Integer
		Dim ndx As Integer

		' Get the symbol data for everything into collections
		SelectedsymolId = CCommand.SelectSymbolsPortConnectionLinesFromEnvelope(acDoc, True, True, True, "")

		' A Nothing selection returns silently, while an empty selection shows a message first.
		If (SelectedsymolId Is Nothing) Then Return False

		If (SelectedsymolId.Count = 0) Then
			MsgBox(oResManager.GetString("NoSymbolSelected"), , msgBoxCaption)
			Return False
		End If

		Dim errStr As String = String.Empty
		' On failure, IsCreateNetList leaves the reason in errStr, and that text becomes the
		' message.
		If (IsCreateNetList(SelectedsymolId, errStr) = False) Then
			MsgBox(errStr, , msgBoxCaption)
			Return False
		End If

		' Set symbol properties object
		HyDrawInsertSymb = New SymbolProperty(acDoc)

		If (CheckForItemID() = False) Then Return False

		' Rename new nets seriallay
		RenameNetsSeriallyAscending()

		' Then read from these collections
		If (ReadDrawing() = False) Then Return False

		' Builds a readable list with the localized "And" before the last item. For A, B, C the
		' list is "A, B and C"; for A, B it is "A and B". A single item uses the singular message.
		' Cancel aborts the export, and OK continues with the ports left unconnected.
		If FreePortColl.Count > 0 Then
			FreePortslst = String.Empty
			FreePortsCount = FreePortColl.Count
			For ndx = 1 To FreePortsCount
				If ndx = 1 Then
					FreePortslst = CType(FreePortColl.Item(ndx), String)
				ElseIf ndx = FreePortColl.Count Then
					FreePortslst = FreePortslst & " " & oResManager.GetString("And") & " " & FreePortColl.Item(ndx)
				Else
					FreePortslst = FreePortslst & ", " & FreePortColl.Item(ndx)
				End If
			Next
			If FreePortColl.Count = 1 Then
				Dim bDecision As Boolean = MsgBox(FreePortslst + " " + oResManager.GetString("IsNotConnectedInTheSchematicClickOKToContinue"), MsgBoxStyle.OkCancel, msgBoxCaption) = MsgBoxResult.Cancel
				If bDecision Then Return False
			Else
				Dim bDecision As Boolean = MsgBox(oResManager.GetString("FollowingItemsAreNotConnectedInTheSchematicClickOKToContinue") & Environment.NewLine & FreePortslst, MsgBoxStyle.OkCancel, msgBoxCaption) = MsgBoxResult.Cancel
				If bDecision Then Return False
			End If
		End If

		' Read Common attribute
		drgSettig = CUtility.ReadData(acDoc)

		' Construct hydSysComp
		If (addComponentCavity() = False) Then Return False

		' Construct the hydSysPort with freeport and normal ports
		If (addPortsCavity() = False) Then Return False

		addOrificeCavity()

		'Set Net into hydSyPort.

		Me.SetNet()


		' Read Stack linked information
		ReadStackLinkedCADData()
		' The plug count is taken from hydSysOrifice, so addOrificeCavity must have run first.
		ObjManifold.NoOfOrificePlugs = hydSysOrifice.Count

		ProcessForSlipInCartridge()

		' Update the net names in the cavities from the net list
		UpdateNetsInCavity()

		' Any unit other than imperial is written as millimetres.
		If (drgSettig.DrawingUnit = Settings.EnumUnitType.kImperial) Then
			ObjManifold.LengthUnit = "Inch"
		Else
			ObjManifold.LengthUnit = "MM"
		End If

		ObjManifold.ManifoldName = GetName()

		ObjVESTManifold = ObjManifold

		Return True

	End Function

	''' <summary>
	''' For each cavity (1-based) and each of its six ports, a non-blank net name is replaced with
	''' the NetName of the first NetLists entry whose OldName matches. Names with no match stay
	''' unchanged. Only GetManifoldData calls this, after RenameNetsSeriallyAscending.
	''' </summary>
	Private Sub UpdateNetsInCavity()

		For cvindex As Integer = 1 To ObjManifold.NumberOfCavities
			Dim oldnetname As String
			Dim ocavity As VESTManifoldObject.Cavity = ObjManifold.GetCavity(cvindex)
			Dim ndx As Integer
			For ndx = 1 To 6
				oldnetname = ocavity.GetPortNetName(ndx)
				' Blank or whitespace-only names are skipped, so they are never looked up.
				If Trim(oldnetname) <> "" Then

					For c1 As Integer = 0 To NetLists.Count - 1
						Dim oNL As SelsaRen.NetList
						oNL = NetLists.Item(c1)
						If oldnetname = oNL.OldName Then
							ocavity.SetPortNetName(ndx, oNL.NetName)

							' Stops at the first match, so a later duplicate OldName is never
							' applied.
							Exit For
						End If
					Next
				End If
			Next
		Next
	End Sub


	''' <summary>
	''' Same pipeline, but it takes every symbol in the drawing instead of an envelope selection. It
	''' also skips net renaming and the cavity net-name update.
	''' </summary>
	Public Function GetDefaultManifoldData(ByRef ObjVESTManifold As VESTManifoldObject.Manifold) As Boolean
		Dim FreePortslst As String
		Dim FreePortsCount As Integer
		Dim ndx As Integer

		' Get the symbol data for everything into collections
		SelectedsymolId = CCommand.SelectAllSymbols(acDoc, True, True, True, True)

		If (SelectedsymolId Is Nothing) Then Return False

		If (SelectedsymolId.Count = 0) Then
			MsgBox(oResManager.GetString("NoSymbolSelected"), , msgBoxCaption)
			Return False
		End If

		Dim errStr As String = String.Empty
		If (IsCreateNetList(SelectedsymolId, errStr) = False) Then
			MsgBox(errStr, , msgBoxCaption)
			Return False
		End If

		' Set symbol properties object
		HyDrawInsertSymb = New SymbolProperty(acDoc)

		If (CheckForItemID() = False) Then Return False

		' Then read from these collections
		If (ReadDrawing() = False) Then Return False

		If FreePortColl.Count > 0 Then
			FreePortslst = String.Empty
			FreePortsCount = FreePortColl.Count
			For ndx = 1 To FreePortsCount
				If ndx = 1 Then
					FreePortslst = CType(FreePortColl.Item(ndx), String)
				ElseIf ndx = FreePortColl.Count Then
					FreePortslst = FreePortslst & " " & oResManager.GetString("And") & " " & FreePortColl.Item(ndx)
				Else
					FreePortslst = FreePortslst & ", " & FreePortColl.Item(ndx)
				End If
			Next
			If FreePortColl.Count = 1 Then
				Dim bDecision As Boolean = MsgBox(FreePortslst + " " + oResManager.GetString("IsNotConnectedInTheSchematicClickOKToContinue"), MsgBoxStyle.OkCancel, msgBoxCaption) = MsgBoxResult.Cancel
				If bDecision Then Return False
			Else
				Dim bDecision As Boolean = MsgBox(oResManager.GetString("FollowingItemsAreNotConnectedInTheSchematicClickOKToContinue") & Environment.NewLine & FreePortslst, MsgBoxStyle.OkCancel, msgBoxCaption) = MsgBoxResult.Cancel
				If bDecision Then Return False
			End If
		End If

		' Construct hydSysComp
		If (addComponentCavity() = False) Then Return False

		' Construct the hydSysPort with freeport and normal ports
		If (addPortsCavity() = False) Then Return False

		addOrificeCavity()

		'Set Net into hydSyPort.

		Me.SetNet()

		' Read Common attribute
		drgSettig = CUtility.ReadData(acDoc)

		' Read Stack linked information
		ReadStackLinkedCADData()
		ObjManifold.NoOfOrificePlugs = hydSysOrifice.Count

		ProcessForSlipInCartridge()

		If (drgSettig.DrawingUnit = Settings.EnumUnitType.kImperial) Then
			ObjManifold.LengthUnit = "Inch"
		Else
			ObjManifold.LengthUnit = "MM"
		End If

		ObjManifold.ManifoldName = GetName()

		ObjVESTManifold = ObjManifold

		Return True

	End Function

	''' <summary>
	''' Same as GetDefaultManifoldData, except that symbols come from SelectSymbolsForeFAST.
	''' </summary>
	Public Function GetManifoldDataeFAST(ByRef ObjVESTManifold As VESTManifoldObject.Manifold) As Boolean
		Dim FreePortslst As String
		Dim FreePortsCount As Integer
		Dim ndx As Integer

		' Get the symbol data for everything into collections
		SelectedsymolId = CCommand.SelectSymbolsForeFAST(acDoc)

		If (SelectedsymolId Is Nothing) Then Return False

		If (SelectedsymolId.Count = 0) Then
			MsgBox(oResManager.GetString("NoSymbolSelected"), , msgBoxCaption)
			Return False
		End If

		Dim errStr As String = String.Empty
		If (IsCreateNetList(SelectedsymolId, errStr) = False) Then
			MsgBox(errStr, , msgBoxCaption)
			Return False
		End If

		' Set symbol properties object
		HyDrawInsertSymb = New SymbolProperty(acDoc)

		If (CheckForItemID() = False) Then Return False

		' Then read from these collections
		If (ReadDrawing() = False) Then Return False

		If FreePortColl.Count > 0 Then
			FreePortslst = String.Empty
			FreePortsCount = FreePortColl.Count
			For ndx = 1 To FreePortsCount
				If ndx = 1 Then
					FreePortslst = CType(FreePortColl.Item(ndx), String)
				ElseIf ndx = FreePortColl.Count Then
					FreePortslst = FreePortslst & " " & oResManager.GetString("And") & " " & FreePortColl.Item(ndx)
				Else
					FreePortslst = FreePortslst & ", " & FreePortColl.Item(ndx)
				End If
			Next
			If FreePortColl.Count = 1 Then
				Dim bDecision As Boolean = MsgBox(FreePortslst + " " + oResManager.GetString("IsNotConnectedInTheSchematicClickOKToContinue"), MsgBoxStyle.OkCancel, msgBoxCaption) = MsgBoxResult.Cancel
				If bDecision Then Return False
			Else
				Dim bDecision As Boolean = MsgBox(oResManager.GetString("FollowingItemsAreNotConnectedInTheSchematicClickOKToContinue") & Environment.NewLine & FreePortslst, MsgBoxStyle.OkCancel, msgBoxCaption) = MsgBoxResult.Cancel
				If bDecision Then Return False
			End If
		End If

		' Construct hydSysComp
		If (addComponentCavity() = False) Then Return False

		' Construct the hydSysPort with freeport and normal ports
		If (addPortsCavity() = False) Then Return False

		addOrificeCavity()

		'Set Net into hydSyPort.

		Me.SetNet()

		' Read Common attribute
		drgSettig = CUtility.ReadData(acDoc)

		' Read Stack linked information
		ReadStackLinkedCADData()
		ObjManifold.NoOfOrificePlugs = hydSysOrifice.Count

		ProcessForSlipInCartridge()

		If (drgSettig.DrawingUnit = Settings.EnumUnitType.kImperial) Then
			ObjManifold.LengthUnit = "Inch"
		Else
			ObjManifold.LengthUnit = "MM"
		End If

		ObjManifold.ManifoldName = GetName()

		ObjVESTManifold = ObjManifold

		Return True

	End Function

	''' <summary>
	''' Returns the document name without folder or extension. For "C:\Work\Block.A.dwg", the last
	''' segment after "\" is "Block.A.dwg", and the text before the first "." is "Block". A name
	''' with no "\" or no "." passes through that step unchanged.
	''' </summary>
	Private Function GetName() As String
		Dim derr As String
		derr = acDoc.Name

		Return derr.Split(CChar("\"))(derr.Split(CChar("\")).Length - 1).Split(CChar("."))(0)

	End Function


End Class
