' Holds the drafting preferences for the add-in as one COM-visible object. These cover balloon
' shapes, naming and item-ID rules, envelope line style, text sizes, spacing distances, part-list
' settings and title-block locations. Most members are plain get/set pairs over private fields,
' and each field starts with the default in its initializer. Lengths are stored twice, once in
' inches and once in millimetres, and the unit-neutral properties choose one of each pair from
' DrawingUnit, so DrawingUnit must be set before those are read or written. The constructor fills
' in the title-block template folder from the current culture.
Imports System.Globalization
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices

''' <summary>
''' The three GUIDs are, in order, the class, interface and events identifiers that COM clients bind
''' to. They must stay identical to ClassId, InterfaceId and EventsId below, and changing any of
''' them turns this into a different COM class for existing registrations. ComClass also needs a
''' public parameterless constructor, which Sub New provides.
''' </summary>
<ComClass("32093C98-304B-4D4D-99AC-E31007AC99A0", "2D99BA73-2927-4940-BFBB-E73D440C9EB2", "8DFD9D7F-FB42-4D87-B843-2011930BE07A")>
Public Class Settings

    ''' <summary>
    ''' Same GUID as the first argument of the ComClass attribute.
    ''' </summary>
    Public Const ClassId As String =
     "32093C98-304B-4D4D-99AC-E31007AC99A0"

    ''' <summary>
    ''' Same GUID as the third ComClass argument, the events identifier, even though it is declared
    ''' here before InterfaceId.
    ''' </summary>
    Public Const EventsId As String =
      "8DFD9D7F-FB42-4D87-B843-2011930BE07A"


    ''' <summary>
    ''' Same GUID as the second ComClass argument, the interface identifier.
    ''' </summary>
    Public Const InterfaceId As String =
     "2D99BA73-2927-4940-BFBB-E73D440C9EB2"

    ''' <summary>
    ''' Port symbol shapes numbered from 1. PortSymbol stores a string such as "Circle" rather than
    ''' one of these values, and nothing in this class converts between the two.
    ''' </summary>
    Public Enum EnumExternalPortSymbol
        kCircle = 1
        kOval = 2
        kRectangle = 3
        kSquare = 4
        kDoubleLine = 5
        kCustom = 6
    End Enum
    ''' <summary>
    ''' Numbered 0 to 2. The ConnectorSize property is a Double length and does not use this enum.
    ''' </summary>
    Public Enum EnumConnectorSize
        kSmall = 0
        kMedium = 1
        kLarge = 2
    End Enum
    ''' <summary>
    ''' Implicit values kOff = 0 and kOn = 1. The ConnectionPoint default below is kOff.
    ''' </summary>
    Public Enum EnumConnectionPoint
        kOff
        kOn
    End Enum

    ''' <summary>
    ''' Explicit values 1 to 3. DrawingUnit uses EnumUnitType, not this enum, to choose between inch
    ''' and millimetre fields.
    ''' </summary>
    Public Enum EnumDrawingLengthUnit
        kInch = 1
        kMm = 2
        FEETINCHES = 3
    End Enum
    ''' <summary>
    ''' Implicit values: kAlphabetic = 0, kNumeric = 1, kNone = 2. Components, hoses and accessories
    ''' all default to kNumeric.
    ''' </summary>
    Public Enum EnumItemIDCount
        kAlphabetic
        kNumeric
        kNone
    End Enum
    ''' <summary>
    ''' Implicit values: kNone = 0, kDot = 1, kDash = 2. Every separator field in this class
    ''' defaults to kDash.
    ''' </summary>
    Public Enum EnumItemIDSeparator
        kNone
        kDot
        kDash
    End Enum
    ''' <summary>
    ''' Field initializers are the values that a newly created Settings reports until the matching
    ''' property is assigned.
    ''' </summary>
    Private mvarApplication As String = "Hydraulic"
    ''' <summary>
    ''' Balloon defaults differ by kind: circle for components and accessories, hexagon for
    ''' subsystems, rectangle for hoses.
    ''' </summary>
    Private mvarBalloonType As EnumBalloonType = EnumBalloonType.kCircle
    Private mvarsubSystemBalloonType As EnumBalloonType = EnumBalloonType.kHexagon
    Private mvarAccessoryBalloonType As EnumBalloonType = EnumBalloonType.kCircle
    Private mvarHoseBalloonType As EnumBalloonType = EnumBalloonType.kRectangle
    ''' <summary>
    ''' kOption0 is the third member of EnumNamingStyle, so this default has the value 2.
    ''' </summary>
    Private mvarNameingStyle As EnumNamingStyle = EnumNamingStyle.kOption0
    Private mvarSolinoidNameingStyle As EnumSolenoidNamingStyle = EnumSolenoidNamingStyle.kus
    Private mvarNamingPreference As EnumNamingPreference = EnumNamingPreference.kLeftToRight
    Private mvarJumperRadius As Double = 0.1
    Private mvarAlignTextHorizentally As Boolean = False
    Private mvarConnectorSize As Double = 0.1
    Private mvarConnectionPoint As EnumConnectionPoint = EnumConnectionPoint.kOff
    Private mvarShowDesignNote As Boolean = True
    Private mvarJumperOnIntersection As Boolean = True
    ''' <summary>
    ''' An Integer, not a Boolean. IsManualConnection passes it through unchanged, starting at 0.
    ''' </summary>
    Private mvarManualConnection As Integer = 0
    ''' <summary>
    ''' Held as free text rather than an EnumExternalPortSymbol value, so any string can be stored.
    ''' </summary>
    Private mvarPortSymbol As String = "Circle"
    Private mvarPortAlignment As Boolean = True
    Private mvarPortBalloon As Boolean = False
    Private mvarDispAccessoryITemID As Boolean = True
    Private mvarDisplayItemIDAsNo1 As Boolean = False
    Private mvarDispAccessoryItemIDAsPerComp As Boolean = False
    ''' <summary>
    ''' Despite its name, this holds an EnumItemIDCount (alphabetic, numeric or none), and
    ''' AccessoryItemIDCount exposes it.
    ''' </summary>
    Private mvarIsAccessoryItemIDNumeric As EnumItemIDCount = EnumItemIDCount.kNumeric
    ''' <summary>
    ''' Has no initializer, so DefaultPortType returns Nothing until it is assigned.
    ''' </summary>
    Private mvarDefaultPortType As String
    ''' <summary>
    ''' The colour is kept as a plain integer, and no conversion happens in this class.
    ''' </summary>
    Private mvarEnvelopeLineColor As Integer = 16711935
    Private mvarEnvelopeLineWeight As Double = 0.05
    Private mvarEnvelopeLineType As String = "HIDDEN"
    Private mvarEnvelopeLineScale As Double = 1.0
    ''' <summary>
    ''' The integer literal 0 is converted to the string "0", which is the name of the layer that
    ''' every AutoCAD drawing has.
    ''' </summary>
    Private mvarEnvelopeLayer As String = 0
    Private mvarCommandLine As Boolean = False
    Private mvarPropertyManagerLoadBehavior As Boolean = True
    Private mvarExplorerLoadBehavior As Boolean = True
    ''' <summary>
    ''' Each text size and distance from here on comes as an inch and millimetre pair. The two
    ''' fields are independent, so setting one never recalculates the other.
    ''' </summary>
    Private mvarItemNoTextSizeIN As Double = 0.13
    Private mvarItemNoTextSizeMM As Double = 3.0
    Private mvarDisplayTextSizeIN As Double = 0.13
    Private mvarDisplayTextSizeMM As Double = 3.0
    Private mvarListTextSizeIN As Double = 0.13
    Private mvarListTextSizeMM As Double = 3.0
    ''' <summary>
    ''' Backs SolenoidTextSizeIN and SolenoidTextSizeMM, which DisplaySolenoidTextSize chooses
    ''' between by unit.
    ''' </summary>
    Private mvarSolenoidTextSizeIN As Double = 0.13
    Private mvarSolenoidTextSizeMM As Double = 3.0
    ''' <summary>
    ''' Backs JumperRadius: 0.03 when imperial and 1.0 when metric, until either field is changed.
    ''' </summary>
    Private mvarJumperRadiusIN As Double = 0.03
    Private mvarJumperRadiusMM As Double = 1.0
    ''' <summary>
    ''' Backs ConnectorSize, with the same 0.03 and 1.0 defaults as the jumper radius pair.
    ''' </summary>
    Private mvarConnectorSizeIN As Double = 0.03
    Private mvarConnectorSizeMM As Double = 1.0
    ''' <summary>
    ''' Integer velocities with no unit attached. The pressure-line default is 15 and the
    ''' return-line default is 10.
    ''' </summary>
    Private mvarPressureLineVelocity As Integer = 15
    Private mvarReturnLineVelocity As Integer = 10
    ''' <summary>
    ''' Empty by default. PartListTemplatePath1 returns it as is, with no existence check.
    ''' </summary>
    Private mvarPartListTemplatePath As String = String.Empty
    ''' <summary>
    ''' Starting row and starting column for the part list, both 1 by default.
    ''' </summary>
    Private mvarPartListStartignRowsNo As Integer = 1
    Private mvarPartListStartignColsNo As Integer = 1
    Private mvarDisplayDualUnit As Boolean = False
    ''' <summary>
    ''' Decides which field of each inch and millimetre pair the unit-neutral properties use. The
    ''' default is imperial, so a new object reports inch values.
    ''' </summary>
    Private mvarDrawingUnit As EnumUnitType = EnumUnitType.kImperial
    Private mvarItemIDSeparator As EnumItemIDSeparator = EnumItemIDSeparator.kDash
    Private mvarMonochromeSymbols As Boolean = False
    Private mvarShowPortConfigDialouge As Boolean = True
    ''' <summary>
    ''' Backs LineDistance: 0.15 for imperial and 4.0 for metric.
    ''' </summary>
    Private mvarDistanceBwLinesIN As Double = 0.15
    Private mvarDistanceBwLinesMM As Double = 4.0
    ''' <summary>
    ''' Backs MinConLengthDualDispText: 4.72 for imperial and 120.0 for metric.
    ''' </summary>
    Private mvarConLengthDispTextIN As Double = 4.72
    Private mvarConLengthDispTextMM As Double = 120.0
    Private mvarDisplayTextBothSide As Boolean = False
    ''' <summary>
    ''' Explicit values 1 to 3. The Application property stores the string "Hydraulic" rather than
    ''' one of these values.
    ''' </summary>
    Public Enum EnumApplicationType
        kHyDraulics = 1
        kPneumatics = 2
        kElectricals = 3
    End Enum

    ''' <summary>
    ''' Pressure, flow, length and torque unit enums, each numbering an imperial member 1 and a
    ''' metric member 2.
    ''' </summary>
    Public Enum UnitPressure
        kPSI = 1
        kbar = 2
    End Enum

    Public Enum UnitFlow
        kGPM = 1
        kLPM = 2
    End Enum

    ''' <summary>
    ''' GetUnitLength maps DrawingUnit onto this enum: kImperial gives kINCH (1), and kMetric gives
    ''' kMM (2).
    ''' </summary>
    Public Enum UnitLength
        kINCH = 1
        kMM = 2
    End Enum

    Public Enum UnitTTorque
        kLBFT = 1
        kNM = 2
    End Enum

    ''' <summary>
    ''' Implicit values kMetric = 0 and kImperial = 1. Every unit check below compares only with
    ''' kImperial, so any other value selects the millimetre field, including an out-of-range
    ''' integer cast to this type.
    ''' </summary>
    Public Enum EnumUnitType
        kMetric
        kImperial
    End Enum
    ''' <summary>
    ''' Explicit values 1 to 4. The default ordering is kLeftToRight.
    ''' </summary>
    Public Enum EnumNamingPreference
        kLeftToRight = 1
        kRightToLeft = 2
        kTopToBottom = 3
        kBottomToTop = 4
    End Enum
    ''' <summary>
    ''' Implicit values 0 to 8, running from kOptionSequential to HyDrawDesignNotes.
    ''' </summary>
    Public Enum EnumNamingStyle
        kOptionSequential
        kISOStyle
        kOption0
        kOption1
        kOption2
        kOption3
        kCustomStyle
        GUIDBased
        HyDrawDesignNotes
    End Enum
    Public Enum EnumSolenoidNamingStyle
        kus
        kEurope
    End Enum
    ''' <summary>
    ''' Explicit values 1 to 6, with kNone = 6 last rather than 0.
    ''' </summary>
    Public Enum EnumBalloonType
        kCircle = 1
        kOval = 2
        kRectangle = 3
        kRoundedRectangle = 4
        kHexagon = 5
        kNone = 6
    End Enum
    ''' <summary>
    ''' Implicit values kVertical = 0 and kHorizontal = 1. AutoStackAccID defaults to kHorizontal.
    ''' </summary>
    Public Enum EnumAutoStackAccessoryID
        kVertical
        kHorizontal
    End Enum
    ''' <summary>
    ''' Component categories numbered 1 to 18. No member of this class reads them.
    ''' </summary>
    Public Enum CompType
        kPressureControl = 1
        kDirectionControl = 2
        kSlipInCartridge = 3
        kFlowControl = 4
        kCheckValve = 5
        kPOCheck = 6
        kCounterBalance = 7
        kPump = 8
        kHydraulicMotor = 9
        kOrificePlug = 10
        kPort = 11
        kCylinder = 12
        kFilter = 13
        kAccumulator = 14
        kGauge = 15
        kPressurSwitch = 16
        kPrimeMover = 17
        kMisc = 18
    End Enum
    Private Function IsOpenINBE() As Boolean
        Dim IsOpen As Integer = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("BLOCKEDITOR")
        Return False
    End Function
    Public Property Application As String
        Get
            Return mvarApplication
        End Get
        Set(ByVal value As String)
            mvarApplication = value
        End Set
    End Property
    Public Property BalloonType As EnumBalloonType
        Get
            Return mvarBalloonType
        End Get
        Set(ByVal value As EnumBalloonType)
            mvarBalloonType = value
        End Set
    End Property
    Public Property NamingStyle As EnumNamingStyle
        Get
            Return mvarNameingStyle
        End Get
        Set(ByVal value As EnumNamingStyle)
            mvarNameingStyle = value
        End Set
    End Property
    Public Property SolinoidNamingStyle As EnumSolenoidNamingStyle
        Get
            Return mvarSolinoidNameingStyle
        End Get
        Set(ByVal value As EnumSolenoidNamingStyle)
            mvarSolinoidNameingStyle = value
        End Set
    End Property
    Public Property NamingPreference As EnumNamingPreference
        Get
            Return mvarNamingPreference
        End Get
        Set(ByVal value As EnumNamingPreference)
            mvarNamingPreference = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the inch or millimetre jumper radius, whichever matches DrawingUnit.
    ''' Imperial reads go through the JumperRadiusIN property, so they get the 25.4 factor that
    ''' property applies when IsOpenINBE is true. Metric reads take the field directly. Example with
    ''' the defaults: imperial returns 0.03; after DrawingUnit = kMetric it returns 1.0, and setting
    ''' it to 2 then changes only the millimetre field, so switching back to imperial still returns
    ''' 0.03.
    ''' </summary>
    Public Property JumperRadius As Double
        Get
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                Return JumperRadiusIN
            Else
                Return mvarJumperRadiusMM
            End If
        End Get
        Set(ByVal value As Double)
            ' The setter writes the chosen field directly, not through JumperRadiusIN's setter, so
            ' no scaling is applied on the way in.
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                mvarJumperRadiusIN = value
            Else
                mvarJumperRadiusMM = value
            End If
        End Set
    End Property
    Public Property AlignTextHorizontly As Boolean
        Get
            Return mvarAlignTextHorizentally
        End Get
        Set(ByVal value As Boolean)
            mvarAlignTextHorizentally = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the same unit selection as JumperRadius, over the connector-size pair: 0.03 for
    ''' imperial or 1.0 for metric by default. Imperial reads go through ConnectorSizeIN.
    ''' </summary>
    Public Property ConnectorSize As Double
        Get
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                Return ConnectorSizeIN
            Else
                Return mvarConnectorSizeMM
            End If
        End Get
        Set(ByVal value As Double)
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                mvarConnectorSizeIN = value
            Else
                mvarConnectorSizeMM = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Uses the same unit selection over the DistanceBwLines pair: 0.15 for imperial or 4.0 for
    ''' metric by default. Imperial reads go through DistanceBwLinesIN, and writes go straight to
    ''' the field.
    ''' </summary>
    Public Property LineDistance As Double
        Get
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                Return DistanceBwLinesIN
            Else
                Return mvarDistanceBwLinesMM
            End If
        End Get
        Set(ByVal value As Double)
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                mvarDistanceBwLinesIN = value
            Else
                mvarDistanceBwLinesMM = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Uses the same unit selection over the ConLengthDispText pair: 4.72 for imperial or 120.0 for
    ''' metric by default. Imperial reads go through ConnectionLengthDispTextIN.
    ''' </summary>
    Public Property MinConLengthDualDispText As Double
        Get
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                Return ConnectionLengthDispTextIN
            Else
                Return mvarConLengthDispTextMM
            End If
        End Get
        Set(ByVal value As Double)
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                mvarConLengthDispTextIN = value
            Else
                mvarConLengthDispTextMM = value
            End If
        End Set
    End Property
    Public Property ConnectionPoint As EnumConnectionPoint
        Get
            Return mvarConnectionPoint
        End Get
        Set(ByVal value As EnumConnectionPoint)
            mvarConnectionPoint = value
        End Set
    End Property
    Public Property ShowDesignNote As Boolean
        Get
            Return mvarShowDesignNote
        End Get
        Set(ByVal value As Boolean)
            mvarShowDesignNote = value
        End Set
    End Property
    Public Property JumperOnIntersection As Boolean
        Get
            Return mvarJumperOnIntersection
        End Get
        Set(ByVal value As Boolean)
            mvarJumperOnIntersection = value
        End Set
    End Property
    ''' <summary>
    ''' Integer flag exposed with an Is prefix. Values other than 0 and 1 are stored as given.
    ''' </summary>
    Public Property IsManualConnection As Integer
        Get
            Return mvarManualConnection
        End Get
        Set(ByVal value As Integer)
            mvarManualConnection = value
        End Set
    End Property
    Public Property PortSymbol As String
        Get
            Return mvarPortSymbol
        End Get
        Set(ByVal value As String)
            mvarPortSymbol = value
        End Set
    End Property
    Public Property PortAlignment As Boolean
        Get
            Return mvarPortAlignment
        End Get
        Set(ByVal value As Boolean)
            mvarPortAlignment = value
        End Set
    End Property
    ''' <summary>
    ''' Despite the property's name, this reads and writes the monochrome-symbols flag, which
    ''' defaults to False.
    ''' </summary>
    Public Property ChangeSymbolColor As Boolean
        Get
            Return mvarMonochromeSymbols
        End Get
        Set(ByVal value As Boolean)
            mvarMonochromeSymbols = value
        End Set
    End Property
    Public Property Portballoon As Boolean
        Get
            Return mvarPortBalloon
        End Get
        Set(ByVal value As Boolean)
            mvarPortBalloon = value
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing until assigned, because the backing field has no initializer.
    ''' </summary>
    Public Property DefaultPortType As String
        Get
            Return mvarDefaultPortType
        End Get
        Set(ByVal value As String)
            mvarDefaultPortType = value
        End Set
    End Property
    Public Property EnvelopeLineColor As Integer
        Get
            Return mvarEnvelopeLineColor
        End Get
        Set(ByVal value As Integer)
            mvarEnvelopeLineColor = value
        End Set
    End Property
    Public Property EnvelopeLineWeight As Double
        Get
            Return mvarEnvelopeLineWeight
        End Get
        Set(ByVal value As Double)
            mvarEnvelopeLineWeight = value
        End Set
    End Property
    Public Property EnvelopeLineType As String
        Get
            Return mvarEnvelopeLineType
        End Get
        Set(ByVal value As String)
            mvarEnvelopeLineType = value
        End Set
    End Property
    Public Property EnvelopeLineTypeScale As Double
        Get
            Return mvarEnvelopeLineScale
        End Get
        Set(ByVal value As Double)
            mvarEnvelopeLineScale = value
        End Set
    End Property
    ''' <summary>
    ''' Returns "0" by default, the string produced from the field's integer initializer.
    ''' </summary>
    Public Property EnvelopeLineLayer As String
        Get
            Return mvarEnvelopeLayer
        End Get
        Set(ByVal value As String)
            mvarEnvelopeLayer = value
        End Set
    End Property
    Public Property UseCommandLine As Boolean
        Get
            Return mvarCommandLine
        End Get
        Set(ByVal value As Boolean)
            mvarCommandLine = value
        End Set
    End Property
    Public Property PropertyManagerLoadAtStartup As Boolean
        Get
            Return mvarPropertyManagerLoadBehavior
        End Get
        Set(ByVal value As Boolean)
            mvarPropertyManagerLoadBehavior = value
        End Set
    End Property
    ''' <summary>
    ''' This property and the next three use fields declared further down, in the Part Number
    ''' Setting region. Their defaults are False, True, True and False.
    ''' </summary>
    Public Property ManifoldSelction As Boolean
        Get
            Return mvarManifoldSelection
        End Get
        Set(ByVal value As Boolean)
            mvarManifoldSelection = value
        End Set
    End Property
    Public Property CircuitType As Boolean
        Get
            Return mvarCircuitType
        End Get
        Set(ByVal value As Boolean)
            mvarCircuitType = value
        End Set
    End Property
    Public Property GridSquare As Boolean
        Get
            Return mvarGridSquare
        End Get
        Set(ByVal value As Boolean)
            mvarGridSquare = value
        End Set
    End Property
    Public Property AutoInsert As Boolean
        Get
            Return mvarAutoInsert
        End Get
        Set(ByVal value As Boolean)
            mvarAutoInsert = value
        End Set
    End Property
    Public Property ExplorerLoadAtStartup As Boolean
        Get
            Return mvarExplorerLoadBehavior
        End Get
        Set(ByVal value As Boolean)
            mvarExplorerLoadBehavior = value
        End Set
    End Property
    ''' <summary>
    ''' Its field is declared at the end of the class and defaults to True, the same as the other
    ''' two load-at-startup flags.
    ''' </summary>
    Public Property ISOElementLoadAtStartup As Boolean
        Get
            Return mvarISOElementLoadBehavior
        End Get
        Set(ByVal value As Boolean)
            mvarISOElementLoadBehavior = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the stored inch size, multiplied by 25.4 to give millimetres when IsOpenINBE returns
    ''' True. With the default 0.13, the scaled result would be 3.302. The setter stores the value
    ''' without scaling, and ItemIDTextSize calls this getter for imperial drawings.
    ''' </summary>
    Public Property ItemNoTextSizeIN As Double
        Get
            If (IsOpenINBE()) Then
                Return mvarItemNoTextSizeIN * 25.4
            Else
                Return mvarItemNoTextSizeIN
            End If
        End Get
        Set(ByVal value As Double)
            mvarItemNoTextSizeIN = value
        End Set
    End Property
    ''' <summary>
    ''' Plain millimetre value (default 3.0), which ItemIDTextSize returns for metric drawings.
    ''' </summary>
    Public Property ItemNoTextSizeMM As Double
        Get
            Return mvarItemNoTextSizeMM
        End Get
        Set(ByVal value As Double)
            mvarItemNoTextSizeMM = value
        End Set
    End Property
    Public Property DisplayTextSizeMM As Double
        Get
            Return mvarDisplayTextSizeMM
        End Get
        Set(ByVal value As Double)
            mvarDisplayTextSizeMM = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the same 25.4 scaling rule as ItemNoTextSizeIN over the display-text inch field.
    ''' DisplayTextSize reads through it.
    ''' </summary>
    Public Property DisplayTextSizeIN As Double
        Get
            If (IsOpenINBE()) Then
                Return mvarDisplayTextSizeIN * 25.4
            Else
                Return mvarDisplayTextSizeIN
            End If
        End Get
        Set(ByVal value As Double)
            mvarDisplayTextSizeIN = value
        End Set
    End Property

    ''' <summary>
    ''' Plain millimetre value, which ListTextSize returns when DrawingUnit is not imperial.
    ''' </summary>
    Public Property ListTextSizeMM As Double
        Get
            Return mvarListTextSizeMM
        End Get
        Set(ByVal value As Double)
            mvarListTextSizeMM = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the same 25.4 scaling rule over the list-text inch field. ListTextSize reads through
    ''' it.
    ''' </summary>
    Public Property ListTextSizeIN As Double
        Get
            If (IsOpenINBE()) Then
                Return mvarListTextSizeIN * 25.4
            Else
                Return mvarListTextSizeIN
            End If
        End Get
        Set(ByVal value As Double)
            mvarListTextSizeIN = value
        End Set
    End Property
    ''' <summary>
    ''' Read-only unit selection: SolenoidTextSizeIN, with its possible 25.4 scaling, when imperial,
    ''' and the raw millimetre field otherwise. The defaults are 0.13 and 3.0.
    ''' </summary>
    Public ReadOnly Property DisplaySolenoidTextSize As Double
        Get
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                Return SolenoidTextSizeIN
            Else
                Return mvarSolenoidTextSizeMM
            End If
        End Get
    End Property
    ''' <summary>
    ''' Uses the same 25.4 scaling rule over the solenoid inch field, and only
    ''' DisplaySolenoidTextSize reads it here.
    ''' </summary>
    Public Property SolenoidTextSizeIN As Double
        Get
            If (IsOpenINBE()) Then
                Return mvarSolenoidTextSizeIN * 25.4
            Else
                Return mvarSolenoidTextSizeIN
            End If
        End Get
        Set(ByVal value As Double)
            mvarSolenoidTextSizeIN = value
        End Set
    End Property
    Public Property SolenoidTextSizeMM As Double
        Get
            Return mvarSolenoidTextSizeMM
        End Get
        Set(ByVal value As Double)
            mvarSolenoidTextSizeMM = value
        End Set
    End Property
    ''' <summary>
    ''' Plain millimetre port distance (default 8.0), which PortDistance returns for metric
    ''' drawings.
    ''' </summary>
    Public Property PortDistanceMM As Double
        Get
            Return mvarPortDistanceMM
        End Get
        Set(ByVal value As Double)
            mvarPortDistanceMM = value
        End Set
    End Property

    ''' <summary>
    ''' The gauge port type and size are free strings, defaulting to "SAE O-ring" and "#4 SAE".
    ''' </summary>
    Public Property GaugePortType As String
        Get
            Return mvarGaugePortType
        End Get
        Set(ByVal value As String)
            mvarGaugePortType = value
        End Set
    End Property
    Public Property GaugePortSize As String
        Get
            Return mvarGaugePortSize
        End Get
        Set(ByVal value As String)
            mvarGaugePortSize = value
        End Set
    End Property

    ''' <summary>
    ''' The open gauge port and the default port share the same default shape name. The closed gauge
    ''' shape has its own name.
    ''' </summary>
    Public Property GaugeOpenPortShapeName As String
        Get
            Return mvarGaugeOpenShapeName
        End Get
        Set(ByVal value As String)
            mvarGaugeOpenShapeName = value
        End Set
    End Property
    ''' <summary>
    ''' The setter omits ByVal, which means the same thing in VB.
    ''' </summary>
    Public Property DefaultPortShapeName As String
        Get
            Return mvarDefaultPortShapeName
        End Get
        Set(value As String)
            mvarDefaultPortShapeName = value
        End Set
    End Property
    Public Property GaugeClosePortShapeName As String
        Get
            Return mvarGaugeCloseShapeName
        End Get
        Set(ByVal value As String)
            mvarGaugeCloseShapeName = value
        End Set
    End Property
    ''' <summary>
    ''' Gauge port prefix, "G" by default.
    ''' </summary>
    Public Property GaugePortPrefix As String
        Get
            Return mvarGaugePortPrefix
        End Get
        Set(ByVal value As String)
            mvarGaugePortPrefix = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the same 25.4 scaling rule over the inch port distance (default 3.15). PortDistance
    ''' reads through it for imperial drawings.
    ''' </summary>
    Public Property PortDistanceIN As Double
        Get
            If (IsOpenINBE()) Then
                Return mvarPortDistanceIN * 25.4
            Else
                Return mvarPortDistanceIN
            End If
        End Get
        Set(ByVal value As Double)
            mvarPortDistanceIN = value
        End Set
    End Property

    ''' <summary>
    ''' Plain millimetre connection distance (default 8.0), which ConnectionDistance returns for
    ''' metric drawings.
    ''' </summary>
    Public Property ConnectionDistanceMM As Double
        Get
            Return mvarConnectionDistanceMM
        End Get
        Set(ByVal value As Double)
            mvarConnectionDistanceMM = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the same 25.4 scaling rule over the inch connection distance (default 3.15).
    ''' ConnectionDistance reads through it.
    ''' </summary>
    Public Property ConnectionDistanceIN As Double
        Get
            If (IsOpenINBE()) Then
                Return mvarConnectionDistanceIN * 25.4
            Else
                Return mvarConnectionDistanceIN
            End If
        End Get
        Set(ByVal value As Double)
            mvarConnectionDistanceIN = value
        End Set
    End Property

    ''' <summary>
    ''' JumperRadius calls this getter for imperial reads, so any change to the scaling here changes
    ''' that property too.
    ''' </summary>
    Public Property JumperRadiusIN As Double
        Get
            If (IsOpenINBE()) Then
                Return mvarJumperRadiusIN * 25.4
            Else
                Return mvarJumperRadiusIN
            End If
        End Get
        Set(ByVal value As Double)
            mvarJumperRadiusIN = value
        End Set
    End Property
    ''' <summary>
    ''' Plain millimetre field (default 1.0) that JumperRadius reads and writes when metric.
    ''' </summary>
    Public Property JumperRadiusMM As Double
        Get
            Return mvarJumperRadiusMM
        End Get
        Set(ByVal value As Double)
            mvarJumperRadiusMM = value
        End Set
    End Property
    ''' <summary>
    ''' ConnectorSize calls this getter for imperial reads. The stored default is 0.03.
    ''' </summary>
    Public Property ConnectorSizeIN As Double
        Get
            If (IsOpenINBE()) Then
                Return mvarConnectorSizeIN * 25.4
            Else
                Return mvarConnectorSizeIN
            End If
        End Get
        Set(ByVal value As Double)
            mvarConnectorSizeIN = value
        End Set
    End Property
    ''' <summary>
    ''' Plain millimetre field (default 1.0) that ConnectorSize reads and writes when metric.
    ''' </summary>
    Public Property ConnectorSizeMM As Double
        Get
            Return mvarConnectorSizeMM
        End Get
        Set(ByVal value As Double)
            mvarConnectorSizeMM = value
        End Set
    End Property
    ''' <summary>
    ''' LineDistance calls this getter for imperial reads. The stored default is 0.15.
    ''' </summary>
    Public Property DistanceBwLinesIN As Double
        Get
            If (IsOpenINBE()) Then
                Return mvarDistanceBwLinesIN * 25.4
            Else
                Return mvarDistanceBwLinesIN
            End If
        End Get
        Set(ByVal value As Double)
            mvarDistanceBwLinesIN = value
        End Set
    End Property
    Public Property DistanceBwLinesMM As Double
        Get
            Return mvarDistanceBwLinesMM
        End Get
        Set(ByVal value As Double)
            mvarDistanceBwLinesMM = value
        End Set
    End Property
    ''' <summary>
    ''' MinConLengthDualDispText calls this getter for imperial reads. The stored default is 4.72.
    ''' </summary>
    Public Property ConnectionLengthDispTextIN As Double
        Get
            If (IsOpenINBE()) Then
                Return mvarConLengthDispTextIN * 25.4
            Else
                Return mvarConLengthDispTextIN
            End If
        End Get
        Set(ByVal value As Double)
            mvarConLengthDispTextIN = value
        End Set
    End Property
    Public Property ConnectionLengthDispTextMM As Double
        Get
            Return mvarConLengthDispTextMM
        End Get
        Set(ByVal value As Double)
            mvarConLengthDispTextMM = value
        End Set
    End Property
    Public Property DisplayTextBothSide As Boolean
        Get
            Return mvarDisplayTextBothSide
        End Get
        Set(ByVal value As Boolean)
            mvarDisplayTextBothSide = value
        End Set
    End Property
    Public Property ItemIDSeparator As EnumItemIDSeparator
        Get
            Return mvarItemIDSeparator
        End Get
        Set(ByVal value As EnumItemIDSeparator)
            mvarItemIDSeparator = value
        End Set
    End Property
    ''' <summary>
    ''' Changing this converts no stored length. It only switches which field of each pair the
    ''' unit-neutral properties and the *WithUnitString strings use.
    ''' </summary>
    Public Property DrawingUnit As EnumUnitType
        Get
            Return mvarDrawingUnit
        End Get
        Set(ByVal value As EnumUnitType)
            mvarDrawingUnit = value
        End Set
    End Property
    Public Property DisplayAccessoryItemID As Boolean
        Get
            Return mvarDispAccessoryITemID
        End Get
        Set(ByVal value As Boolean)
            mvarDispAccessoryITemID = value
        End Set
    End Property
    Public Property DisplayItemIDAsNo1 As Boolean
        Get
            Return mvarDisplayItemIDAsNo1
        End Get
        Set(ByVal value As Boolean)
            mvarDisplayItemIDAsNo1 = value
        End Set
    End Property
    Public Property DisplayAccessoryItemIDAsPerComponent As Boolean
        Get
            Return mvarDispAccessoryItemIDAsPerComp
        End Get
        Set(ByVal value As Boolean)
            mvarDispAccessoryItemIDAsPerComp = value
        End Set
    End Property
    ''' <summary>
    ''' Accepts any EnumItemIDCount value, so kNone is a valid choice alongside alphabetic and
    ''' numeric counting.
    ''' </summary>
    Public Property AccessoryItemIDCount As EnumItemIDCount
        Get
            Return mvarIsAccessoryItemIDNumeric
        End Get
        Set(ByVal value As EnumItemIDCount)
            mvarIsAccessoryItemIDNumeric = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only unit selection: DisplayTextSizeIN, possibly scaled, when imperial, and the
    ''' millimetre field otherwise.
    ''' </summary>
    Public ReadOnly Property DisplayTextSize As Double
        Get
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                Return DisplayTextSizeIN
            Else
                Return mvarDisplayTextSizeMM
            End If
        End Get
    End Property
    ''' <summary>
    ''' Formats the raw field, not the DisplayTextSizeIN property, so the 25.4 scaling never appears
    ''' here. CStr follows the current culture, so the imperial default gives "0.13 in" under
    ''' English cultures and "0,13 in" under Italian ones. The metric default gives "3 mm" because
    ''' 3.0 is formatted without a decimal part.
    ''' </summary>
    Public ReadOnly Property DisplayTextSizeWithUnitString As String
        Get
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                Return CStr(mvarDisplayTextSizeIN) + " in"
            Else
                Return CStr(mvarDisplayTextSizeMM) + " mm"
            End If
        End Get

    End Property
    ''' <summary>
    ''' Read-only unit selection between ListTextSizeIN, possibly scaled, and the millimetre field.
    ''' </summary>
    Public ReadOnly Property ListTextSize As Double
        Get
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                Return ListTextSizeIN
            Else
                Return mvarListTextSizeMM
            End If
        End Get
    End Property
    ''' <summary>
    ''' Formats the raw list-text field with " in" or " mm". Culture rules apply as in
    ''' DisplayTextSizeWithUnitString.
    ''' </summary>
    Public ReadOnly Property ListTextSizeWithUnitString As String
        Get
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                Return CStr(mvarListTextSizeIN) + " in"
            Else
                Return CStr(mvarListTextSizeMM) + " mm"
            End If
        End Get

    End Property
    ''' <summary>
    ''' Read-only unit selection between ItemNoTextSizeIN, possibly scaled, and the millimetre
    ''' item-number field.
    ''' </summary>
    Public ReadOnly Property ItemIDTextSize As Double
        Get
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                Return ItemNoTextSizeIN
            Else
                Return mvarItemNoTextSizeMM
            End If
        End Get
    End Property

    ''' <summary>
    ''' Formats the raw item-number field, giving "0.13 in" or "3 mm" by default under an English
    ''' culture.
    ''' </summary>
    Public ReadOnly Property ItemIDTextSizeWithUnitString As String
        Get
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                Return CStr(mvarItemNoTextSizeIN) + " in"
            Else
                Return CStr(mvarItemNoTextSizeMM) + " mm"
            End If
        End Get

    End Property
    ''' <summary>
    ''' Read-only unit selection between PortDistanceIN, possibly scaled, and the millimetre port
    ''' distance.
    ''' </summary>
    Public ReadOnly Property PortDistance As Double
        Get
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                Return PortDistanceIN
            Else
                Return mvarPortDistanceMM
            End If
        End Get
    End Property
    ''' <summary>
    ''' Formats the raw port-distance field, giving "3.15 in" or "8 mm" by default under an English
    ''' culture.
    ''' </summary>
    Public ReadOnly Property PortDistanceWithUnitString As String
        Get
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                Return CStr(mvarPortDistanceIN) + " in"
            Else
                Return CStr(mvarPortDistanceMM) + " mm"
            End If
        End Get

    End Property
    ''' <summary>
    ''' Read-only unit selection between ConnectionDistanceIN, possibly scaled, and the millimetre
    ''' connection distance.
    ''' </summary>
    Public ReadOnly Property ConnectionDistance As Double
        Get
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                Return ConnectionDistanceIN
            Else
                Return mvarConnectionDistanceMM
            End If
        End Get
    End Property
    ''' <summary>
    ''' Formats the raw connection-distance field, with the same defaults and culture behaviour as
    ''' PortDistanceWithUnitString.
    ''' </summary>
    Public ReadOnly Property ConnectionDistanceWithUnitString As String
        Get
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                Return CStr(mvarConnectionDistanceIN) + " in"
            Else
                Return CStr(mvarConnectionDistanceMM) + " mm"
            End If
        End Get

    End Property
    Public Property ShowPortConfigDialouge As Boolean
        Get
            Return mvarShowPortConfigDialouge
        End Get
        Set(ByVal value As Boolean)
            mvarShowPortConfigDialouge = value
        End Set
    End Property
    ''' <summary>
    ''' Includes a leading space so it can be appended directly after a number, matching the
    ''' suffixes the *WithUnitString properties add themselves.
    ''' </summary>
    Public ReadOnly Property UnitString As String
        Get
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                Return " in"
            Else
                Return " mm"
            End If
        End Get
    End Property
    ''' <summary>
    ''' Translates DrawingUnit into the UnitLength enum. Any value other than kImperial maps to kMM.
    ''' </summary>
    Public ReadOnly Property GetUnitLength As UnitLength
        Get
            If (mvarDrawingUnit = EnumUnitType.kImperial) Then
                Return UnitLength.kINCH
            Else
                Return UnitLength.kMM
            End If
        End Get
    End Property

    ''' <summary>
    ''' A fixed file name with no directory part, so callers must supply the folder.
    ''' </summary>
    Public ReadOnly Property LibraryName As String
        Get
            Return "HyDrawData.mdb"
        End Get
    End Property
    Public Property PressureLineVelocity As Integer
        Get
            Return mvarPressureLineVelocity
        End Get
        Set(value As Integer)
            mvarPressureLineVelocity = value
        End Set
    End Property
    Public Property ReturnLineVelocity As Integer
        Get
            Return mvarReturnLineVelocity
        End Get
        Set(value As Integer)
            mvarReturnLineVelocity = value
        End Set
    End Property
    ''' <summary>
    ''' The trailing 1 in this name and the next two is part of the public name. These properties
    ''' expose the part-list template path (empty by default) and the starting row and column (both
    ''' 1).
    ''' </summary>
    Public Property PartListTemplatePath1 As String
        Get
            Return mvarPartListTemplatePath
        End Get
        Set(value As String)
            mvarPartListTemplatePath = value
        End Set
    End Property
    Public Property PartListStartignRowsNo1 As Integer
        Get
            Return mvarPartListStartignRowsNo
        End Get
        Set(value As Integer)
            mvarPartListStartignRowsNo = value
        End Set
    End Property
    Public Property PartListStartignColsNo1 As Integer
        Get
            Return mvarPartListStartignColsNo
        End Get
        Set(value As Integer)
            mvarPartListStartignColsNo = value
        End Set
    End Property

    ''' <summary>
    ''' Dual-unit display flag, False by default.
    ''' </summary>
    Public Property DisplayDualUnit As Boolean
        Get
            Return mvarDisplayDualUnit
        End Get
        Set(value As Boolean)
            mvarDisplayDualUnit = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses the title-block template folder under the user's local application-data folder from
    ''' the current culture name. Only an exact "it-IT" selects the "ita" subfolder; every other
    ''' name, including other Italian cultures such as "it-CH", selects "enu". Instance field
    ''' initializers run before this body, including the String.Empty given to mvarTitleBlockPath
    ''' further down, so the path built here is what TitleBlockPath reports until it is assigned.
    ''' </summary>
    Public Sub New()
        Control.CheckForIllegalCrossThreadCalls = False
        Dim Culture As CultureInfo = CultureInfo.CurrentCulture
        If (Culture.Name = "it-IT") Then
            mvarTitleBlockPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + "\Fabrikam\HyDraw CAD 2021\R2021\ita\Template"
        Else
            mvarTitleBlockPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + "\Fabrikam\HyDraw CAD 2021\R2021\enu\Template"
        End If
    End Sub
#Region "Part Number Setting"
    ''' <summary>
    ''' The integer literal 1 is converted to the string "1", so CompItemIDStartWith reports "1" by
    ''' default.
    ''' </summary>
    Private mvarCompItemIDStartWith As String = 1
    Private mvarCompGroupIdenticalItems As Boolean = True
    Private mvarCompItemIDSeparator As EnumItemIDSeparator = EnumItemIDSeparator.kDash
    Private mvarCompItemIDCount As EnumItemIDCount = EnumItemIDCount.kNumeric
    ''' <summary>
    ''' When True (the default), hose IDs are meant to follow the component settings; the hose
    ''' fields below still keep their own values.
    ''' </summary>
    Private mvarHoseIDSameAsComponent As Boolean = True
    ''' <summary>
    ''' Hose item IDs default to starting at "H1", with prefix "H", no grouping of identical items,
    ''' a dash separator and numeric counting.
    ''' </summary>
    Private mvarHoseItemIDStartWith As String = "H1"
    Private mvarHoseGroupIdenticalItems As Boolean = False
    Private mvarHoseItemIDSeparator As EnumItemIDSeparator = EnumItemIDSeparator.kDash
    Private mvarHoseItemIDCount As EnumItemIDCount = EnumItemIDCount.kNumeric
    Private mvarHoseItemPrefix As String = "H"
    ''' <summary>
    ''' Port and connection distances share the same defaults, 3.15 for inches and 8.0 for
    ''' millimetres, and their inch values are read through the scaling IN properties.
    ''' </summary>
    Private mvarPortDistanceIN As Double = 3.15
    Private mvarPortDistanceMM As Double = 8.0
    Private mvarGaugePortPrefix As String = "G"
    Private mvarGaugePortType As String = "SAE O-ring"
    ''' <summary>
    ''' The default port shape and the open gauge shape share one name, and the closed gauge shape
    ''' uses a different one.
    ''' </summary>
    Private mvarDefaultPortShapeName As String = "00148Circle"
    Private mvarGaugeOpenShapeName As String = "00148Circle"
    Private mvarGaugeCloseShapeName As String = "00148Circle1"
    Private mvarGaugePortSize As String = "#4 SAE"
    Private mvarConnectionDistanceIN As Double = 3.15
    Private mvarConnectionDistanceMM As Double = 8.0
    ''' <summary>
    ''' Backing fields for ManifoldSelction, CircuitType, GridSquare and AutoInsert, which are
    ''' declared earlier in the class.
    ''' </summary>
    Private mvarManifoldSelection As Boolean = False
    Private mvarCircuitType As Boolean = True
    Private mvarGridSquare As Boolean = True
    Private mvarAutoInsert As Boolean = False
    ''' <summary>
    ''' A string rather than a number, so the starting ID may include letters. It defaults to "1".
    ''' </summary>
    Public Property CompItemIDStartWith As String
        Get
            Return mvarCompItemIDStartWith
        End Get
        Set(value As String)
            mvarCompItemIDStartWith = value
        End Set
    End Property
    ''' <summary>
    ''' Grouping identical component items defaults to True, unlike hoses, which default to False.
    ''' </summary>
    Public Property CompGroupIdenticalItems As Boolean
        Get
            Return mvarCompGroupIdenticalItems
        End Get
        Set(value As Boolean)
            mvarCompGroupIdenticalItems = value
        End Set
    End Property
    Public Property ComponentItemIDSeparator As EnumItemIDSeparator
        Get
            Return mvarCompItemIDSeparator
        End Get
        Set(value As EnumItemIDSeparator)
            mvarCompItemIDSeparator = value
        End Set
    End Property
    Public Property ComponentItemIDCount As EnumItemIDCount
        Get
            Return mvarCompItemIDCount
        End Get
        Set(value As EnumItemIDCount)
            mvarCompItemIDCount = value
        End Set
    End Property
    Public Property HoseItemIDSameAsComponent As Boolean
        Get
            Return mvarHoseIDSameAsComponent
        End Get
        Set(value As Boolean)
            mvarHoseIDSameAsComponent = value
        End Set
    End Property
    Public Property HoseItemIDStartWith As String
        Get
            Return mvarHoseItemIDStartWith
        End Get
        Set(value As String)
            mvarHoseItemIDStartWith = value
        End Set
    End Property
    Public Property HoseGroupIdenticalItems As Boolean
        Get
            Return mvarHoseGroupIdenticalItems
        End Get
        Set(value As Boolean)
            mvarHoseGroupIdenticalItems = value
        End Set
    End Property
    Public Property HoseItemIDSeparator As EnumItemIDSeparator
        Get
            Return mvarHoseItemIDSeparator
        End Get
        Set(value As EnumItemIDSeparator)
            mvarHoseItemIDSeparator = value
        End Set
    End Property
    Public Property HoseItemIDCount As EnumItemIDCount
        Get
            Return mvarHoseItemIDCount
        End Get
        Set(value As EnumItemIDCount)
            mvarHoseItemIDCount = value
        End Set
    End Property
    Public Property HoseItemIDPrefix As String
        Get
            Return mvarHoseItemPrefix
        End Get
        Set(value As String)
            mvarHoseItemPrefix = value
        End Set
    End Property
    ''' <summary>
    ''' Default names for the title block and border used with the templates found under
    ''' TitleBlockPath.
    ''' </summary>
    Private mvarTitleBlockName As String = "HyDraw Title Block"
    Private mvarTitleBoderName As String = "HyDraw Border"
    Private mvarTitleBlockPath As String = String.Empty
    ''' <summary>
    ''' The millimetre and inch title sizes have no initializers, so they are Nothing until set.
    ''' </summary>
    Private mvarTitleMMSize As String
    Private mvarTitleInchSize As String
    ''' <summary>
    ''' Drawing file names for the orifice discs, exposed as OrificeDiscShapeName and
    ''' OrificePortDiscShapeName.
    ''' </summary>
    Private mvarOrificeDisk As String = "OrificeDisc.dwg"
    Private mvarPortOrificeDisk As String = "PortOrificeDisc.dwg"
    Public Property TitleBlockName As String
        Get
            Return mvarTitleBlockName
        End Get
        Set(value As String)
            mvarTitleBlockName = value
        End Set
    End Property
    Public Property TitleBoderName As String
        Get
            Return mvarTitleBoderName
        End Get
        Set(value As String)
            mvarTitleBoderName = value
        End Set
    End Property
    Public Property TitleInchSize As String
        Get
            Return mvarTitleInchSize
        End Get
        Set(value As String)
            mvarTitleInchSize = value
        End Set
    End Property
    Public Property TitleMMSize As String
        Get
            Return mvarTitleMMSize
        End Get
        Set(value As String)
            mvarTitleMMSize = value
        End Set
    End Property
    ''' <summary>
    ''' Filled in by the constructor from the culture. Assigning a value here replaces that path
    ''' with no validation.
    ''' </summary>
    Public Property TitleBlockPath As String
        Get
            Return mvarTitleBlockPath
        End Get
        Set(value As String)
            mvarTitleBlockPath = value
        End Set
    End Property
    ''' <summary>
    ''' Assembly ID display, False by default.
    ''' </summary>
    Private mvarDisplayAssemblyID As Boolean = False
    Public Property DisplayAssemblyID As Boolean
        Get
            Return mvarDisplayAssemblyID
        End Get
        Set(value As Boolean)
            mvarDisplayAssemblyID = value
        End Set
    End Property
    Public Property OrificePortDiscShapeName As String
        Get
            Return mvarPortOrificeDisk
        End Get
        Set(value As String)
            mvarPortOrificeDisk = value
        End Set
    End Property
    Public Property OrificeDiscShapeName As String
        Get
            Return mvarOrificeDisk
        End Get
        Set(value As String)
            mvarOrificeDisk = value
        End Set
    End Property
    Private mvarUseMediumCode As Boolean = True
    Private mvarGroupByComponentCode As Boolean = False
    Private mvarUseAutomaticNumbering As Boolean = False
    Private mvarUseCustom As Boolean = False
    ''' <summary>
    ''' Defaults for accessory handling: horizontal auto-stacking, accessories not excluded, and the
    ''' exclude dialog shown.
    ''' </summary>
    Private mvarAutoStackAccID As EnumAutoStackAccessoryID = EnumAutoStackAccessoryID.kHorizontal
    Private mvarExcludeAccessories As Boolean = False
    Private mvarShowExcludeAccDialog As Boolean = True
    ''' <summary>
    ''' Backs AutomaticNumbering, True by default.
    ''' </summary>
    Private mvarAutoNumbering As Boolean = True
    ''' <summary>
    ''' Backs ISOElementLoadAtStartup, which is declared earlier with the other load-at-startup
    ''' flags.
    ''' </summary>
    Private mvarISOElementLoadBehavior As Boolean = True

    ''' <summary>
    ''' Subsystem balloons default to kHexagon, unlike component balloons.
    ''' </summary>
    Public Property SubSystemBalloonType As EnumBalloonType
        Get
            Return mvarsubSystemBalloonType
        End Get
        Set(value As EnumBalloonType)
            mvarsubSystemBalloonType = value
        End Set
    End Property
    ''' <summary>
    ''' Accessory balloons default to kCircle.
    ''' </summary>
    Public Property AccessoryBalloonType As EnumBalloonType
        Get
            Return mvarAccessoryBalloonType
        End Get
        Set(value As EnumBalloonType)
            mvarAccessoryBalloonType = value
        End Set
    End Property
    ''' <summary>
    ''' Hose balloons default to kRectangle.
    ''' </summary>
    Public Property HoseBalloonType As EnumBalloonType
        Get
            Return mvarHoseBalloonType
        End Get
        Set(value As EnumBalloonType)
            mvarHoseBalloonType = value
        End Set
    End Property
    ''' <summary>
    ''' Grouping by component code is off by default.
    ''' </summary>
    Public Property GroupByComponentCode As Boolean
        Get
            Return mvarGroupByComponentCode
        End Get
        Set(value As Boolean)
            mvarGroupByComponentCode = value
        End Set
    End Property
    ''' <summary>
    ''' Accepts either stacking direction; the default is kHorizontal.
    ''' </summary>
    Public Property AutoStackAccID As EnumAutoStackAccessoryID
        Get
            Return mvarAutoStackAccID
        End Get
        Set(value As EnumAutoStackAccessoryID)
            mvarAutoStackAccID = value
        End Set
    End Property
    ''' <summary>
    ''' Excluding accessories is off by default.
    ''' </summary>
    Public Property ExcludeAccessories As Boolean
        Get
            Return mvarExcludeAccessories
        End Get
        Set(value As Boolean)
            mvarExcludeAccessories = value
        End Set
    End Property
    ''' <summary>
    ''' The dialog is shown by default, independently of the ExcludeAccessories value.
    ''' </summary>
    Public Property ShowExcludeAccDialog As Boolean
        Get
            Return mvarShowExcludeAccDialog
        End Get
        Set(value As Boolean)
            mvarShowExcludeAccDialog = value
        End Set
    End Property
    ''' <summary>
    ''' Exposes mvarAutoNumbering (default True). The separate mvarUseAutomaticNumbering field is
    ''' not read here.
    ''' </summary>
    Public Property AutomaticNumbering As Boolean
        Get
            Return mvarAutoNumbering
        End Get
        Set(value As Boolean)
            mvarAutoNumbering = value
        End Set
    End Property
#End Region
End Class
