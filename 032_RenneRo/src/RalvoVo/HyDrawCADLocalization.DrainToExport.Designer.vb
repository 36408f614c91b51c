Option Strict On
Option Explicit On


Namespace RalvoVo
Partial Module HyDrawCADLocalization

    Friend ReadOnly Property DrainConnContent() As String
        Get
            Return ResourceManager.GetString("DrainConnContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property DrainConnTitle() As String
        Get
            Return ResourceManager.GetString("DrainConnTitle", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Draw() As String
        Get
            Return ResourceManager.GetString("Draw", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Drawing() As String
        Get
            Return ResourceManager.GetString("Drawing", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property DrawingFile() As String
        Get
            Return ResourceManager.GetString("DrawingFile", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property DrawingFileNotExistOrUsingAHyDrawEvalVersion() As String
        Get
            Return ResourceManager.GetString("DrawingFileNotExistOrUsingAHyDrawEvalVersion", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property DrawingFileNotExistOrUsingDemoVersion() As String
        Get
            Return ResourceManager.GetString("DrawingFileNotExistOrUsingDemoVersion", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property DrawingFileNotExistOrUsingEvalVersion() As String
        Get
            Return ResourceManager.GetString("DrawingFileNotExistOrUsingEvalVersion", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property DrawingFileTxt() As String
        Get
            Return ResourceManager.GetString("DrawingFileTxt", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property DrawingFolderNotExist() As String
        Get
            Return ResourceManager.GetString("DrawingFolderNotExist", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property DrawingName() As String
        Get
            Return ResourceManager.GetString("DrawingName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property DrawingNameNotBeEmpty() As String
        Get
            Return ResourceManager.GetString("DrawingNameNotBeEmpty", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Drawings() As String
        Get
            Return ResourceManager.GetString("Drawings", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property DrawingTemplate() As String
        Get
            Return ResourceManager.GetString("DrawingTemplate", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property DrawingUnits() As String
        Get
            Return ResourceManager.GetString("DrawingUnits", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Drawn() As String
        Get
            Return ResourceManager.GetString("Drawn", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property DrillDiameters() As String
        Get
            Return ResourceManager.GetString("DrillDiameters", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property DrillHole() As String
        Get
            Return ResourceManager.GetString("DrillHole", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property DrillSlendernessRatio() As String
        Get
            Return ResourceManager.GetString("DrillSlendernessRatio", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property DublicateStatus() As String
        Get
            Return ResourceManager.GetString("DublicateStatus", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property DuplicateItemid() As String
        Get
            Return ResourceManager.GetString("DuplicateItemid", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property DuplicatePortName() As String
        Get
            Return ResourceManager.GetString("DuplicatePortName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Edit() As String
        Get
            Return ResourceManager.GetString("Edit", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditAccessories() As String
        Get
            Return ResourceManager.GetString("EditAccessories", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditAccessory() As String
        Get
            Return ResourceManager.GetString("EditAccessory", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditBlockStr() As String
        Get
            Return ResourceManager.GetString("EditBlockStr", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditComments() As String
        Get
            Return ResourceManager.GetString("EditComments", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditComponentProperties() As String
        Get
            Return ResourceManager.GetString("EditComponentProperties", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditConnectionProperties() As String
        Get
            Return ResourceManager.GetString("EditConnectionProperties", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditDesignData() As String
        Get
            Return ResourceManager.GetString("EditDesignData", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditDesignNote() As String
        Get
            Return ResourceManager.GetString("EditDesignNote", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditdesignNote_ToolTip() As String
        Get
            Return ResourceManager.GetString("EditdesignNote_ToolTip", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditDisplayProperties() As String
        Get
            Return ResourceManager.GetString("EditDisplayProperties", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditEnvelopeProperties() As String
        Get
            Return ResourceManager.GetString("EditEnvelopeProperties", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditJumpingReference() As String
        Get
            Return ResourceManager.GetString("EditJumpingReference", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditJumpingReferenceDetails() As String
        Get
            Return ResourceManager.GetString("EditJumpingReferenceDetails", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditMasterPortSymbol() As String
        Get
            Return ResourceManager.GetString("EditMasterPortSymbol", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditMasterSubsystem() As String
        Get
            Return ResourceManager.GetString("EditMasterSubsystem", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditMasterSubsystemNestedSubsystem() As String
        Get
            Return ResourceManager.GetString("EditMasterSubsystemNestedSubsystem", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditMasterSymbol() As String
        Get
            Return ResourceManager.GetString("EditMasterSymbol", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditMiscComponentProperties() As String
        Get
            Return ResourceManager.GetString("EditMiscComponentProperties", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditModelData() As String
        Get
            Return ResourceManager.GetString("EditModelData", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditNestedSubsystem() As String
        Get
            Return ResourceManager.GetString("EditNestedSubsystem", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditOrifice() As String
        Get
            Return ResourceManager.GetString("EditOrifice", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditOrificesInTheSymbol() As String
        Get
            Return ResourceManager.GetString("EditOrificesInTheSymbol", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditPort() As String
        Get
            Return ResourceManager.GetString("EditPort", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditPortMasterSymbol() As String
        Get
            Return ResourceManager.GetString("EditPortMasterSymbol", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditPortName() As String
        Get
            Return ResourceManager.GetString("EditPortName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditPortOperatingParameters() As String
        Get
            Return ResourceManager.GetString("EditPortOperatingParameters", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditPortOperatingParameters_ToolTip() As String
        Get
            Return ResourceManager.GetString("EditPortOperatingParameters_ToolTip", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditPortProperties() As String
        Get
            Return ResourceManager.GetString("EditPortProperties", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditPropertyContent() As String
        Get
            Return ResourceManager.GetString("EditPropertyContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditPropertyTitle() As String
        Get
            Return ResourceManager.GetString("EditPropertyTitle", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditSolenoidFunction() As String
        Get
            Return ResourceManager.GetString("EditSolenoidFunction", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditSolenoidInformation() As String
        Get
            Return ResourceManager.GetString("EditSolenoidInformation", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditStamp() As String
        Get
            Return ResourceManager.GetString("EditStamp", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditStampingText() As String
        Get
            Return ResourceManager.GetString("EditStampingText", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditSubsystem() As String
        Get
            Return ResourceManager.GetString("EditSubsystem", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditSymb() As String
        Get
            Return ResourceManager.GetString("EditSymb", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditSymbol() As String
        Get
            Return ResourceManager.GetString("EditSymbol", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditSymbolContent() As String
        Get
            Return ResourceManager.GetString("EditSymbolContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditSymbolPort() As String
        Get
            Return ResourceManager.GetString("EditSymbolPort", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditSymbolPortContent() As String
        Get
            Return ResourceManager.GetString("EditSymbolPortContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditSymbolPortRibbon() As String
        Get
            Return ResourceManager.GetString("EditSymbolPortRibbon", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditSymbolProperties() As String
        Get
            Return ResourceManager.GetString("EditSymbolProperties", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditSymbPort() As String
        Get
            Return ResourceManager.GetString("EditSymbPort", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditTheSelectedPort() As String
        Get
            Return ResourceManager.GetString("EditTheSelectedPort", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditTheSelectedSubsystem() As String
        Get
            Return ResourceManager.GetString("EditTheSelectedSubsystem", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditTheSelectedSymbol() As String
        Get
            Return ResourceManager.GetString("EditTheSelectedSymbol", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditTitleBlock() As String
        Get
            Return ResourceManager.GetString("EditTitleBlock", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditTitleBlockProperties() As String
        Get
            Return ResourceManager.GetString("EditTitleBlockProperties", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditTitleBlockStr() As String
        Get
            Return ResourceManager.GetString("EditTitleBlockStr", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EditUnitCategory() As String
        Get
            Return ResourceManager.GetString("EditUnitCategory", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EfastmanifoldsDataDeletedSuccessfully() As String
        Get
            Return ResourceManager.GetString("EfastmanifoldsDataDeletedSuccessfully", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EfastmanifoldsDataWillBePermanentlyDeleted() As String
        Get
            Return ResourceManager.GetString("EfastmanifoldsDataWillBePermanentlyDeleted", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Electrical() As String
        Get
            Return ResourceManager.GetString("Electrical", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ElectricalAccessories() As String
        Get
            Return ResourceManager.GetString("ElectricalAccessories", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ElectricalComponentTypes() As String
        Get
            Return ResourceManager.GetString("ElectricalComponentTypes", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EmailAddress() As String
        Get
            Return ResourceManager.GetString("EmailAddress", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnableAuthentication() As String
        Get
            Return ResourceManager.GetString("EnableAuthentication", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnableLibraryModification() As String
        Get
            Return ResourceManager.GetString("EnableLibraryModification", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnableModification() As String
        Get
            Return ResourceManager.GetString("EnableModification", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Engraving() As String
        Get
            Return ResourceManager.GetString("Engraving", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Enter() As String
        Get
            Return ResourceManager.GetString("Enter", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterANumericValueForDiameter() As String
        Get
            Return ResourceManager.GetString("EnterANumericValueForDiameter", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterAValidColumnNumber() As String
        Get
            Return ResourceManager.GetString("EnterAValidColumnNumber", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterAValidNumber() As String
        Get
            Return ResourceManager.GetString("EnterAValidNumber", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterAValidPortName() As String
        Get
            Return ResourceManager.GetString("EnterAValidPortName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterAValidRowNumber() As String
        Get
            Return ResourceManager.GetString("EnterAValidRowNumber", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterBooleanValue() As String
        Get
            Return ResourceManager.GetString("EnterBooleanValue", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterCategory() As String
        Get
            Return ResourceManager.GetString("EnterCategory", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterCircuitNumber() As String
        Get
            Return ResourceManager.GetString("EnterCircuitNumber", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterColumnNumberForModelCodeColumn() As String
        Get
            Return ResourceManager.GetString("EnterColumnNumberForModelCodeColumn", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterColumnNumberForPartNumberColumn() As String
        Get
            Return ResourceManager.GetString("EnterColumnNumberForPartNumberColumn", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterCompanyName() As String
        Get
            Return ResourceManager.GetString("EnterCompanyName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterCorrectEmailAddress() As String
        Get
            Return ResourceManager.GetString("EnterCorrectEmailAddress", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterCountry() As String
        Get
            Return ResourceManager.GetString("EnterCountry", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterDestinationSheet() As String
        Get
            Return ResourceManager.GetString("EnterDestinationSheet", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterDestinationSheetAndGridSquareName() As String
        Get
            Return ResourceManager.GetString("EnterDestinationSheetAndGridSquareName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterDestinationSheetNumber() As String
        Get
            Return ResourceManager.GetString("EnterDestinationSheetNumber", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterDisplayFormatName() As String
        Get
            Return ResourceManager.GetString("EnterDisplayFormatName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterEmailAddress() As String
        Get
            Return ResourceManager.GetString("EnterEmailAddress", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterFolderName() As String
        Get
            Return ResourceManager.GetString("EnterFolderName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterFormatName() As String
        Get
            Return ResourceManager.GetString("EnterFormatName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterGridSquareName() As String
        Get
            Return ResourceManager.GetString("EnterGridSquareName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterHost() As String
        Get
            Return ResourceManager.GetString("EnterHost", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterLicenseKey() As String
        Get
            Return ResourceManager.GetString("EnterLicenseKey", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterLocalERPpath() As String
        Get
            Return ResourceManager.GetString("EnterLocalERPpath", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterManifoldPartNumber() As String
        Get
            Return ResourceManager.GetString("EnterManifoldPartNumber", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterMDToolsLibraryPath() As String
        Get
            Return ResourceManager.GetString("EnterMDToolsLibraryPath", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterModelCode() As String
        Get
            Return ResourceManager.GetString("EnterModelCode", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterModelCodeColumnNumber() As String
        Get
            Return ResourceManager.GetString("EnterModelCodeColumnNumber", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterName() As String
        Get
            Return ResourceManager.GetString("EnterName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterNameAndDestinationSheet() As String
        Get
            Return ResourceManager.GetString("EnterNameAndDestinationSheet", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterNameAndGridSquareName() As String
        Get
            Return ResourceManager.GetString("EnterNameAndGridSquareName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnternNameDestinationSheetAndGridSquareName() As String
        Get
            Return ResourceManager.GetString("EnternNameDestinationSheetAndGridSquareName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterNumericValue() As String
        Get
            Return ResourceManager.GetString("EnterNumericValue", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterNumericValueForFlow() As String
        Get
            Return ResourceManager.GetString("EnterNumericValueForFlow", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterNumericValueForPressure() As String
        Get
            Return ResourceManager.GetString("EnterNumericValueForPressure", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterOption() As String
        Get
            Return ResourceManager.GetString("EnterOption", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterOtherName() As String
        Get
            Return ResourceManager.GetString("EnterOtherName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterOutlineDimension() As String
        Get
            Return ResourceManager.GetString("EnterOutlineDimension", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterPartNumberColumnNumber() As String
        Get
            Return ResourceManager.GetString("EnterPartNumberColumnNumber", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterPassword() As String
        Get
            Return ResourceManager.GetString("EnterPassword", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterPhoneNumber() As String
        Get
            Return ResourceManager.GetString("EnterPhoneNumber", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterPortName() As String
        Get
            Return ResourceManager.GetString("EnterPortName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterPropertyName() As String
        Get
            Return ResourceManager.GetString("EnterPropertyName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterPropertyValueOrRangeSeparatedByHyphenEG101015() As String
        Get
            Return ResourceManager.GetString("EnterPropertyValueOrRangeSeparatedByHyphenEG101015", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterReferenceName() As String
        Get
            Return ResourceManager.GetString("EnterReferenceName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterReferenceNameAndDestinationSheetNumber() As String
        Get
            Return ResourceManager.GetString("EnterReferenceNameAndDestinationSheetNumber", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterRevisionDescription() As String
        Get
            Return ResourceManager.GetString("EnterRevisionDescription", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterServerName() As String
        Get
            Return ResourceManager.GetString("EnterServerName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterSolenoidID() As String
        Get
            Return ResourceManager.GetString("EnterSolenoidID", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterTextHeight() As String
        Get
            Return ResourceManager.GetString("EnterTextHeight", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterTheAngleholediaimperialInAdvancedOptionForTheCrossPilotData() As String
        Get
            Return ResourceManager.GetString("EnterTheAngleholediaimperialInAdvancedOptionForTheCrossPilotData", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterTheCentertocenterdistanceInAdvancedOptionForTheCrossPilotData() As String
        Get
            Return ResourceManager.GetString("EnterTheCentertocenterdistanceInAdvancedOptionForTheCrossPilotData", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterTheErpColumnName() As String
        Get
            Return ResourceManager.GetString("EnterTheErpColumnName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterTheFollowingProperties() As String
        Get
            Return ResourceManager.GetString("EnterTheFollowingProperties", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterUsername() As String
        Get
            Return ResourceManager.GetString("EnterUsername", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterUserNameAndPassword() As String
        Get
            Return ResourceManager.GetString("EnterUserNameAndPassword", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterValidColumnNumber() As String
        Get
            Return ResourceManager.GetString("EnterValidColumnNumber", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterValidDetails() As String
        Get
            Return ResourceManager.GetString("EnterValidDetails", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterValidERPURLpath() As String
        Get
            Return ResourceManager.GetString("EnterValidERPURLpath", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterValidModelCodeColumnNumber() As String
        Get
            Return ResourceManager.GetString("EnterValidModelCodeColumnNumber", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterValidPartNumberColumnNumber() As String
        Get
            Return ResourceManager.GetString("EnterValidPartNumberColumnNumber", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnterValidPortNumberEG8085() As String
        Get
            Return ResourceManager.GetString("EnterValidPortNumberEG8085", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Envelope() As String
        Get
            Return ResourceManager.GetString("Envelope", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnvelopeData() As String
        Get
            Return ResourceManager.GetString("EnvelopeData", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnvelopeLine() As String
        Get
            Return ResourceManager.GetString("EnvelopeLine", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EnvelopeLineInRibbon() As String
        Get
            Return ResourceManager.GetString("EnvelopeLineInRibbon", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Envelopes() As String
        Get
            Return ResourceManager.GetString("Envelopes", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EquivalentUnitCategory() As String
        Get
            Return ResourceManager.GetString("EquivalentUnitCategory", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property EquivalentUnits() As String
        Get
            Return ResourceManager.GetString("EquivalentUnits", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ERP() As String
        Get
            Return ResourceManager.GetString("ERP", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ERPColumnName() As String
        Get
            Return ResourceManager.GetString("ERPColumnName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ERPInterface() As String
        Get
            Return ResourceManager.GetString("ERPInterface", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ERPInterfaceLogin() As String
        Get
            Return ResourceManager.GetString("ERPInterfaceLogin", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ERPInterfaceSettings() As String
        Get
            Return ResourceManager.GetString("ERPInterfaceSettings", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErpPathIsNotDefined() As String
        Get
            Return ResourceManager.GetString("ErpPathIsNotDefined", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErpSettings() As String
        Get
            Return ResourceManager.GetString("ErpSettings", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorComponentData() As String
        Get
            Return ResourceManager.GetString("ErrorComponentData", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorERPData() As String
        Get
            Return ResourceManager.GetString("ErrorERPData", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorFlagDrawingNotExist() As String
        Get
            Return ResourceManager.GetString("ErrorFlagDrawingNotExist", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorFluidpowertoolsComNotAccessible() As String
        Get
            Return ResourceManager.GetString("ErrorFluidpowertoolsComNotAccessible", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorHandlingOnDrop() As String
        Get
            Return ResourceManager.GetString("ErrorHandlingOnDrop", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorInCheckIn() As String
        Get
            Return ResourceManager.GetString("ErrorInCheckIn", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorInConnectingToWindowsServiceHyDraw32BitDataServicePleaseRestartService() As String
        Get
            Return ResourceManager.GetString("ErrorInConnectingToWindowsServiceHyDraw32BitDataServicePleaseRestartService", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorInDesign() As String
        Get
            Return ResourceManager.GetString("ErrorInDesign", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorInNetListOrAllComponentsAndConnectionsInTheNetAreNotSelected() As String
        Get
            Return ResourceManager.GetString("ErrorInNetListOrAllComponentsAndConnectionsInTheNetAreNotSelected", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorInNetListRecreateTheNetListToFixTheError() As String
        Get
            Return ResourceManager.GetString("ErrorInNetListRecreateTheNetListToFixTheError", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorLog() As String
        Get
            Return ResourceManager.GetString("ErrorLog", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorMsg() As String
        Get
            Return ResourceManager.GetString("ErrorMsg", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorOccurredReadingDrawing() As String
        Get
            Return ResourceManager.GetString("ErrorOccurredReadingDrawing", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorOccurredUpdatingDrawing() As String
        Get
            Return ResourceManager.GetString("ErrorOccurredUpdatingDrawing", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorOccurredWhileDownloadingFile() As String
        Get
            Return ResourceManager.GetString("ErrorOccurredWhileDownloadingFile", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorOccurredWhileExportingConnectorListToExcel() As String
        Get
            Return ResourceManager.GetString("ErrorOccurredWhileExportingConnectorListToExcel", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorOccurredWhileExportingDesignNoteListToExcel() As String
        Get
            Return ResourceManager.GetString("ErrorOccurredWhileExportingDesignNoteListToExcel", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorOccurredWhileExportingHoseListToExcel() As String
        Get
            Return ResourceManager.GetString("ErrorOccurredWhileExportingHoseListToExcel", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorOccurredWhileExportingNetListToExcel() As String
        Get
            Return ResourceManager.GetString("ErrorOccurredWhileExportingNetListToExcel", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorOccurredWhileExportingPartsListToExcel() As String
        Get
            Return ResourceManager.GetString("ErrorOccurredWhileExportingPartsListToExcel", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorOccurredWhileExportingPortsListToExcel() As String
        Get
            Return ResourceManager.GetString("ErrorOccurredWhileExportingPortsListToExcel", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorOccurredWhileFetchingTheLicenseDetails() As String
        Get
            Return ResourceManager.GetString("ErrorOccurredWhileFetchingTheLicenseDetails", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorOccurredWhileGeneratingTheRequest() As String
        Get
            Return ResourceManager.GetString("ErrorOccurredWhileGeneratingTheRequest", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorOccurredWhileReadingProperties() As String
        Get
            Return ResourceManager.GetString("ErrorOccurredWhileReadingProperties", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorOccurredWhileReturningTheLicense() As String
        Get
            Return ResourceManager.GetString("ErrorOccurredWhileReturningTheLicense", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorOccurredWhileSavingFile() As String
        Get
            Return ResourceManager.GetString("ErrorOccurredWhileSavingFile", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorOccurredWhileSubmittingQuoteRequestPleaseTryAgainLater() As String
        Get
            Return ResourceManager.GetString("ErrorOccurredWhileSubmittingQuoteRequestPleaseTryAgainLater", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorOccurredWhileUpdatingProperties() As String
        Get
            Return ResourceManager.GetString("ErrorOccurredWhileUpdatingProperties", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorOcurredWhileExportingSolenoidActuationChartToExcel() As String
        Get
            Return ResourceManager.GetString("ErrorOcurredWhileExportingSolenoidActuationChartToExcel", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorQuickmanifoldsComNotAccessible() As String
        Get
            Return ResourceManager.GetString("ErrorQuickmanifoldsComNotAccessible", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Errors() As String
        Get
            Return ResourceManager.GetString("Errors", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ErrorType() As String
        Get
            Return ResourceManager.GetString("ErrorType", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Europe() As String
        Get
            Return ResourceManager.GetString("Europe", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExcelDataFile() As String
        Get
            Return ResourceManager.GetString("ExcelDataFile", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExcelFilePath() As String
        Get
            Return ResourceManager.GetString("ExcelFilePath", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExcelTemplate() As String
        Get
            Return ResourceManager.GetString("ExcelTemplate", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExceptionOccurredWhileReadingConnectionSettings() As String
        Get
            Return ResourceManager.GetString("ExceptionOccurredWhileReadingConnectionSettings", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExceptionOccurredWhileReadingTheSerialNumber() As String
        Get
            Return ResourceManager.GetString("ExceptionOccurredWhileReadingTheSerialNumber", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExcludeAccessories() As String
        Get
            Return ResourceManager.GetString("ExcludeAccessories", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExcludeFromPartsList() As String
        Get
            Return ResourceManager.GetString("ExcludeFromPartsList", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExcludeInPartsList_ToolTip() As String
        Get
            Return ResourceManager.GetString("ExcludeInPartsList_ToolTip", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpandAll() As String
        Get
            Return ResourceManager.GetString("ExpandAll", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpirationDate() As String
        Get
            Return ResourceManager.GetString("ExpirationDate", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpiryDate() As String
        Get
            Return ResourceManager.GetString("ExpiryDate", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExplodeSubSystem() As String
        Get
            Return ResourceManager.GetString("ExplodeSubSystem", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpMDTools() As String
        Get
            Return ResourceManager.GetString("ExpMDTools", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpMDToolsContent() As String
        Get
            Return ResourceManager.GetString("ExpMDToolsContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpMDToolsTitle() As String
        Get
            Return ResourceManager.GetString("ExpMDToolsTitle", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Export() As String
        Get
            Return ResourceManager.GetString("Export", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExportHydrawSettings() As String
        Get
            Return ResourceManager.GetString("ExportHydrawSettings", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExportingHydrawCadSettingsFiles() As String
        Get
            Return ResourceManager.GetString("ExportingHydrawCadSettingsFiles", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExportingInputAsAFile() As String
        Get
            Return ResourceManager.GetString("ExportingInputAsAFile", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExportToExcel() As String
        Get
            Return ResourceManager.GetString("ExportToExcel", resourceCulture)
        End Get
    End Property
End Module
End Namespace
