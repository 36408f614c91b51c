Namespace RalvoVo
    Partial Friend Module HyDrawCADLocalization

        Friend ReadOnly Property IfRequiredMakeACopyOfTheDrawingBeforeUpdating() As String
            Get
                Return ResourceManager.GetString("IfRequiredMakeACopyOfTheDrawingBeforeUpdating", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IfTheErrorPersistsContactFptsupportCymeroCom() As String
            Get
                Return ResourceManager.GetString("IfTheErrorPersistsContactFptsupportCymeroCom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IfTheErrorPersistsContactQmsupportCymeroCom() As String
            Get
                Return ResourceManager.GetString("IfTheErrorPersistsContactQmsupportCymeroCom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IfYouAreConnectedToInternetCheckHydrawInternetConnectionSettingsOrContactYourITAdministrator() As String
            Get
                Return ResourceManager.GetString("IfYouAreConnectedToInternetCheckHydrawInternetConnectionSettingsOrContactYourITAdministr" & _
                        "ator", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IfYouUseThruMountingHolesTheProbabilityOfRoutingItSuccessfully() As String
            Get
                Return ResourceManager.GetString("IfYouUseThruMountingHolesTheProbabilityOfRoutingItSuccessfully", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IfYouWantACopyOfYourDataLibraryInTheCurrentFormatItMustBeBackedUp() As String
            Get
                Return ResourceManager.GetString("IfYouWantACopyOfYourDataLibraryInTheCurrentFormatItMustBeBackedUp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Imperial() As String
            Get
                Return ResourceManager.GetString("Imperial", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Import() As String
            Get
                Return ResourceManager.GetString("Import", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Important() As String
            Get
                Return ResourceManager.GetString("Important", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ImportHydrawSettings() As String
            Get
                Return ResourceManager.GetString("ImportHydrawSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InAFewMinutes() As String
            Get
                Return ResourceManager.GetString("InAFewMinutes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IncludeAccessories() As String
            Get
                Return ResourceManager.GetString("IncludeAccessories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IncludeChildItems() As String
            Get
                Return ResourceManager.GetString("IncludeChildItems", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Included() As String
            Get
                Return ResourceManager.GetString("Included", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IncludeHeader() As String
            Get
                Return ResourceManager.GetString("IncludeHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IncludeLinkedData() As String
            Get
                Return ResourceManager.GetString("IncludeLinkedData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Includes() As String
            Get
                Return ResourceManager.GetString("Includes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property iNcludesChildItems() As String
            Get
                Return ResourceManager.GetString("iNcludesChildItems", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IndicateTheSymbolShouldHaveABalloon() As String
            Get
                Return ResourceManager.GetString("IndicateTheSymbolShouldHaveABalloon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Information() As String
            Get
                Return ResourceManager.GetString("Information", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InnerDiameter() As String
            Get
                Return ResourceManager.GetString("InnerDiameter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Input() As String
            Get
                Return ResourceManager.GetString("Input", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InputFile() As String
            Get
                Return ResourceManager.GetString("InputFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InputFileTxt() As String
            Get
                Return ResourceManager.GetString("InputFileTxt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InputXmlCouldNotBeGenerated() As String
            Get
                Return ResourceManager.GetString("InputXmlCouldNotBeGenerated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Insert() As String
            Get
                Return ResourceManager.GetString("Insert", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertAGaugePort() As String
            Get
                Return ResourceManager.GetString("InsertAGaugePort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertAll() As String
            Get
                Return ResourceManager.GetString("InsertAll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertAnOrificeDisc() As String
            Get
                Return ResourceManager.GetString("InsertAnOrificeDisc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertAOrificeDiscWithTheSelectedItem() As String
            Get
                Return ResourceManager.GetString("InsertAOrificeDiscWithTheSelectedItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertATitleBlockToTheDrawing() As String
            Get
                Return ResourceManager.GetString("InsertATitleBlockToTheDrawing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertCustomConnectionLine() As String
            Get
                Return ResourceManager.GetString("InsertCustomConnectionLine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertElementsFromIsoBuildingBlocks() As String
            Get
                Return ResourceManager.GetString("InsertElementsFromIsoBuildingBlocks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertEnvelopeContent() As String
            Get
                Return ResourceManager.GetString("InsertEnvelopeContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertEnvelopeTitle() As String
            Get
                Return ResourceManager.GetString("InsertEnvelopeTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertFromPartsList() As String
            Get
                Return ResourceManager.GetString("InsertFromPartsList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertGaugePort() As String
            Get
                Return ResourceManager.GetString("InsertGaugePort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertionPoint() As String
            Get
                Return ResourceManager.GetString("InsertionPoint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertionPointRibbon() As String
            Get
                Return ResourceManager.GetString("InsertionPointRibbon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertJumpingReference() As String
            Get
                Return ResourceManager.GetString("InsertJumpingReference", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertJumpingReferenceContextMenu() As String
            Get
                Return ResourceManager.GetString("InsertJumpingReferenceContextMenu", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertJumpingReferenceDetails() As String
            Get
                Return ResourceManager.GetString("InsertJumpingReferenceDetails", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertOrificeDisc() As String
            Get
                Return ResourceManager.GetString("InsertOrificeDisc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertPort() As String
            Get
                Return ResourceManager.GetString("InsertPort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertPortToSymbol() As String
            Get
                Return ResourceManager.GetString("InsertPortToSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertSubsystemAsGroup() As String
            Get
                Return ResourceManager.GetString("InsertSubsystemAsGroup", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertSymbol() As String
            Get
                Return ResourceManager.GetString("InsertSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertSymbolFromPartsList() As String
            Get
                Return ResourceManager.GetString("InsertSymbolFromPartsList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertSymbolPort() As String
            Get
                Return ResourceManager.GetString("InsertSymbolPort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertSymbolPortRibbon() As String
            Get
                Return ResourceManager.GetString("InsertSymbolPortRibbon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertTerminator() As String
            Get
                Return ResourceManager.GetString("InsertTerminator", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertTitleBlock() As String
            Get
                Return ResourceManager.GetString("InsertTitleBlock", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertTitleBlockStr() As String
            Get
                Return ResourceManager.GetString("InsertTitleBlockStr", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertToDrawing() As String
            Get
                Return ResourceManager.GetString("InsertToDrawing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InstallationCode() As String
            Get
                Return ResourceManager.GetString("InstallationCode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InstallationID() As String
            Get
                Return ResourceManager.GetString("InstallationID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Internal() As String
            Get
                Return ResourceManager.GetString("Internal", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InternetConnectionSettings() As String
            Get
                Return ResourceManager.GetString("InternetConnectionSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InternetSettings() As String
            Get
                Return ResourceManager.GetString("InternetSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InternetSettingsContent() As String
            Get
                Return ResourceManager.GetString("InternetSettingsContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InternetSettingsRibbon() As String
            Get
                Return ResourceManager.GetString("InternetSettingsRibbon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InternetSettingsTitle() As String
            Get
                Return ResourceManager.GetString("InternetSettingsTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InTheDrawing() As String
            Get
                Return ResourceManager.GetString("InTheDrawing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InUse() As String
            Get
                Return ResourceManager.GetString("InUse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Invalid() As String
            Get
                Return ResourceManager.GetString("Invalid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidColumnNumber() As String
            Get
                Return ResourceManager.GetString("InvalidColumnNumber", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidComponentClearance() As String
            Get
                Return ResourceManager.GetString("InvalidComponentClearance", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidComponentClearanceValidComponentClearance() As String
            Get
                Return ResourceManager.GetString("InvalidComponentClearanceValidComponentClearance", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidComponentClearanceValidComponentClearanceValuesIn() As String
            Get
                Return ResourceManager.GetString("InvalidComponentClearanceValidComponentClearanceValuesIn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidComponentClearanceValidComponentClearanceValuesMm() As String
            Get
                Return ResourceManager.GetString("InvalidComponentClearanceValidComponentClearanceValuesMm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidDataLibraryFolderDataFileDoesNotExist() As String
            Get
                Return ResourceManager.GetString("InvalidDataLibraryFolderDataFileDoesNotExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidFile() As String
            Get
                Return ResourceManager.GetString("InvalidFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidFormatForBlockSurfaceClearanceValuePleaseEnterANumericValue() As String
            Get
                Return ResourceManager.GetString("InvalidFormatForBlockSurfaceClearanceValuePleaseEnterANumericValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidFormatForSlendernessRatioValuePleaseEnterANumericValue() As String
            Get
                Return ResourceManager.GetString("InvalidFormatForSlendernessRatioValuePleaseEnterANumericValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidFormatForWallThicknessValuePleaseEnterANumericValue() As String
            Get
                Return ResourceManager.GetString("InvalidFormatForWallThicknessValuePleaseEnterANumericValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidMdtoolsLibraryPath() As String
            Get
                Return ResourceManager.GetString("InvalidMdtoolsLibraryPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidPartListFile() As String
            Get
                Return ResourceManager.GetString("InvalidPartListFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidPartListFileCouldNotRetriveData() As String
            Get
                Return ResourceManager.GetString("InvalidPartListFileCouldNotRetriveData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidPassword() As String
            Get
                Return ResourceManager.GetString("InvalidPassword", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidPortName() As String
            Get
                Return ResourceManager.GetString("InvalidPortName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidRangeRangeShouldBeNumeric() As String
            Get
                Return ResourceManager.GetString("InvalidRangeRangeShouldBeNumeric", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidSelection() As String
            Get
                Return ResourceManager.GetString("InvalidSelection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidSlendernessRatio() As String
            Get
                Return ResourceManager.GetString("InvalidSlendernessRatio", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidSlendernessRatioValidSlendernessRatioValues() As String
            Get
                Return ResourceManager.GetString("InvalidSlendernessRatioValidSlendernessRatioValues", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidSubSystemsFolderSubSystemDataDoesNotExist() As String
            Get
                Return ResourceManager.GetString("InvalidSubSystemsFolderSubSystemDataDoesNotExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidSymbolLibraryFolderHyDrawSymbolsFolderDoesNotExist() As String
            Get
                Return ResourceManager.GetString("InvalidSymbolLibraryFolderHyDrawSymbolsFolderDoesNotExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidUsernameOrPassword() As String
            Get
                Return ResourceManager.GetString("InvalidUsernameOrPassword", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidValueEnterANumericValueFor() As String
            Get
                Return ResourceManager.GetString("InvalidValueEnterANumericValueFor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidValueEnterANumericValueGreaterThanZeroFor() As String
            Get
                Return ResourceManager.GetString("InvalidValueEnterANumericValueGreaterThanZeroFor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidValueValueShouldBeNumeric() As String
            Get
                Return ResourceManager.GetString("InvalidValueValueShouldBeNumeric", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidWallThickness() As String
            Get
                Return ResourceManager.GetString("InvalidWallThickness", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidWallThicknessValidWallThickness() As String
            Get
                Return ResourceManager.GetString("InvalidWallThicknessValidWallThickness", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidWallThicknessValidWallThicknessValuesIn() As String
            Get
                Return ResourceManager.GetString("InvalidWallThicknessValidWallThicknessValuesIn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidWallThicknessValidWallThicknessValuesMm() As String
            Get
                Return ResourceManager.GetString("InvalidWallThicknessValidWallThicknessValuesMm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsConnected() As String
            Get
                Return ResourceManager.GetString("IsConnected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsDeleted() As String
            Get
                Return ResourceManager.GetString("IsDeleted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsEnergizedDuring() As String
            Get
                Return ResourceManager.GetString("IsEnergizedDuring", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsNotAvailableForComponentType() As String
            Get
                Return ResourceManager.GetString("IsNotAvailableForComponentType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsNotAvailableInLibraryDoYouWantToAssignAnEquivalentComponentType() As String
            Get
                Return ResourceManager.GetString("IsNotAvailableInLibraryDoYouWantToAssignAnEquivalentComponentType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsNotConnected() As String
            Get
                Return ResourceManager.GetString("IsNotConnected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsNotConnectedInTheSchematicClickOKToContinue() As String
            Get
                Return ResourceManager.GetString("IsNotConnectedInTheSchematicClickOKToContinue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsNotConnectedInTheSchematicClickOKToContinueGaugePort() As String
            Get
                Return ResourceManager.GetString("IsNotConnectedInTheSchematicClickOKToContinueGaugePort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsNotConnectedUnconnectedPortWillNotBeIncludedInTheManifold() As String
            Get
                Return ResourceManager.GetString("IsNotConnectedUnconnectedPortWillNotBeIncludedInTheManifold", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsNotManufacturable() As String
            Get
                Return ResourceManager.GetString("IsNotManufacturable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ISO1219() As String
            Get
                Return ResourceManager.GetString("ISO1219", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ISOBuildingBlocks() As String
            Get
                Return ResourceManager.GetString("ISOBuildingBlocks", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsoElements() As String
            Get
                Return ResourceManager.GetString("IsoElements", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsoElementsInSymbolEditor() As String
            Get
                Return ResourceManager.GetString("IsoElementsInSymbolEditor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsStackableSymbol() As String
            Get
                Return ResourceManager.GetString("IsStackableSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IsUsedForMultipleSymbols() As String
            Get
                Return ResourceManager.GetString("IsUsedForMultipleSymbols", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Item() As String
            Get
                Return ResourceManager.GetString("Item", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItemID() As String
            Get
                Return ResourceManager.GetString("ItemID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItemIDContent() As String
            Get
                Return ResourceManager.GetString("ItemIDContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItemIDIsMissingIn() As String
            Get
                Return ResourceManager.GetString("ItemIDIsMissingIn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItemIDIsMissingInOneSymbol() As String
            Get
                Return ResourceManager.GetString("ItemIDIsMissingInOneSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItemidMissing() As String
            Get
                Return ResourceManager.GetString("ItemidMissing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItemIDNotExistInLibrary() As String
            Get
                Return ResourceManager.GetString("ItemIDNotExistInLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItemIDOptions() As String
            Get
                Return ResourceManager.GetString("ItemIDOptions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItemidSeparator() As String
            Get
                Return ResourceManager.GetString("ItemidSeparator", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItemidSettings() As String
            Get
                Return ResourceManager.GetString("ItemidSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItemIdShouldBeEitherNumericOrAlphabetic() As String
            Get
                Return ResourceManager.GetString("ItemIdShouldBeEitherNumericOrAlphabetic", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItemIDShouldStartWithANumberGreaterThanZero() As String
            Get
                Return ResourceManager.GetString("ItemIDShouldStartWithANumberGreaterThanZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItemIDStartWith() As String
            Get
                Return ResourceManager.GetString("ItemIDStartWith", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItemIDTitle() As String
            Get
                Return ResourceManager.GetString("ItemIDTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItemNotIncludedInPartsList() As String
            Get
                Return ResourceManager.GetString("ItemNotIncludedInPartsList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Items() As String
            Get
                Return ResourceManager.GetString("Items", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItemsIncluded() As String
            Get
                Return ResourceManager.GetString("ItemsIncluded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItemsMatchingToSearchCriteriaFirst200ItemsAreDisplayed() As String
            Get
                Return ResourceManager.GetString("ItemsMatchingToSearchCriteriaFirst200ItemsAreDisplayed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItemType() As String
            Get
                Return ResourceManager.GetString("ItemType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ItMayBeOpenInAnotherApplication() As String
            Get
                Return ResourceManager.GetString("ItMayBeOpenInAnotherApplication", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property JobDetail() As String
            Get
                Return ResourceManager.GetString("JobDetail", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Jobid() As String
            Get
                Return ResourceManager.GetString("Jobid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property JobStatus() As String
            Get
                Return ResourceManager.GetString("JobStatus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Join() As String
            Get
                Return ResourceManager.GetString("Join", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Jumper() As String
            Get
                Return ResourceManager.GetString("Jumper", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property JumperSize() As String
            Get
                Return ResourceManager.GetString("JumperSize", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property JumperSizeCannotBeBlank() As String
            Get
                Return ResourceManager.GetString("JumperSizeCannotBeBlank", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property JumperSizeShouldBeGreaterThanZero() As String
            Get
                Return ResourceManager.GetString("JumperSizeShouldBeGreaterThanZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property JumperSizeShouldBeNumeric() As String
            Get
                Return ResourceManager.GetString("JumperSizeShouldBeNumeric", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property JumperSizeShouldBeNumericValue() As String
            Get
                Return ResourceManager.GetString("JumperSizeShouldBeNumericValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property JumperSizeShouldNotBeZero() As String
            Get
                Return ResourceManager.GetString("JumperSizeShouldNotBeZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property JumpingReference() As String
            Get
                Return ResourceManager.GetString("JumpingReference", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property JumpingReferenceNotExistInLibrary() As String
            Get
                Return ResourceManager.GetString("JumpingReferenceNotExistInLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property k111USD() As String
            Get
                Return ResourceManager.GetString("k111USD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property k1234() As String
            Get
                Return ResourceManager.GetString("k1234", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property k15WorkDays() As String
            Get
                Return ResourceManager.GetString("k15WorkDays", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property k1A1B2A2B() As String
            Get
                Return ResourceManager.GetString("k1A1B2A2B", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property k2012VESTIncAllRightsReserved() As String
            Get
                Return ResourceManager.GetString("k2012VESTIncAllRightsReserved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property k30WorkDays() As String
            Get
                Return ResourceManager.GetString("k30WorkDays", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property k5WorkDays() As String
            Get
                Return ResourceManager.GetString("k5WorkDays", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property k800USD() As String
            Get
                Return ResourceManager.GetString("k800USD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property k999990USD() As String
            Get
                Return ResourceManager.GetString("k999990USD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Key() As String
            Get
                Return ResourceManager.GetString("Key", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property kFunction() As String
            Get
                Return ResourceManager.GetString("kFunction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property kNext() As String
            Get
                Return ResourceManager.GetString("kNext", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property kOperator() As String
            Get
                Return ResourceManager.GetString("kOperator", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property kReturn() As String
            Get
                Return ResourceManager.GetString("kReturn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Label() As String
            Get
                Return ResourceManager.GetString("Label", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Last15Jobs() As String
            Get
                Return ResourceManager.GetString("Last15Jobs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LastMonth() As String
            Get
                Return ResourceManager.GetString("LastMonth", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Layer() As String
            Get
                Return ResourceManager.GetString("Layer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Left() As String
            Get
                Return ResourceManager.GetString("Left", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LeftMDTools() As String
            Get
                Return ResourceManager.GetString("LeftMDTools", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LengthL() As String
            Get
                Return ResourceManager.GetString("LengthL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LengthUnit() As String
            Get
                Return ResourceManager.GetString("LengthUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Libraries() As String
            Get
                Return ResourceManager.GetString("Libraries", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LibrariesForSelectedComponent() As String
            Get
                Return ResourceManager.GetString("LibrariesForSelectedComponent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Library() As String
            Get
                Return ResourceManager.GetString("Library", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LibraryDataFolderDoesNotExist() As String
            Get
                Return ResourceManager.GetString("LibraryDataFolderDoesNotExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LibraryExplorer() As String
            Get
                Return ResourceManager.GetString("LibraryExplorer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LibraryNotExist() As String
            Get
                Return ResourceManager.GetString("LibraryNotExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LibraryPath() As String
            Get
                Return ResourceManager.GetString("LibraryPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseAgreement() As String
            Get
                Return ResourceManager.GetString("LicenseAgreement", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseBorrow() As String
            Get
                Return ResourceManager.GetString("LicenseBorrow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseBorrowing() As String
            Get
                Return ResourceManager.GetString("LicenseBorrowing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseCheckedOut() As String
            Get
                Return ResourceManager.GetString("LicenseCheckedOut", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseCheckoutFailed() As String
            Get
                Return ResourceManager.GetString("LicenseCheckoutFailed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseDetails() As String
            Get
                Return ResourceManager.GetString("LicenseDetails", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseInformation() As String
            Get
                Return ResourceManager.GetString("LicenseInformation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseIsNotAvailable() As String
            Get
                Return ResourceManager.GetString("LicenseIsNotAvailable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseKey() As String
            Get
                Return ResourceManager.GetString("LicenseKey", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseMsg() As String
            Get
                Return ResourceManager.GetString("LicenseMsg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseOption() As String
            Get
                Return ResourceManager.GetString("LicenseOption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseOptions() As String
            Get
                Return ResourceManager.GetString("LicenseOptions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseReturnedSuccessfully() As String
            Get
                Return ResourceManager.GetString("LicenseReturnedSuccessfully", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseReturnIsInterruptedForSomeReason() As String
            Get
                Return ResourceManager.GetString("LicenseReturnIsInterruptedForSomeReason", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseServer() As String
            Get
                Return ResourceManager.GetString("LicenseServer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseStatus() As String
            Get
                Return ResourceManager.GetString("LicenseStatus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseTransferCompletedSuccessfully() As String
            Get
                Return ResourceManager.GetString("LicenseTransferCompletedSuccessfully", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseType() As String
            Get
                Return ResourceManager.GetString("LicenseType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseWillExpireOn() As String
            Get
                Return ResourceManager.GetString("LicenseWillExpireOn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Line() As String
            Get
                Return ResourceManager.GetString("Line", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Lineid() As String
            Get
                Return ResourceManager.GetString("Lineid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LineIdIsNotSpecifiedForTheSelectedConnectors() As String
            Get
                Return ResourceManager.GetString("LineIdIsNotSpecifiedForTheSelectedConnectors", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LineIdProperties() As String
            Get
                Return ResourceManager.GetString("LineIdProperties", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LineNameCannotBeBlank() As String
            Get
                Return ResourceManager.GetString("LineNameCannotBeBlank", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LineNumber() As String
            Get
                Return ResourceManager.GetString("LineNumber", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LineSize_ToolTip() As String
            Get
                Return ResourceManager.GetString("LineSize_ToolTip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LineType() As String
            Get
                Return ResourceManager.GetString("LineType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LinkedAccessories() As String
            Get
                Return ResourceManager.GetString("LinkedAccessories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LinkedAceessory() As String
            Get
                Return ResourceManager.GetString("LinkedAceessory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LinkedCADFiles() As String
            Get
                Return ResourceManager.GetString("LinkedCADFiles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LinkedData() As String
            Get
                Return ResourceManager.GetString("LinkedData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LinkedDocuments() As String
            Get
                Return ResourceManager.GetString("LinkedDocuments", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LinkedModelCode() As String
            Get
                Return ResourceManager.GetString("LinkedModelCode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LinkedModels() As String
            Get
                Return ResourceManager.GetString("LinkedModels", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LinkedSymbols() As String
            Get
                Return ResourceManager.GetString("LinkedSymbols", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LinkedSymbolsForModelCode() As String
            Get
                Return ResourceManager.GetString("LinkedSymbolsForModelCode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LinkedSymbolsForPartNumber() As String
            Get
                Return ResourceManager.GetString("LinkedSymbolsForPartNumber", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LinkSymbol() As String
            Get
                Return ResourceManager.GetString("LinkSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ListComponentAsFirstSubItem() As String
            Get
                Return ResourceManager.GetString("ListComponentAsFirstSubItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ListItems() As String
            Get
                Return ResourceManager.GetString("ListItems", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Lists() As String
            Get
                Return ResourceManager.GetString("Lists", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ListsANDCharts() As String
            Get
                Return ResourceManager.GetString("ListsANDCharts", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
