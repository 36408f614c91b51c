''' <summary>
''' License type.
''' </summary>
''' <remarks></remarks>
Public Enum LicenseType
    ''' <summary>
    ''' None is 0, the value of an unassigned LicenseType.
    ''' </summary>
    None
    Trial
    Permanent
    Subscrption
End Enum

''' <summary>
''' License status.
''' </summary>
''' <remarks></remarks>
Public Enum LicenseStatus
    ''' <summary>
    ''' Valid is 0, so an unassigned LicenseStatus reads as Valid.
    ''' </summary>
    Valid
    Broken
    Expired
End Enum
