' Stand-in for the manifold design program's VESTManifoldObject.Cavity (COM object library): one
' cavity of a manifold block, the component it takes, and its numbered ports (net, flow, depth,
' connection type, pilot and drain flags). The program itself cannot be had here.
Namespace VESTManifoldObject

    Public Class Cavity

        ''' <summary>
        ''' A linked document or CAD file of a component.
        ''' </summary>
        Public Structure Documents
            Public FileName As String
            Public FolderPath As String
            Public Description As String
        End Structure

        ''' <summary>
        ''' The model data of a component or of one of its accessories.
        ''' </summary>
        Public Class ModelData
            Public ModelCode As String
            Public PartNumber As String
            Public Description As String
            Public Manufacturer As String
            Public Price As String
            Public MaximumFlowGPM As String
            Public MaximumFlowLPM As String
            Public MaximumPressurePSI As String
            Public MaximumPressureBAR As String
            Public Free1 As String
            Public Free2 As String
            Public Free15 As String
            Public SealKit As String
            Public TighteningTorqueSteel As String
            Public TighteningTorqueAluminum As String
            Public CoilTorque As Double
            Public Label As String
            Public LinkedDocs As New Collection
            Public LinkedCADFiles As New Collection
        End Class

        Public Structure Accessory
            Public AccessoryID As String
            Public ModelData As ModelData
        End Structure

        ''' <summary>
        ''' The component in the cavity: its model data and accessories.
        ''' </summary>
        Public Class ValveProperty
            Inherits ModelData
            Public Accessories As New List(Of Accessory)

            Public Sub AddAccessory(ByVal oAccessory As Accessory)
                Accessories.Add(oAccessory)
            End Sub
        End Class

        ''' <summary>
        ''' One port of the cavity.
        ''' </summary>
        Public Class Port
            Public NetName As String = String.Empty
            Public Flow As Double
            Public Depth As Double
            Public ConnectionType As String = String.Empty
            Public IsPilot As Boolean
            Public IsDrain As Boolean
        End Class

        Public CavityID As String = String.Empty
        Public CavityName As String = String.Empty
        Public CavityType As String = String.Empty
        Public ComponentID As String = String.Empty
        Public FootPrintID As String = String.Empty
        Public PortApplicationName As String = String.Empty
        Public FacePreference As Integer
        Public IsFootPrint As Boolean
        Public IsOrifice As Boolean
        Public IsSinkable As Boolean = True
        ''' <summary>
        ''' The footprint's envelope as the library gives it, e.g. "20 x 30 x 15".
        ''' </summary>
        Public EnvelopDimensions As String = String.Empty
        ''' <summary>
        ''' The first step of the drilled cavity: diameter, depth and point angle.
        ''' </summary>
        Public Circle0Dia As Double
        Public Circle0Depth As Double
        Public Circle0Angle As Double
        Public ComponentProperties As New ValveProperty
        ''' <summary>
        ''' The ports by number (1 to 6 in use).
        ''' </summary>
        Public Ports As New SortedDictionary(Of Short, Port)

        Private Function PortOf(ByVal PortNumber As Short) As Port
            If Not Ports.ContainsKey(PortNumber) Then Ports.Add(PortNumber, New Port)
            Return Ports(PortNumber)
        End Function

        Public ReadOnly Property NumberOfPorts As Integer
            Get
                Return Ports.Count
            End Get
        End Property

        ''' <summary>
        ''' A port not set yet reads as empty.
        ''' </summary>
        Private Function PortRead(ByVal PortNumber As Short) As Port
            Return If(Ports.ContainsKey(PortNumber), Ports(PortNumber), New Port)
        End Function

        Public Function GetPortNetName(ByVal PortNumber As Short) As String
            Return PortRead(PortNumber).NetName
        End Function

        Public Sub SetPortNetName(ByVal PortNumber As Short, ByVal NetName As String)
            PortOf(PortNumber).NetName = NetName
        End Sub

        Public Function GetPortFlow(ByVal PortNumber As Short) As Double
            Return PortRead(PortNumber).Flow
        End Function

        Public Sub SetPortFlow(ByVal PortNumber As Short, ByVal Flow As Double)
            PortOf(PortNumber).Flow = Flow
        End Sub

        Public Sub SetPortDepth(ByVal PortNumber As Short, ByVal Depth As Double)
            PortOf(PortNumber).Depth = Depth
        End Sub

        Public Function GetPortConnectionType(ByVal PortNumber As Short) As String
            Return PortRead(PortNumber).ConnectionType
        End Function

        Public Sub SetPortConnectionType(ByVal PortNumber As Short, ByVal ConnectionType As String)
            PortOf(PortNumber).ConnectionType = ConnectionType
        End Sub

        Public Sub SetIsPilotPort(ByVal PortNumber As Short, ByVal Value As Boolean)
            PortOf(PortNumber).IsPilot = Value
        End Sub

        Public Sub SetIsDrainPort(ByVal PortNumber As Short, ByVal Value As Boolean)
            PortOf(PortNumber).IsDrain = Value
        End Sub

        Public Property Port1NetName As String
            Get
                Return GetPortNetName(1)
            End Get
            Set(ByVal value As String)
                SetPortNetName(1, value)
            End Set
        End Property

        Public Property Port2NetName As String
            Get
                Return GetPortNetName(2)
            End Get
            Set(ByVal value As String)
                SetPortNetName(2, value)
            End Set
        End Property

        Public Property Port3NetName As String
            Get
                Return GetPortNetName(3)
            End Get
            Set(ByVal value As String)
                SetPortNetName(3, value)
            End Set
        End Property

        Public Property Port4NetName As String
            Get
                Return GetPortNetName(4)
            End Get
            Set(ByVal value As String)
                SetPortNetName(4, value)
            End Set
        End Property

    End Class

End Namespace
