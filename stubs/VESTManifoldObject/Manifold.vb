' Stand-in for the manifold design program's VESTManifoldObject.Manifold (COM object library): a
' manifold block as the schematic hands it to the program, its cavities and nets, written to and
' read from an XML file. The program itself cannot be had here.
Namespace VESTManifoldObject

    Public Class Manifold

        ''' <summary>
        ''' The block's mounting holes: how many, through the block or not, and the cavity drilled.
        ''' </summary>
        Public Class MountingHole
            Public NoOfHoles As Short
            Public IsThrough As Boolean
            Public CCavity As Cavity
        End Class

        Public DWGNumber As String = String.Empty
        Public BlockMaterial As String
        Public MaterialXSectionListName As String = String.Empty
        Public XDrillLibraryName As String = String.Empty
        Public DrillDiaListName As String = String.Empty
        Public ProjectionType As String = String.Empty
        Public MountingFace As String = String.Empty
        Public TitleDrawnBy As String = String.Empty
        Public TitleCheckedBy As String = String.Empty
        Public TitleApprovedBy As String = String.Empty
        Public DecimalSeparatorForOutPut As String = "."
        Public SlendernessRatio As Double
        Public MCAllwSurfaceThick As Double
        Public MCAllwInnerBlockThick As Double
        Public CostFactorBlockSize As Double
        Public CostFactorDrillLength As Double
        Public NumberOfAxis As Integer
        Public MountingHoles As New List(Of MountingHole)
        Public EmbossTexts As New List(Of EmbossText)
        ''' <summary>
        ''' Per face index: no ports on it, no valves on it.
        ''' </summary>
        Public FacesFreeOfPorts As New SortedDictionary(Of Integer, Boolean)
        Public FacesFreeOfValves As New SortedDictionary(Of Integer, Boolean)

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

        Public ReadOnly Property NumberOfNets As Integer
            Get
                Return Nets.Count
            End Get
        End Property

        ''' <summary>
        ''' The net at this position, from 1.
        ''' </summary>
        Public Function GetNet(ByVal Index As Integer) As Net
            Return Nets(Index - 1)
        End Function

        Public ReadOnly Property NoOfMountingHoles As Integer
            Get
                Return MountingHoles.Count
            End Get
        End Property

        Public Sub AddMountingHoles(ByVal oHoles As MountingHole)
            MountingHoles.Add(oHoles)
        End Sub

        Public Sub RemoveAllMountingHoles()
            MountingHoles.Clear()
        End Sub

        Public ReadOnly Property NumberOfEmbossText As Integer
            Get
                Return EmbossTexts.Count
            End Get
        End Property

        ''' <summary>
        ''' The emboss text at this position, from 1.
        ''' </summary>
        Public Function GetEmbossText(ByVal Index As Integer) As EmbossText
            Return EmbossTexts(Index - 1)
        End Function

        Public Sub AddEmbossText(ByVal oText As EmbossText)
            EmbossTexts.Add(oText)
        End Sub

        Public Sub RemoveAllEmbossTexts()
            EmbossTexts.Clear()
        End Sub

        Public Sub SetIsFaceFreeOfPorts(ByVal FaceIndex As Integer, ByVal Value As Boolean)
            FacesFreeOfPorts(FaceIndex) = Value
        End Sub

        Public Sub SetIsFaceFreeOfValves(ByVal FaceIndex As Integer, ByVal Value As Boolean)
            FacesFreeOfValves(FaceIndex) = Value
        End Sub

        ''' <summary>
        ''' Reads a manifold that WriteToXML wrote; False when the file cannot be read as one.
        ''' </summary>
        Public Function ReadFromXML(ByVal FileName As String) As Boolean
            Try
                ManifoldXml.Read(Me, FileName)
                Return True
            Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is Xml.XmlException OrElse TypeOf ex Is FormatException
                Return False
            End Try
        End Function

        Public Sub WriteToXML(ByVal FileName As String)
            ManifoldXml.Write(Me, FileName)
        End Sub

    End Class

End Namespace
