' Defines the two-value unit system that data contract serialization exchanges under the contract
' name Settings.EnumUnitType.
Imports System.Runtime.Serialization

Namespace HyDrawDataTestService
    
    '''<summary>
    '''Settings.EnumUnitType
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    <System.Runtime.Serialization.DataContractAttribute(Name:="Settings.EnumUnitType", [Namespace]:="http://schemas.datacontract.org/2004/07/HyDrawUtility")>  _
    Public Enum SettingsEnumUnitType As Integer
        
        ''' <summary>
        ''' EnumMemberAttribute makes the serializer write the name kMetric rather than the number
        ''' 0.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        [kMetric] = 0
        
        ''' <summary>
        ''' kImperial is stored as 1, so integer values other than 0 and 1 have no serialized member
        ''' name.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        [kImperial] = 1
    End Enum
End Namespace
