Option Strict On
Option Explicit On

Imports System

Namespace RalvoVo
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module HyDrawCADLocalization
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("RenneRo.HyDrawCADLocalization", GetType(HyDrawCADLocalization).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property _And() As String
            Get
                Return ResourceManager.GetString("And", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _Auto() As String
            Get
                Return ResourceManager.GetString("Auto", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _Error() As String
            Get
                Return ResourceManager.GetString("Error", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _Exit() As String
            Get
                Return ResourceManager.GetString("Exit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _Function() As String
            Get
                Return ResourceManager.GetString("Function", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _Interface() As String
            Get
                Return ResourceManager.GetString("Interface", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _Of() As String
            Get
                Return ResourceManager.GetString("Of", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _ON() As String
            Get
                Return ResourceManager.GetString("ON", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _Property() As String
            Get
                Return ResourceManager.GetString("Property", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _Select() As String
            Get
                Return ResourceManager.GetString("Select", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _Set() As String
            Get
                Return ResourceManager.GetString("Set", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _String() As String
            Get
                Return ResourceManager.GetString("String", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _To() As String
            Get
                Return ResourceManager.GetString("To", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property _With() As String
            Get
                Return ResourceManager.GetString("With", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AboutHyDraw() As String
            Get
                Return ResourceManager.GetString("AboutHyDraw", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AboutHyDrawContent() As String
            Get
                Return ResourceManager.GetString("AboutHyDrawContent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AboutHyDrawTitle() As String
            Get
                Return ResourceManager.GetString("AboutHyDrawTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Above() As String
            Get
                Return ResourceManager.GetString("Above", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Accessories() As String
            Get
                Return ResourceManager.GetString("Accessories", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Accessory() As String
            Get
                Return ResourceManager.GetString("Accessory", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AccessoryBalloonType() As String
            Get
                Return ResourceManager.GetString("AccessoryBalloonType", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AccessoryID() As String
            Get
                Return ResourceManager.GetString("AccessoryID", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AccessoryItemID() As String
            Get
                Return ResourceManager.GetString("AccessoryItemID", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AccountBalance() As String
            Get
                Return ResourceManager.GetString("AccountBalance", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Activate() As String
            Get
                Return ResourceManager.GetString("Activate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ActivateAction() As String
            Get
                Return ResourceManager.GetString("ActivateAction", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ActivationMethods() As String
            Get
                Return ResourceManager.GetString("ActivationMethods", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ActiveDrawing() As String
            Get
                Return ResourceManager.GetString("ActiveDrawing", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ActivePage() As String
            Get
                Return ResourceManager.GetString("ActivePage", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Actuation() As String
            Get
                Return ResourceManager.GetString("Actuation", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ActuationChart() As String
            Get
                Return ResourceManager.GetString("ActuationChart", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ActuationContent() As String
            Get
                Return ResourceManager.GetString("ActuationContent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ActuationTitle() As String
            Get
                Return ResourceManager.GetString("ActuationTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Add() As String
            Get
                Return ResourceManager.GetString("Add", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Add10ForThruMountingHoles() As String
            Get
                Return ResourceManager.GetString("Add10ForThruMountingHoles", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddAFolder() As String
            Get
                Return ResourceManager.GetString("AddAFolder", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddAMasterSubSystem() As String
            Get
                Return ResourceManager.GetString("AddAMasterSubSystem", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddANewFolder() As String
            Get
                Return ResourceManager.GetString("AddANewFolder", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddAPortFromDrawingIntoTheLibrary() As String
            Get
                Return ResourceManager.GetString("AddAPortFromDrawingIntoTheLibrary", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddASolenoid() As String
            Get
                Return ResourceManager.GetString("AddASolenoid", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddASubsystemFromDrawingIntoTheLibrary() As String
            Get
                Return ResourceManager.GetString("AddASubsystemFromDrawingIntoTheLibrary", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddASymbolFromDrawingIntoTheLibrary() As String
            Get
                Return ResourceManager.GetString("AddASymbolFromDrawingIntoTheLibrary", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddDisplayFormat() As String
            Get
                Return ResourceManager.GetString("AddDisplayFormat", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddDisplayFormatRibbon() As String
            Get
                Return ResourceManager.GetString("AddDisplayFormatRibbon", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddDisplayFormatTextToDefineTheDefaultLocationAndOrientation() As String
            Get
                Return ResourceManager.GetString("AddDisplayFormatTextToDefineTheDefaultLocationAndOrientation", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddDwgSymbol() As String
            Get
                Return ResourceManager.GetString("AddDwgSymbol", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddDWGVersion() As String
            Get
                Return ResourceManager.GetString("AddDWGVersion", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Added() As String
            Get
                Return ResourceManager.GetString("Added", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddingNewSubSystem() As String
            Get
                Return ResourceManager.GetString("AddingNewSubSystem", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddingNewSymbol() As String
            Get
                Return ResourceManager.GetString("AddingNewSymbol", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddNew() As String
            Get
                Return ResourceManager.GetString("AddNew", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddNew_ToolTip() As String
            Get
                Return ResourceManager.GetString("AddNew_ToolTip", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddNewAccessory() As String
            Get
                Return ResourceManager.GetString("AddNewAccessory", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddNewDisplayFormat() As String
            Get
                Return ResourceManager.GetString("AddNewDisplayFormat", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddNewDisplayFormatOfTheSelectedSymbolsAndConnections() As String
            Get
                Return ResourceManager.GetString("AddNewDisplayFormatOfTheSelectedSymbolsAndConnections", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddNewDisplayFormats() As String
            Get
                Return ResourceManager.GetString("AddNewDisplayFormats", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddNewFolder() As String
            Get
                Return ResourceManager.GetString("AddNewFolder", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddNewFormat() As String
            Get
                Return ResourceManager.GetString("AddNewFormat", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddNewMasterPortSymbol() As String
            Get
                Return ResourceManager.GetString("AddNewMasterPortSymbol", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddNewMasterSubSystems() As String
            Get
                Return ResourceManager.GetString("AddNewMasterSubSystems", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddNewMasterSymbol() As String
            Get
                Return ResourceManager.GetString("AddNewMasterSymbol", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddNewModelAndDesignProperties() As String
            Get
                Return ResourceManager.GetString("AddNewModelAndDesignProperties", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddNewSubSystem() As String
            Get
                Return ResourceManager.GetString("AddNewSubSystem", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddOrUpdateSolenoidInformation() As String
            Get
                Return ResourceManager.GetString("AddOrUpdateSolenoidInformation", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddPort() As String
            Get
                Return ResourceManager.GetString("AddPort", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddPort1() As String
            Get
                Return ResourceManager.GetString("AddPort1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddPropertyText() As String
            Get
                Return ResourceManager.GetString("AddPropertyText", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Address() As String
            Get
                Return ResourceManager.GetString("Address", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddressLine1() As String
            Get
                Return ResourceManager.GetString("AddressLine1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddressLine2() As String
            Get
                Return ResourceManager.GetString("AddressLine2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddSelectedFunctions() As String
            Get
                Return ResourceManager.GetString("AddSelectedFunctions", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddSolenoidIdAndFunctionTexts() As String
            Get
                Return ResourceManager.GetString("AddSolenoidIdAndFunctionTexts", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddSolenoidInfoRibbon() As String
            Get
                Return ResourceManager.GetString("AddSolenoidInfoRibbon", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddSolenoidInformation() As String
            Get
                Return ResourceManager.GetString("AddSolenoidInformation", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddSubsystem() As String
            Get
                Return ResourceManager.GetString("AddSubsystem", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddSubsystemSymbol() As String
            Get
                Return ResourceManager.GetString("AddSubsystemSymbol", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AddSymbol() As String
            Get
                Return ResourceManager.GetString("AddSymbol", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AdvancedConstraints() As String
            Get
                Return ResourceManager.GetString("AdvancedConstraints", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AdvancedOptions() As String
            Get
                Return ResourceManager.GetString("AdvancedOptions", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AdvancedSearch() As String
            Get
                Return ResourceManager.GetString("AdvancedSearch", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AdvancedUnits() As String
            Get
                Return ResourceManager.GetString("AdvancedUnits", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Align() As String
            Get
                Return ResourceManager.GetString("Align", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlignCavities() As String
            Get
                Return ResourceManager.GetString("AlignCavities", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlignExternalPorts() As String
            Get
                Return ResourceManager.GetString("AlignExternalPorts", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlignExternalPortsContent() As String
            Get
                Return ResourceManager.GetString("AlignExternalPortsContent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlignExternalPortsTitle() As String
            Get
                Return ResourceManager.GetString("AlignExternalPortsTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlignLeft() As String
            Get
                Return ResourceManager.GetString("AlignLeft", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Alignment() As String
            Get
                Return ResourceManager.GetString("Alignment", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlignOn() As String
            Get
                Return ResourceManager.GetString("AlignOn", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlignRight() As String
            Get
                Return ResourceManager.GetString("AlignRight", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlignSymbolPorts() As String
            Get
                Return ResourceManager.GetString("AlignSymbolPorts", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlignSymbolPortsContent() As String
            Get
                Return ResourceManager.GetString("AlignSymbolPortsContent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlignSymbols() As String
            Get
                Return ResourceManager.GetString("AlignSymbols", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlignSymbolsContent() As String
            Get
                Return ResourceManager.GetString("AlignSymbolsContent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlignWith() As String
            Get
                Return ResourceManager.GetString("AlignWith", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property All() As String
            Get
                Return ResourceManager.GetString("All", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllCategories() As String
            Get
                Return ResourceManager.GetString("AllCategories", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllChangesWillBeDiscarded() As String
            Get
                Return ResourceManager.GetString("AllChangesWillBeDiscarded", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllChangesWillBeSaved() As String
            Get
                Return ResourceManager.GetString("AllChangesWillBeSaved", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllComponentGroups() As String
            Get
                Return ResourceManager.GetString("AllComponentGroups", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllComponentTypes() As String
            Get
                Return ResourceManager.GetString("AllComponentTypes", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllCurrentSettingFilesWillBeReplacedByImportedFiles() As String
            Get
                Return ResourceManager.GetString("AllCurrentSettingFilesWillBeReplacedByImportedFiles", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllCurrentSettingFilesWillBeReplacedByImportedFiles1() As String
            Get
                Return ResourceManager.GetString("AllCurrentSettingFilesWillBeReplacedByImportedFiles1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllFacesCannotBeSetFreeOfPorts() As String
            Get
                Return ResourceManager.GetString("AllFacesCannotBeSetFreeOfPorts", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllFacesCannotBeSetFreeOfValves() As String
            Get
                Return ResourceManager.GetString("AllFacesCannotBeSetFreeOfValves", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllLibraries() As String
            Get
                Return ResourceManager.GetString("AllLibraries", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllManufacturers() As String
            Get
                Return ResourceManager.GetString("AllManufacturers", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllMigratedFilesWillBeReplacesOnTheNewSystem() As String
            Get
                Return ResourceManager.GetString("AllMigratedFilesWillBeReplacesOnTheNewSystem", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllModels() As String
            Get
                Return ResourceManager.GetString("AllModels", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllRightReserved() As String
            Get
                Return ResourceManager.GetString("AllRightReserved", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllRightsReserved() As String
            Get
                Return ResourceManager.GetString("AllRightsReserved", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllSelectedEntitiesAreAlreadyAHydrawcadConnection() As String
            Get
                Return ResourceManager.GetString("AllSelectedEntitiesAreAlreadyAHydrawcadConnection", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllSubSystemType() As String
            Get
                Return ResourceManager.GetString("AllSubSystemType", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllYourConnectionPropertiesWillBeLostDoYouWishToContinue() As String
            Get
                Return ResourceManager.GetString("AllYourConnectionPropertiesWillBeLostDoYouWishToContinue", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllYourHydrawCAD2021SettingsWillBeExportedToAZipFileThisZipFileCanBeImportedIntoAnotherInstallationOfHydrawCAD2021() As String
            Get
                Return ResourceManager.GetString("AllYourHydrawCAD2021SettingsWillBeExportedToAZipFileThisZipFileCanBeImportedIntoAnotherI" &
                        "nstallationOfHydrawCAD2021", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AllYourHydrawCAD2021SettingsWillBeReplacedByTheImportedSettings() As String
            Get
                Return ResourceManager.GetString("AllYourHydrawCAD2021SettingsWillBeReplacedByTheImportedSettings", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Alphabetic() As String
            Get
                Return ResourceManager.GetString("Alphabetic", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Alphabetical() As String
            Get
                Return ResourceManager.GetString("Alphabetical", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlphabeticID() As String
            Get
                Return ResourceManager.GetString("AlphabeticID", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlreadyExist() As String
            Get
                Return ResourceManager.GetString("AlreadyExist", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlreadyExistEnterADifferentName() As String
            Get
                Return ResourceManager.GetString("AlreadyExistEnterADifferentName", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlreadyExistsDoYouWantToOverwrite() As String
            Get
                Return ResourceManager.GetString("AlreadyExistsDoYouWantToOverwrite", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlreadyExistsEnterADifferentName() As String
            Get
                Return ResourceManager.GetString("AlreadyExistsEnterADifferentName", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlreadyExistsYouWantToOverwrite() As String
            Get
                Return ResourceManager.GetString("AlreadyExistsYouWantToOverwrite", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlreadyExistWouldYouLikeToReplaceTheExistingFile() As String
            Get
                Return ResourceManager.GetString("AlreadyExistWouldYouLikeToReplaceTheExistingFile", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AlternateUnit() As String
            Get
                Return ResourceManager.GetString("AlternateUnit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Aluminum() As String
            Get
                Return ResourceManager.GetString("Aluminum", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AndCavityName() As String
            Get
                Return ResourceManager.GetString("AndCavityName", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AndDescription() As String
            Get
                Return ResourceManager.GetString("AndDescription", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AndItsContents() As String
            Get
                Return ResourceManager.GetString("AndItsContents", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AndManufacturer() As String
            Get
                Return ResourceManager.GetString("AndManufacturer", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AndModelFamily() As String
            Get
                Return ResourceManager.GetString("AndModelFamily", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AndPortSize() As String
            Get
                Return ResourceManager.GetString("AndPortSize", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AndPressureLineMaxFlow() As String
            Get
                Return ResourceManager.GetString("AndPressureLineMaxFlow", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AndRatedPressure() As String
            Get
                Return ResourceManager.GetString("AndRatedPressure", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AngleHole() As String
            Get
                Return ResourceManager.GetString("AngleHole", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AngleHoleDiameter() As String
            Get
                Return ResourceManager.GetString("AngleHoleDiameter", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AngleUnit() As String
            Get
                Return ResourceManager.GetString("AngleUnit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Annotation() As String
            Get
                Return ResourceManager.GetString("Annotation", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Annotations() As String
            Get
                Return ResourceManager.GetString("Annotations", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Any() As String
            Get
                Return ResourceManager.GetString("Any", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property APairOfJumpingReferenceWithSameNameIsAlreadyExisiting() As String
            Get
                Return ResourceManager.GetString("APairOfJumpingReferenceWithSameNameIsAlreadyExisiting", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Application() As String
            Get
                Return ResourceManager.GetString("Application", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ApplicationSettings() As String
            Get
                Return ResourceManager.GetString("ApplicationSettings", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ApplicationType() As String
            Get
                Return ResourceManager.GetString("ApplicationType", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ApplicationUnitsSetting() As String
            Get
                Return ResourceManager.GetString("ApplicationUnitsSetting", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AppliesThePropertiesOfASelectedObjectToOtherObjects() As String
            Get
                Return ResourceManager.GetString("AppliesThePropertiesOfASelectedObjectToOtherObjects", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Apply() As String
            Get
                Return ResourceManager.GetString("Apply", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Approved() As String
            Get
                Return ResourceManager.GetString("Approved", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreaUnit() As String
            Get
                Return ResourceManager.GetString("AreaUnit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreNotAvailableForComponentType() As String
            Get
                Return ResourceManager.GetString("AreNotAvailableForComponentType", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreNotConnectedUnconnectedComponentsWillNotBeIncludedInTheManifold() As String
            Get
                Return ResourceManager.GetString("AreNotConnectedUnconnectedComponentsWillNotBeIncludedInTheManifold", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreNotConnectedUnconnectedPortsWillNotBeIncludedInTheManifold() As String
            Get
                Return ResourceManager.GetString("AreNotConnectedUnconnectedPortsWillNotBeIncludedInTheManifold", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureToDeletePort() As String
            Get
                Return ResourceManager.GetString("AreYouSureToDeletePort", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouDonotWantToKeepTheMountingFaceFreeOfPorts() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouDonotWantToKeepTheMountingFaceFreeOfPorts", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouDonotWantToKeepTheMountingFaceFreeOfValves() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouDonotWantToKeepTheMountingFaceFreeOfValves", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouToUseTheSameName() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouToUseTheSameName", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouWantToBorrowHyDrawCAD() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToBorrowHyDrawCAD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouWantToClose() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToClose", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouWantToContinue() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToContinue", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouWantToDeleteTheAccessory() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteTheAccessory", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouWantToDeleteTheFile() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteTheFile", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouWantToDeleteTheFolder() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteTheFolder", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouWantToDeleteTheSelectedExternalPort() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteTheSelectedExternalPort", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouWantToDeleteTheSelectedFormat() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteTheSelectedFormat", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouWantToDeleteTheSelectedItem() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteTheSelectedItem", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouWantToDeleteTheSelectedSubSystem() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteTheSelectedSubSystem", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouWantToDeleteTheSelectedSymbol() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteTheSelectedSymbol", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouWantToMigrateSettings() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToMigrateSettings", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouWantToMoveThe() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToMoveThe", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouWantToTransferTheLicense() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToTransferTheLicense", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouWantToUpdateInTheDrawing() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToUpdateInTheDrawing", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouWantToUpdateTheChangesInTheDrawing() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToUpdateTheChangesInTheDrawing", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AreYouSureYouWantToUseThruMountingHoles() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToUseThruMountingHoles", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AssemblyID() As String
            Get
                Return ResourceManager.GetString("AssemblyID", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Assign() As String
            Get
                Return ResourceManager.GetString("Assign", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AssignCavity() As String
            Get
                Return ResourceManager.GetString("AssignCavity", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AssignComponentOutline() As String
            Get
                Return ResourceManager.GetString("AssignComponentOutline", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AssignedCavityHasLessNoOfPortsThanSelectedPort() As String
            Get
                Return ResourceManager.GetString("AssignedCavityHasLessNoOfPortsThanSelectedPort", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AssignedCavityHasLessNoOfPortsThanSymbol() As String
            Get
                Return ResourceManager.GetString("AssignedCavityHasLessNoOfPortsThanSymbol", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AssignedCavityHasMoreNoOfPortsThanSelectedPort() As String
            Get
                Return ResourceManager.GetString("AssignedCavityHasMoreNoOfPortsThanSelectedPort", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AssignedCavityHasMoreNoOfPortsThanSymbol() As String
            Get
                Return ResourceManager.GetString("AssignedCavityHasMoreNoOfPortsThanSymbol", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AssignMountingHoleCavity() As String
            Get
                Return ResourceManager.GetString("AssignMountingHoleCavity", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AssignOrificeCavity() As String
            Get
                Return ResourceManager.GetString("AssignOrificeCavity", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AssignOrificeDiscSymbol() As String
            Get
                Return ResourceManager.GetString("AssignOrificeDiscSymbol", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AssignOutline() As String
            Get
                Return ResourceManager.GetString("AssignOutline", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AsSubItemOfComponent() As String
            Get
                Return ResourceManager.GetString("AsSubItemOfComponent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AuthorizationFile() As String
            Get
                Return ResourceManager.GetString("AuthorizationFile", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Authorize() As String
            Get
                Return ResourceManager.GetString("Authorize", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AuthorizeHydrawCAD() As String
            Get
                Return ResourceManager.GetString("AuthorizeHydrawCAD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AutoConnectContent() As String
            Get
                Return ResourceManager.GetString("AutoConnectContent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AutoConnectTitle() As String
            Get
                Return ResourceManager.GetString("AutoConnectTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Automatic() As String
            Get
                Return ResourceManager.GetString("Automatic", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AutomaticallyDetectSettings() As String
            Get
                Return ResourceManager.GetString("AutomaticallyDetectSettings", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AutomaticNumbering() As String
            Get
                Return ResourceManager.GetString("AutomaticNumbering", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Available() As String
            Get
                Return ResourceManager.GetString("Available", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableAccessories() As String
            Get
                Return ResourceManager.GetString("AvailableAccessories", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableAdaptors() As String
            Get
                Return ResourceManager.GetString("AvailableAdaptors", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableCADFiles() As String
            Get
                Return ResourceManager.GetString("AvailableCADFiles", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableComponentTypes() As String
            Get
                Return ResourceManager.GetString("AvailableComponentTypes", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableCredit() As String
            Get
                Return ResourceManager.GetString("AvailableCredit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableDocuments() As String
            Get
                Return ResourceManager.GetString("AvailableDocuments", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableFunctions() As String
            Get
                Return ResourceManager.GetString("AvailableFunctions", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableLicense() As String
            Get
                Return ResourceManager.GetString("AvailableLicense", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableModelCodesPartNumber() As String
            Get
                Return ResourceManager.GetString("AvailableModelCodesPartNumber", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableModelProperties() As String
            Get
                Return ResourceManager.GetString("AvailableModelProperties", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableModels() As String
            Get
                Return ResourceManager.GetString("AvailableModels", resourceCulture)
            End Get
        End Property
        
    End Module
End Namespace
