Option Strict On
Option Explicit On


Namespace RalvoVo
Partial Friend Module HyDrawCADLocalization

    Friend ReadOnly Property SolenoidIsEnergizedDuring() As String
        Get
            Return ResourceManager.GetString("SolenoidIsEnergizedDuring", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SolenoidNaming() As String
        Get
            Return ResourceManager.GetString("SolenoidNaming", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SolenoidOnOffSymbolDoesNotExist() As String
        Get
            Return ResourceManager.GetString("SolenoidOnOffSymbolDoesNotExist", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Solenoids() As String
        Get
            Return ResourceManager.GetString("Solenoids", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SolenoidText() As String
        Get
            Return ResourceManager.GetString("SolenoidText", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SolenoidTitle() As String
        Get
            Return ResourceManager.GetString("SolenoidTitle", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SourceAndDestinationSymbolShouldBeDifferent() As String
        Get
            Return ResourceManager.GetString("SourceAndDestinationSymbolShouldBeDifferent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SourceConnectionLineIsSelected() As String
        Get
            Return ResourceManager.GetString("SourceConnectionLineIsSelected", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifyBasePoint() As String
        Get
            Return ResourceManager.GetString("SpecifyBasePoint", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifyBasePointOr() As String
        Get
            Return ResourceManager.GetString("SpecifyBasePointOr", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifyDisplacement() As String
        Get
            Return ResourceManager.GetString("SpecifyDisplacement", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifyFirstCornerPoint() As String
        Get
            Return ResourceManager.GetString("SpecifyFirstCornerPoint", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifyInsertionPoint() As String
        Get
            Return ResourceManager.GetString("SpecifyInsertionPoint", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifyItemsIncluded() As String
        Get
            Return ResourceManager.GetString("SpecifyItemsIncluded", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifyLocation() As String
        Get
            Return ResourceManager.GetString("SpecifyLocation", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifyNextInsertionPointOr() As String
        Get
            Return ResourceManager.GetString("SpecifyNextInsertionPointOr", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifyNextPoint() As String
        Get
            Return ResourceManager.GetString("SpecifyNextPoint", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifyOppositeCorner() As String
        Get
            Return ResourceManager.GetString("SpecifyOppositeCorner", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifyOtherCornerPoint() As String
        Get
            Return ResourceManager.GetString("SpecifyOtherCornerPoint", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifyPathAndClickOKToContinue() As String
        Get
            Return ResourceManager.GetString("SpecifyPathAndClickOKToContinue", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifyPoint() As String
        Get
            Return ResourceManager.GetString("SpecifyPoint", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifyPortInsertionPoint() As String
        Get
            Return ResourceManager.GetString("SpecifyPortInsertionPoint", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifySearchCriteriaAndClickSearch() As String
        Get
            Return ResourceManager.GetString("SpecifySearchCriteriaAndClickSearch", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifySecondPointOrUseFirstPointAsDisplacement() As String
        Get
            Return ResourceManager.GetString("SpecifySecondPointOrUseFirstPointAsDisplacement", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifyTheApplicationType() As String
        Get
            Return ResourceManager.GetString("SpecifyTheApplicationType", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifyTheConnectionType() As String
        Get
            Return ResourceManager.GetString("SpecifyTheConnectionType", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SpecifyThePortType() As String
        Get
            Return ResourceManager.GetString("SpecifyThePortType", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SqlServerNameIsBlank() As String
        Get
            Return ResourceManager.GetString("SqlServerNameIsBlank", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Stack() As String
        Get
            Return ResourceManager.GetString("Stack", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StackAboveTheBottomSymbol() As String
        Get
            Return ResourceManager.GetString("StackAboveTheBottomSymbol", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StackBelowTheTopSymbol() As String
        Get
            Return ResourceManager.GetString("StackBelowTheTopSymbol", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StackContent() As String
        Get
            Return ResourceManager.GetString("StackContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StackDirection() As String
        Get
            Return ResourceManager.GetString("StackDirection", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StackHorizontally() As String
        Get
            Return ResourceManager.GetString("StackHorizontally", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StackToTheLeftOfTheRightSymbol() As String
        Get
            Return ResourceManager.GetString("StackToTheLeftOfTheRightSymbol", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StackToTheRightOfTheLeftSymbol() As String
        Get
            Return ResourceManager.GetString("StackToTheRightOfTheLeftSymbol", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StackVertically() As String
        Get
            Return ResourceManager.GetString("StackVertically", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Stamp() As String
        Get
            Return ResourceManager.GetString("Stamp", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StampingText() As String
        Get
            Return ResourceManager.GetString("StampingText", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StampingTextCanNotBeNull() As String
        Get
            Return ResourceManager.GetString("StampingTextCanNotBeNull", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Standalone() As String
        Get
            Return ResourceManager.GetString("Standalone", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StandaloneLicense() As String
        Get
            Return ResourceManager.GetString("StandaloneLicense", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StartColumn() As String
        Get
            Return ResourceManager.GetString("StartColumn", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StartDate() As String
        Get
            Return ResourceManager.GetString("StartDate", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StartRow() As String
        Get
            Return ResourceManager.GetString("StartRow", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Status() As String
        Get
            Return ResourceManager.GetString("Status", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StatusPreparingConnectorsList() As String
        Get
            Return ResourceManager.GetString("StatusPreparingConnectorsList", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StatusPreparingPartsList() As String
        Get
            Return ResourceManager.GetString("StatusPreparingPartsList", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StatusPreparingPortsList() As String
        Get
            Return ResourceManager.GetString("StatusPreparingPortsList", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StatusReadingTheDrawing() As String
        Get
            Return ResourceManager.GetString("StatusReadingTheDrawing", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Statusstrip() As String
        Get
            Return ResourceManager.GetString("Statusstrip", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Stretch() As String
        Get
            Return ResourceManager.GetString("Stretch", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StretchConn() As String
        Get
            Return ResourceManager.GetString("StretchConn", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StretchConnContent() As String
        Get
            Return ResourceManager.GetString("StretchConnContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StretchConnTitle() As String
        Get
            Return ResourceManager.GetString("StretchConnTitle", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property String1() As String
        Get
            Return ResourceManager.GetString("String1", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property String2() As String
        Get
            Return ResourceManager.GetString("String2", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property String3() As String
        Get
            Return ResourceManager.GetString("String3", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Style() As String
        Get
            Return ResourceManager.GetString("Style", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StyleForHydrawActuationList() As String
        Get
            Return ResourceManager.GetString("StyleForHydrawActuationList", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StyleForHydrawConnectorList() As String
        Get
            Return ResourceManager.GetString("StyleForHydrawConnectorList", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StyleForHydrawDesignNoteList() As String
        Get
            Return ResourceManager.GetString("StyleForHydrawDesignNoteList", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StyleForHydrawHoseList() As String
        Get
            Return ResourceManager.GetString("StyleForHydrawHoseList", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StyleForHydrawNetList() As String
        Get
            Return ResourceManager.GetString("StyleForHydrawNetList", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StyleForHydrawPartsList() As String
        Get
            Return ResourceManager.GetString("StyleForHydrawPartsList", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StyleForHydrawPortsList() As String
        Get
            Return ResourceManager.GetString("StyleForHydrawPortsList", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Subfolder() As String
        Get
            Return ResourceManager.GetString("Subfolder", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Submit() As String
        Get
            Return ResourceManager.GetString("Submit", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubmitCircuit() As String
        Get
            Return ResourceManager.GetString("SubmitCircuit", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubmitCircuitContent() As String
        Get
            Return ResourceManager.GetString("SubmitCircuitContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubmitDate() As String
        Get
            Return ResourceManager.GetString("SubmitDate", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubmitDesign() As String
        Get
            Return ResourceManager.GetString("SubmitDesign", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Submitted() As String
        Get
            Return ResourceManager.GetString("Submitted", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubmittingCircuit() As String
        Get
            Return ResourceManager.GetString("SubmittingCircuit", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubmittingQuoteRequestToFluidpowertools() As String
        Get
            Return ResourceManager.GetString("SubmittingQuoteRequestToFluidpowertools", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubmittingToQuickmanifolds() As String
        Get
            Return ResourceManager.GetString("SubmittingToQuickmanifolds", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Subscription() As String
        Get
            Return ResourceManager.GetString("Subscription", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubscriptionExpired() As String
        Get
            Return ResourceManager.GetString("SubscriptionExpired", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubscriptionIfo() As String
        Get
            Return ResourceManager.GetString("SubscriptionIfo", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubscriptionIfoContent() As String
        Get
            Return ResourceManager.GetString("SubscriptionIfoContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubscriptionInformation() As String
        Get
            Return ResourceManager.GetString("SubscriptionInformation", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubSystem() As String
        Get
            Return ResourceManager.GetString("SubSystem", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubSystemBalloonType() As String
        Get
            Return ResourceManager.GetString("SubSystemBalloonType", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubSystemComponents() As String
        Get
            Return ResourceManager.GetString("SubSystemComponents", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubSystemLibrary() As String
        Get
            Return ResourceManager.GetString("SubSystemLibrary", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubSystemModelProperties() As String
        Get
            Return ResourceManager.GetString("SubSystemModelProperties", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubSystems() As String
        Get
            Return ResourceManager.GetString("SubSystems", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubSystemsANDComponents() As String
        Get
            Return ResourceManager.GetString("SubSystemsANDComponents", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubSystemsFolderDoesNotExist() As String
        Get
            Return ResourceManager.GetString("SubSystemsFolderDoesNotExist", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubSystemsPathIsEmpty() As String
        Get
            Return ResourceManager.GetString("SubSystemsPathIsEmpty", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubsystemSymbolsFoundUsingSpecifiedCriteria() As String
        Get
            Return ResourceManager.GetString("SubsystemSymbolsFoundUsingSpecifiedCriteria", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SubSystemType() As String
        Get
            Return ResourceManager.GetString("SubSystemType", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Suction() As String
        Get
            Return ResourceManager.GetString("Suction", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SuctionConnContent() As String
        Get
            Return ResourceManager.GetString("SuctionConnContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SuctionConnTitle() As String
        Get
            Return ResourceManager.GetString("SuctionConnTitle", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Suffix() As String
        Get
            Return ResourceManager.GetString("Suffix", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SunCavityLSDepthIncrement() As String
        Get
            Return ResourceManager.GetString("SunCavityLSDepthIncrement", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SurfaceMountedValves() As String
        Get
            Return ResourceManager.GetString("SurfaceMountedValves", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Symbol() As String
        Get
            Return ResourceManager.GetString("Symbol", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SymbolColor() As String
        Get
            Return ResourceManager.GetString("SymbolColor", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SymbolHas() As String
        Get
            Return ResourceManager.GetString("SymbolHas", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SymbolHas4PortsAnd4PortCavitiesAreDisplayedClickShowAllToDisplayAllTheCavities() As String
        Get
            Return ResourceManager.GetString("SymbolHas4PortsAnd4PortCavitiesAreDisplayedClickShowAllToDisplayAllTheCavities", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SymbolLibrary() As String
        Get
            Return ResourceManager.GetString("SymbolLibrary", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SymbolLibraryFolderDoesNotExist() As String
        Get
            Return ResourceManager.GetString("SymbolLibraryFolderDoesNotExist", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SymbolLibraryPathIsEmpty() As String
        Get
            Return ResourceManager.GetString("SymbolLibraryPathIsEmpty", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SymbolNameBlockNotFoundInTheCurrentDrawing() As String
        Get
            Return ResourceManager.GetString("SymbolNameBlockNotFoundInTheCurrentDrawing", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SymbolPort() As String
        Get
            Return ResourceManager.GetString("SymbolPort", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SymbolPortContent() As String
        Get
            Return ResourceManager.GetString("SymbolPortContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SymbolPorts() As String
        Get
            Return ResourceManager.GetString("SymbolPorts", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SymbolPortTitle() As String
        Get
            Return ResourceManager.GetString("SymbolPortTitle", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SymbolProperties() As String
        Get
            Return ResourceManager.GetString("SymbolProperties", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Symbols() As String
        Get
            Return ResourceManager.GetString("Symbols", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SymbolsDoNotHaveAConnectionPointAddAConnectionPoint() As String
        Get
            Return ResourceManager.GetString("SymbolsDoNotHaveAConnectionPointAddAConnectionPoint", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SymbolsLinkedToTheSelectedModelFirst200SymbolsAreDisplayed() As String
        Get
            Return ResourceManager.GetString("SymbolsLinkedToTheSelectedModelFirst200SymbolsAreDisplayed", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property System() As String
        Get
            Return ResourceManager.GetString("System", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SystemAccessories() As String
        Get
            Return ResourceManager.GetString("SystemAccessories", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SystemCanNotFindFile() As String
        Get
            Return ResourceManager.GetString("SystemCanNotFindFile", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SystemPortNamesAlignedSuccessfully() As String
        Get
            Return ResourceManager.GetString("SystemPortNamesAlignedSuccessfully", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Tank() As String
        Get
            Return ResourceManager.GetString("Tank", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TankConnContent() As String
        Get
            Return ResourceManager.GetString("TankConnContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TankConnTitle() As String
        Get
            Return ResourceManager.GetString("TankConnTitle", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TankType() As String
        Get
            Return ResourceManager.GetString("TankType", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Temperature() As String
        Get
            Return ResourceManager.GetString("Temperature", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TemplateDoesnotExistInTheLibrary() As String
        Get
            Return ResourceManager.GetString("TemplateDoesnotExistInTheLibrary", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TemplateExcel() As String
        Get
            Return ResourceManager.GetString("TemplateExcel", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TemplatePathANDSize() As String
        Get
            Return ResourceManager.GetString("TemplatePathANDSize", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Terminator() As String
        Get
            Return ResourceManager.GetString("Terminator", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TerminatorContent() As String
        Get
            Return ResourceManager.GetString("TerminatorContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TerminatorSymbolNotExistInLibrary() As String
        Get
            Return ResourceManager.GetString("TerminatorSymbolNotExistInLibrary", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TerminatorTitle() As String
        Get
            Return ResourceManager.GetString("TerminatorTitle", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TermLicense() As String
        Get
            Return ResourceManager.GetString("TermLicense", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TermLicenseIsActivatedOnTheServerAndCannotBeBorrowed() As String
        Get
            Return ResourceManager.GetString("TermLicenseIsActivatedOnTheServerAndCannotBeBorrowed", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Terms() As String
        Get
            Return ResourceManager.GetString("Terms", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TermsContent() As String
        Get
            Return ResourceManager.GetString("TermsContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TestDate() As String
        Get
            Return ResourceManager.GetString("TestDate", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Text() As String
        Get
            Return ResourceManager.GetString("Text", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TextContent() As String
        Get
            Return ResourceManager.GetString("TextContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TextSize() As String
        Get
            Return ResourceManager.GetString("TextSize", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TextSizeCanNotBeBlank() As String
        Get
            Return ResourceManager.GetString("TextSizeCanNotBeBlank", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TextSizeCanNotBeZero() As String
        Get
            Return ResourceManager.GetString("TextSizeCanNotBeZero", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TextSizeShouldNotBeMoreThanTen() As String
        Get
            Return ResourceManager.GetString("TextSizeShouldNotBeMoreThanTen", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TextSizeShouldNotBeZero() As String
        Get
            Return ResourceManager.GetString("TextSizeShouldNotBeZero", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThankYou() As String
        Get
            Return ResourceManager.GetString("ThankYou", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThankYouForUsingThisFacilityTheFollowingHydrawLicensesAreAddedToThisFacilityPleaseContactSupportCymeroComIfYouWantToAddMoreLicenseToThisList() As String
        Get
            Return ResourceManager.GetString("ThankYouForUsingThisFacilityTheFollowingHydrawLicensesAreAddedToThisFacilityPleaseContact" &
        "SupportCymeroComIfYouWantToAddMoreLicenseToThisList", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TheActivationRequestHasBeenCreatedAndSavedIn() As String
        Get
            Return ResourceManager.GetString("TheActivationRequestHasBeenCreatedAndSavedIn", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TheActivationRequestHasBeenCreatedAndSavedInTheFile() As String
        Get
            Return ResourceManager.GetString("TheActivationRequestHasBeenCreatedAndSavedInTheFile", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TheAdvancedConstraintsOptionIsApplicableOnlyToItemsConstrainedToASingleFace() As String
        Get
            Return ResourceManager.GetString("TheAdvancedConstraintsOptionIsApplicableOnlyToItemsConstrainedToASingleFace", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TheBackupFolderDoesnotExist() As String
        Get
            Return ResourceManager.GetString("TheBackupFolderDoesnotExist", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TheDataLibraryYouAreUsingWasCreatedInAPreviousVersionOfHydrawTheDataLibraryMustBeMigratedToTheNewFormat() As String
        Get
            Return ResourceManager.GetString("TheDataLibraryYouAreUsingWasCreatedInAPreviousVersionOfHydrawTheDataLibraryMustBeMigratedT" &
        "oTheNewFormat", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TheDocumentsAndCadModelsLinkedToTheModel() As String
        Get
            Return ResourceManager.GetString("TheDocumentsAndCadModelsLinkedToTheModel", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TheDrawingYouHaveOpenedIsOldDoYouWantToUpdateTheDrawing() As String
        Get
            Return ResourceManager.GetString("TheDrawingYouHaveOpenedIsOldDoYouWantToUpdateTheDrawing", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TheDrawingYouHaveOpenedWasCreatedInAPreviousVersionOfHydraw() As String
        Get
            Return ResourceManager.GetString("TheDrawingYouHaveOpenedWasCreatedInAPreviousVersionOfHydraw", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TheDrawingYouHaveOpenedWasCreatedInAPreviousVersionOfHydrawDoYouWantToUpdateTheDrawing() As String
        Get
            Return ResourceManager.GetString("TheDrawingYouHaveOpenedWasCreatedInAPreviousVersionOfHydrawDoYouWantToUpdateTheDrawing", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TheFluidpowertoolsComServerMayBeDownAndOrUndergoingMaintenanceIfYouStillCannotConnectToTheFluidpowertoolsComServerPleaseContact() As String
        Get
            Return ResourceManager.GetString("TheFluidpowertoolsComServerMayBeDownAndOrUndergoingMaintenanceIfYouStillCannotConnectToTheFl" &
        "uidpowertoolsComServerPleaseContact", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TheJobWillBeSubmittedForAutomatedManifoldDesignJobCannotBeCancelledOnceSubmitted() As String
        Get
            Return ResourceManager.GetString("TheJobWillBeSubmittedForAutomatedManifoldDesignJobCannotBeCancelledOnceSubmitted", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TheModelCodeDoesNotExistInTheLibrary() As String
        Get
            Return ResourceManager.GetString("TheModelCodeDoesNotExistInTheLibrary", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TheNumberIsInvalidOrTooLarge() As String
        Get
            Return ResourceManager.GetString("TheNumberIsInvalidOrTooLarge", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TheQuotationWillBeMailedTo() As String
        Get
            Return ResourceManager.GetString("TheQuotationWillBeMailedTo", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereAre() As String
        Get
            Return ResourceManager.GetString("ThereAre", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereAreMultipleComponentsWithItemid() As String
        Get
            Return ResourceManager.GetString("ThereAreMultipleComponentsWithItemid", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereAreMultiplePortsWithPortName() As String
        Get
            Return ResourceManager.GetString("ThereAreMultiplePortsWithPortName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereAreNoSearchResultsUsingPartNumber() As String
        Get
            Return ResourceManager.GetString("ThereAreNoSearchResultsUsingPartNumber", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNo() As String
        Get
            Return ResourceManager.GetString("ThereIsNo", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoAdaptorToDisplay() As String
        Get
            Return ResourceManager.GetString("ThereIsNoAdaptorToDisplay", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoCADFileToDisplay() As String
        Get
            Return ResourceManager.GetString("ThereIsNoCADFileToDisplay", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoConnectionInTheDrawing() As String
        Get
            Return ResourceManager.GetString("ThereIsNoConnectionInTheDrawing", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoConnectorInTheSpecifiedSelection() As String
        Get
            Return ResourceManager.GetString("ThereIsNoConnectorInTheSpecifiedSelection", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoDataInLibrary() As String
        Get
            Return ResourceManager.GetString("ThereIsNoDataInLibrary", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoDataSheetAttachedToTheModel() As String
        Get
            Return ResourceManager.GetString("ThereIsNoDataSheetAttachedToTheModel", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoDisplayablePropertiesForTheSelectedItems() As String
        Get
            Return ResourceManager.GetString("ThereIsNoDisplayablePropertiesForTheSelectedItems", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoDisplayableProperty() As String
        Get
            Return ResourceManager.GetString("ThereIsNoDisplayableProperty", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoDocumentToDisplay() As String
        Get
            Return ResourceManager.GetString("ThereIsNoDocumentToDisplay", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoFunctionToDisplay() As String
        Get
            Return ResourceManager.GetString("ThereIsNoFunctionToDisplay", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoHoseConnectorInTheSpecifiedSelection() As String
        Get
            Return ResourceManager.GetString("ThereIsNoHoseConnectorInTheSpecifiedSelection", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNohoseInTheSpecifiedSelection() As String
        Get
            Return ResourceManager.GetString("ThereIsNohoseInTheSpecifiedSelection", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoHydrawTitleBlockInTheDrawing() As String
        Get
            Return ResourceManager.GetString("ThereIsNoHydrawTitleBlockInTheDrawing", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoManifoldMountedItemInTheSelectedCircuit() As String
        Get
            Return ResourceManager.GetString("ThereIsNoManifoldMountedItemInTheSelectedCircuit", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoModelToDisplay() As String
        Get
            Return ResourceManager.GetString("ThereIsNoModelToDisplay", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoOrificeInTheDatabase() As String
        Get
            Return ResourceManager.GetString("ThereIsNoOrificeInTheDatabase", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoOrificeSymbolForOrificeDiscComponentTypeInTheDatabaseAddSymbolAndTryAgain() As String
        Get
            Return ResourceManager.GetString("ThereIsNoOrificeSymbolForOrificeDiscComponentTypeInTheDatabaseAddSymbolAndTryAgain", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoOrificeToDisplay() As String
        Get
            Return ResourceManager.GetString("ThereIsNoOrificeToDisplay", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoOtherModelLinkedToSymbol() As String
        Get
            Return ResourceManager.GetString("ThereIsNoOtherModelLinkedToSymbol", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoPartNumberToDisplay() As String
        Get
            Return ResourceManager.GetString("ThereIsNoPartNumberToDisplay", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoPipeOrTubeConnectorInTheSpecifiedSelection() As String
        Get
            Return ResourceManager.GetString("ThereIsNoPipeOrTubeConnectorInTheSpecifiedSelection", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoPipeTubeToDisplay() As String
        Get
            Return ResourceManager.GetString("ThereIsNoPipeTubeToDisplay", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoPortInSelectedSymbol() As String
        Get
            Return ResourceManager.GetString("ThereIsNoPortInSelectedSymbol", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoPortsInTheSpecifiedSelection() As String
        Get
            Return ResourceManager.GetString("ThereIsNoPortsInTheSpecifiedSelection", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoSpaceToInsertGaugePortForItem() As String
        Get
            Return ResourceManager.GetString("ThereIsNoSpaceToInsertGaugePortForItem", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoSymbolLinkedToTheModel() As String
        Get
            Return ResourceManager.GetString("ThereIsNoSymbolLinkedToTheModel", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoValidComponentOrPortInTheSchematic() As String
        Get
            Return ResourceManager.GetString("ThereIsNoValidComponentOrPortInTheSchematic", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoValidComponentOrPortInTheSelectedSchematic() As String
        Get
            Return ResourceManager.GetString("ThereIsNoValidComponentOrPortInTheSelectedSchematic", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoValveOrPortConstrainedToASingleFace() As String
        Get
            Return ResourceManager.GetString("ThereIsNoValveOrPortConstrainedToASingleFace", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsNoVisiblePropertyAttachedToTheSelectedSymbols() As String
        Get
            Return ResourceManager.GetString("ThereIsNoVisiblePropertyAttachedToTheSelectedSymbols", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ThereIsOneUnconnectedConnectionLine() As String
        Get
            Return ResourceManager.GetString("ThereIsOneUnconnectedConnectionLine", resourceCulture)
        End Get
    End Property
End Module
End Namespace
