' Holds the shared constants used across the program: database file names, product and company
' strings, and default drawing settings. Most settings are stored as strings, even numbers and
' flags, so callers must parse them before use. The inch and millimetre defaults are separate
' values rather than conversions of one another.
Option Explicit On
Module MUtility
    'Library Database Names
    Public Const CLIBRARYNAME As String = "HyDrawData.mdb"
    Public Const CSUBSYSTEMDATABASENAME As String = "MyStacksData.mdb"
    Public Const CUserLibraryData As String = "ComponentData.mdb"
    ' @ Release
    Public Const ReleaseVersion As Boolean = True

    Public Const CProductName As String = "HyDraw CAD 2021"

    Public Const CompName As String = "FLUIDCO"
#If trialVersion Then
    ''' <summary>
    ''' The trialVersion compile constant picks which of the two CProductVersion definitions is
    ''' built, so each build has exactly one.
    ''' </summary>
    Public Const CProductVersion As String = "CAD 2021 Trial"
#Else
    Public Const CProductVersion As String = "CAD 2021"
#End If
    Public Const CProductBuildVersion As String = "2021.0.0.1"
    Public Const CCompanyName As String = "Fluidco, Inc."
    Public Const CCopyRightInfo As String = "2020 Fluidco, Inc."
    Public Const CCompanyEmail As String = "support@fluidco.example"
    Public Const CEmailAddressProductActivate As String = "support@fluidco.example"
    Public Const CHyDrawPaymentPage As String = "http://www.fluidco.example/HyDrawA500Buy.asp"

    'Constants
    Public Const CPI As Double = Math.PI

    'SettingsDialog_1
    'Company Setup
    Public Const CAlignTextHorizontly As String = "1"
    ''' <summary>
    ''' These flags are the string "1" rather than Booleans, matching the other settings values,
    ''' which are all text.
    ''' </summary>
    Public Const CNamingStyle As String = "1"
    Public Const CPortAlignment As String = "1"

    'Display Settings
    Public Const CDisplayTextSizeInch As String = "0.125"
    ''' <summary>
    ''' The metric values are rounded, not converted: 0.125 in is 3.175 mm, but the stored value is
    ''' 3.
    ''' </summary>
    Public Const CDisplayTextSizeMM As String = "3"
    Public Const CDisplayItemNoTextInch As String = "0.125"
    Public Const CDisplayItemNoTextMM As String = "3"

    'Display Settings
    Public Const CInterLineGridSpacingInch As String = "0.2"
    Public Const CConnectorRadiusInch As String = "0.04"
    Public Const CJumperRadiusInch As String = "0.06"

    ''' <summary>
    ''' A grid spacing of 0.2 in is 5.08 mm, yet the metric default is 6, so a drawing switched
    ''' between units will not keep the same spacing.
    ''' </summary>
    Public Const CInterLineGridSpacingMm As String = "6"
    Public Const CConnectorRadiusMm As String = "1"
    Public Const CJumperRadiusMm As String = "1.5"

    'Layer Scripts
    Public Const CDefaultLayerName As String = "0"
    Public Const CDefaultLayerNamePressure As String = "Pressure"
    Public Const CDefaultLayerNameTank As String = "Tank"
    Public Const CDefaultLayerNameSuction As String = "Suction"
    Public Const CDefaultLayerNamePilot As String = "Pilot"
    Public Const CDefaultLayerNameDrain As String = "Drain"
    Public Const CDefaultLayerNameEnvelope As String = "Envelope"

    ''' <summary>
    ''' "ByLayer" makes entities take their colour and line type from their layer, so the per-layer
    ''' defaults below decide how lines look.
    ''' </summary>
    Public Const CDefaultLayerColor As String = "ByLayer"
    Public Const CDefaultLineType As String = "ByLayer"
    Public Const CDefaultLineWeight As String = "0.00 mm"
    Public Const CDefaultLineTypeScale As String = "1"

    ''' <summary>
    ''' Pilot and drain lines default to a dashed "Hidden" line type, which sets them apart from the
    ''' continuous pressure, tank and suction lines.
    ''' </summary>
    Public Const CDefaultPressureLineByLayerLineType As String = "Continuous"
    Public Const CDefaultTankLineByLayerLineType As String = "Continuous"
    Public Const CDefaultSuctionLineByLayerLineType As String = "Continuous"
    Public Const CDefaultPilotLineByLayerLineType As String = "Hidden"
    Public Const CDefaultDrainlineByLayerLineType As String = "Hidden"
    Public Const CDefaultEnvelopeLineByLayerLineType As String = "ACAD_ISO08W100"

    ''' <summary>
    ''' Each colour is a space-separated "R G B" triple from 0 to 255. Tank and drain share 0 255 0,
    ''' so colour alone does not tell those layers apart.
    ''' </summary>
    Public Const CDefaultPressureLineByLayerColor As String = "255 0 0"
    Public Const CDefaultTankLineByLayerColor As String = "0 255 0"
    Public Const CDefaultSuctionLineByLayerColor As String = "0 0 255"
    Public Const CDefaultPilotLineByLayerColor As String = "255 0 255"
    Public Const CDefaultDrainlineByLayerColor As String = "0 255 0"
    Public Const CDefaultEnvelopeLineByLayerColor As String = "255 255 255"

    'Units Editor
    Public Const CAutoCADLTCaption As String = "AutoCAD LT"  'Options are blank or "AutoCAD LT"
    '"ENGLISH - American Standard"
    '"METRIC - International System"
    Public Const CShowSymbolsWithCompData As String = "0"

    Public Const CDefaultCompTypeDisplayName As String = "Miscellaneous"
    Public Const CLockHyDrawFeatureName As String = "HyDrawCAD2021"
    Public Const CLockHyDrawVersion As String = "CAD 2021"

End Module
