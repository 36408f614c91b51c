' Converts numeric values held in DataTables or property collections from the unit they are stored
' in to the imperial or metric primary unit of each unit category, as read through the active
' AutoCAD document. Each ChangeTableValues routine takes the table's column names and asks a data
' object which unit category each one has. It then gets unit details from the shared HyDrawGenData
' and compares each category's source unit ID with the target primary unit's ID, rewriting every
' numeric cell that differs. Temperature takes an offset formula; every other quantity is
' multiplied by a factor from the conversion table or the service. All results pass through a
' magnitude-based rounding step. Module fields keep the last category and detail tables, cache the
' units and conversion tables across calls, and remember whether the missing-category message was
' already shown.
Imports Autodesk.AutoCAD.ApplicationServices
Imports HyDrawDataManagerForApp.ClsComponentModel
Imports HyDrawSystem
Imports System.Configuration
Friend Module MDataInterface
    ''' <summary>
    ''' Both tables are replaced by each ChangeTableValues routine once its column names are sent,
    ''' and GetUnitCategory and GetUnitDetails hand them out afterwards.
    ''' </summary>
    Dim oUnitCategory As DataTable, oUnitsDetails As DataTable
    ''' <summary>
    ''' Shared data-access object, created on first use by GetHyDrawGentData and reassigned from it
    ''' at the start of every conversion routine.
    ''' </summary>
    Public oHyDrawData As HyDrawGenData
    ''' <summary>
    ''' oUnits and oUnitConversion are loaded once and reused by later calls until they are Nothing
    ''' or empty; oShowMessage starts False and is set True once the missing-category message has
    ''' been shown.
    ''' </summary>
    Dim oUnits As DataTable, oUnitConversion As DataTable, oShowMessage As Boolean = False

    ''' <summary>
    ''' Reads the UseWCFService app setting from the configuration file beside this assembly rather
    ''' than the host executable's file.
    ''' </summary>
    Public Function UseWCFService() As Boolean
        Try
            Dim config As Configuration = ConfigurationManager.OpenExeConfiguration(System.Reflection.Assembly.GetExecutingAssembly.Location)
            ' The setting's string is implicitly converted to Boolean. A missing key, a missing
            ' file or a value that is not a Boolean text raises an exception here, and the Catch
            ' turns it into False.
            Return config.AppSettings.Settings("UseWCFService").Value
        Catch ex As Exception
            Return False

        End Try
    End Function
    ''' <summary>
    ''' Returns the property-to-category table from the most recent ChangeTableValues call. It is
    ''' Nothing before any such call has got past its empty-table check.
    ''' </summary>
    Public Function GetUnitCategory() As DataTable
        Return oUnitCategory
    End Function
    ''' <summary>
    ''' Returns the unit-details table from the most recent ChangeTableValues call, under the same
    ''' conditions as GetUnitCategory.
    ''' </summary>
    Public Function GetUnitDetails() As DataTable
        Return oUnitsDetails
    End Function


    ''' <summary>
    ''' Lazily creates the shared HyDrawGenData so every routine here works on one instance.
    ''' </summary>
    Public Function GetHyDrawGentData() As HyDrawGenData
        If oHyDrawData Is Nothing Then
            oHyDrawData = New HyDrawGenData
        End If
        Return oHyDrawData
    End Function
    ''' <summary>
    ''' Table variant for connection lines: unit categories come from ConnectionLineData. The stored
    ''' unit type in the first details row picks the source unit ID column, and UnitType picks the
    ''' target primary unit. The table's rows are updated in place.
    ''' </summary>
    Public Sub ChangeTableValuesToCurrentUnitForPipeNTube(ByRef oTempTable As DataTable, ByVal UnitType As Utilities.EnumUnitType)
        Dim oDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim oHyDrawunits As HyDrawCAD2021_Utility.HyDrawUnits = New HyDrawCAD2021_Utility.HyDrawUnits(oDoc, False)
        Dim oHydrawUnitCategory As HyDrawCAD2021_Utility.HyDrawUnits.Units = oHyDrawunits.Categories
        Dim oUnitId As Integer, oCount As Integer, oPrimaryUnit As String
        Dim CurrentUnitType As HyDrawSystem.Utilities.EnumUnitType
        oHyDrawData = GetHyDrawGentData()
        ' An empty table ends the call before the module tables are touched, so the getters still
        ' return the previous call's results.
        If oTempTable.Rows.Count = 0 Then Exit Sub
        Dim oProperty() As String
        ' Column 0 is never sent, and a trailing DATASHEET column is left out too. With columns
        ' ID, Bore, Length, DATASHEET, only Bore and Length are collected.
        If oTempTable.Columns(oTempTable.Columns.Count - 1).ColumnName.ToUpperInvariant() = "DATASHEET" Then
            ReDim oProperty(oTempTable.Columns.Count - 2)
            For oCount = 1 To oTempTable.Columns.Count - 2
                Dim Properties As String = oTempTable.Columns(oCount).ColumnName
                oProperty(oCount - 1) = Properties
            Next
        Else
            ReDim oProperty(oTempTable.Columns.Count - 1)
            For oCount = 1 To oTempTable.Columns.Count - 1
                Dim Properties As String = oTempTable.Columns(oCount).ColumnName
                oProperty(oCount - 1) = Properties
            Next
        End If
        Dim oConnectionLineData As New ConnectionLineData
        ' The returned table has the property's internal name in column 0, which is later used as
        ' the column to rewrite, and its category in a UnitCategory column. The data object is
        ' disposed as soon as the lookup is done.
        oUnitCategory = oConnectionLineData.GetPropertyUnitCategoryIDFromInternalName(oProperty)
        oConnectionLineData.Dispose()

        oUnitsDetails = oHyDrawData.GetUnitDetailsForProperties(oUnitCategory)
        ' Any missing or empty lookup result ends the call and leaves the table unchanged.
        If oUnitCategory Is Nothing Then Exit Sub
        If oUnitCategory.Rows.Count = 0 Then Exit Sub
        If oUnitsDetails Is Nothing Then Exit Sub
        If oUnitsDetails.Rows.Count = 0 Then Exit Sub
        ' Only the first details row is read, so one stored unit system is assumed for every
        ' property in the table.
        CurrentUnitType = oUnitsDetails.Rows(0).Item("CurrentUnitType") 'first chk current unit type of component or port
        ' The units table is fetched only when there is no cached copy or the cached copy is
        ' empty.
        If oUnits Is Nothing Then
            oUnits = oHyDrawData.GetUnitsTable()
        ElseIf oUnits.Rows.Count = 0 Then
            oUnits = oHyDrawData.GetUnitsTable()
        End If
        If oUnitConversion Is Nothing Then
            oUnitConversion = oHyDrawData.GetUnitConversiontable()
        ElseIf oUnitConversion.Rows.Count = 0 Then
            oUnitConversion = oHyDrawData.GetUnitConversiontable()
        End If
        ' Column 0 of each details row is the unit category ID. Categories not known through the
        ' active document are skipped without conversion.
        For ICount As Integer = 0 To oUnitsDetails.Rows.Count - 1
            Dim oUnitCategoryID As Integer = oUnitsDetails.Rows(ICount).Item(0)
            If oHydrawUnitCategory.UnitCategoryExistByID(oUnitCategoryID) Then
                ' Every table column that shares this category is converted with the same unit
                ' pair.
                Dim Rows() As DataRow = oUnitCategory.Select("UnitCategory ='" & oUnitCategoryID.ToString() & "'")
                For Each RowA As DataRow In Rows
                    Dim PropertyName As String = RowA(0).ToString()
                    ' Example: stored imperial and UnitType metric means the source is the row's
                    ' UnitIDImperial and the target is the category's PrimaryUnitMetric.
                    If CurrentUnitType = Utilities.EnumUnitType.Imperial Then
                        oUnitId = oUnitsDetails.Rows(ICount).Item("UnitIDImperial")
                    Else
                        oUnitId = oUnitsDetails.Rows(ICount).Item("UnitIDMetric")
                    End If
                    If UnitType = Utilities.EnumUnitType.Imperial Then
                        oPrimaryUnit = oHydrawUnitCategory.UnitCategory(oUnitCategoryID).PrimaryUnitImperial
                    Else
                        oPrimaryUnit = oHydrawUnitCategory.UnitCategory(oUnitCategoryID).PrimaryUnitMetric
                    End If
                    ' The target unit must be present in the units table, because the first match
                    ' is read directly. Column 0 holds its unit ID and UnitPrecision sets the
                    ' decimals for the first rounding.
                    Dim oUnitRow() As DataRow = oUnits.Select("InternalName ='" & oPrimaryUnit & "'")
                    Dim CurrentUnitId1 As Integer = oUnitRow(0).Item(0)
                    ' Equal IDs mean the values are already in the target unit, so the column is
                    ' left untouched.
                    If Not oUnitId = CurrentUnitId1 Then
                        Dim UnitPrecision2 As Integer = oUnitRow(0).Item("UnitPrecision")
                        Dim oPropertyName As String = oUnitsDetails.Rows(ICount).Item("InternalName")
                        Dim FromUnitName As String = String.Empty
                        Dim tempunit As Double
                        ' Temperature needs an offset, not a factor, so the source unit's internal
                        ' name is looked up by its ID for the temperature formula.
                        If oPropertyName = "Temperature" Then
                            Dim oTempRow() As DataRow = oUnits.Select("UnitID ='" & oUnitId & "'")
                            FromUnitName = oTempRow(0).Item("InternalName")
                        End If
                        For ACount As Integer = 0 To oTempTable.Rows.Count - 1 'update values for all the ports.
                            ' Blank cells and cells that do not parse as numbers are left as they
                            ' are. The parsed number itself is not used; each converter parses the
                            ' text again.
                            If oTempTable.Rows(ACount).Item(PropertyName).ToString() <> String.Empty Then
                                If Double.TryParse(oTempTable.Rows(ACount).Item(PropertyName).ToString(), tempunit) Then
                                    If oPropertyName = "Temperature" Then
                                        oTempTable.Rows(ACount).Item(PropertyName) = GetConversionFactorForTemparature(oTempTable.Rows(ACount).Item(PropertyName).ToString(), FromUnitName, oPrimaryUnit, UnitPrecision2)
                                    Else
                                        ' Example: factor 0.0254 and a cell of 10 give 0.254,
                                        ' which is rounded to UnitPrecision and then to three
                                        ' decimals because it is below 1.
                                        Dim multifact As Double = GetUnitConversionFactor(oUnitId, CurrentUnitId1, oUnitConversion)
                                        oTempTable.Rows(ACount).Item(PropertyName) = GetConvertedValue(oTempTable.Rows(ACount).Item(PropertyName).ToString(), multifact, UnitPrecision2)
                                    End If
                                End If
                            End If
                        Next ' update value for all port from Current unit to DB unit
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Fills the caller's collection with the unit each category uses for FPT values, keyed by
    ''' category name. A Collection raises an error on a duplicate key, so pass a collection that
    ''' does not yet hold these keys.
    ''' </summary>
    Public Sub GetFPTUnitCollection(ByRef oFPTUnit As Collection)
        oFPTUnit.Add("poundspersquareinch", "Pressure")
        oFPTUnit.Add("gallonsperminute", "Flow")
        oFPTUnit.Add("poundfeet", "Torque")
        oFPTUnit.Add("inches", "Length")
        oFPTUnit.Add("horsepowerelectric", "Power")
        oFPTUnit.Add("ampere", "Current")
        oFPTUnit.Add("cubicinchrevolution", "Displacement")
        oFPTUnit.Add("second", "Time")
        oFPTUnit.Add("gallonsImp", "Volume")
        oFPTUnit.Add("hertz", "Frequency")
        oFPTUnit.Add("degrees", "Angle")
        oFPTUnit.Add("squareinch", "Area")

    End Sub
    ''' <summary>
    ''' Same flow as the table routines, but the source unit is not read from the details row. It is
    ''' the fixed unit that GetFPTUnitCollection gives for the property's internal name, and
    ''' category lookup goes through ComponentData.
    ''' </summary>
    Public Sub ChangeTableValuesToCurrentUnitForFPT(ByRef oTempTable As DataTable, ByVal UnitType As Utilities.EnumUnitType)
        Dim CurrentUnitType As HyDrawSystem.Utilities.EnumUnitType
        oHyDrawData = GetHyDrawGentData()
        If oTempTable.Rows.Count = 0 Then Exit Sub
        Dim oProperty() As String
        ' Same column selection as the other table routines: column 0 and a trailing DATASHEET
        ' column are not sent.
        If oTempTable.Columns(oTempTable.Columns.Count - 1).ColumnName.ToUpperInvariant() = "DATASHEET" Then
            ReDim oProperty(oTempTable.Columns.Count - 2)
            For oCount = 1 To oTempTable.Columns.Count - 2
                Dim Properties As String = oTempTable.Columns(oCount).ColumnName
                oProperty(oCount - 1) = Properties
            Next
        Else
            ReDim oProperty(oTempTable.Columns.Count - 1)
            For oCount = 1 To oTempTable.Columns.Count - 1
                Dim Properties As String = oTempTable.Columns(oCount).ColumnName
                oProperty(oCount - 1) = Properties
            Next


        End If

        Dim oDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim oHyDrawunits As HyDrawCAD2021_Utility.HyDrawUnits = New HyDrawCAD2021_Utility.HyDrawUnits(oDoc, False)
        Dim oHydrawUnitCategory As HyDrawCAD2021_Utility.HyDrawUnits.Units = oHyDrawunits.Categories
        ' Filled freshly on every call, so the duplicate-key rule of GetFPTUnitCollection is kept.
        Dim oFPTUnitCollection As New Collection
        GetFPTUnitCollection(oFPTUnitCollection)


        Dim oComponentData As New ComponentData
        oUnitCategory = oComponentData.GetPropertyUnitCategoryIDFromInternalName(oProperty)
        oComponentData.Dispose()

        oUnitsDetails = oHyDrawData.GetUnitDetailsForProperties(oUnitCategory)
        If oUnitCategory Is Nothing Then Exit Sub
        If oUnitCategory.Rows.Count = 0 Then Exit Sub
        If oUnitsDetails Is Nothing Then Exit Sub
        If oUnitsDetails.Rows.Count = 0 Then Exit Sub
        CurrentUnitType = oUnitsDetails.Rows(0).Item("CurrentUnitType") 'first chk current unit type of component or port
        If oUnits Is Nothing Then
            oUnits = oHyDrawData.GetUnitsTable()
        ElseIf oUnits.Rows.Count = 0 Then
            oUnits = oHyDrawData.GetUnitsTable()
        End If
        If oUnitConversion Is Nothing Then
            oUnitConversion = oHyDrawData.GetUnitConversiontable()
        ElseIf oUnitConversion.Rows.Count = 0 Then
            oUnitConversion = oHyDrawData.GetUnitConversiontable()
        End If
        Dim oUnitID As Integer, CurrentUnitId1 As Integer, oPrimaryUnit As String
        Dim oColumnName As String
        For ICount As Integer = 0 To oUnitsDetails.Rows.Count - 1
            Dim oUnitCategoryID As Integer = oUnitsDetails.Rows(ICount).Item(0)
            Dim oPropertyName As String = oUnitsDetails.Rows(ICount).Item("InternalName")

            If oHydrawUnitCategory.UnitCategoryExistByID(oUnitCategoryID) Then
                Dim Rows() As DataRow = oUnitCategory.Select("UnitCategory ='" & oUnitCategoryID.ToString() & "'")
                For Each RowA As DataRow In Rows
                    Dim PropertyName As String = RowA(0).ToString()
                    ' Only details rows whose InternalName is a key in the FPT collection are
                    ' converted. Example: "Pressure" maps to poundspersquareinch, and that unit's
                    ' ID becomes the source.
                    If oFPTUnitCollection.Contains(oPropertyName) = True Then
                        oColumnName = oFPTUnitCollection.Item(oPropertyName).ToString()
                        Dim oRowDbUnit() As DataRow = oUnits.Select("InternalName ='" & oColumnName & "'")
                        ' oUnitID and CurrentUnitId1 are assigned only when a match exists;
                        ' otherwise they keep the values from the previous pass of the loop.
                        If oRowDbUnit.Length > 0 Then
                            oUnitID = oRowDbUnit(0).Item(0)
                        End If

                        If UnitType = Utilities.EnumUnitType.Imperial Then
                            oPrimaryUnit = oHydrawUnitCategory.UnitCategory(oUnitCategoryID).PrimaryUnitImperial
                        Else
                            oPrimaryUnit = oHydrawUnitCategory.UnitCategory(oUnitCategoryID).PrimaryUnitMetric
                        End If

                        Dim oUnitRow() As DataRow = oUnits.Select("InternalName ='" & oPrimaryUnit & "'")
                        If oUnitRow.Length > 0 Then
                            CurrentUnitId1 = oUnitRow(0).Item(0)

                        End If
                        ' Matching IDs mean the stored FPT unit already equals the requested
                        ' primary unit, so nothing is rewritten.
                        If Not oUnitID = CurrentUnitId1 Then

                            Dim UnitPrecision2 As Integer = oUnitRow(0).Item("UnitPrecision")
                            Dim oPropertyName2 As String = oUnitsDetails.Rows(ICount).Item("InternalName")
                            Dim tempunit As Double
                            Dim FromUnitName As String = String.Empty

                            ' The temperature source name is looked up by the FPT unit's ID, just
                            ' as the other routines use the stored unit ID.
                            If oPropertyName2 = "Temperature" Then
                                Dim oTempRow() As DataRow = oUnits.Select("UnitID ='" & oUnitID & "'")
                                FromUnitName = oTempRow(0).Item("InternalName")
                            End If
                            For ACount As Integer = 0 To oTempTable.Rows.Count - 1 'update values for all the ports.
                                If oTempTable.Rows(ACount).Item(PropertyName).ToString() <> String.Empty Then
                                    If Double.TryParse(oTempTable.Rows(ACount).Item(PropertyName).ToString(), tempunit) Then
                                        ' The factor is fetched for every numeric cell,
                                        ' temperature included, though the temperature branch does
                                        ' not use it.
                                        Dim multifact As Double = GetUnitConversionFactor(oUnitID, CurrentUnitId1, oUnitConversion)
                                        If oPropertyName2 = "Temperature" Then
                                            oTempTable.Rows(ACount).Item(PropertyName) = GetConversionFactorForTemparature(oTempTable.Rows(ACount).Item(PropertyName).ToString(), FromUnitName, oPrimaryUnit, UnitPrecision2)

                                        Else
                                            oTempTable.Rows(ACount).Item(PropertyName) = GetConvertedValue(oTempTable.Rows(ACount).Item(PropertyName).ToString(), multifact, UnitPrecision2)

                                        End If
                                    End If
                                End If
                            Next ' update value for all port from Current unit to DB unit

                        End If 'if oUnitId <>currentunitid
                    End If 'oFPTUnitCollection dictionary
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' General component variant: the same flow as the connection-line routine, with categories
    ''' looked up through ComponentData.
    ''' </summary>
    Public Sub ChangeTableValuesToCurrentUnit(ByRef oTempTable As DataTable, ByVal UnitType As Utilities.EnumUnitType)
        Dim oUnitID As Integer, oCount As Integer, oPrimaryUnit As String
        Dim CurrentUnitType As HyDrawSystem.Utilities.EnumUnitType
        oHyDrawData = GetHyDrawGentData()
        If oTempTable.Rows.Count = 0 Then Exit Sub
        Dim oProperty() As String
        If oTempTable.Columns(oTempTable.Columns.Count - 1).ColumnName.ToUpperInvariant() = "DATASHEET" Then
            ReDim oProperty(oTempTable.Columns.Count - 2)
            For oCount = 1 To oTempTable.Columns.Count - 2
                Dim Properties As String = oTempTable.Columns(oCount).ColumnName
                oProperty(oCount - 1) = Properties
            Next
        Else
            ReDim oProperty(oTempTable.Columns.Count - 1)
            For oCount = 1 To oTempTable.Columns.Count - 1
                Dim Properties As String = oTempTable.Columns(oCount).ColumnName
                oProperty(oCount - 1) = Properties
            Next
        End If
        Dim oDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim oHyDrawunits As HyDrawCAD2021_Utility.HyDrawUnits = New HyDrawCAD2021_Utility.HyDrawUnits(oDoc, False)
        Dim oHydrawUnitCategory As HyDrawCAD2021_Utility.HyDrawUnits.Units = oHyDrawunits.Categories
        Dim oComponentData As New ComponentData
        ' The result replaces the module's category table and is exposed through GetUnitCategory.
        oUnitCategory = oComponentData.GetPropertyUnitCategoryIDFromInternalName(oProperty)
        oComponentData.Dispose()

        oUnitsDetails = oHyDrawData.GetUnitDetailsForProperties(oUnitCategory)
        If oUnitCategory Is Nothing Then Exit Sub
        If oUnitCategory.Rows.Count = 0 Then Exit Sub
        If oUnitsDetails Is Nothing Then Exit Sub
        If oUnitsDetails.Rows.Count = 0 Then Exit Sub
        ' The stored unit system from the first details row decides, for every property, whether
        ' UnitIDImperial or UnitIDMetric is the source.
        CurrentUnitType = oUnitsDetails.Rows(0).Item("CurrentUnitType") 'first chk current unit type of component or port
        If oUnits Is Nothing Then
            oUnits = oHyDrawData.GetUnitsTable()
        ElseIf oUnits.Rows.Count = 0 Then
            oUnits = oHyDrawData.GetUnitsTable()
        End If
        If oUnitConversion Is Nothing Then
            oUnitConversion = oHyDrawData.GetUnitConversiontable()
        ElseIf oUnitConversion.Rows.Count = 0 Then
            oUnitConversion = oHyDrawData.GetUnitConversiontable()
        End If
        Dim CurrentUnitId1 As Integer
        For ICount As Integer = 0 To oUnitsDetails.Rows.Count - 1
            Dim oUnitCategoryID As Integer = oUnitsDetails.Rows(ICount).Item(0)
            If oHydrawUnitCategory.UnitCategoryExistByID(oUnitCategoryID) Then
                Dim Rows() As DataRow = oUnitCategory.Select("UnitCategory ='" & oUnitCategoryID.ToString() & "'")
                For Each RowA As DataRow In Rows
                    Dim PropertyName As String = RowA(0).ToString()
                    If CurrentUnitType = Utilities.EnumUnitType.Imperial Then
                        oUnitID = oUnitsDetails.Rows(ICount).Item("UnitIDImperial")
                    Else
                        oUnitID = oUnitsDetails.Rows(ICount).Item("UnitIDMetric")
                    End If
                    If UnitType = Utilities.EnumUnitType.Imperial Then
                        oPrimaryUnit = oHydrawUnitCategory.UnitCategory(oUnitCategoryID).PrimaryUnitImperial
                    Else
                        oPrimaryUnit = oHydrawUnitCategory.UnitCategory(oUnitCategoryID).PrimaryUnitMetric
                    End If
                    ' The target primary unit must exist in the units table, since the first match
                    ' supplies both the target ID and the precision.
                    Dim oUnitRow() As DataRow = oUnits.Select("InternalName ='" & oPrimaryUnit & "'")
                    CurrentUnitId1 = oUnitRow(0).Item(0)
                    If Not oUnitID = CurrentUnitId1 Then

                        Dim UnitPrecision2 As Integer = oUnitRow(0).Item("UnitPrecision")
                        Dim oPropertyName As String = oUnitsDetails.Rows(ICount).Item("InternalName")
                        Dim FromUnitName As String = String.Empty

                        ' Temperature columns need the source unit's internal name for the offset
                        ' formulas rather than a multiplication factor.
                        If oPropertyName = "Temperature" Then
                            Dim oTempRow() As DataRow = oUnits.Select("UnitID ='" & oUnitID & "'")
                            FromUnitName = oTempRow(0).Item("InternalName")
                        End If

                        Dim tempunit As Double
                        For ACount As Integer = 0 To oTempTable.Rows.Count - 1
                            ' Only non-blank cells that parse as numbers are rewritten; all others
                            ' keep their text.
                            If oTempTable.Rows(ACount).Item(PropertyName).ToString() <> String.Empty Then
                                If Double.TryParse(oTempTable.Rows(ACount).Item(PropertyName).ToString(), tempunit) Then


                                    If oPropertyName = "Temperature" Then

                                        oTempTable.Rows(ACount).Item(PropertyName) = GetConversionFactorForTemparature(oTempTable.Rows(ACount).Item(PropertyName).ToString(), FromUnitName, oPrimaryUnit, UnitPrecision2)

                                    Else
                                        Dim multifact As Double = GetUnitConversionFactor(oUnitID, CurrentUnitId1, oUnitConversion)
                                        oTempTable.Rows(ACount).Item(PropertyName) = GetConvertedValue(oTempTable.Rows(ACount).Item(PropertyName).ToString(), multifact, UnitPrecision2)

                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' External port variant: the same flow as ChangeTableValuesToCurrentUnit, with categories
    ''' looked up through ExternalPortData.
    ''' </summary>
    Public Sub ChangeTableValuesToCurrentUnitForPort(ByRef oTempTable As DataTable, ByVal UnitType As Utilities.EnumUnitType)
        Dim oUnitID As Integer, oCount As Integer, oPrimaryUnit As String
        Dim CurrentUnitType As HyDrawSystem.Utilities.EnumUnitType
        oHyDrawData = GetHyDrawGentData()
        If oTempTable.Rows.Count = 0 Then Exit Sub
        Dim oProperty() As String
        If oTempTable.Columns(oTempTable.Columns.Count - 1).ColumnName.ToUpperInvariant() = "DATASHEET" Then
            ReDim oProperty(oTempTable.Columns.Count - 2)
            For oCount = 1 To oTempTable.Columns.Count - 2
                Dim Properties As String = oTempTable.Columns(oCount).ColumnName
                oProperty(oCount - 1) = Properties
            Next
        Else
            ReDim oProperty(oTempTable.Columns.Count - 1)
            For oCount = 1 To oTempTable.Columns.Count - 1
                Dim Properties As String = oTempTable.Columns(oCount).ColumnName
                oProperty(oCount - 1) = Properties
            Next
        End If
        Dim oDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim oHyDrawunits As HyDrawCAD2021_Utility.HyDrawUnits = New HyDrawCAD2021_Utility.HyDrawUnits(oDoc, False)
        Dim oHydrawUnitCategory As HyDrawCAD2021_Utility.HyDrawUnits.Units = oHyDrawunits.Categories
        Dim oExternalPortData As New ExternalPortData
        ' The data object is disposed right after the lookup; only the returned table is used
        ' afterwards.
        oUnitCategory = oExternalPortData.GetPropertyUnitCategoryIDFromInternalName(oProperty)
        oExternalPortData.Dispose()

        oUnitsDetails = oHyDrawData.GetUnitDetailsForProperties(oUnitCategory)
        If oUnitCategory Is Nothing Then Exit Sub
        If oUnitCategory.Rows.Count = 0 Then Exit Sub
        If oUnitsDetails Is Nothing Then Exit Sub
        If oUnitsDetails.Rows.Count = 0 Then Exit Sub
        CurrentUnitType = oUnitsDetails.Rows(0).Item("CurrentUnitType") 'first chk current unit type of component or port
        If oUnits Is Nothing Then
            oUnits = oHyDrawData.GetUnitsTable()
        ElseIf oUnits.Rows.Count = 0 Then
            oUnits = oHyDrawData.GetUnitsTable()
        End If
        If oUnitConversion Is Nothing Then
            oUnitConversion = oHyDrawData.GetUnitConversiontable()
        ElseIf oUnitConversion.Rows.Count = 0 Then
            oUnitConversion = oHyDrawData.GetUnitConversiontable()
        End If
        Dim CurrentUnitId1 As Integer
        For ICount As Integer = 0 To oUnitsDetails.Rows.Count - 1
            Dim oUnitCategoryID As Integer = oUnitsDetails.Rows(ICount).Item(0)
            If oHydrawUnitCategory.UnitCategoryExistByID(oUnitCategoryID) Then
                Dim Rows() As DataRow = oUnitCategory.Select("UnitCategory ='" & oUnitCategoryID.ToString() & "'")
                For Each RowA As DataRow In Rows
                    Dim PropertyName As String = RowA(0).ToString()
                    If CurrentUnitType = Utilities.EnumUnitType.Imperial Then
                        oUnitID = oUnitsDetails.Rows(ICount).Item("UnitIDImperial")
                    Else
                        oUnitID = oUnitsDetails.Rows(ICount).Item("UnitIDMetric")
                    End If
                    If UnitType = Utilities.EnumUnitType.Imperial Then
                        oPrimaryUnit = oHydrawUnitCategory.UnitCategory(oUnitCategoryID).PrimaryUnitImperial
                    Else
                        oPrimaryUnit = oHydrawUnitCategory.UnitCategory(oUnitCategoryID).PrimaryUnitMetric
                    End If
                    Dim oUnitRow() As DataRow = oUnits.Select("InternalName ='" & oPrimaryUnit & "'")
                    CurrentUnitId1 = oUnitRow(0).Item(0)
                    ' When the stored unit already equals the target primary unit, this category's
                    ' columns are skipped.
                    If Not oUnitID = CurrentUnitId1 Then
                        Dim UnitPrecision2 As Integer = oUnitRow(0).Item("UnitPrecision")
                        Dim oPropertyName As String = oUnitsDetails.Rows(ICount).Item("InternalName")
                        Dim FromUnitName As String = String.Empty

                        If oPropertyName = "Temperature" Then
                            Dim oTempRow() As DataRow = oUnits.Select("UnitID ='" & oUnitID & "'")
                            FromUnitName = oTempRow(0).Item("InternalName")
                        End If

                        Dim tempunit As Double
                        ' Each port row is updated in place; the same factor and precision apply
                        ' to every row of the column.
                        For ACount As Integer = 0 To oTempTable.Rows.Count - 1 'update values for all the ports.
                            If oTempTable.Rows(ACount).Item(PropertyName).ToString() <> String.Empty Then
                                If Double.TryParse(oTempTable.Rows(ACount).Item(PropertyName).ToString(), tempunit) Then
                                    If oPropertyName = "Temperature" Then
                                        oTempTable.Rows(ACount).Item(PropertyName) = GetConversionFactorForTemparature(oTempTable.Rows(ACount).Item(PropertyName).ToString(), FromUnitName, oPrimaryUnit, UnitPrecision2)
                                    Else
                                        Dim multifact As Double = GetUnitConversionFactor(oUnitID, CurrentUnitId1, oUnitConversion)
                                        oTempTable.Rows(ACount).Item(PropertyName) = GetConvertedValue(oTempTable.Rows(ACount).Item(PropertyName).ToString(), multifact, UnitPrecision2)

                                    End If
                                End If
                            End If
                        Next ' update value for all port from Current unit to DB unit
                    End If 'if oUnitId <>currentunitid
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Walks the property collection and changes the objects it contains, then returns the same
    ''' collection. For each numerical property whose unit category is above 0 and known through the
    ''' active document, the target unit's display name is appended to Name in braces. The value is
    ''' then converted through GetConvertedValueFromDBUnit. Properties in an unknown category are
    ''' counted for a warning.
    ''' </summary>
    Public Function ChangePropValueToCurrentUnit(ByVal oProp As HyDrawSystem.Properties, ByVal UnitType As Utilities.EnumUnitType) As HyDrawSystem.Properties
        Dim oDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim oMsgCount As Integer = 0
        Dim oHyDrawunits As HyDrawCAD2021_Utility.HyDrawUnits = New HyDrawCAD2021_Utility.HyDrawUnits(oDoc, False)
        Dim oHydrawUnitCategory As HyDrawCAD2021_Utility.HyDrawUnits.Units = oHyDrawunits.Categories
        oHyDrawData = GetHyDrawGentData()
        ' Non-numerical properties and those with category 0 or less pass through unchanged.
        For Each oprop1 As HyDrawSystem.PropertySpec In oProp
            If oprop1.Datatype = HyDrawSystem.PropertySpec.EnumDataType.Numerical Then

                If oprop1.UnitCategory > 0 Then
                    Dim oprimaryunit1 As String
                    Dim CurrentUnitId1 As Integer
                    If oHydrawUnitCategory.UnitCategoryExistByID(oprop1.UnitCategory) Then
                        ' UnitType alone picks the target primary unit; the stored unit is left to
                        ' GetConvertedValueFromDBUnit to resolve.
                        If UnitType = Utilities.EnumUnitType.Imperial Then
                            oprimaryunit1 = oHydrawUnitCategory.UnitCategory(oprop1.UnitCategory).PrimaryUnitImperial
                        Else
                            oprimaryunit1 = oHydrawUnitCategory.UnitCategory(oprop1.UnitCategory).PrimaryUnitMetric
                        End If
                        Try
                            ' A failed display-name lookup is swallowed and the name stays as it
                            ' was. The suffix is added to the current name, so each call adds
                            ' another one.
                            Dim UnitName1 As String = oHydrawUnitCategory.UnitCategory(oprop1.UnitCategory).UnitByInternalName(oprimaryunit1).DisplayName
                            If UnitName1.Trim <> String.Empty Then
                                oprop1.Name = oprop1.Name & " {" & UnitName1 & "}"
                            End If
                        Catch
                        End Try
                        ' The category's ID, not a unit ID, is passed on together with the target
                        ' unit's internal name.
                        CurrentUnitId1 = oHydrawUnitCategory.UnitCategory(oprop1.UnitCategory).ID
                        ' Blank values are not converted and stay blank.
                        If oprop1.Value.Trim <> "" Then
                            oprop1.Value = oHyDrawData.GetConvertedValueFromDBUnit(oprop1.Value, oprimaryunit1, CurrentUnitId1)
                        End If
                    Else
                        oprop1.Value = oprop1.Value
                        ' Counts properties whose category is unknown through the active document,
                        ' for the one-time warning below.
                        oMsgCount += 1
                    End If
                Else
                    oprop1.Value = oprop1.Value
                End If
            Else
                oprop1.Value = oprop1.Value
            End If
        Next
        ' The warning appears at most once while oShowMessage stays True, however many later calls
        ' meet unknown categories.
        If oShowMessage = False Then
            If oMsgCount > 0 Then
                Dim oRM As New RenneRo.ResManager
                MsgBox(oRM.GetString("UnitsAreNotUpdatedResetUnitsFromHydrawOptions") & ".", MsgBoxStyle.Critical)
                oShowMessage = True
            End If

        End If
        Return oProp
    End Function
    ''' <summary>
    ''' Gives the multiplier that takes a value from the unit FromPropId to the unit ToPropID. It
    ''' uses either the service or the first matching row of the conversion table passed in.
    ''' </summary>
    Private Function GetUnitConversionFactor(ByVal FromPropId As Integer, ByVal ToPropID As Integer, ByVal oUnitConversion As DataTable) As Double
        ' The service has no conversion table and gives the factor itself.
        If UseWCFService() Then Return oHyDrawData.GetUnitConversionFactor(FromPropId, ToPropID)
        Dim strFilter As String
        ' Both IDs are compared as text in the DataTable filter. A pair with no row in the table
        ' leaves nothing to read below.
        strFilter = "FromUnitID ='" & FromPropId.ToString & "' AND ToUnitID='" & ToPropID.ToString & "'"
        Dim oTempdatarow() As DataRow
        oTempdatarow = oUnitConversion.Select(strFilter)
        ' The stored MultiplicationFactor is converted to Double on return.
        Return oTempdatarow(0).Item("MultiplicationFactor")
    End Function
    ''' <summary>
    ''' Converts between degreecelsius, degreefahrenheit and kelvin by their internal names and
    ''' returns a Double with no declared return type. It rounds to UnitPrecision and then by
    ''' magnitude. A name pair outside the handled cases leaves the value at 0, which is returned as
    ''' 0. Example: 100 degreefahrenheit to degreecelsius gives 68 / 1.8 = 37.777..., then 37.78 at
    ''' precision 2, then 37.8.
    ''' </summary>
    Private Function GetConversionFactorForTemparature(ByVal oValue As String, ByVal oFromTemp As String, ByVal oToTemp As String, ByVal UnitPrecision As Integer)
        Dim oTempValue As Double
        If oFromTemp = "degreecelsius" Then
            If oToTemp = "degreefahrenheit" Then
                ' Example: 25 degreecelsius gives 25 * 1.8 + 32 = 77, which stays 77 after both
                ' roundings.
                oTempValue = CDbl(oValue) * 1.8 + 32
                oTempValue = Math.Round(oTempValue, UnitPrecision)
            ElseIf oToTemp = "kelvin" Then
                oTempValue = CDbl(oValue) + 273.15
                oTempValue = Math.Round(oTempValue, UnitPrecision)
            End If
        ElseIf oFromTemp = "degreefahrenheit" Then
            If oToTemp = "degreecelsius" Then

                oTempValue = (CDbl(oValue) - 32) / 1.8
                oTempValue = Math.Round(oTempValue, UnitPrecision)
            ElseIf oToTemp = "kelvin" Then

                ' Converting Fahrenheit to kelvin goes through Celsius first, then adds the 273.15
                ' offset.
                oTempValue = ((CDbl(oValue) - 32) / 1.8) + 273.15
                oTempValue = Math.Round(oTempValue, UnitPrecision)
            End If


        ElseIf oFromTemp = "kelvin" Then
            If oToTemp = "degreecelsius" Then
                oTempValue = CDbl(oValue) - 273.15
                oTempValue = Math.Round(oTempValue, UnitPrecision)
            ElseIf oToTemp = "degreefahrenheit" Then

                ' Converting kelvin to Fahrenheit removes the offset first, then applies the
                ' Celsius-to-Fahrenheit formula.
                oTempValue = ((CDbl(oValue) - 273.15) * 1.8) + 32
                oTempValue = Math.Round(oTempValue, UnitPrecision)
            End If
        End If
        ' The magnitude rounding can drop decimals that UnitPrecision kept, for example 123.45
        ' becomes 123.
        Return GetRoundOFConvertedValue(oTempValue)
    End Function

    ''' <summary>
    ''' A comma is rewritten as a dot before the value is parsed. "12,34" with factor 3 and precision 2 becomes
    ''' 37.02, and then 37 after the magnitude rounding. The Double result is returned as a String.
    ''' An empty input falls through and returns Nothing.
    ''' </summary>
    Public Function GetConvertedValue(ByVal oValue As String, ByVal ConversionFactor As Double, ByVal UnitPrecision As Integer) As String

        Dim oNewOutValue As Double
        If Not oValue = "" Then
            oValue = oValue.Replace(",", ".")
            ' Double.Parse raises an error on text that is not a number; the table routines only
            ' call this for cells that passed Double.TryParse.
            oNewOutValue = Math.Round((Double.Parse(oValue, Globalization.CultureInfo.InvariantCulture) * ConversionFactor), UnitPrecision)
            Return GetRoundOFConvertedValue(oNewOutValue)
        End If
    End Function
    ''' <summary>
    ''' Reduces displayed decimals by magnitude: 100 and above gets 0 decimals, 10 up to 100 gets 1,
    ''' 1 up to 10 gets 2, and anything below 1 gets 3, negatives included. Examples: 1234.56
    ''' becomes 1235, 3.14159 becomes 3.14, -40.12345 becomes -40.123. Exactly 0 is returned
    ''' unchanged.
    ''' </summary>
    Public Function GetRoundOFConvertedValue(ByVal ConvertValue As Double) As Double

        Try
            If Not ConvertValue = 0.0 Then
                If ConvertValue >= 100 Then
                    Return Math.Round(ConvertValue, 0)
                ElseIf ConvertValue >= 10 And ConvertValue < 100 Then
                    Return Math.Round(ConvertValue, 1)
                ElseIf ConvertValue >= 1 And ConvertValue < 10 Then
                    Return Math.Round(ConvertValue, 2)
                ElseIf ConvertValue < 1 Then
                    Return Math.Round(ConvertValue, 3)
                End If
            End If
        Catch ex As Exception

        End Try

        ' Reached for 0, and for values that fall into no band, such as NaN.
        Return ConvertValue
    End Function
End Module
