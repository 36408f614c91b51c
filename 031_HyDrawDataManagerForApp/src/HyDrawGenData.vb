Imports System.Data.OleDb
Imports HyDrawSystem.Utilities

''' <summary>
''' The general data of the data library: property data types and the units (categories, their
''' default units in each system, conversion factors and precisions).
''' </summary>
Public Class HyDrawGenData
    Implements IDisposable

    Private oConn As OleDbConnection

    Public Sub New(ByVal DataPath As String, ByVal oUtility As HyDrawCAD2021_Utility.CUtility)
        oConn = OpenConnection(DataPath, oUtility)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If oConn IsNot Nothing Then
            oConn.Close()
            oConn = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The unit system that the library's values are kept in, as its unit categories record it;
    ''' Metric when none does.
    ''' </summary>
    Public Function GetCurrentDataUnitType() As EnumUnitType
        Dim oValue As Object = ExecuteScalar(oConn, "Select Top 1 CurrentUnitType From UnitCategory")
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return EnumUnitType.Metric
        Return CType(CInt(oValue), EnumUnitType)
    End Function

    ''' <summary>
    ''' The name of a property data type, such as Number, Yes/No or Currency.
    ''' </summary>
    Public Function GetPropertyTypeByID(ByVal PropertyDataTypeID As Integer) As String
        Dim oValue As Object = ExecuteScalar(oConn, "Select PropertyType From PropertyDataType Where PropertyDataTypeID = " & PropertyDataTypeID)
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return String.Empty
        Return CStr(oValue)
    End Function

    ''' <summary>
    ''' The category's row with CurrentUnitType, UnitIDImperial and UnitIDMetric.
    ''' </summary>
    Public Function GetUnitCategoryWithDefaultUnit(ByVal CategoryID As Integer) As DataTable
        Return FillDataTable(oConn, "Select UnitCategoryID, InternalName, CurrentUnitType, UnitIDImperial, UnitIDMetric From UnitCategory Where UnitCategoryID = " & CategoryID, "UnitCategory")
    End Function

    ''' <summary>
    ''' The factor that a value in the first unit is multiplied by to give it in the second; 1 when
    ''' the pair has no factor.
    ''' </summary>
    Public Function GetUnitConversionFactor(ByVal FromUnitID As Integer, ByVal ToUnitID As Integer) As Double
        Dim oValue As Object = ExecuteScalar(oConn, "Select Factor From UnitConversion Where FromUnitID = " & FromUnitID & " and ToUnitID = " & ToUnitID)
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return 1
        Return CDbl(oValue)
    End Function

    ''' <summary>
    ''' The number of decimals that values in this unit are rounded to.
    ''' </summary>
    Public Function GetUnitPrecision(ByVal UnitID As Integer) As Integer
        Dim oValue As Object = ExecuteScalar(oConn, "Select Precision From Units Where UnitID = " & UnitID)
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return 0
        Return CInt(oValue)
    End Function

End Class
