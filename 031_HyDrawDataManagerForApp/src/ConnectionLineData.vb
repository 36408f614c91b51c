' Maintains the connection-line catalog held in an OLE DB database: pipe and tube sizes in
' PipesNTubes, their materials and line types, connection types, and the link rows that tie
' properties to connection types and physical line types. Most methods build SQL text and hand it
' to shared helpers such as TransactedCommandExicuteNonQuery,
' GetIntegerValueUsingCommandExecuteScalar and FillUsingAdapterAndReturnDataTable. A few run
' commands straight on oConn. Line-type and material names are turned into IDs by GetLineTypeID
' and GetPTMaterialID before any PipesNTubes insert, update or search. mvarHyDrawGenData supplies
' the current data unit type and property type names, and oResManager supplies the prefix for
' generated connection names.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Math
Imports RenneRo
Imports HyDrawSystem
Imports HyDrawSystem.Utilities
Partial Public Class ConnectionLineData
    Implements IDisposable
    ''' <summary>
    ''' The three DeleteLinked... subs and ReturnLineTypeID use this connection directly;
    ''' OleDbCommand.ExecuteNonQuery needs it open, while the adapter in ReturnLineTypeID opens and
    ''' closes it itself when needed.
    ''' </summary>
    Public oConn As OleDbConnection
    ''' <summary>
    ''' Read by SelectPipeOrTubeByPressureAndID and IsPropertyCurencyType, so it must be assigned
    ''' before either is called or they fail with a null reference.
    ''' </summary>
    Dim mvarHyDrawGenData As HyDrawGenData
    ''' <summary>
    ''' Source of the "Line" resource string that GetNewConnName uses as the prefix for generated
    ''' connection type names.
    ''' </summary>
    Private oResManager As ResManager
    ''' <summary>
    ''' Removes the single link for one connection type and property pair; the one-argument overload
    ''' further down removes every display-property link of a type.
    ''' </summary>
    Public Function DeleteDisplayPropertyConnectionTypelink(ByVal compTypeID As Integer, ByVal propertyID As Integer) As Boolean
        Dim sSql As String = "Delete From LinkConnectionDisplayProperty Where ConnectionTypeID = " & compTypeID & " and PropertyID = " & propertyID
        Return TransactedCommandExicuteNonQuery(sSql)
    End Function

    ''' <summary>
    ''' Any non-zero count gives True, so a pair stored twice (count 2) reads the same as a pair
    ''' stored once.
    ''' </summary>
    Public Function IsDisplayPropertyLinkedToConnectionType(ByVal conntypeID As Integer, ByVal PropertyID As Integer) As Boolean
        Dim sSql As String = "Select Count(*) From LinkConnectionDisplayProperty where  ConnectionTypeID =" & conntypeID & " and PropertyID = " & PropertyID
        Dim iID As Integer = GetIntegerValueUsingCommandExecuteScalar(sSql)
        If iID = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Both names are resolved to IDs first, and the row must match all four values. ID is
    ''' formatted with a fixed culture, so the numeric literal does not depend on the machine's
    ''' decimal separator.
    ''' </summary>
    Public Function isPipeOrTubeExists(ByVal Linetype As String, ByVal Material As String, ByVal NominalSize As String, ByVal ID As Double) As Boolean
        Dim sMaterialId As String = GetPTMaterialID(Material)
        Dim sLineTypeID As Integer = GetLineTypeID(Linetype)
        Dim sSql As String = "Select count (*) From PipesNTubes where LineTypeID =" & sLineTypeID & " and MaterialID =" & sMaterialId & " and NominalSize =" & AddQuotes(NominalSize) & " and ID =" & ID.ToString(System.Globalization.CultureInfo.CreateSpecificCulture("en-EN"))
        Return GetBooleanValueUsingCommandExecuteScalar(sSql)
    End Function

    ''' <summary>
    ''' Uses the same WHERE clause as isPipeOrTubeExists, so the two stay consistent only while
    ''' their filters are changed together.
    ''' </summary>
    Public Function GetPipeOrTubeID(ByVal Linetype As String, ByVal Material As String, ByVal NominalSize As String, ByVal ID As Double) As Integer
        Dim sMaterialId As String = GetPTMaterialID(Material)
        Dim sLineTypeID As Integer = GetLineTypeID(Linetype)
        Dim sSql As String = "Select LineID From PipesNTubes where LineTypeID =" & sLineTypeID & " and MaterialID =" & sMaterialId & " and NominalSize =" & AddQuotes(NominalSize) & " and ID =" & ID.ToString(System.Globalization.CultureInfo.CreateSpecificCulture("en-EN"))
        Return GetIntegerValueUsingCommandExecuteScalar(sSql)

    End Function
    ''' <summary>
    ''' Builds a catalog search where ID and pressure act as lower bounds, and each filter is added
    ''' only when it has a value. Ordering by ID and then RatedPressure puts the smallest qualifying
    ''' bore first, so the first row is the tightest match.
    ''' </summary>
    Public Function SelectPipeOrTubeByPressureAndID(ByVal LineType As String, ByVal Material As String, ByVal ID As Double, ByVal pressure As Double, ByVal UnitType As EnumUnitType) As DataTable
        Dim sSql As String = "Select Material,RatedPressure,NominalSize,ID,OD,WallThickness From PipesNTubes, ConnectionLineType,PipeNTubeMaterial"
        sSql = sSql & " where PipesNTubes.LineTypeID= ConnectionLineType.LineTypeID and  PipesNTubes.MaterialID = PipeNTubeMaterial.MaterialID"
        Dim itmppipeormaterialID As Integer
        ' With no line type given, the query still filters, on line type 1, rather than returning
        ' every line type.
        Dim iLineTypeID As Integer = 1
        If LineType <> String.Empty Then
            iLineTypeID = GetLineTypeID(LineType)
        End If

        sSql = sSql & " and  PipesNTubes.LineTypeID = " & iLineTypeID
        If Material <> String.Empty Then
            itmppipeormaterialID = GetPTMaterialID(Material)
            sSql = sSql & " and  PipesNTubes.MaterialID = " & itmppipeormaterialID
        End If
        ' Conversion only happens when the caller's unit type differs from the current data unit
        ' type. The factor helper receives iSigDigits, which is then used as the rounding
        ' precision. For example, a factor of 25.4 with 2 digits turns an ID of 2 into 50.8 before
        ' it is compared.
        Dim oDataUnitType As EnumUnitType = mvarHyDrawGenData.GetCurrentDataUnitType
        Dim iSigDigits As Integer
        If ID > 0 Then
            If oDataUnitType <> UnitType Then
                Dim dDefUnittoCurUnitFact As Double = GetCurntUnitToDBUnitConFactor(mvarHyDrawGenData, iSigDigits, "ID", UnitType)
                ID = Round(ID * dDefUnittoCurUnitFact, iSigDigits)
            End If
            ' InvariantCulture keeps "." as the decimal separator in the SQL literal whatever the
            ' user's locale.
            sSql = sSql & " and  PipesNTubes.ID >= " & ID.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If

        If pressure > 0 Then
            If oDataUnitType <> UnitType Then
                ' The same conversion as for ID, but looked up for the RatedPressure field, since
                ' each field can have its own factor and precision.
                Dim dDefUnittoCurUnitFact As Double = GetCurntUnitToDBUnitConFactor(mvarHyDrawGenData, iSigDigits, "RatedPressure", UnitType)
                pressure = Round(pressure * dDefUnittoCurUnitFact, iSigDigits)
            End If
            sSql = sSql & " and  PipesNTubes.RatedPressure >= " & pressure.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If


        sSql = sSql & " order by ID,RatedPressure"
        Return FillUsingAdapterAndReturnDataTable(sSql, "LineType")
    End Function

     ''' <summary>
     ''' Same query as SelectPipeOrTubeByPressureAndID but with no unit conversion; ID and pressure
     ''' are compared as given, so they must already be in the units stored in the table. UnitType
     ''' has no effect here.
     ''' </summary>
     Public Function SelectPipeOrTubeByPressureAndIDForApps(ByVal LineType As String, ByVal Material As String, ByVal ID As Double, ByVal pressure As Double, ByVal UnitType As EnumUnitType) As DataTable
        Dim sSql As String = "Select Material,RatedPressure,NominalSize,ID,OD,WallThickness From PipesNTubes, ConnectionLineType,PipeNTubeMaterial"
        sSql = sSql & " where PipesNTubes.LineTypeID= ConnectionLineType.LineTypeID and  PipesNTubes.MaterialID = PipeNTubeMaterial.MaterialID"
        Dim itmppipeormaterialID As Integer
        Dim iLineTypeID As Integer = 1
        If LineType <> String.Empty Then iLineTypeID = GetLineTypeID(LineType)
        sSql = sSql & " and  PipesNTubes.LineTypeID = " & iLineTypeID
        If Material <> String.Empty Then
            itmppipeormaterialID = GetPTMaterialID(Material)
            sSql = sSql & " and  PipesNTubes.MaterialID = " & itmppipeormaterialID
        End If
        If ID > 0 Then
            sSql = sSql & " and  PipesNTubes.ID >= " & ID.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        If pressure > 0 Then
            sSql = sSql & " and  PipesNTubes.RatedPressure >= " & pressure.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        sSql = sSql & " order by ID,RatedPressure"
        Return FillUsingAdapterAndReturnDataTable(sSql, "LineType")
    End Function

    ''' <summary>
    ''' Delete Pipe Or Tube
    ''' </summary>
    Public Function DeletePipeOrTube(ByVal LineID As Integer) As Boolean
        ' Deletes exactly one catalog row, by its LineID key.
        Dim sSql As String = "Delete From PipesNTubes where LineID =" & LineID
        Return TransactedCommandExicuteNonQuery(sSql)
    End Function

    ''' <summary>
    ''' The helper's Boolean is returned as a Double, which VB turns into -1 for True and 0 for
    ''' False, so callers should test for non-zero rather than 1.
    ''' </summary>
    Public Function AddPipeOrTube(ByVal LineType As String, ByVal Material As String, ByVal RatedPressure As Double, ByVal NominalSize As String, ByVal ID As Double, ByVal OD As Double, ByVal WallThickness As Double) As Double
        Dim sMaterialId As String = GetPTMaterialID(Material)
        Dim sLineTypeID As Integer = GetLineTypeID(LineType)
        Dim sSql As String = " Insert into PipesNTubes (LineTypeID,MaterialID,RatedPressure,NominalSize,ID,OD,WallThickness) "
        sSql = sSql & " Values(" & sLineTypeID & "," & sMaterialId & "," & AddQuotes(RatedPressure) & "," & AddQuotes(NominalSize) & "," & AddQuotes(ID) & "," & AddQuotes(OD) & "," & AddQuotes(WallThickness) & ")"
        Return TransactedCommandExicuteNonQuery(sSql)
    End Function

    ''' <summary>
    ''' Inserts only line type, material, pressure and nominal size; ID, OD and WallThickness are
    ''' left to whatever the table supplies for missing columns.
    ''' </summary>
    Public Function AddPipeOrTubeImport(ByVal LineType As String, ByVal Material As String, ByVal RatedPressure As Double, ByVal NominalSize As String) As Double
        Dim sMaterialId As String = GetPTMaterialID(Material)
        Dim sLineTypeID As Integer = GetLineTypeID(LineType)
        Dim sSql As String = " Insert into PipesNTubes (LineTypeID,MaterialID,RatedPressure,NominalSize) "
        sSql = sSql & " Values(" & sLineTypeID & "," & sMaterialId & "," & AddQuotes(RatedPressure) & "," & AddQuotes(NominalSize) & ")"
        Return TransactedCommandExicuteNonQuery(sSql)
    End Function

    ''' <summary>
    ''' Rewrites every column of the row with this LineID, so all values must be passed, not only
    ''' the changed ones. The result follows the same -1/0 convention as AddPipeOrTube.
    ''' </summary>
    Public Function UpdatePipeOrTube(ByVal LineID As Integer, ByVal LineType As String, ByVal Material As String, ByVal RatedPressure As Double, ByVal NominalSize As String, ByVal ID As Double, ByVal OD As Double, ByVal WallThickness As Double) As Double
        Dim sMaterialId As String = GetPTMaterialID(Material)
        Dim sLineTypeID As Integer = GetLineTypeID(LineType)
        Dim sSql As String = " Update PipesNTubes set LineTypeID = " & sLineTypeID & ",MaterialID = " & sMaterialId & ",RatedPressure =" & AddQuotes(RatedPressure) & ",NominalSize =" & AddQuotes(NominalSize) & ",ID =" & AddQuotes(ID) & ",OD=" & AddQuotes(OD) & ",WallThickness=" & AddQuotes(WallThickness)
        sSql = sSql & " where LineID = " & LineID
        Return TransactedCommandExicuteNonQuery(sSql)
    End Function

    ''' <summary>
    ''' Tries the internal name first and, when that yields 0, retries against the display name. For
    ''' example, a value that exists only as a LineType display name fails the first query and
    ''' matches the second.
    ''' </summary>
    Public Function GetLineTypeID(ByVal LineType As String) As Integer
        Dim iID As Integer = 0
        Dim sSql As String = "Select LineTypeID From ConnectionLineType where LineTypeInternalName =" & AddQuotes(LineType)
        iID = GetIntegerValueUsingCommandExecuteScalar(sSql)
        If iID = 0 Then
            ' Swapping the column name in the finished SQL text reuses the same quoted value for
            ' the fallback query.
            sSql = sSql.Replace("LineTypeInternalName", "LineType")
            iID = GetIntegerValueUsingCommandExecuteScalar(sSql)
        End If
        Return iID
    End Function

    ''' <summary>
    ''' Returns an Integer, although several callers store it in String variables before
    ''' concatenating it into SQL.
    ''' </summary>
    Public Function GetPTMaterialID(ByVal Material As String) As Integer
        Dim sSql As String = "Select MaterialID From PipeNTubeMaterial where Material =" & AddQuotes(Material)
        Return GetIntegerValueUsingCommandExecuteScalar(sSql)
    End Function
    ''' <summary>
    ''' Existence check used before adding a material; any non-zero count counts as present.
    ''' </summary>
    Public Function PTMaterialExists(ByVal Material As String) As Boolean
        Dim sSql As String = "Select  Count(*) From PipeNTubeMaterial where Material =" & AddQuotes(Material)
        Return GetBooleanValueUsingCommandExecuteScalar(sSql)
    End Function

    ''' <summary>
    ''' Adds the name without checking for duplicates; PTMaterialExists can be called first.
    ''' </summary>
    Public Function AddPTMaterial(ByVal Material As String) As Boolean
        Dim sSql As String = " Insert into PipeNTubeMaterial ( Material) values(" & AddQuotes(Material) & ")"
        Return TransactedCommandExicuteNonQuery(sSql)
    End Function

    ''' <summary>
    ''' Removes the material by name whether or not pipes still use it; IsMaterialInuse reports
    ''' whether any PipesNTubes row refers to its ID.
    ''' </summary>
    Public Function DeletePTMAterial(ByVal Material As String) As Boolean
        Dim sSql As String = "Delete from PipeNTubeMaterial where Material =" & AddQuotes(Material)
        Return TransactedCommandExicuteNonQuery(sSql)
    End Function

    ''' <summary>
    ''' Resolves the name to its MaterialID, then counts the catalog rows that reference that ID.
    ''' </summary>
    Public Function IsMaterialInuse(ByVal Material As String) As Boolean
        Dim sMaterialId As String = GetPTMaterialID(Material)
        Dim sSql As String = "Select  Count(*) From PipesNTubes where MaterialID =" & sMaterialId
        Return GetBooleanValueUsingCommandExecuteScalar(sSql)
    End Function

    ''' <summary>
    ''' Every line type, ordered by display name; "Materials" is only the name given to the returned
    ''' table.
    ''' </summary>
    Public Function GetLineTyes() As DataTable
        Dim sSql As String = "Select * From ConnectionLineType order by LineType"
        Return FillUsingAdapterAndReturnDataTable(sSql, "Materials")
    End Function
    ''' <summary>
    ''' Single quotes in the prefix are doubled so they stay inside the literal, and the trailing %
    ''' makes this a starts-with match.
    ''' </summary>
    Public Function GetLikePTMaterials(ByVal MaterialLike As String) As DataTable
        Dim sSql As String = "Select Material From PipeNTubeMaterial where Material Like '" & Replace(MaterialLike, "'", "''") & "%'"
        Return FillUsingAdapterAndReturnDataTable(sSql, "MaterialsLike")
    End Function
    Public Function GetPTMaterials() As DataTable
        Dim sSql As String = "Select * From PipeNTubeMaterial order by Material"
        Return FillUsingAdapterAndReturnDataTable(sSql, "Materials")
    End Function

    ''' <summary>
    ''' Lists the distinct materials that at least one catalog row of the given line type uses. The
    ''' line type is looked up inside a subquery by internal name first.
    ''' </summary>
    Public Function GetPipeOrTubeMaterials(ByVal LineType As String) As DataTable
        Dim dt As New DataTable
        Dim sSql As String = "Select distinct Material From PipeNTubeMaterial,PipesNTubes where "
        sSql = sSql & " PipesNTubes.MaterialID =PipeNTubeMaterial.MaterialID and PipesNTubes.LineTypeID  = "
        sSql = sSql & " (Select LineTypeID From ConnectionLineType where LineTypeInternalName ='" & Replace(LineType, "'", "''") & "')"
        sSql = sSql & " order by Material"
        dt = FillUsingAdapterAndReturnDataTable(sSql, LineType & " Materials")
        ' An empty or missing result triggers the same query by display name, mirroring the
        ' fallback in GetLineTypeID.
        If (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            sSql = sSql.Replace("LineTypeInternalName", "LineType")
            dt = FillUsingAdapterAndReturnDataTable(sSql, LineType & " Materials")
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Renames in place; catalog rows refer to the MaterialID, so they follow the new name without
    ''' being touched.
    ''' </summary>
    Public Function UpdateMaterial(ByVal OldMaterial As String, ByVal NewMaterial As String) As Boolean
        Dim sSql As String = "Update PipeNTubeMaterial Set Material=" & AddQuotes(NewMaterial) & " Where Material =" & AddQuotes(OldMaterial)
        Return TransactedCommandExicuteNonQuery(sSql)
    End Function

    ''' <summary>
    ''' Turns the design properties linked to a connection type into PropertySpec objects in sortkey
    ''' order. Each one starts hidden with an empty value. When no rows match, the loop never runs
    ''' and the result is Nothing, not an empty array.
    ''' </summary>
    Public Function GetConnectionDesignPropertiesWCF(ByVal ConnectionTypeIntName As String, ByVal UnitType As EnumUnitType) As PropertySpec()
        Dim oProperties() As PropertySpec = Nothing
        Dim iConntypeId As Integer = GetConnectionTypeID(ConnectionTypeIntName)
        Dim sSql As String = "SELECT InternalName, DisplayName,PropertyDataType, DisplayProperty, UnitCategory, SortKey FROM " & _
                             "ConnectionDesignProperty, LinkConnectionDesignProperty WHERE ConnectionDesignProperty.PropertyId = " & _
                             "LinkConnectionDesignProperty.PropertyID and LinkConnectionDesignProperty.ConnectionTypeId = " & iConntypeId & " order by sortkey"
        Dim oDbFetchPropertiesDatatable As DataTable = FillUsingAdapterAndReturnDataTable(sSql, "ConnectionDesignProperties")

        Dim PropertiesCount As Short = 0

        For i As Integer = 0 To oDbFetchPropertiesDatatable.Rows.Count - 1

            Dim oNewProperty As New PropertySpec

            oNewProperty.InternalName = oDbFetchPropertiesDatatable.Rows(i)("InternalName")
            oNewProperty.Name = oDbFetchPropertiesDatatable.Rows(i)("DisplayName")
            oNewProperty.Displayable = oDbFetchPropertiesDatatable.Rows(i)("DisplayProperty")
            oNewProperty.Datatype = oDbFetchPropertiesDatatable.Rows(i)("PropertyDataType")
            oNewProperty.UnitCategory = oDbFetchPropertiesDatatable.Rows(i)("UnitCategory")
            oNewProperty.Visible = False
            ' SortKey goes through CStr and Integer.Parse, so a numeric or text column both work,
            ' but non-numeric text throws.
            oNewProperty.SortKey = Integer.Parse(CStr(oDbFetchPropertiesDatatable.Rows(i)("SortKey")))
            oNewProperty.Value = String.Empty
            ' The array grows by one slot per row, and the Short counter caps it at 32767 entries.
            ReDim Preserve oProperties(PropertiesCount)
            oProperties(PropertiesCount) = oNewProperty
            PropertiesCount += 1

            oNewProperty = Nothing
        Next i
        Return oProperties
    End Function
    ''' <summary>
    ''' Same construction as GetConnectionDesignPropertiesWCF but reads ConnectionProperty through
    ''' LinkConnectionProperty. It likewise returns Nothing when the type has no linked properties.
    ''' </summary>
    Public Function GetConnectionPropertiesWCF(ByVal ConnectionTypeIntName As String, ByVal unitType As EnumUnitType) As PropertySpec()
        Dim oProperties() As PropertySpec = Nothing
        Dim iConntypeId As Integer = GetConnectionTypeID(ConnectionTypeIntName)
        Dim sSql As String = "SELECT InternalName, DisplayName,PropertyDataType, DisplayProperty, UnitCategory, SortKey FROM " & _
                             "ConnectionProperty, LinkConnectionProperty WHERE ConnectionProperty.PropertyId = " & _
                             "LinkConnectionProperty.PropertyID and LinkConnectionProperty.ConnectionTypeId = " & iConntypeId & " order by sortkey"
        Dim oDbFetchPropertiesDatatable As DataTable = FillUsingAdapterAndReturnDataTable(sSql, "ConnectionProperties")

        Dim PropertiesCount As Short = 0

        For i As Integer = 0 To oDbFetchPropertiesDatatable.Rows.Count - 1

            Dim oNewProperty As New PropertySpec

            oNewProperty.InternalName = oDbFetchPropertiesDatatable.Rows(i)("InternalName")
            oNewProperty.Name = oDbFetchPropertiesDatatable.Rows(i)("DisplayName")
            oNewProperty.Displayable = oDbFetchPropertiesDatatable.Rows(i)("DisplayProperty")
            oNewProperty.Datatype = oDbFetchPropertiesDatatable.Rows(i)("PropertyDataType")
            oNewProperty.UnitCategory = oDbFetchPropertiesDatatable.Rows(i)("UnitCategory")
            oNewProperty.Visible = False
            oNewProperty.SortKey = Integer.Parse(CStr(oDbFetchPropertiesDatatable.Rows(i)("SortKey")))
            oNewProperty.Value = String.Empty
            ReDim Preserve oProperties(PropertiesCount)
            oProperties(PropertiesCount) = oNewProperty
            PropertiesCount += 1

            oNewProperty = Nothing
        Next i
        Return oProperties
    End Function
    ''' <summary>
    ''' The property's data type ID is mapped to a type name by mvarHyDrawGenData and compared with
    ''' "Currency" ignoring case.
    ''' </summary>
    Public Function IsPropertyCurencyType(ByVal InternalName As String) As Boolean
        Dim PropertyPropertyType As String = "Currency"
        Dim iPropdatatypeid As Integer = GetPropertyDataTypeID(InternalName)
        If (mvarHyDrawGenData.GetPropertyTypeByID(iPropdatatypeid).ToLower = PropertyPropertyType.ToLower) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Returns the row count of ConnectionType, narrowed to Int16.
    ''' </summary>
    Private Function GetMaxConnection() As Int16
        Dim iMaxCon As Integer
        Dim sSql As String = "Select count(*) from ConnectionType"
        iMaxCon = GetIntegerValueUsingCommandExecuteScalar(sSql)
        Return iMaxCon
    End Function
    ''' <summary>
    ''' Highest ConnectionTypeID, narrowed to Int16.
    ''' </summary>
    Private Function GetMaxConnectionTypeID() As Int16
        Dim iMax As Integer
        Dim sSql As String = "Select MAX(ConnectionTypeID) from ConnectionType"
        iMax = GetIntegerValueUsingCommandExecuteScalar(sSql)
        Return iMax
    End Function
    ''' <summary>
    ''' Derives the next connection name from the internal name of the row with the highest
    ''' ConnectionTypeID. For example, if the resource prefix is "Line" and that name is "Line7",
    ''' both outputs become "Line8".
    ''' </summary>
    Private Sub GetNewConnName(ByRef IntName As String, ByRef DispName As String)
        Dim sSql As String = "select InternalName from connectiontype where connectiontypeID=(select max(connectionTypeID) from connectiontype)"
        Dim str As String = GetStringValueUsingCommandExecuteScalar(sSql)
        ' Defaults are set before the Try, so any failure inside it, such as a non-numeric suffix,
        ' leaves "Line6" in place, because the Catch does nothing.
        IntName = "Line6"
        DispName = "Line6"
        Try
            If str.StartsWith(oResManager.GetString("Line")) Then
                ' Replace strips every occurrence of the prefix, not only the leading one, and
                ' what remains must parse as an integer.
                Dim name As String = str.Replace(oResManager.GetString("Line"), "")
                Dim num As Integer = CInt(name)
                IntName = oResManager.GetString("Line") & CStr(num + 1)
                DispName = oResManager.GetString("Line") & CStr(num + 1)
            Else
                IntName = oResManager.GetString("Line") & CStr(6)
                ' When the last name does not start with the prefix, the number 6 is used, and
                ' here the display name gets a trailing space.
                DispName = oResManager.GetString("Line") & CStr(6) & " "
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Creates a connection type with a generated name and fixed layer, color, pattern, weight,
    ''' application and edit settings, then returns its new ID, or 0 when the insert fails.
    ''' </summary>
    Public Function InsertConnectionType() As Int16
        Dim IntName As String = String.Empty
        Dim DispName As String = String.Empty
        GetNewConnName(IntName, DispName)
        Dim strConnTypeID As Integer
        Dim sSql As String = "Insert Into ConnectionType(InternalName,ConnectionType,Layer,Color,LinePattern,LineWeight,ApplicationID,AllowEdit) Values(" & AddQuotes(IntName) & "," & AddQuotes(DispName) & ",'ISO_LIN_PRE'," & 255 & ",'Continuous'," & 9999 & "," & 1 & "," & GetBooleanValue(True) & ")"
        If TransactedCommandExicuteNonQuery(sSql) Then
            ' The new ID is read back by the generated internal name, so this relies on that name
            ' not already being in use.
            strConnTypeID = GetConnectionTypeID(IntName)
            InsertConnectionType = CShort(strConnTypeID)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Clears every model-property link of a connection type.
    ''' </summary>
    Public Function DeleteConnectionPropertylink(ByVal connTypeID As Integer) As Boolean
        Dim sSql As String = "Delete From LinkConnectionProperty Where ConnectionTypeId = " & connTypeID
        Return TransactedCommandExicuteNonQuery(sSql)
    End Function

    ''' <summary>
    ''' Clears every design-property link of a connection type.
    ''' </summary>
    Public Function DeleteConnectionDesignPropertylink(ByVal connTypeID As Integer) As Boolean
        Dim sSql As String = "Delete From LinkConnectionDesignProperty Where ConnectionTypeId = " & connTypeID
        Return TransactedCommandExicuteNonQuery(sSql)
    End Function

    Public Function DeleteDisplayPropertyConnectionTypelink(ByVal connTypeID As Integer) As Boolean
        Dim sSql As String = "Delete From LinkConnectionDisplayProperty Where ConnectionTypeID = " & connTypeID
        Return TransactedCommandExicuteNonQuery(sSql)
    End Function
    ''' <summary>
    ''' Removes only the ConnectionType row; its property and display links are cleared by the three
    ''' link deletes above.
    ''' </summary>
    Public Function DeleteConnectionType(ByVal connTypeID As Integer) As Boolean
        Dim sSql As String = "Delete From ConnectionType Where ConnectionTypeId = " & connTypeID
        Return TransactedCommandExicuteNonQuery(sSql)
    End Function
    ''' <summary>
    ''' Display names of connection properties linked as model properties to the given physical line
    ''' type.
    ''' </summary>
    Public Function GetDisplayableModelPropertiesUsedWith(ByVal LineTypeId As Integer) As DataTable
        Dim Display As Boolean = True
        Dim sSql As String = "Select DisplayName From ConnectionProperty,LinkedPhysicalConnectionModelProperties" & _
                    " where LinkedPhysicalConnectionModelProperties.PropertyID=ConnectionProperty.PropertyID and LinkedPhysicalConnectionModelProperties.LineTypeID = " & LineTypeId & ""
        Return FillUsingAdapterAndReturnDataTable(sSql, "DisplayableModelProperties")
    End Function

    ''' <summary>
    ''' Display names of design properties linked to the given physical line type.
    ''' </summary>
    Public Function GetDisplayableDesignPropertiesUsedWith(ByVal LineTypeId As Integer) As DataTable
        Dim Display As Boolean = True
        Dim sSql As String = "Select DisplayName From ConnectionDesignProperty,LinkedPhysicalConnectionDesignProperties" & _
                    " where LinkedPhysicalConnectionDesignProperties.PropertyID=ConnectionDesignProperty.PropertyID and LinkedPhysicalConnectionDesignProperties.LineTypeID = " & LineTypeId & ""
        Return FillUsingAdapterAndReturnDataTable(sSql, "DisplayableDesignProperties")
    End Function
    ''' <summary>
    ''' Adds one link row with no duplicate check, so calling it twice stores the pair twice.
    ''' </summary>
    Public Function InsertLinkedPhysicalConnectionModelProperty(ByVal PropId As Integer, ByVal LineTypeId As Integer) As Boolean
        Dim sSql As String = "Insert Into LinkedPhysicalConnectionModelProperties(PropertyID,LineTypeID) Values(" & PropId & "," & LineTypeId & ")"
        Return TransactedCommandExicuteNonQuery(sSql)
    End Function

    ''' <summary>
    ''' Adds one design-property link row with no duplicate check.
    ''' </summary>
    Public Function InsertLinkedPhysicalConnectionDesignProperty(ByVal PropId As Integer, ByVal LineTypeId As Integer) As Boolean
        Dim sSql As String = "Insert Into LinkedPhysicalConnectionDesignProperties(PropertyID,LineTypeID) Values(" & PropId & "," & LineTypeId & ")"
        Return TransactedCommandExicuteNonQuery(sSql)
    End Function

    ''' <summary>
    ''' Adds one display-property link row with no duplicate check.
    ''' </summary>
    Public Function InsertLinkedPhysicalConnectionDisplayProperty(ByVal PropId As Integer, ByVal LineTypeId As Integer) As Boolean
        Dim sSql As String = "Insert Into LinkedPhysicalConnectionDisplayProperties(PropertyID,LineTypeID) Values(" & PropId & "," & LineTypeId & ")"
        Return TransactedCommandExicuteNonQuery(sSql)
    End Function

    ''' <summary>
    ''' Runs directly on oConn rather than through the transaction helper, so any database error
    ''' propagates to the caller.
    ''' </summary>
    Public Sub DeleteLinkedPhysicalConnectionModelProperties(ByVal PropId As Integer)
        Dim oCmdDeletePipingProperties As OleDbCommand
        Dim sSql As String
        ' sSql starts as Nothing, which VB's & treats as an empty string, so the result is just
        ' the statement text.
        sSql = sSql & "Delete PropertyID,LineTypeID From LinkedPhysicalConnectionModelProperties Where PropertyID = " & PropId & ""
        oCmdDeletePipingProperties = New OleDbCommand(sSql, oConn)
        oCmdDeletePipingProperties.ExecuteNonQuery()
        oCmdDeletePipingProperties = Nothing
    End Sub

    ''' <summary>
    ''' Same direct execution on oConn as the model variant, for design-property links; errors
    ''' propagate.
    ''' </summary>
    Public Sub DeleteLinkedPhysicalConnectionDesignProperties(ByVal PropId As Integer)
        Dim oCmdDeletePipingProperties As OleDbCommand
        Dim sSql As String
        sSql = sSql & "Delete PropertyID,LineTypeID From LinkedPhysicalConnectionDesignProperties Where PropertyID = " & PropId & ""
        oCmdDeletePipingProperties = New OleDbCommand(sSql, oConn)
        oCmdDeletePipingProperties.ExecuteNonQuery()
        oCmdDeletePipingProperties = Nothing
    End Sub

    ''' <summary>
    ''' Same direct execution on oConn as the model variant, for display-property links; errors
    ''' propagate.
    ''' </summary>
    Public Sub DeleteLinkedPhysicalConnectionDisplayProperties(ByVal PropId As Integer)
        Dim oCmdDeletePipingProperties As OleDbCommand
        Dim sSql As String
        sSql = sSql & "Delete PropertyID,LineTypeID From LinkedPhysicalConnectionDisplayProperties Where PropertyID = " & PropId & ""
        oCmdDeletePipingProperties = New OleDbCommand(sSql, oConn)
        oCmdDeletePipingProperties.ExecuteNonQuery()
        oCmdDeletePipingProperties = Nothing
    End Sub

    ''' <summary>
    ''' Matches on InternalName, so the internal name itself cannot be changed here, only the
    ''' display name, data type, unit category and display flag.
    ''' </summary>
    Public Function UpdateProperty(ByVal internalName As String, ByVal DisplayName As String, ByVal dataType As Integer, ByVal UnitcategoryID As Integer, ByVal isDisplay As Boolean) As Boolean
        Dim sSql As String = "Update ConnectionProperty Set DisplayName = " & AddQuotes(DisplayName) & ", PropertydataType = " & dataType & ",UnitCategory = " & UnitcategoryID & ",DisplayProperty = " & GetBooleanValue(isDisplay) & " Where InternalName = " & AddQuotes(internalName)
        Return TransactedCommandExicuteNonQuery(sSql)
    End Function

    ''' <summary>
    ''' Same update as UpdateProperty, applied to ConnectionDesignProperty.
    ''' </summary>
    Public Function UpdateDesignProperty(ByVal internalName As String, ByVal DisplayName As String, ByVal dataType As Integer, ByVal UnitcategoryID As Integer, ByVal isDisplay As Boolean) As Boolean
        Dim sSql As String = "Update ConnectionDesignProperty Set DisplayName = " & AddQuotes(DisplayName) & ", PropertydataType = " & dataType & ",UnitCategory = " & UnitcategoryID & ",DisplayProperty = " & GetBooleanValue(isDisplay) & " Where InternalName = " & AddQuotes(internalName)
        Return TransactedCommandExicuteNonQuery(sSql)
    End Function
    ''' <summary>
    ''' Returns the line types whose model-property links include this property. Any fill error
    ''' yields Nothing instead of an exception, so callers must check for it.
    ''' </summary>
    Public Function ReturnLineTypeID(ByVal PropId As Integer) As DataTable
        Dim sSql As String
        sSql = sSql & "Select LineTypeID From LinkedPhysicalConnectionModelProperties Where PropertyID = " & PropId & ""
        Dim oDataTable As New DataTable
        Dim oCmdReturnLine As New OleDbDataAdapter(sSql, oConn)
        Try
            oCmdReturnLine.Fill(oDataTable)
            Return oDataTable
        Catch Ex As Exception
            Return Nothing
        Finally
            oCmdReturnLine = Nothing
        End Try
    End Function

End Class
