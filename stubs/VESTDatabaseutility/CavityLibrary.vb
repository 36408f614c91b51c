' Stand-in for the manifold design program's cavity library reader (VESTDatabaseutility), which
' cannot be had here. The library is a folder holding InchVESTMDToolsLibrary.mdb and
' MMVESTMDToolsLibrary.mdb; here each is an XML file of the stand-in's own:
'   <CavityLibrary>
'     <Cavity Name="CV10-2" IsFootPrint="False" Envelope="20 x 30 x 15" Step0Dia="19.05" />
'     <Material Name="Aluminum" />
'   </CavityLibrary>
' A library kept in SQL Server cannot be reached from here.
Imports System.Xml.Linq

Namespace VESTDatabaseutility

    ''' <summary>
    ''' Where the libraries are kept in SQL Server.
    ''' </summary>
    Public Class VESTMDToolsSqlSetting
        Public DataSource As String
        Public UserName As String
        Public Password As String
        Public InchDatabase As String
        Public MMDatabase As String
        Public CommonDatabase As String
    End Class

    ''' <summary>
    ''' The cavities of the library for one length unit.
    ''' </summary>
    Public Class CavityLibrary
        Protected Library As XElement

        ''' <summary>
        ''' Opens the inch library for the unit "Inch" (any case), else the millimetre one.
        ''' </summary>
        Public Sub New(ByVal LibraryPath As String, ByVal LengthUnit As String, Optional ByVal UseSQL As Boolean = False, Optional ByVal SqlSetting As VESTMDToolsSqlSetting = Nothing)
            If UseSQL Then Throw New InvalidOperationException("The SQL Server library " & SqlSetting.DataSource & " cannot be reached.")
            Dim FileName As String = IO.Path.Combine(LibraryPath, If(String.Equals(LengthUnit, "Inch", StringComparison.OrdinalIgnoreCase), "Inch", "MM") & "VESTMDToolsLibrary.mdb")
            If Not IO.File.Exists(FileName) Then Throw New IO.FileNotFoundException("No cavity library", FileName)
            Library = XElement.Load(FileName)
        End Sub

        Private Function Cavity(ByVal CavityName As String) As XElement
            Dim el As XElement = Library.Elements("Cavity").FirstOrDefault(Function(c) String.Equals(CStr(c.Attribute("Name")), CavityName, StringComparison.OrdinalIgnoreCase))
            If el Is Nothing Then Throw New ArgumentException("The library has no cavity " & CavityName)
            Return el
        End Function

        Public Function IsFootPrint(ByVal CavityName As String) As Boolean
            Return CStr(Cavity(CavityName).Attribute("IsFootPrint")) = "True"
        End Function

        Public Function GetFootPrintEnvelope(ByVal CavityName As String) As String
            Return If(CStr(Cavity(CavityName).Attribute("Envelope")), String.Empty)
        End Function

        Public Function GetStep0Dia(ByVal CavityName As String) As String
            Return If(CStr(Cavity(CavityName).Attribute("Step0Dia")), String.Empty)
        End Function

        Public Sub CloseConn()
            Library = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' The block materials of the library.
    ''' </summary>
    Public Class MaterialLibrary
        Inherits CavityLibrary

        Public Sub New(ByVal LibraryPath As String, ByVal LengthUnit As String, ByVal UseSQL As Boolean, ByVal SqlSetting As VESTMDToolsSqlSetting)
            MyBase.New(LibraryPath, LengthUnit, UseSQL, SqlSetting)
        End Sub

        Public Sub GetMaterialList(ByRef Materials() As String)
            Materials = Library.Elements("Material").Select(Function(m) CStr(m.Attribute("Name"))).ToArray()
        End Sub
    End Class

End Namespace
