' Builds the parts-list DataTable for this form from the drawing's symbols and the system's
' accessories. Both public builders follow the same path: read list settings, read symbols when
' components or their accessories are wanted, append system accessory rows, then, when grouping
' identical items, apply one naming format, remove duplicate rows and update currency values by
' quantity. State is shared through form fields (settings, include flags, selected symbol ids,
' units). CreatePartsList sets neither the include flags nor the text units, so it uses whatever
' those fields already hold.
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD2021_Utility
Imports HyDrawSystem

Partial Public Class FPartsList
    Inherits System.Windows.Forms.Form

    Dim noOfRowsCreated As Integer = 0

    ''' <summary>
    ''' When True, each system accessory row gets a Quantity of "1" and the grouped list has its
    ''' currency values updated by quantity.
    ''' </summary>
    Dim isQuantityIncluded As Boolean = False
    ''' <summary>
    ''' These flags are set only from the arguments of CreatePartsListForSelectedItems and decide
    ''' which sources are read.
    ''' </summary>
    Dim IncludeSystemAccessories As Boolean = False
    Dim IncludeCompAccessories As Boolean = False
    Dim IncludeComponents As Boolean = False
    Dim IncludeChildComponents As Boolean = False
    ''' <summary>
    ''' Replaced in the constructor by the settings read from the active document; reread later if
    ''' it is Nothing.
    ''' </summary>
    Dim oSettings As New Settings
    Dim IsSubsystem As Boolean = False
    Dim SubSystemAssembly As String = String.Empty
    Dim ChildEntites As New ObjectIdCollection
    ''' <summary>
    ''' Must run before the constructor, which uses resManager to translate the form's controls.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)

        resManager = oResourceManager

    End Sub	'SetResourceManager

    Public Sub New(ByVal SymbolsId As ObjectIdCollection)
        InitializeComponent()
        SelectedSymbolsId = SymbolsId
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

        oSettings = CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

    End Sub

    ''' <summary>
    ''' Only the first call creates the form; while myInstance is set, every later call returns
    ''' Nothing, so callers must check the result.
    ''' </summary>
    Public Shared Function GetInstance(ByVal SymbolsId As ObjectIdCollection) As FPartsList
        If myInstance Is Nothing Then
            myInstance = New FPartsList(SymbolsId)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    Public Function CreatePartsListForSelectedItems(ByVal oIncludeComponents As Boolean, ByVal oIncludeCompAccessories As Boolean, ByVal oIncludeSystemAccessories As Boolean) As DataTable

        ' Grouping is forced on here, so naming, duplicate removal and quantity updates always run
        ' for this entry point.
        isGroupIdentical = True
        ChkHoses.Checked = True

        selType = SelectionType.ActiveSelection
        If oSettings Is Nothing Then
            oSettings = CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        End If
        IncludeComponents = oIncludeComponents
        IncludeCompAccessories = oIncludeCompAccessories
        IncludeSystemAccessories = oIncludeSystemAccessories
        numberingOptions = oSettings.NamingStyle
        oSymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        ' Only a DrawingUnit of kImperial selects inch text size; every other value is treated as
        ' millimetres (kMm).
        If (oSettings.DrawingUnit = Settings.EnumUnitType.kImperial) Then
            textHeight = oSettings.ListTextSizeIN
            DrawingUnit = Settings.EnumDrawingLengthUnit.kInch
        Else
            textHeight = oSettings.ListTextSizeMM
            DrawingUnit = Settings.EnumDrawingLengthUnit.kMm
        End If
        ' Formats are loaded before the settings are read, and both happen before any rows are
        ' collected.
        LoadPartslistFormats()
        ReadPartsListSettings(oSettings)
        If (IncludeComponents Or IncludeCompAccessories) Then
            Dim CancelledSelection As Boolean = False
            ' The cancel flag is ignored here, so a cancelled selection still continues to system
            ' accessories and grouping.
            ReadSymbols(selType, CancelledSelection)
        End If
        If (IncludeSystemAccessories) Then
            ReadSystemAccessories()
        End If
        If (isGroupIdentical) Then

            ' With component grouping on, an ItemID count of 0 wins over any separator; separator
            ' 1 or 2 picks format 2 or 3; count 2 with separator 0 picks format 4. For example,
            ' count 1 with separator 0 matches nothing and no naming format runs.
            If oSettings.CompGroupIdenticalItems Then

                If oSettings.ComponentItemIDCount = 0 Then
                    NamingFormatOption1()
                ElseIf oSettings.ComponentItemIDSeparator = 1 Then
                    NamingFormatOption2()
                ElseIf oSettings.ComponentItemIDSeparator = 2 Then
                    NamingFormatOption3()
                ElseIf (oSettings.ComponentItemIDCount = 2 And oSettings.ComponentItemIDSeparator = 0) Then
                    NamingFormatOption4()
                End If
            Else
                ' Otherwise the naming style chooses: 3, 4, 5 and 2 map to formats 1, 2, 3 and 4;
                ' any other value applies no format.
                If numberingOptions = 3 Then
                    NamingFormatOption1()
                ElseIf numberingOptions = 4 Then
                    NamingFormatOption2()
                ElseIf numberingOptions = 5 Then
                    NamingFormatOption3()
                ElseIf numberingOptions = 2 Then
                    NamingFormatOption4()
                End If
            End If

            ' Duplicates are removed only after naming, so rows that received the same name can
            ' merge.
            RemoveDublicateRow()
            If isQuantityIncluded Then
                UpdateCurrencyPropsByQauntity()
            End If
        End If

        Return partsListTable
    End Function

    Public Sub CreatePartsList(ByVal selType As SelectionType, ByVal oIsgroupIdentical As Boolean, ByRef CancelledSelection As Boolean)

        isGroupIdentical = oIsgroupIdentical
        ReadPartsListSettings(oSettings)
        If (IncludeComponents Or IncludeCompAccessories) Then
            ReadSymbols(selType, CancelledSelection)
            ' Unlike the selected-items path, a cancelled selection stops here before accessories
            ' or grouping.
            If CancelledSelection = True Then
                Return
            End If
        End If

        If (IncludeSystemAccessories) Then
            ReadSystemAccessories()
        End If

        If (isGroupIdentical) Then

            If oSettings.CompGroupIdenticalItems Then
                If oSettings.ComponentItemIDCount = 0 Then
                    NamingFormatOption1()
                ElseIf oSettings.ComponentItemIDSeparator = 1 Then
                    NamingFormatOption2()
                ElseIf oSettings.ComponentItemIDSeparator = 2 Then
                    NamingFormatOption3()
                ElseIf (oSettings.ComponentItemIDCount = 2 And oSettings.ComponentItemIDSeparator = 0) Then
                    NamingFormatOption4()
                End If
            Else
                If numberingOptions = 3 Then
                    NamingFormatOption1()
                ElseIf numberingOptions = 4 Then
                    NamingFormatOption2()
                ElseIf numberingOptions = 5 Then
                    NamingFormatOption3()
                ElseIf numberingOptions = 2 Then
                    NamingFormatOption4()
                End If
            End If
            RemoveDublicateRow()
            If isQuantityIncluded Then
                UpdateCurrencyPropsByQauntity()
            End If
        End If

    End Sub
    Public Sub ReadSystemAccessories()
        Dim oSystem As New HyDrawSystem.HyDSystem()

        ' Fills oSystem's accessory list from the drawing; oSymbolProperty must already exist, as
        ' created in CreatePartsListForSelectedItems.
        oSymbolProperty.ReadSystemAccessory(oSystem)
        For i = 0 To oSystem.Accessories.Count - 1
            Dim oAcc As HyDrawSystem.Accessory = oSystem.Accessories(i)

            Dim newRow As DataRow = partsListTable.NewRow()

            For j = 0 To partsListTable.Columns.Count - 1

                ' Every column whose name contains "ItemID" gets the accessory's ItemID, whatever
                ' else the name holds.
                If partsListTable.Columns(j).ColumnName.Contains("ItemID") Then
                    newRow(j) = oAcc.ItemID.Value
                Else
                    ' Other columns are matched to model data properties by exact column name;
                    ' unmatched columns get an empty string.
                    If oAcc.ModelData.PropertyExists(partsListTable.Columns(j).ColumnName) Then
                        newRow(j) = oAcc.ModelData.Item(partsListTable.Columns(j).ColumnName).Value
                    Else
                        newRow(j) = String.Empty
                    End If
                End If
            Next
            If isQuantityIncluded Then
                newRow("Quantity") = "1"
            End If
            ' The key includes the loop index, so the third accessory is named
            ' "Key_SysAccessoryID2".
            newRow("Name") = "Key_SysAccessoryID" & i
            ' ComponentType and AssemblyID columns are added on first need, so later rows and
            ' symbols share them.
            If Not partsListTable.Columns.Contains("ComponentType") Then
                partsListTable.Columns.Add("ComponentType")
            End If
            newRow("ComponentType") = oAcc.ComponentType
            If Not partsListTable.Columns.Contains("AssemblyID") Then
                partsListTable.Columns.Add("AssemblyID")
            End If
            newRow("AssemblyID") = String.Empty
            partsListTable.Rows.Add(newRow)

        Next

    End Sub 'ReadSystemAccessories
End Class
