''' <summary>
''' Enums shared by the object model and the data layers.
''' </summary>
Public Class Utilities

    ''' <summary>
    ''' The unit system that values are given in. The members keep the values of
    ''' HyDrawCAD2021_Utility.Settings.EnumUnitType (kMetric 0, kImperial 1), so a drawing's unit
    ''' setting passed where this type is asked for keeps its meaning.
    ''' </summary>
    Public Enum EnumUnitType
        Metric = 0
        Imperial = 1
        ' The name the units page of the settings dialog (026) gives it.
        English = Imperial
    End Enum

End Class
