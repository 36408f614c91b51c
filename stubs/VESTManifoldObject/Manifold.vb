' Stand-in for the manifold design program's VESTManifoldObject.Manifold (COM object library): a
' manifold block as the schematic hands it to the program, its cavities and nets, written to and
' read from an XML file. The program itself cannot be had here.
Namespace VESTManifoldObject

    Public Class Manifold

        Public ManifoldName As String = String.Empty
        Public LengthUnit As String = "MM"
        Public NoOfOrificePlugs As Integer
        Public NoOfComponentPatterns As Integer
        Public Cavities As New List(Of Cavity)
        Public Nets As New List(Of Net)

        Public ReadOnly Property NumberOfCavities As Integer
            Get
                Return Cavities.Count
            End Get
        End Property

        ''' <summary>
        ''' The cavity at this position, from 1.
        ''' </summary>
        Public Function GetCavity(ByVal Index As Integer) As Cavity
            Return Cavities(Index - 1)
        End Function

        ''' <summary>
        ''' Adds a cavity; a component's first footprint cavity counts one more component pattern.
        ''' </summary>
        Public Sub AddCavity(ByVal oCavity As Cavity)
            Cavities.Add(oCavity)
            If oCavity.IsFootPrint AndAlso oCavity.CavityID = oCavity.FootPrintID Then NoOfComponentPatterns += 1
        End Sub

        Public Function GetCavityByCavityID(ByVal CavityID As String) As Cavity
            Return Cavities.Find(Function(c) c.CavityID = CavityID)
        End Function

        Public Function GetCavityByComponentID(ByVal ComponentID As String) As Cavity
            Return Cavities.Find(Function(c) c.ComponentID = ComponentID)
        End Function

        Public Sub RemoveCavityByCavityID(ByVal CavityID As String)
            Cavities.RemoveAll(Function(c) c.CavityID = CavityID)
        End Sub

        ''' <summary>
        ''' The cavities of one footprint (from 1), its head (CavityID = FootPrintID) first.
        ''' </summary>
        Public Function GetFootPrint(ByVal FootPrintID As String) As Collection
            Dim oFootPrint As New Collection
            For Each c As Cavity In Cavities.Where(Function(x) x.FootPrintID = FootPrintID).OrderBy(Function(x) If(x.CavityID = FootPrintID, 0, 1))
                oFootPrint.Add(c)
            Next
            Return oFootPrint
        End Function

        Public Sub AddNet(ByVal oNet As Net)
            Nets.Add(oNet)
        End Sub

        Public Sub WriteToXML(ByVal FileName As String)
            ManifoldXml.Write(Me, FileName)
        End Sub

    End Class

End Namespace
