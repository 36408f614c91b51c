Namespace RalvoVo

    Partial Friend Module HyDrawCADLocalization

        Friend ReadOnly Property PromptoptionconnectionLines_DispName() As String
            Get
                Return ResourceManager.GetString("PromptoptionconnectionLines_DispName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionconnectionLines_Global() As String
            Get
                Return ResourceManager.GetString("PromptoptionconnectionLines_Global", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionEllipse() As String
            Get
                Return ResourceManager.GetString("PromptoptionEllipse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionExternalports_DispName() As String
            Get
                Return ResourceManager.GetString("PromptoptionExternalports_DispName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionExternalports_Global() As String
            Get
                Return ResourceManager.GetString("PromptoptionExternalports_Global", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionHexagon() As String
            Get
                Return ResourceManager.GetString("PromptoptionHexagon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptOptionHide() As String
            Get
                Return ResourceManager.GetString("PromptOptionHide", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionHoseID() As String
            Get
                Return ResourceManager.GetString("PromptoptionHoseID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionInclude() As String
            Get
                Return ResourceManager.GetString("PromptoptionInclude", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionIncludeAll() As String
            Get
                Return ResourceManager.GetString("PromptoptionIncludeAll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptOptionIncludeComponents() As String
            Get
                Return ResourceManager.GetString("PromptOptionIncludeComponents", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionItemID() As String
            Get
                Return ResourceManager.GetString("PromptoptionItemID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptOptionLefts() As String
            Get
                Return ResourceManager.GetString("PromptOptionLefts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionMChangeTextHeightTo() As String
            Get
                Return ResourceManager.GetString("PromptoptionMChangeTextHeightTo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptOptionMiddles() As String
            Get
                Return ResourceManager.GetString("PromptOptionMiddles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionMore() As String
            Get
                Return ResourceManager.GetString("PromptoptionMore", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionMoreOptions() As String
            Get
                Return ResourceManager.GetString("PromptoptionMoreOptions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptOptionNo() As String
            Get
                Return ResourceManager.GetString("PromptOptionNo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionNone() As String
            Get
                Return ResourceManager.GetString("PromptoptionNone", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionPort() As String
            Get
                Return ResourceManager.GetString("PromptoptionPort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionPortName() As String
            Get
                Return ResourceManager.GetString("PromptoptionPortName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionPropertyText() As String
            Get
                Return ResourceManager.GetString("PromptoptionPropertyText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionREctangle() As String
            Get
                Return ResourceManager.GetString("PromptoptionREctangle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptOptionRights() As String
            Get
                Return ResourceManager.GetString("PromptOptionRights", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionROunded() As String
            Get
                Return ResourceManager.GetString("PromptoptionROunded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionROundedRectangle() As String
            Get
                Return ResourceManager.GetString("PromptoptionROundedRectangle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionSelectAConnection() As String
            Get
                Return ResourceManager.GetString("PromptoptionSelectAConnection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionSelectFirstPointOfConnection() As String
            Get
                Return ResourceManager.GetString("PromptoptionSelectFirstPointOfConnection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionSelectSecondPointOfConnection() As String
            Get
                Return ResourceManager.GetString("PromptoptionSelectSecondPointOfConnection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptOptionShow() As String
            Get
                Return ResourceManager.GetString("PromptOptionShow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptOptionSpecifyAccessoryBalloonType() As String
            Get
                Return ResourceManager.GetString("PromptOptionSpecifyAccessoryBalloonType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionSpecifyBalloonType() As String
            Get
                Return ResourceManager.GetString("PromptoptionSpecifyBalloonType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptOptionSpecifyHoseBalloonType() As String
            Get
                Return ResourceManager.GetString("PromptOptionSpecifyHoseBalloonType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionSpecifyItemsToUpdate() As String
            Get
                Return ResourceManager.GetString("PromptoptionSpecifyItemsToUpdate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptOptionSpecifySubSystemBalloonType() As String
            Get
                Return ResourceManager.GetString("PromptOptionSpecifySubSystemBalloonType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptOptionTops() As String
            Get
                Return ResourceManager.GetString("PromptOptionTops", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionUse() As String
            Get
                Return ResourceManager.GetString("PromptoptionUse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionUseCurrentBalloonType() As String
            Get
                Return ResourceManager.GetString("PromptoptionUseCurrentBalloonType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptoptionUseItemID() As String
            Get
                Return ResourceManager.GetString("PromptoptionUseItemID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptOptionYes() As String
            Get
                Return ResourceManager.GetString("PromptOptionYes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptRight() As String
            Get
                Return ResourceManager.GetString("PromptRight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptSolenoidText() As String
            Get
                Return ResourceManager.GetString("PromptSolenoidText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PromptUp() As String
            Get
                Return ResourceManager.GetString("PromptUp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Properties() As String
            Get
                Return ResourceManager.GetString("Properties", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PropertiesDisplayedInTheDrawing() As String
            Get
                Return ResourceManager.GetString("PropertiesDisplayedInTheDrawing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Property1() As String
            Get
                Return ResourceManager.GetString("Property1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Property2() As String
            Get
                Return ResourceManager.GetString("Property2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Property3() As String
            Get
                Return ResourceManager.GetString("Property3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PropertyDisplay() As String
            Get
                Return ResourceManager.GetString("PropertyDisplay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Propertygrid() As String
            Get
                Return ResourceManager.GetString("Propertygrid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Propertygridtoolbar() As String
            Get
                Return ResourceManager.GetString("Propertygridtoolbar", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Propertygridview() As String
            Get
                Return ResourceManager.GetString("Propertygridview", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PropertyManager() As String
            Get
                Return ResourceManager.GetString("PropertyManager", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PropertyName() As String
            Get
                Return ResourceManager.GetString("PropertyName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PropertyPages() As String
            Get
                Return ResourceManager.GetString("PropertyPages", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PropertyText() As String
            Get
                Return ResourceManager.GetString("PropertyText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Pump() As String
            Get
                Return ResourceManager.GetString("Pump", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Purge() As String
            Get
                Return ResourceManager.GetString("Purge", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PurgeContent() As String
            Get
                Return ResourceManager.GetString("PurgeContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PurgeEfastmanifoldsData() As String
            Get
                Return ResourceManager.GetString("PurgeEfastmanifoldsData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PurgePrice() As String
            Get
                Return ResourceManager.GetString("PurgePrice", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PurgePriceContent() As String
            Get
                Return ResourceManager.GetString("PurgePriceContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PurgePriceData() As String
            Get
                Return ResourceManager.GetString("PurgePriceData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PurgeProperties() As String
            Get
                Return ResourceManager.GetString("PurgeProperties", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PurgeQMData() As String
            Get
                Return ResourceManager.GetString("PurgeQMData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PurgeQMDataContent() As String
            Get
                Return ResourceManager.GetString("PurgeQMDataContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PurgeQMDataTitle() As String
            Get
                Return ResourceManager.GetString("PurgeQMDataTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PurgeTitle() As String
            Get
                Return ResourceManager.GetString("PurgeTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QMDataPurgeSuccessfully() As String
            Get
                Return ResourceManager.GetString("QMDataPurgeSuccessfully", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QmInterface() As String
            Get
                Return ResourceManager.GetString("QmInterface", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QMProperties() As String
            Get
                Return ResourceManager.GetString("QMProperties", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Quantity() As String
            Get
                Return ResourceManager.GetString("Quantity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuantityCannotExceedTen() As String
            Get
                Return ResourceManager.GetString("QuantityCannotExceedTen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuantityShouldBeGreaterThanZero() As String
            Get
                Return ResourceManager.GetString("QuantityShouldBeGreaterThanZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuantityShouldBeNumeric() As String
            Get
                Return ResourceManager.GetString("QuantityShouldBeNumeric", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuantityShouldNotBeBlank() As String
            Get
                Return ResourceManager.GetString("QuantityShouldNotBeBlank", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Quickmanifolds() As String
            Get
                Return ResourceManager.GetString("Quickmanifolds", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuickmanifoldsCheckDesignStatus() As String
            Get
                Return ResourceManager.GetString("QuickmanifoldsCheckDesignStatus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuickManifoldsDataPurge() As String
            Get
                Return ResourceManager.GetString("QuickManifoldsDataPurge", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuickmanifoldsDownloadFile() As String
            Get
                Return ResourceManager.GetString("QuickmanifoldsDownloadFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuickmanifoldsIsAPayPerUseServiceForAutomatedManifoldDesign() As String
            Get
                Return ResourceManager.GetString("QuickmanifoldsIsAPayPerUseServiceForAutomatedManifoldDesign", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuickmanifoldsLibrary() As String
            Get
                Return ResourceManager.GetString("QuickmanifoldsLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuickmanifoldsLogin() As String
            Get
                Return ResourceManager.GetString("QuickmanifoldsLogin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuickManifoldsMenu() As String
            Get
                Return ResourceManager.GetString("QuickManifoldsMenu", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuickManifoldsProperties() As String
            Get
                Return ResourceManager.GetString("QuickManifoldsProperties", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuickmanifoldsSubmitDesign() As String
            Get
                Return ResourceManager.GetString("QuickmanifoldsSubmitDesign", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuickmanifoldsSubmitDesign_Msg() As String
            Get
                Return ResourceManager.GetString("QuickmanifoldsSubmitDesign_Msg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Quote() As String
            Get
                Return ResourceManager.GetString("Quote", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuoteGen() As String
            Get
                Return ResourceManager.GetString("QuoteGen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuoteGenContent() As String
            Get
                Return ResourceManager.GetString("QuoteGenContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property QuoteGenTitle() As String
            Get
                Return ResourceManager.GetString("QuoteGenTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RatedPressure() As String
            Get
                Return ResourceManager.GetString("RatedPressure", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReActivate() As String
            Get
                Return ResourceManager.GetString("ReActivate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReadDrawingExceptionOccurredWhileReadingTheDrawing() As String
            Get
                Return ResourceManager.GetString("ReadDrawingExceptionOccurredWhileReadingTheDrawing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReadingAccessories() As String
            Get
                Return ResourceManager.GetString("ReadingAccessories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReadingComponents() As String
            Get
                Return ResourceManager.GetString("ReadingComponents", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReadingDataFromTheDrawing() As String
            Get
                Return ResourceManager.GetString("ReadingDataFromTheDrawing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReadingDefaultValuesFromMdtoolsLibrary() As String
            Get
                Return ResourceManager.GetString("ReadingDefaultValuesFromMdtoolsLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReadingDefaultValuesFromQuickmanifolds() As String
            Get
                Return ResourceManager.GetString("ReadingDefaultValuesFromQuickmanifolds", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReadingHoses() As String
            Get
                Return ResourceManager.GetString("ReadingHoses", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReadingHoses1() As String
            Get
                Return ResourceManager.GetString("ReadingHoses1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReadingTheDrawing() As String
            Get
                Return ResourceManager.GetString("ReadingTheDrawing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReadingTheProperties() As String
            Get
                Return ResourceManager.GetString("ReadingTheProperties", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReassignHoseId() As String
            Get
                Return ResourceManager.GetString("ReassignHoseId", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReassignItemID() As String
            Get
                Return ResourceManager.GetString("ReassignItemID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReassignOnlyAssemblyID() As String
            Get
                Return ResourceManager.GetString("ReassignOnlyAssemblyID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReauthorizeHyDrawCAD() As String
            Get
                Return ResourceManager.GetString("ReauthorizeHyDrawCAD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RecommendedVelocity() As String
            Get
                Return ResourceManager.GetString("RecommendedVelocity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Recreate() As String
            Get
                Return ResourceManager.GetString("Recreate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Rectangle() As String
            Get
                Return ResourceManager.GetString("Rectangle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Rectangular() As String
            Get
                Return ResourceManager.GetString("Rectangular", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Refresh() As String
            Get
                Return ResourceManager.GetString("Refresh", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RefreshContent() As String
            Get
                Return ResourceManager.GetString("RefreshContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RefreshProperties() As String
            Get
                Return ResourceManager.GetString("RefreshProperties", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RefreshTitle() As String
            Get
                Return ResourceManager.GetString("RefreshTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RegenerateHoseIdsForHoses() As String
            Get
                Return ResourceManager.GetString("RegenerateHoseIdsForHoses", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Register() As String
            Get
                Return ResourceManager.GetString("Register", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RememberMeOnThisComputer() As String
            Get
                Return ResourceManager.GetString("RememberMeOnThisComputer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Remove() As String
            Get
                Return ResourceManager.GetString("Remove", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Rename() As String
            Get
                Return ResourceManager.GetString("Rename", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RenameFolder() As String
            Get
                Return ResourceManager.GetString("RenameFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RenameFormat() As String
            Get
                Return ResourceManager.GetString("RenameFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RenameSymbolPort() As String
            Get
                Return ResourceManager.GetString("RenameSymbolPort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RenameTheSelectedFolder() As String
            Get
                Return ResourceManager.GetString("RenameTheSelectedFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Renew() As String
            Get
                Return ResourceManager.GetString("Renew", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RenewHydrawCAD() As String
            Get
                Return ResourceManager.GetString("RenewHydrawCAD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RepairLicense() As String
            Get
                Return ResourceManager.GetString("RepairLicense", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RepairNeeded() As String
            Get
                Return ResourceManager.GetString("RepairNeeded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Replace() As String
            Get
                Return ResourceManager.GetString("Replace", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReplaceSymbol() As String
            Get
                Return ResourceManager.GetString("ReplaceSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Report() As String
            Get
                Return ResourceManager.GetString("Report", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReportErrorsInDataAndConnectionsInTheDrawing() As String
            Get
                Return ResourceManager.GetString("ReportErrorsInDataAndConnectionsInTheDrawing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Reports() As String
            Get
                Return ResourceManager.GetString("Reports", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RequestGenerationFailed() As String
            Get
                Return ResourceManager.GetString("RequestGenerationFailed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Reservoir() As String
            Get
                Return ResourceManager.GetString("Reservoir", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Reset() As String
            Get
                Return ResourceManager.GetString("Reset", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ResetAllWillResetAllTheSettingToHyDrawDefaultSettingsDoYouWantToContinue() As String
            Get
                Return ResourceManager.GetString("ResetAllWillResetAllTheSettingToHyDrawDefaultSettingsDoYouWantToContinue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ResetLineProperties() As String
            Get
                Return ResourceManager.GetString("ResetLineProperties", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReSubmit() As String
            Get
                Return ResourceManager.GetString("ReSubmit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReturnAction() As String
            Get
                Return ResourceManager.GetString("ReturnAction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReturnLicense() As String
            Get
                Return ResourceManager.GetString("ReturnLicense", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReturnLine() As String
            Get
                Return ResourceManager.GetString("ReturnLine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReturnLineMaxFlow() As String
            Get
                Return ResourceManager.GetString("ReturnLineMaxFlow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReturnLinePort() As String
            Get
                Return ResourceManager.GetString("ReturnLinePort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReviseInput() As String
            Get
                Return ResourceManager.GetString("ReviseInput", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Revision() As String
            Get
                Return ResourceManager.GetString("Revision", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RevisionCost25OfTotalCost() As String
            Get
                Return ResourceManager.GetString("RevisionCost25OfTotalCost", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RevisionDescription() As String
            Get
                Return ResourceManager.GetString("RevisionDescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RevisionDetailsOfJob() As String
            Get
                Return ResourceManager.GetString("RevisionDetailsOfJob", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RevisionNo() As String
            Get
                Return ResourceManager.GetString("RevisionNo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RevNo() As String
            Get
                Return ResourceManager.GetString("RevNo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RibbonConnection() As String
            Get
                Return ResourceManager.GetString("RibbonConnection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RibbonDisplayFormat() As String
            Get
                Return ResourceManager.GetString("RibbonDisplayFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RibbonFromLibrary() As String
            Get
                Return ResourceManager.GetString("RibbonFromLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RibbonFromLibraryTootTip() As String
            Get
                Return ResourceManager.GetString("RibbonFromLibraryTootTip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RibbonFromPartsListContent() As String
            Get
                Return ResourceManager.GetString("RibbonFromPartsListContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RibbonFromPartsListTitle() As String
            Get
                Return ResourceManager.GetString("RibbonFromPartsListTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RibbonHelp() As String
            Get
                Return ResourceManager.GetString("RibbonHelp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RibbonHome() As String
            Get
                Return ResourceManager.GetString("RibbonHome", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RibbonInsert() As String
            Get
                Return ResourceManager.GetString("RibbonInsert", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RibbonInsertSymbol() As String
            Get
                Return ResourceManager.GetString("RibbonInsertSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RibbonInsertSymbolContent() As String
            Get
                Return ResourceManager.GetString("RibbonInsertSymbolContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RibbonInsertSymbolTitle() As String
            Get
                Return ResourceManager.GetString("RibbonInsertSymbolTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RibbonInsertToolTipContent() As String
            Get
                Return ResourceManager.GetString("RibbonInsertToolTipContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RibbonInsertToolTipTitle() As String
            Get
                Return ResourceManager.GetString("RibbonInsertToolTipTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RibbonPressConnContent() As String
            Get
                Return ResourceManager.GetString("RibbonPressConnContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RibbonPressConnTitle() As String
            Get
                Return ResourceManager.GetString("RibbonPressConnTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RibbonServices() As String
            Get
                Return ResourceManager.GetString("RibbonServices", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Right() As String
            Get
                Return ResourceManager.GetString("Right", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RightClickForMoreOptions() As String
            Get
                Return ResourceManager.GetString("RightClickForMoreOptions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RightMDTools() As String
            Get
                Return ResourceManager.GetString("RightMDTools", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RootFolder() As String
            Get
                Return ResourceManager.GetString("RootFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Rotate() As String
            Get
                Return ResourceManager.GetString("Rotate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RotateLeft() As String
            Get
                Return ResourceManager.GetString("RotateLeft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RotateLeftContent() As String
            Get
                Return ResourceManager.GetString("RotateLeftContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RotateProperty() As String
            Get
                Return ResourceManager.GetString("RotateProperty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RotatePropertyText() As String
            Get
                Return ResourceManager.GetString("RotatePropertyText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RotatePropertyTextContent() As String
            Get
                Return ResourceManager.GetString("RotatePropertyTextContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RotateRight() As String
            Get
                Return ResourceManager.GetString("RotateRight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RotateRightContent() As String
            Get
                Return ResourceManager.GetString("RotateRightContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Rotation() As String
            Get
                Return ResourceManager.GetString("Rotation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RoundedRectangle() As String
            Get
                Return ResourceManager.GetString("RoundedRectangle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RowNoShouldBeGraterThanZero() As String
            Get
                Return ResourceManager.GetString("RowNoShouldBeGraterThanZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RowNumberCanNotBeADecimalValue() As String
            Get
                Return ResourceManager.GetString("RowNumberCanNotBeADecimalValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RowNumberCanOnlyBeGreaterThanZero() As String
            Get
                Return ResourceManager.GetString("RowNumberCanOnlyBeGreaterThanZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RowNumberCanOnlyBeNumeric() As String
            Get
                Return ResourceManager.GetString("RowNumberCanOnlyBeNumeric", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SameAsComponent() As String
            Get
                Return ResourceManager.GetString("SameAsComponent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SameAsFootprintEnvelope() As String
            Get
                Return ResourceManager.GetString("SameAsFootprintEnvelope", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SameSchemeAsComponents() As String
            Get
                Return ResourceManager.GetString("SameSchemeAsComponents", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Save() As String
            Get
                Return ResourceManager.GetString("Save", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveActivationRequest() As String
            Get
                Return ResourceManager.GetString("SaveActivationRequest", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveActuationChart() As String
            Get
                Return ResourceManager.GetString("SaveActuationChart", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveChanges() As String
            Get
                Return ResourceManager.GetString("SaveChanges", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveConnectorList() As String
            Get
                Return ResourceManager.GetString("SaveConnectorList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveDesignNoteList() As String
            Get
                Return ResourceManager.GetString("SaveDesignNoteList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveFile() As String
            Get
                Return ResourceManager.GetString("SaveFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveHoseList() As String
            Get
                Return ResourceManager.GetString("SaveHoseList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveInputFile() As String
            Get
                Return ResourceManager.GetString("SaveInputFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveList() As String
            Get
                Return ResourceManager.GetString("SaveList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveNetList() As String
            Get
                Return ResourceManager.GetString("SaveNetList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SavePartsList() As String
            Get
                Return ResourceManager.GetString("SavePartsList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SavePortsList() As String
            Get
                Return ResourceManager.GetString("SavePortsList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveToLibrary() As String
            Get
                Return ResourceManager.GetString("SaveToLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SavetoLibrary_ToolTip() As String
            Get
                Return ResourceManager.GetString("SavetoLibrary_ToolTip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SaveTransferRequest() As String
            Get
                Return ResourceManager.GetString("SaveTransferRequest", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Scale() As String
            Get
                Return ResourceManager.GetString("Scale", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Schematic() As String
            Get
                Return ResourceManager.GetString("Schematic", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SchematicCheck() As String
            Get
                Return ResourceManager.GetString("SchematicCheck", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SchematicCheckRibbon() As String
            Get
                Return ResourceManager.GetString("SchematicCheckRibbon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ScrewInCartridgeCavityNameIsAssignedForItem() As String
            Get
                Return ResourceManager.GetString("ScrewInCartridgeCavityNameIsAssignedForItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ScrewInCartridgeCavityNameIsAssignedForTheFollowingItemsWithNonNumericPortNames() As String
            Get
                Return ResourceManager.GetString("ScrewInCartridgeCavityNameIsAssignedForTheFollowingItemsWithNonNumericPortNames", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Search() As String
            Get
                Return ResourceManager.GetString("Search", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchBy() As String
            Get
                Return ResourceManager.GetString("SearchBy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchCriteria() As String
            Get
                Return ResourceManager.GetString("SearchCriteria", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchCriteriaInHydrawOptionsIsBlank() As String
            Get
                Return ResourceManager.GetString("SearchCriteriaInHydrawOptionsIsBlank", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchFor() As String
            Get
                Return ResourceManager.GetString("SearchFor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchForCompleteModelCode() As String
            Get
                Return ResourceManager.GetString("SearchForCompleteModelCode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchForModelCode() As String
            Get
                Return ResourceManager.GetString("SearchForModelCode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchForModelFamily() As String
            Get
                Return ResourceManager.GetString("SearchForModelFamily", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchForPartNumber() As String
            Get
                Return ResourceManager.GetString("SearchForPartNumber", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchFromLibrary() As String
            Get
                Return ResourceManager.GetString("SearchFromLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Searching() As String
            Get
                Return ResourceManager.GetString("Searching", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchIsCompleteNoResultToDisplay() As String
            Get
                Return ResourceManager.GetString("SearchIsCompleteNoResultToDisplay", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
