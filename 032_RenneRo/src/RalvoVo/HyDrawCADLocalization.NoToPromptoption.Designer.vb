Namespace RalvoVo

    Partial Friend Module HyDrawCADLocalization

        Friend ReadOnly Property NoPartsListFormatExistsCreateAPartsListFormatAndTryAgain() As String
            Get
                Return ResourceManager.GetString("NoPartsListFormatExistsCreateAPartsListFormatAndTryAgain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoPipeToDisplay() As String
            Get
                Return ResourceManager.GetString("NoPipeToDisplay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoPlatingOptionIdExist() As String
            Get
                Return ResourceManager.GetString("NoPlatingOptionIdExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoPortInTheSelectedSymbol() As String
            Get
                Return ResourceManager.GetString("NoPortInTheSelectedSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoPortIsSelected() As String
            Get
                Return ResourceManager.GetString("NoPortIsSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoPortListFormatExistsCreateAFormatBeforeRunningThisCommand() As String
            Get
                Return ResourceManager.GetString("NoPortListFormatExistsCreateAFormatBeforeRunningThisCommand", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoPortSelected() As String
            Get
                Return ResourceManager.GetString("NoPortSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoRowSelected() As String
            Get
                Return ResourceManager.GetString("NoRowSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoSymbolSelected() As String
            Get
                Return ResourceManager.GetString("NoSymbolSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoSymbolSelectedOrSelectedItemsAreSetNotToIncludeInPartslist() As String
            Get
                Return ResourceManager.GetString("NoSymbolSelectedOrSelectedItemsAreSetNotToIncludeInPartslist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Note() As String
            Get
                Return ResourceManager.GetString("Note", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoteSpotFaceFootprintEnvelopeWillBeAssignedAsDefaultOutline() As String
            Get
                Return ResourceManager.GetString("NoteSpotFaceFootprintEnvelopeWillBeAssignedAsDefaultOutline", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoteSpotFaceWillBeAssignedAsDefaultOutline() As String
            Get
                Return ResourceManager.GetString("NoteSpotFaceWillBeAssignedAsDefaultOutline", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoteThisIsASolenoidValveYouHaveToManuallyAssignTheOutline() As String
            Get
                Return ResourceManager.GetString("NoteThisIsASolenoidValveYouHaveToManuallyAssignTheOutline", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoteThisIsASurfaceMountedValveYouHaveToManuallyAssignTheOutline() As String
            Get
                Return ResourceManager.GetString("NoteThisIsASurfaceMountedValveYouHaveToManuallyAssignTheOutline", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotExist() As String
            Get
                Return ResourceManager.GetString("NotExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotFound() As String
            Get
                Return ResourceManager.GetString("NotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotSubscribed() As String
            Get
                Return ResourceManager.GetString("NotSubscribed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoTubeToDisplay() As String
            Get
                Return ResourceManager.GetString("NoTubeToDisplay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoValidSolenoidSymbol() As String
            Get
                Return ResourceManager.GetString("NoValidSolenoidSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoValidSymbolSelected() As String
            Get
                Return ResourceManager.GetString("NoValidSymbolSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Number() As String
            Get
                Return ResourceManager.GetString("Number", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NumberingScheme() As String
            Get
                Return ResourceManager.GetString("NumberingScheme", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NumberOfExternalPortsCannotBeGreaterThanFifty() As String
            Get
                Return ResourceManager.GetString("NumberOfExternalPortsCannotBeGreaterThanFifty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NumberOfValvesCannotBeGreaterThanTwenty() As String
            Get
                Return ResourceManager.GetString("NumberOfValvesCannotBeGreaterThanTwenty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NumberOfValvesWithPatternCannotBeGreaterThanFive() As String
            Get
                Return ResourceManager.GetString("NumberOfValvesWithPatternCannotBeGreaterThanFive", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Numeric() As String
            Get
                Return ResourceManager.GetString("Numeric", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NumericID() As String
            Get
                Return ResourceManager.GetString("NumericID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NumericValueShouldBeEntered() As String
            Get
                Return ResourceManager.GetString("NumericValueShouldBeEntered", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OFF() As String
            Get
                Return ResourceManager.GetString("OFF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OfTheSelectedItem() As String
            Get
                Return ResourceManager.GetString("OfTheSelectedItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OilCooler() As String
            Get
                Return ResourceManager.GetString("OilCooler", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OK() As String
            Get
                Return ResourceManager.GetString("OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OnceTheDrawingIsUpdatedAndTheChangesAreSavedItCannotBeUndone() As String
            Get
                Return ResourceManager.GetString("OnceTheDrawingIsUpdatedAndTheChangesAreSavedItCannotBeUndone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OnceTheDrawingIsUpdatedAndTheChangesAreSavedItCannotBeUndoneIfRequiredMakeACopyOfTheDrawingBeforeUpdating() As String
            Get
                Return ResourceManager.GetString("OnceTheDrawingIsUpdatedAndTheChangesAreSavedItCannotBeUndoneIfRequiredMakeACopyOfTh" &
                        "eDrawingBeforeUpdating", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Oneclickjobid() As String
            Get
                Return ResourceManager.GetString("Oneclickjobid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OneOrMoreSolenoidIdIsNotUnique() As String
            Get
                Return ResourceManager.GetString("OneOrMoreSolenoidIdIsNotUnique", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OnlineERPData() As String
            Get
                Return ResourceManager.GetString("OnlineERPData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OnlineExcelData() As String
            Get
                Return ResourceManager.GetString("OnlineExcelData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Only_a_single_valid_symbol_can_be_added_to_the_library_at_a_time_() As String
            Get
                Return ResourceManager.GetString("Only a single valid symbol can be added to the library at a time!", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OnlyASingleValidExternalPortCanBeAddedToTheLibraryAtATime() As String
            Get
                Return ResourceManager.GetString("OnlyASingleValidExternalPortCanBeAddedToTheLibraryAtATime", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OnlyASingleValidSymbolCanBeAddedToTheLibraryAtATime() As String
            Get
                Return ResourceManager.GetString("OnlyASingleValidSymbolCanBeAddedToTheLibraryAtATime", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OnlyTextEntitiesCantBeAddedAsASymbolPleaseAddSomeMoreEntities() As String
            Get
                Return ResourceManager.GetString("OnlyTextEntitiesCantBeAddedAsASymbolPleaseAddSomeMoreEntities", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OnSuccessfulCompletionYourAccountWillBeCharged() As String
            Get
                Return ResourceManager.GetString("OnSuccessfulCompletionYourAccountWillBeCharged", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Open() As String
            Get
                Return ResourceManager.GetString("Open", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenAuthorizationFile() As String
            Get
                Return ResourceManager.GetString("OpenAuthorizationFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenDrawingWindow() As String
            Get
                Return ResourceManager.GetString("OpenDrawingWindow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenFile() As String
            Get
                Return ResourceManager.GetString("OpenFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpeningDataSheet() As String
            Get
                Return ResourceManager.GetString("OpeningDataSheet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpeningPage() As String
            Get
                Return ResourceManager.GetString("OpeningPage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenLibraryEditor() As String
            Get
                Return ResourceManager.GetString("OpenLibraryEditor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OperatingParameters() As String
            Get
                Return ResourceManager.GetString("OperatingParameters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Options() As String
            Get
                Return ResourceManager.GetString("Options", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OptionsContent() As String
            Get
                Return ResourceManager.GetString("OptionsContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OrderQuantity() As String
            Get
                Return ResourceManager.GetString("OrderQuantity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Orifice() As String
            Get
                Return ResourceManager.GetString("Orifice", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OrificeCavityNameMissingUnavailable() As String
            Get
                Return ResourceManager.GetString("OrificeCavityNameMissingUnavailable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OrificeColon() As String
            Get
                Return ResourceManager.GetString("OrificeColon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OrificeDisc() As String
            Get
                Return ResourceManager.GetString("OrificeDisc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OrificeDiscComponentType() As String
            Get
                Return ResourceManager.GetString("OrificeDiscComponentType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OrificeDiscComponentTypeDoesNotExistInDatabaseAddTheComponentTypeAndTryAgain() As String
            Get
                Return ResourceManager.GetString("OrificeDiscComponentTypeDoesNotExistInDatabaseAddTheComponentTypeAndTryAgain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OrificePlug() As String
            Get
                Return ResourceManager.GetString("OrificePlug", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OrificePlugs() As String
            Get
                Return ResourceManager.GetString("OrificePlugs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Orifices() As String
            Get
                Return ResourceManager.GetString("Orifices", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OrSelectedComponentsAreSetNotToIncludeInPartList() As String
            Get
                Return ResourceManager.GetString("OrSelectedComponentsAreSetNotToIncludeInPartList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OtherName() As String
            Get
                Return ResourceManager.GetString("OtherName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Others() As String
            Get
                Return ResourceManager.GetString("Others", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OuterDiameter() As String
            Get
                Return ResourceManager.GetString("OuterDiameter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Outline() As String
            Get
                Return ResourceManager.GetString("Outline", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OutlineNotSpecifiedForAllThePorts() As String
            Get
                Return ResourceManager.GetString("OutlineNotSpecifiedForAllThePorts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Outlines() As String
            Get
                Return ResourceManager.GetString("Outlines", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OutOf() As String
            Get
                Return ResourceManager.GetString("OutOf", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Oval() As String
            Get
                Return ResourceManager.GetString("Oval", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OverlappingConnection() As String
            Get
                Return ResourceManager.GetString("OverlappingConnection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PartListHeaderRowAt() As String
            Get
                Return ResourceManager.GetString("PartListHeaderRowAt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PartListStartingRowAt() As String
            Get
                Return ResourceManager.GetString("PartListStartingRowAt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PartNo() As String
            Get
                Return ResourceManager.GetString("PartNo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PartNoCannotContainAnyOfTheFollowingCharactersAndBlankSpace() As String
            Get
                Return ResourceManager.GetString("PartNoCannotContainAnyOfTheFollowingCharactersAndBlankSpace", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PartNumber() As String
            Get
                Return ResourceManager.GetString("PartNumber", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PartNumberColumnNumber() As String
            Get
                Return ResourceManager.GetString("PartNumberColumnNumber", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PartNumberIsEmpty() As String
            Get
                Return ResourceManager.GetString("PartNumberIsEmpty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PartNumberlbl() As String
            Get
                Return ResourceManager.GetString("PartNumberlbl", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Parts() As String
            Get
                Return ResourceManager.GetString("Parts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PartsContent() As String
            Get
                Return ResourceManager.GetString("PartsContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PartsList() As String
            Get
                Return ResourceManager.GetString("PartsList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PartsListFile() As String
            Get
                Return ResourceManager.GetString("PartsListFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PartsTitle() As String
            Get
                Return ResourceManager.GetString("PartsTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Password() As String
            Get
                Return ResourceManager.GetString("Password", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Path() As String
            Get
                Return ResourceManager.GetString("Path", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PermanentlyDeleteTheSelectedPort() As String
            Get
                Return ResourceManager.GetString("PermanentlyDeleteTheSelectedPort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PermanentlyDeleteTheSelectedSubsystem() As String
            Get
                Return ResourceManager.GetString("PermanentlyDeleteTheSelectedSubsystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PermanentlyDeleteTheSelectedSymbol() As String
            Get
                Return ResourceManager.GetString("PermanentlyDeleteTheSelectedSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PermanentMsg() As String
            Get
                Return ResourceManager.GetString("PermanentMsg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PhoneNumber() As String
            Get
                Return ResourceManager.GetString("PhoneNumber", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PieceB() As String
            Get
                Return ResourceManager.GetString("PieceB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Pilot() As String
            Get
                Return ResourceManager.GetString("Pilot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PilotAndDrainConnectionsOnly() As String
            Get
                Return ResourceManager.GetString("PilotAndDrainConnectionsOnly", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PilotConn() As String
            Get
                Return ResourceManager.GetString("PilotConn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PilotConnContent() As String
            Get
                Return ResourceManager.GetString("PilotConnContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PilotConnTitle() As String
            Get
                Return ResourceManager.GetString("PilotConnTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PilotType() As String
            Get
                Return ResourceManager.GetString("PilotType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Pipe() As String
            Get
                Return ResourceManager.GetString("Pipe", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PipeAndTube() As String
            Get
                Return ResourceManager.GetString("PipeAndTube", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PipeANDTubeNodeText() As String
            Get
                Return ResourceManager.GetString("PipeANDTubeNodeText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PipeTube() As String
            Get
                Return ResourceManager.GetString("PipeTube", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Plating() As String
            Get
                Return ResourceManager.GetString("Plating", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseAssignDifferentCavity() As String
            Get
                Return ResourceManager.GetString("PleaseAssignDifferentCavity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseContactAdmin_CalnevelComAndBuyMoreCreditToContinueUsingThisService() As String
            Get
                Return ResourceManager.GetString("PleaseContactAdmin@CalnevelComAndBuyMoreCreditToContinueUsingThisService", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseEnterSolenoidIdForOneOrMoreSolenoid() As String
            Get
                Return ResourceManager.GetString("PleaseEnterSolenoidIdForOneOrMoreSolenoid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseEnterTheModelCode() As String
            Get
                Return ResourceManager.GetString("PleaseEnterTheModelCode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseEnterThePartNumber() As String
            Get
                Return ResourceManager.GetString("PleaseEnterThePartNumber", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseEnterTheStartingHoseID() As String
            Get
                Return ResourceManager.GetString("PleaseEnterTheStartingHoseID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseEnterTheStartingHoseID1() As String
            Get
                Return ResourceManager.GetString("PleaseEnterTheStartingHoseID1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseEnterTheStartingItemID() As String
            Get
                Return ResourceManager.GetString("PleaseEnterTheStartingItemID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseMakeSure32BitMicrosoftOfficeIsNotInstalledAsThisWillCauseConfigurationInconsistenciesWithThe64BitMicrosoftAccessDriverUsedInTheProgram() As String
            Get
                Return ResourceManager.GetString("PleaseMakeSure32BitMicrosoftOfficeIsNotInstalledAsThisWillCauseConfigurationInconsis" &
                        "tenciesWithThe64BitMicrosoftAccessDriverUsedInTheProgram", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseProvideAValidItemIDToStartWith() As String
            Get
                Return ResourceManager.GetString("PleaseProvideAValidItemIDToStartWith", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseSelectComponentType() As String
            Get
                Return ResourceManager.GetString("PleaseSelectComponentType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseSelectConnectionLine() As String
            Get
                Return ResourceManager.GetString("PleaseSelectConnectionLine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseSelectConnectionTypeToFetchDataFromLibrary() As String
            Get
                Return ResourceManager.GetString("PleaseSelectConnectionTypeToFetchDataFromLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseSelectTheComponentType() As String
            Get
                Return ResourceManager.GetString("PleaseSelectTheComponentType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseSendThisRequestFileToSupportCymeroCom() As String
            Get
                Return ResourceManager.GetString("PleaseSendThisRequestFileToSupportCymeroCom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseUpdateTheConnections() As String
            Get
                Return ResourceManager.GetString("PleaseUpdateTheConnections", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Plugged() As String
            Get
                Return ResourceManager.GetString("Plugged", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlugPort() As String
            Get
                Return ResourceManager.GetString("PlugPort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Pneumatic() As String
            Get
                Return ResourceManager.GetString("Pneumatic", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PneumaticAccessories() As String
            Get
                Return ResourceManager.GetString("PneumaticAccessories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PneumaticComponentTypes() As String
            Get
                Return ResourceManager.GetString("PneumaticComponentTypes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Pneumatics() As String
            Get
                Return ResourceManager.GetString("Pneumatics", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PopulatingDataFromMdtoolsLibrary() As String
            Get
                Return ResourceManager.GetString("PopulatingDataFromMdtoolsLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PopulatingInputXml() As String
            Get
                Return ResourceManager.GetString("PopulatingInputXml", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PopulatingModelList() As String
            Get
                Return ResourceManager.GetString("PopulatingModelList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PopulatingModelProperties() As String
            Get
                Return ResourceManager.GetString("PopulatingModelProperties", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PopulatingModels() As String
            Get
                Return ResourceManager.GetString("PopulatingModels", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PopulatingProperties() As String
            Get
                Return ResourceManager.GetString("PopulatingProperties", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PopulatingPropertyNames() As String
            Get
                Return ResourceManager.GetString("PopulatingPropertyNames", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PopulatingPropertyValuesFromErpSystem() As String
            Get
                Return ResourceManager.GetString("PopulatingPropertyValuesFromErpSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Port() As String
            Get
                Return ResourceManager.GetString("Port", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Port1OfTheSymbolIsNotConnected() As String
            Get
                Return ResourceManager.GetString("Port1OfTheSymbolIsNotConnected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortCavitiesWillBeDisplayedSelectShowAllCavitiesToDisplayAllCavities() As String
            Get
                Return ResourceManager.GetString("PortCavitiesWillBeDisplayedSelectShowAllCavitiesToDisplayAllCavities", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortCavityNameIsMissingUnavailable() As String
            Get
                Return ResourceManager.GetString("PortCavityNameIsMissingUnavailable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortData() As String
            Get
                Return ResourceManager.GetString("PortData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortFootprintsWillBeDisplayedSelectShowAllFootprintsToDisplayAllFootprints() As String
            Get
                Return ResourceManager.GetString("PortFootprintsWillBeDisplayedSelectShowAllFootprintsToDisplayAllFootprints", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortInformation() As String
            Get
                Return ResourceManager.GetString("PortInformation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortIsAddedSuccessfullyButItIsNotVisibleBecauseCustomIsNotCheckedInExternalPortTabInHydrawOptions() As String
            Get
                Return ResourceManager.GetString("PortIsAddedSuccessfullyButItIsNotVisibleBecauseCustomIsNotCheckedInExternalPortTabIn" &
                        "HydrawOptions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortName() As String
            Get
                Return ResourceManager.GetString("PortName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortNameCanNotBeBlank() As String
            Get
                Return ResourceManager.GetString("PortNameCanNotBeBlank", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortNameMissing() As String
            Get
                Return ResourceManager.GetString("PortNameMissing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortNames() As String
            Get
                Return ResourceManager.GetString("PortNames", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortNumber() As String
            Get
                Return ResourceManager.GetString("PortNumber", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Ports() As String
            Get
                Return ResourceManager.GetString("Ports", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortsAnd() As String
            Get
                Return ResourceManager.GetString("PortsAnd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortsColon() As String
            Get
                Return ResourceManager.GetString("PortsColon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortsContent() As String
            Get
                Return ResourceManager.GetString("PortsContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortShouldBeNumericValue() As String
            Get
                Return ResourceManager.GetString("PortShouldBeNumericValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortSize() As String
            Get
                Return ResourceManager.GetString("PortSize", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortSizeAlreadyExistsWantToOverwrite() As String
            Get
                Return ResourceManager.GetString("PortSizeAlreadyExistsWantToOverwrite", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortSizeMissing() As String
            Get
                Return ResourceManager.GetString("PortSizeMissing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortsList() As String
            Get
                Return ResourceManager.GetString("PortsList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortsTitle() As String
            Get
                Return ResourceManager.GetString("PortsTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortsWithoutCavityFootprintPropertyWillNotBeIncludedInTheManifold() As String
            Get
                Return ResourceManager.GetString("PortsWithoutCavityFootprintPropertyWillNotBeIncludedInTheManifold", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortSymbolNotExistInLibrary() As String
            Get
                Return ResourceManager.GetString("PortSymbolNotExistInLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortTerminator() As String
            Get
                Return ResourceManager.GetString("PortTerminator", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortType() As String
            Get
                Return ResourceManager.GetString("PortType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PortTypeDifferent() As String
            Get
                Return ResourceManager.GetString("PortTypeDifferent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PowerUnit() As String
            Get
                Return ResourceManager.GetString("PowerUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PreferredFace() As String
            Get
                Return ResourceManager.GetString("PreferredFace", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Prefix() As String
            Get
                Return ResourceManager.GetString("Prefix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PresentInSubsystem() As String
            Get
                Return ResourceManager.GetString("PresentInSubsystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PresentlyNoManufacturerIsAvailiableToQuote() As String
            Get
                Return ResourceManager.GetString("PresentlyNoManufacturerIsAvailiableToQuote", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PressCtrlAndClickToAddPort() As String
            Get
                Return ResourceManager.GetString("PressCtrlAndClickToAddPort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Pressure() As String
            Get
                Return ResourceManager.GetString("Pressure", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PressureLine() As String
            Get
                Return ResourceManager.GetString("PressureLine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PressureLineMaxFlow() As String
            Get
                Return ResourceManager.GetString("PressureLineMaxFlow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PressureLinePort() As String
            Get
                Return ResourceManager.GetString("PressureLinePort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PressureShouldBeNumeric() As String
            Get
                Return ResourceManager.GetString("PressureShouldBeNumeric", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PressureUnit() As String
            Get
                Return ResourceManager.GetString("PressureUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Preview() As String
            Get
                Return ResourceManager.GetString("Preview", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PreviewOnlyForRepresentationalPurposeNotShowingActualData() As String
            Get
                Return ResourceManager.GetString("PreviewOnlyForRepresentationalPurposeNotShowingActualData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PreviousVersionOfHydrawCADDetectedOnYourSystem() As String
            Get
                Return ResourceManager.GetString("PreviousVersionOfHydrawCADDetectedOnYourSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PreviousVersionOfHydrawCadIsNotInstalledOnYourSystem() As String
            Get
                Return ResourceManager.GetString("PreviousVersionOfHydrawCadIsNotInstalledOnYourSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PreviousVersionOfHydrawCadIsNotInstalledOnYourSystem1() As String
            Get
                Return ResourceManager.GetString("PreviousVersionOfHydrawCadIsNotInstalledOnYourSystem1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PriceDataRemovedSuccessfully() As String
            Get
                Return ResourceManager.GetString("PriceDataRemovedSuccessfully", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PriceDataWillBePermanentlyRemovedClickOKToContinue() As String
            Get
                Return ResourceManager.GetString("PriceDataWillBePermanentlyRemovedClickOKToContinue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PrimaryUnit() As String
            Get
                Return ResourceManager.GetString("PrimaryUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Priview() As String
            Get
                Return ResourceManager.GetString("Priview", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Product() As String
            Get
                Return ResourceManager.GetString("Product", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProductName() As String
            Get
                Return ResourceManager.GetString("ProductName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProductVersion() As String
            Get
                Return ResourceManager.GetString("ProductVersion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProjectionType() As String
            Get
                Return ResourceManager.GetString("ProjectionType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptDoptionIncludeConnectionLines() As String
            Get
                Return ResourceManager.GetString("PromptDoptionIncludeConnectionLines", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptDoptionIncludeExternalports() As String
            Get
                Return ResourceManager.GetString("PromptDoptionIncludeExternalports", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptDoptionNo() As String
            Get
                Return ResourceManager.GetString("PromptDoptionNo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptDoptionYes() As String
            Get
                Return ResourceManager.GetString("PromptDoptionYes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptDown() As String
            Get
                Return ResourceManager.GetString("PromptDown", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptLeft() As String
            Get
                Return ResourceManager.GetString("PromptLeft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptMIncludeComponentAccessories() As String
            Get
                Return ResourceManager.GetString("PromptMIncludeComponentAccessories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptMIncludeSystemAccessories() As String
            Get
                Return ResourceManager.GetString("PromptMIncludeSystemAccessories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionAccessories() As String
            Get
                Return ResourceManager.GetString("PromptoptionAccessories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionAll() As String
            Get
                Return ResourceManager.GetString("PromptoptionAll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptOptionBottoms() As String
            Get
                Return ResourceManager.GetString("PromptOptionBottoms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptOptionCenters() As String
            Get
                Return ResourceManager.GetString("PromptOptionCenters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionCircle() As String
            Get
                Return ResourceManager.GetString("PromptoptionCircle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionComponents() As String
            Get
                Return ResourceManager.GetString("PromptoptionComponents", resourceCulture)
            End Get
        End Property

    End Module
End Namespace
