Imports Autodesk.AutoCAD.ApplicationServices

Namespace Global.HyDraw_UnitConverter

    ''' <summary>
    ''' The unit converter's look-up of units, over the unit categories of the active drawing
    ''' (HyDrawUnits).
    ''' </summary>
    Public Class HyDrawUnit

        ''' <summary>
        ''' The name shown for the unit with this internal name, or empty when no category has it.
        ''' </summary>
        Public Function GetUnitDisplayName(ByVal UnitInternalName As String) As String
            Dim oUnits As New HyDrawCAD2021_Utility.HyDrawUnits(Core.Application.DocumentManager.MdiActiveDocument, False)
            For Each oCategory As HyDrawCAD2021_Utility.HyDrawUnits.UnitCategory In oUnits.Categories.UnitCategories
                If oCategory.UnitExist(UnitInternalName) Then Return oCategory.UnitByInternalName(UnitInternalName).DisplayName
            Next
            Return String.Empty
        End Function

    End Class

End Namespace
