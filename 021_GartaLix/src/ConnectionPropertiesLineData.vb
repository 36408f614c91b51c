Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' What the line size dialog asks of a connection line beside its properties: the display
''' properties of its new connection type, from the library. ConnectionProperties lives below the
''' data interface, so this member of it is an extension here, beside its caller.
''' </summary>
Public Module ConnectionPropertiesLineData

    ''' <summary>
    ''' Gives the line the library's display properties of the connection type (pipe, tube, hose...),
    ''' dropping those the type does not list.
    ''' </summary>
    <Extension()>
    Public Sub SaveDisplayProperties(ByVal oConnProp As HyDrawCAD_Connections.ConnectionProperties, ByVal oEntity As Entity, ByVal LineType As String,
                                     ByVal oConData As HyDrawCAD_DataInterface.ConnectionLineData)
        oConnProp.RefreshDisplayProperty(oEntity.ObjectId, oConData.GetDisplayPropertiesForPhysicalConnectionChanged(LineType), True, True, True)
    End Sub

End Module
