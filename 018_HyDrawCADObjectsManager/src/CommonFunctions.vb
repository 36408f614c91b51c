''' <summary>
''' Tests on the objects of a hydraulic system that the item-ID code shares.
''' </summary>
Public Module CommonFunctions

    ''' <summary>
    ''' A hose: a component of the component group "Hoses", which gets hose IDs of its own.
    ''' </summary>
    Public Function IsHoseTypeComponent(ByVal oComp As HyDrawSystem.ComponentBase) As Boolean
        Dim Group As HyDrawSystem.PropertySpec = oComp.InternalProperties("ComponentGroup")
        Return Group IsNot Nothing AndAlso Group.Value.ToUpperInvariant = "HOSES"
    End Function

End Module
