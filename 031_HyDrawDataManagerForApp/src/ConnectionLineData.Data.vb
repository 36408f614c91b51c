Imports System.Data.OleDb
Imports HyDrawSystem.Utilities
Imports RenneRo

''' <summary>
''' The connection to the data library and the queries that the pieces of ConnectionLineData run
''' on it.
''' </summary>
Partial Public Class ConnectionLineData
    Implements IDisposable

    ''' <summary>
    ''' Opens the data library in DataPath (or on the SQL server that it names). Without a
    ''' connection every query gives an empty result.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal oUtility As HyDrawCAD2021_Utility.CUtility)
        oResManager = New ResManager
        oConn = OpenConnection(DataPath, oUtility)
        mvarHyDrawGenData = New HyDrawGenData(DataPath, oUtility)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If oConn IsNot Nothing Then
            oConn.Close()
            oConn = Nothing
        End If
        If mvarHyDrawGenData IsNot Nothing Then
            mvarHyDrawGenData.Dispose()
            mvarHyDrawGenData = Nothing
        End If
    End Sub

    Private Function FillUsingAdapterAndReturnDataTable(ByVal sSql As String, ByVal TableName As String) As DataTable
        Return FillDataTable(oConn, sSql, TableName)
    End Function

    Private Function TransactedCommandExicuteNonQuery(ByVal sSql As String) As Boolean
        Return ExecuteNonQuery(oConn, sSql)
    End Function

    Private Function GetValueUsingCommandExecuteScalar(ByVal sSql As String) As Object
        Return ExecuteScalar(oConn, sSql)
    End Function

    ''' <summary>
    ''' 0 when the query gives no value.
    ''' </summary>
    Private Function GetIntegerValueUsingCommandExecuteScalar(ByVal sSql As String, ByVal ParamArray Values() As Object) As Integer
        Return GetIntegerValue(oConn, sSql, Values)
    End Function

    ''' <summary>
    ''' A count or a Yes/No value: True when it is not zero.
    ''' </summary>
    Private Function GetBooleanValueUsingCommandExecuteScalar(ByVal sSql As String, ByVal ParamArray Values() As Object) As Boolean
        Dim oValue As Object = ExecuteScalar(oConn, sSql, Values)
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return False
        Return CBool(oValue)
    End Function

    Private Function GetStringValueUsingCommandExecuteScalar(ByVal sSql As String, ByVal ParamArray Values() As Object) As String
        Return GetStringValue(oConn, sSql, Values)
    End Function

    Public Function GetConnectionTypeID(ByVal ConnectionTypeIntName As String) As Integer
        Return GetIntegerValueUsingCommandExecuteScalar("Select ConnectionTypeID From ConnectionType Where InternalName = ?", ConnectionTypeIntName)
    End Function

    Public Function GetPropertyDataTypeID(ByVal InternalName As String) As Integer
        Return GetIntegerValueUsingCommandExecuteScalar("Select PropertyDataType From ConnectionProperty Where InternalName = ?", InternalName)
    End Function

    ''' <summary>
    ''' The factor that takes a value of the property from the primary unit of UnitType's system
    ''' to the primary unit of the data library's system, for the property's unit category; 1 when
    ''' the category is unknown or both units are the same. SigDigits is set to the precision of
    ''' the library's unit. For example, a bore in inches to a metric library gives 25.4.
    ''' </summary>
    Private Function GetCurntUnitToDBUnitConFactor(ByVal oGenData As HyDrawGenData, ByRef SigDigits As Integer, ByVal InternalName As String, ByVal UnitType As EnumUnitType) As Double
        Dim iCategoryID As Integer = GetIntegerValueUsingCommandExecuteScalar("Select UnitCategory From ConnectionProperty Where InternalName = ?", InternalName)
        Dim dtCategory As DataTable = oGenData.GetUnitCategoryWithDefaultUnit(iCategoryID)
        If dtCategory.Rows.Count <> 1 Then Return 1
        Dim iFromUnitID As Integer = DefaultUnitID(dtCategory.Rows(0), UnitType)
        Dim iToUnitID As Integer = DefaultUnitID(dtCategory.Rows(0), oGenData.GetCurrentDataUnitType())
        SigDigits = oGenData.GetUnitPrecision(iToUnitID)
        If iFromUnitID = iToUnitID Then Return 1
        Return oGenData.GetUnitConversionFactor(iFromUnitID, iToUnitID)
    End Function

    Private Shared Function DefaultUnitID(ByVal CategoryRow As DataRow, ByVal UnitType As EnumUnitType) As Integer
        If UnitType = EnumUnitType.Imperial Then Return CInt(CategoryRow("UnitIDImperial"))
        Return CInt(CategoryRow("UnitIDMetric"))
    End Function

End Class
