' Reads connection types and their model, design and display properties from the library through
' the class's open connection. Each method runs one query whose ? placeholders take the arguments
' in the order given. Single lookups by ID, internal name or display name return one value, and
' lists come back as named DataTables. The ForApps methods pass their arguments to the WCF methods
' and wrap the resulting property specs in a Properties collection through ToProperties. Unit
' lookups take two steps: the property's unit category is read from this library, then
' mvarHyDrawGenData gives that category's default unit.
Imports HyDrawSystem
Imports HyDrawSystem.Utilities

''' <summary>
''' The connection types and their model, design and display properties as the drawing
''' application reads them. Display property tables hold PropertyID, InternalName and DisplayName
''' in that order.
''' </summary>
Partial Public Class ConnectionLineData
    Implements IDisposable

#Region "Connection types"

    ''' <summary>
    ''' Every connection type, its columns in this order: ConnectionTypeID, ConnectionType (the
    ''' name shown), Layer, Color, LinePattern, LineWeight (9999 for BYLAYER), ApplicationID,
    ''' AllowEdit and InternalName. The line weight is kept without unit, so UnitType changes
    ''' nothing.
    ''' </summary>
    Public Function GetConnectionTypes(ByVal UnitType As EnumUnitType) As DataTable
        ' Ordering by ConnectionTypeID keeps the rows in ID order, whatever their names.
        Return FillDataTable(oConn, "Select ConnectionTypeID, ConnectionType, Layer, Color, LinePattern, LineWeight, ApplicationID, AllowEdit, InternalName From ConnectionType Order By ConnectionTypeID", "ConnectionTypes")
    End Function

    Public Function GetConnectionTypeData(ByVal InternalName As String) As DataTable
        ' Select * returns every column of the type. A name that matches no row gives an empty
        ' table that still has the columns.
        Return FillDataTable(oConn, "Select * From ConnectionType Where InternalName = ?", "ConnectionType", InternalName)
    End Function

    Public Function GetConnectionInternalName(ByVal DisplayName As String) As String
        ' Converts the name shown to the user into the internal name that GetConnectionTypeData
        ' and the ForApps methods expect.
        Return GetStringValueUsingCommandExecuteScalar("Select InternalName From ConnectionType Where ConnectionType = ?", DisplayName)
    End Function

    ''' <summary>
    ''' The model properties of the connection type, hidden and without value, in SortKey order;
    ''' an empty set when the type has none.
    ''' </summary>
    Public Function GetConnectionPropertiesForApps(ByVal ConnectionTypeIntName As String, ByVal UnitType As EnumUnitType) As Properties
        ' A Nothing result from the WCF method still gives an empty Properties, because
        ' ToProperties checks for it.
        Return ToProperties(GetConnectionPropertiesWCF(ConnectionTypeIntName, UnitType))
    End Function

    Public Function GetConnectionDesignPropertiesForApps(ByVal ConnectionTypeIntName As String, ByVal UnitType As EnumUnitType) As Properties
        Return ToProperties(GetConnectionDesignPropertiesWCF(ConnectionTypeIntName, UnitType))
    End Function

    ''' <summary>
    ''' Adds the specs one at a time in array order. A Nothing array adds none, so callers always
    ''' get a collection back.
    ''' </summary>
    Private Shared Function ToProperties(ByVal oSpecs() As PropertySpec) As Properties
        Dim oProperties As New Properties
        If oSpecs IsNot Nothing Then
            For Each oSpec As PropertySpec In oSpecs
                oProperties.AddProperty(oSpec)
            Next
        End If
        Return oProperties
    End Function

#End Region

#Region "Model properties"

    Public Function GetDisplayableModelProperties() As DataTable
        ' DisplayProperty <> 0 counts any nonzero flag as displayable, so both -1 (Access True)
        ' and 1 pass.
        Return FillDataTable(oConn, "Select PropertyID, InternalName, DisplayName From ConnectionProperty Where DisplayProperty <> 0 Order By DisplayName", "DisplayableModelProperties")
    End Function

    Public Function GetPropertyDisplayName(ByVal PropertyID As Integer) As String
        Return GetStringValueUsingCommandExecuteScalar("Select DisplayName From ConnectionProperty Where PropertyID = ?", PropertyID)
    End Function

    ''' <summary>
    ''' This overload looks up by internal name, while the other one looks up by numeric ID. Both
    ''' read the same column.
    ''' </summary>
    Public Function GetPropertyDisplayName(ByVal InternalName As String) As String
        Return GetStringValueUsingCommandExecuteScalar("Select DisplayName From ConnectionProperty Where InternalName = ?", InternalName)
    End Function

    Public Function GetPropertyID(ByVal DisplayName As String) As Integer
        Return GetIntegerValueUsingCommandExecuteScalar("Select PropertyID From ConnectionProperty Where DisplayName = ?", DisplayName)
    End Function

    Public Function GetPropertyInternalName(ByVal PropertyID As Integer) As String
        Return GetStringValueUsingCommandExecuteScalar("Select InternalName From ConnectionProperty Where PropertyID = ?", PropertyID)
    End Function

    Public Function GetPropertyUnitCategoryID(ByVal InternalName As String) As Integer
        Return GetIntegerValueUsingCommandExecuteScalar("Select UnitCategory From ConnectionProperty Where InternalName = ?", InternalName)
    End Function

    ''' <summary>
    ''' The display name of the library's default unit for the property in the given system; empty
    ''' for a property without unit.
    ''' </summary>
    Public Function GetPropertyUnits(ByVal InternalName As String, ByVal UnitType As EnumUnitType) As String
        ' The category comes from ConnectionProperty. A design property with the same internal
        ' name goes through GetDesignPropertyUnits instead and can resolve to another unit.
        Return mvarHyDrawGenData.GetDefaultUnit(GetPropertyUnitCategoryID(InternalName), UnitType)
    End Function

#End Region

#Region "Design properties"

    Public Function GetDisplayableDesignProperties() As DataTable
        ' This is the same filter as GetDisplayableModelProperties, applied to the design property
        ' table.
        Return FillDataTable(oConn, "Select PropertyID, InternalName, DisplayName From ConnectionDesignProperty Where DisplayProperty <> 0 Order By DisplayName", "DisplayableDesignProperties")
    End Function

    Public Function GetDesignPropertyDataTypeID(ByVal InternalName As String) As Integer
        ' Returns the stored data type code as a number. Callers map it to a type themselves.
        Return GetIntegerValueUsingCommandExecuteScalar("Select PropertyDataType From ConnectionDesignProperty Where InternalName = ?", InternalName)
    End Function

    Public Function GetDesignPropertyDisplayName(ByVal PropertyID As Integer) As String
        Return GetStringValueUsingCommandExecuteScalar("Select DisplayName From ConnectionDesignProperty Where PropertyID = ?", PropertyID)
    End Function

    Public Function GetDesignPropertyDisplayName(ByVal InternalName As String) As String
        Return GetStringValueUsingCommandExecuteScalar("Select DisplayName From ConnectionDesignProperty Where InternalName = ?", InternalName)
    End Function

    ''' <summary>
    ''' This is the reverse of GetDesignPropertyDisplayName(String), so a display name can be
    ''' round-tripped to the internal name the other design lookups take.
    ''' </summary>
    Public Function GetDesignPropertyInternalName(ByVal DisplayName As String) As String
        Return GetStringValueUsingCommandExecuteScalar("Select InternalName From ConnectionDesignProperty Where DisplayName = ?", DisplayName)
    End Function

    Public Function GetDesignPropertyInternalName(ByVal PropertyID As Integer) As String
        Return GetStringValueUsingCommandExecuteScalar("Select InternalName From ConnectionDesignProperty Where PropertyID = ?", PropertyID)
    End Function

    Public Function GetDesignPropertyUnitCategoryID(ByVal InternalName As String) As Integer
        Return GetIntegerValueUsingCommandExecuteScalar("Select UnitCategory From ConnectionDesignProperty Where InternalName = ?", InternalName)
    End Function

    Public Function GetDesignPropertyUnits(ByVal InternalName As String, ByVal UnitType As EnumUnitType) As String
        ' The unit category is read from ConnectionDesignProperty, not ConnectionProperty, before
        ' the default unit is asked for.
        Return mvarHyDrawGenData.GetDefaultUnit(GetDesignPropertyUnitCategoryID(InternalName), UnitType)
    End Function

#End Region

#Region "Display properties"

    Public Function GetDisplayProperties() As DataTable
        ' Lists every display property in the library, whether or not any connection type is
        ' linked to it. GetConnectionLinkedDisplayProperties narrows the list to one type.
        Return FillDataTable(oConn, "Select PropertyID, InternalName, DisplayName From ConnectionDisplayProperties Order By DisplayName", "ConnectionDisplayProperties")
    End Function

    Public Function GetDisplayPropertyIDByInternalName(ByVal InternalName As String) As Integer
        ' The returned ID is the DisplayPropID key that GetDisplayPropertyInfo takes.
        Return GetIntegerValueUsingCommandExecuteScalar("Select PropertyID From ConnectionDisplayProperties Where InternalName = ?", InternalName)
    End Function

    ''' <summary>
    ''' The parts that a display property is made of (DisplayPropID, PropertyID, isDesignProperty,
    ''' Prefix, Suffix, ShowUnit, PropIndex), in PropIndex order.
    ''' </summary>
    Public Function GetDisplayPropertyInfo(ByVal DisplayPropID As Integer) As DataTable
        ' Each row carries its own Prefix, Suffix and ShowUnit. Ordering by PropIndex gives the
        ' parts in index order, so callers can build the label in sequence.
        Return FillDataTable(oConn, "Select * From ConnectionDisplayPropertyInfo Where DisplayPropID = ? Order By PropIndex", "DisplayPropertyInfo", DisplayPropID)
    End Function

    ''' <summary>
    ''' The display properties linked to the connection type by its numeric ID.
    ''' </summary>
    Public Function GetConnectionLinkedDisplayProperties(ByVal ConnTypeID As Integer) As DataTable
        ' The join through LinkConnectionDisplayProperty drops link rows whose PropertyID has no
        ' display property. With no Order By, the rows come in whatever order the database returns
        ' them.
        Return FillDataTable(oConn, "Select ConnectionDisplayProperties.PropertyID, ConnectionDisplayProperties.InternalName, ConnectionDisplayProperties.DisplayName From ConnectionDisplayProperties, LinkConnectionDisplayProperty" &
                             " Where ConnectionDisplayProperties.PropertyID = LinkConnectionDisplayProperty.PropertyID and LinkConnectionDisplayProperty.ConnectionTypeID = ?", "ConnectionLinkedDisplayProperties", ConnTypeID)
    End Function

#End Region

End Class
