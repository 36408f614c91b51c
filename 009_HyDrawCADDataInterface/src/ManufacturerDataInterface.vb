' Fills a URL template taken from configuration with a symbol name and three model values, and
' strips a trailing unit from value strings. The constructor reads the manufacturer, model code
' and base model from a ModelData record once. GetUrl then puts those stored values into the
' template. RemoveUnit works on its own and uses none of that state.
Imports System.Globalization

Public Class ManufacturerDataInterface
    Private SymbolName As String
    Private Manufacturer As String
    Private ModelCode As String
    Private ModelFamily As String

    Private oCompdata As HyDrawSystem.ModelData
    Private SymbolComp As HyDrawSystem.ModelData
    ''' <summary>
    ''' The template is the connection string named HyDrawModelCodeConfig in the config file of the
    ''' executing assembly, not the host executable. Replace changes every occurrence of a
    ''' placeholder, and any placeholder missing from the template is simply not used.
    ''' </summary>
    Public Function GetUrl(ByVal SymbolName As String) As String
        Dim config As System.Configuration.Configuration = _
        System.Configuration.ConfigurationManager.OpenExeConfiguration _
       (System.Reflection.Assembly.GetExecutingAssembly.Location)
        Dim URL As String
        URL = config.ConnectionStrings.ConnectionStrings("HyDrawModelCodeConfig").ConnectionString
        URL = URL.Replace("[SYMBOL]", SymbolName)
        URL = URL.Replace("[MANUFACTURER]", Manufacturer)
        URL = URL.Replace("[MODELCODE]", ModelCode)
        URL = URL.Replace("[MODELFAMILY]", ModelFamily)
        Return URL
    End Function

    Public Sub New(ByVal SymbComp As HyDrawSystem.ModelData)
        SymbolComp = SymbComp
        ModelCode = SymbolComp.Item("ModelCode").Value
        ModelFamily = SymbolComp.Item("BaseModel").Value
        Manufacturer = SymbolComp.Item("Manufacturer").Value
    End Sub


    ''' <summary>
    ''' Example: "210 bar" gives "210" and "40LPM" gives "40". Input with no recognised suffix
    ''' returns an empty string, not the original value.
    ''' </summary>
    Public Function RemoveUnit(ByVal Value As String) As String
        Dim iCulture As System.Globalization.CultureInfo
        iCulture = New CultureInfo("en-US")

        If Value = "" Then
            Return String.Empty
        Else
            Dim SysValuelength As Integer
            Dim RemovedValue As String = String.Empty
            SysValuelength = Value.Length

            If Value.ToUpper(iCulture).EndsWith("BAR") Or Value.ToUpper(iCulture).EndsWith("PSI") Then
                SysValuelength = SysValuelength - 3
                RemovedValue = Value.Remove(SysValuelength, 3)
            ElseIf Value.ToUpper(iCulture).EndsWith("GPM") Or Value.ToUpper(iCulture).EndsWith("LPM") Then
                SysValuelength = SysValuelength - 3
                RemovedValue = Value.Remove(SysValuelength, 3)
            ElseIf Value.ToUpper().EndsWith("NM") Then
                SysValuelength = SysValuelength - 2
                RemovedValue = Value.Remove(SysValuelength, 2)
            End If

            Return RemovedValue.Trim
        End If
    End Function
End Class
