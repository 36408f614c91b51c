Imports System.IO
Imports System.Xml.Linq
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Global.HyDraw_UnitConverter

    ''' <summary>
    ''' The unit converter that 004's HyDrawUnit command starts: a value in one unit given in another
    ''' of its category, by the factors of the user's UnitConversion.xml (units by their IDs in
    ''' Units.xml).
    ''' </summary>
    Partial Public Class HyDrawUnit

        Public Sub HyDrawUnit()
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim oResManager As New RenneRo.ResManager
            Dim oValue As PromptDoubleResult = acDoc.Editor.GetDouble(New PromptDoubleOptions(vbLf & oResManager.GetString("Value") & ": "))
            If oValue.Status <> PromptStatus.OK Then Exit Sub
            Dim oFrom As PromptResult = acDoc.Editor.GetString(New PromptStringOptions(vbLf & oResManager.GetString("CurrentUnit") & ": "))
            If oFrom.Status <> PromptStatus.OK Then Exit Sub
            Dim oTo As PromptResult = acDoc.Editor.GetString(New PromptStringOptions(vbLf & oResManager.GetString("ConvertTo") & ": "))
            If oTo.Status <> PromptStatus.OK Then Exit Sub

            Dim Factor As Double
            If GetConversionFactor(oFrom.StringResult.Trim, oTo.StringResult.Trim, Factor) Then
                acDoc.Editor.WriteMessage(vbLf & oValue.Value.ToString() & " " & oFrom.StringResult.Trim & " = " & (oValue.Value * Factor).ToString() & " " & oTo.StringResult.Trim & vbLf)
            Else
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("Invalid") & vbLf)
            End If
        End Sub

        ''' <summary>
        ''' The factor that turns a value in the unit named FromUnit into one in ToUnit (1 for the same
        ''' unit); False when the units or their factor are not listed.
        ''' </summary>
        Public Function GetConversionFactor(ByVal FromUnit As String, ByVal ToUnit As String, ByRef Factor As Double) As Boolean
            Dim SettingsPath As String = New HyDrawCAD2021_Utility.CUtility().LocalSettingsPath
            Dim oUnits As XDocument = XDocument.Load(Path.Combine(SettingsPath, "Units.xml"))
            Dim FromID As String = UnitID(oUnits, FromUnit)
            Dim ToID As String = UnitID(oUnits, ToUnit)
            If FromID Is Nothing OrElse ToID Is Nothing Then Return False
            If FromID = ToID Then
                Factor = 1
                Return True
            End If
            Dim oConversion As XElement = XDocument.Load(Path.Combine(SettingsPath, "UnitConversion.xml")).Root.Elements("UnitConversion").
                FirstOrDefault(Function(x) CStr(x.Element("FromUnitID")) = FromID AndAlso CStr(x.Element("ToUnitID")) = ToID)
            If oConversion Is Nothing Then Return False
            Factor = Double.Parse(CStr(oConversion.Element("MultiplicationFactor")), Globalization.CultureInfo.InvariantCulture)
            Return True
        End Function

        Private Shared Function UnitID(ByVal oUnits As XDocument, ByVal Name As String) As String
            Dim oUnit As XElement = oUnits.Root.Elements("Units").FirstOrDefault(Function(x) String.Equals(CStr(x.Element("DisplayName")), Name, StringComparison.OrdinalIgnoreCase) OrElse
                                                                               String.Equals(CStr(x.Element("InternalName")), Name, StringComparison.OrdinalIgnoreCase))
            Return If(oUnit Is Nothing, Nothing, CStr(oUnit.Element("ID")))
        End Function

    End Class

End Namespace
