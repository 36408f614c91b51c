Option Strict On
Option Explicit On

Imports System

Namespace RalvoVo
    
    Friend Partial Module HyDrawCADLocalization
        
        Friend ReadOnly Property AvailableModelsForModelFamily() As String
            Get
                Return ResourceManager.GetString("AvailableModelsForModelFamily", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableOrificeDisc() As String
            Get
                Return ResourceManager.GetString("AvailableOrificeDisc", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableOutlines() As String
            Get
                Return ResourceManager.GetString("AvailableOutlines", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailablePipes() As String
            Get
                Return ResourceManager.GetString("AvailablePipes", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailablePipesAndTubes() As String
            Get
                Return ResourceManager.GetString("AvailablePipesAndTubes", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableProperties() As String
            Get
                Return ResourceManager.GetString("AvailableProperties", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableSearchCriterias() As String
            Get
                Return ResourceManager.GetString("AvailableSearchCriterias", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableSymbols() As String
            Get
                Return ResourceManager.GetString("AvailableSymbols", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableTitleProperties() As String
            Get
                Return ResourceManager.GetString("AvailableTitleProperties", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AvailableTubes() As String
            Get
                Return ResourceManager.GetString("AvailableTubes", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Back() As String
            Get
                Return ResourceManager.GetString("Back", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BackMDTools() As String
            Get
                Return ResourceManager.GetString("BackMDTools", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Balloon() As String
            Get
                Return ResourceManager.GetString("Balloon", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BalloonContent() As String
            Get
                Return ResourceManager.GetString("BalloonContent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BalloonStyle() As String
            Get
                Return ResourceManager.GetString("BalloonStyle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BalloonTitle() As String
            Get
                Return ResourceManager.GetString("BalloonTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BalloonType() As String
            Get
                Return ResourceManager.GetString("BalloonType", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Below() As String
            Get
                Return ResourceManager.GetString("Below", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BlockDesign6USDPort() As String
            Get
                Return ResourceManager.GetString("BlockDesign6USDPort", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BlockDesignCost() As String
            Get
                Return ResourceManager.GetString("BlockDesignCost", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BlockSize() As String
            Get
                Return ResourceManager.GetString("BlockSize", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BlockSizeLXHXWVolume() As String
            Get
                Return ResourceManager.GetString("BlockSizeLXHXWVolume", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BMaximum() As String
            Get
                Return ResourceManager.GetString("BMaximum", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Border() As String
            Get
                Return ResourceManager.GetString("Border", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Borrow() As String
            Get
                Return ResourceManager.GetString("Borrow", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BorrowedLicense() As String
            Get
                Return ResourceManager.GetString("BorrowedLicense", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BorrowUntil() As String
            Get
                Return ResourceManager.GetString("BorrowUntil", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Bottom() As String
            Get
                Return ResourceManager.GetString("Bottom", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BottomAlign() As String
            Get
                Return ResourceManager.GetString("BottomAlign", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Browse() As String
            Get
                Return ResourceManager.GetString("Browse", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BuildingBlocks() As String
            Get
                Return ResourceManager.GetString("BuildingBlocks", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BuildNew() As String
            Get
                Return ResourceManager.GetString("BuildNew", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BuildNewPort() As String
            Get
                Return ResourceManager.GetString("BuildNewPort", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BuildNewSubsystem() As String
            Get
                Return ResourceManager.GetString("BuildNewSubsystem", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BuildNewSymbol() As String
            Get
                Return ResourceManager.GetString("BuildNewSymbol", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BuildNumber() As String
            Get
                Return ResourceManager.GetString("BuildNumber", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BuildSymbol() As String
            Get
                Return ResourceManager.GetString("BuildSymbol", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BuiltOnAutocadOem2018Version200500() As String
            Get
                Return ResourceManager.GetString("BuiltOnAutocadOem2018Version200500", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ButYouWillNotBeAbleToInsertDataIntoYourHyDrawDrawing() As String
            Get
                Return ResourceManager.GetString("ButYouWillNotBeAbleToInsertDataIntoYourHyDrawDrawing", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CAD() As String
            Get
                Return ResourceManager.GetString("CAD", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CADFile() As String
            Get
                Return ResourceManager.GetString("CADFile", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CADFileCategory() As String
            Get
                Return ResourceManager.GetString("CADFileCategory", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CADFileContent() As String
            Get
                Return ResourceManager.GetString("CADFileContent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CADFiles() As String
            Get
                Return ResourceManager.GetString("CADFiles", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CADFilesIncluded() As String
            Get
                Return ResourceManager.GetString("CADFilesIncluded", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CADFileTitle() As String
            Get
                Return ResourceManager.GetString("CADFileTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CadModel() As String
            Get
                Return ResourceManager.GetString("CadModel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Calculator() As String
            Get
                Return ResourceManager.GetString("Calculator", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Cancel() As String
            Get
                Return ResourceManager.GetString("Cancel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CannotBeEmpty() As String
            Get
                Return ResourceManager.GetString("CannotBeEmpty", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CantConnectToSqlServer() As String
            Get
                Return ResourceManager.GetString("CantConnectToSqlServer", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Caption() As String
            Get
                Return ResourceManager.GetString("Caption", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CartridgeValves() As String
            Get
                Return ResourceManager.GetString("CartridgeValves", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Categorized() As String
            Get
                Return ResourceManager.GetString("Categorized", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Category() As String
            Get
                Return ResourceManager.GetString("Category", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CatridgesValves() As String
            Get
                Return ResourceManager.GetString("CatridgesValves", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Cavities() As String
            Get
                Return ResourceManager.GetString("Cavities", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavitiesInSameNet() As String
            Get
                Return ResourceManager.GetString("CavitiesInSameNet", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Cavity() As String
            Get
                Return ResourceManager.GetString("Cavity", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityAssignedToComponent() As String
            Get
                Return ResourceManager.GetString("CavityAssignedToComponent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityAssignedToOrificePlug() As String
            Get
                Return ResourceManager.GetString("CavityAssignedToOrificePlug", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityAssignedToPort() As String
            Get
                Return ResourceManager.GetString("CavityAssignedToPort", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityDataFor() As String
            Get
                Return ResourceManager.GetString("CavityDataFor", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityFootprintNameMissingIn() As String
            Get
                Return ResourceManager.GetString("CavityFootprintNameMissingIn", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityFootprintNameMissingInComponent() As String
            Get
                Return ResourceManager.GetString("CavityFootprintNameMissingInComponent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityFootprintNameMissingInOrifice() As String
            Get
                Return ResourceManager.GetString("CavityFootprintNameMissingInOrifice", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityFootprintNameMissingInOrifices() As String
            Get
                Return ResourceManager.GetString("CavityFootprintNameMissingInOrifices", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityFootprintNameMissingInPort() As String
            Get
                Return ResourceManager.GetString("CavityFootprintNameMissingInPort", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityFootprintNameMissingInPorts() As String
            Get
                Return ResourceManager.GetString("CavityFootprintNameMissingInPorts", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityInformation() As String
            Get
                Return ResourceManager.GetString("CavityInformation", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityIsNotAvailableInTheQuoteSystem() As String
            Get
                Return ResourceManager.GetString("CavityIsNotAvailableInTheQuoteSystem", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityIsNotManufacturableByTheSelectedManufacturer() As String
            Get
                Return ResourceManager.GetString("CavityIsNotManufacturableByTheSelectedManufacturer", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityLibraryInch() As String
            Get
                Return ResourceManager.GetString("CavityLibraryInch", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityLibraryMetric() As String
            Get
                Return ResourceManager.GetString("CavityLibraryMetric", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityLibraryPathIsBlank() As String
            Get
                Return ResourceManager.GetString("CavityLibraryPathIsBlank", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityName() As String
            Get
                Return ResourceManager.GetString("CavityName", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityNameHeading() As String
            Get
                Return ResourceManager.GetString("CavityNameHeading", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CavityValidations() As String
            Get
                Return ResourceManager.GetString("CavityValidations", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Center() As String
            Get
                Return ResourceManager.GetString("Center", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CenterToCenterDistance() As String
            Get
                Return ResourceManager.GetString("CenterToCenterDistance", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Certificate() As String
            Get
                Return ResourceManager.GetString("Certificate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CertificateWasNotIssuedByThrustedIssuer() As String
            Get
                Return ResourceManager.GetString("CertificateWasNotIssuedByThrustedIssuer", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ChangeConnectionType() As String
            Get
                Return ResourceManager.GetString("ChangeConnectionType", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ChangeTextHeight() As String
            Get
                Return ResourceManager.GetString("ChangeTextHeight", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ChangeTextHeightContent() As String
            Get
                Return ResourceManager.GetString("ChangeTextHeightContent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ChangeTextHeightTo() As String
            Get
                Return ResourceManager.GetString("ChangeTextHeightTo", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ChangeTheInsertionPoint() As String
            Get
                Return ResourceManager.GetString("ChangeTheInsertionPoint", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ChangeTheSearchCriteriaAndTryAgain() As String
            Get
                Return ResourceManager.GetString("ChangeTheSearchCriteriaAndTryAgain", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ChangeToBlack() As String
            Get
                Return ResourceManager.GetString("ChangeToBlack", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Check() As String
            Get
                Return ResourceManager.GetString("Check", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Checked() As String
            Get
                Return ResourceManager.GetString("Checked", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CheckedFailed() As String
            Get
                Return ResourceManager.GetString("CheckedFailed", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CheckForErrorsInWholeDrawing() As String
            Get
                Return ResourceManager.GetString("CheckForErrorsInWholeDrawing", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CheckInReturn() As String
            Get
                Return ResourceManager.GetString("CheckInReturn", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CheckLicense() As String
            Get
                Return ResourceManager.GetString("CheckLicense", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CheckManufacturability() As String
            Get
                Return ResourceManager.GetString("CheckManufacturability", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Checkout() As String
            Get
                Return ResourceManager.GetString("Checkout", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CheckStatus() As String
            Get
                Return ResourceManager.GetString("CheckStatus", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CheckStatusContent() As String
            Get
                Return ResourceManager.GetString("CheckStatusContent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ChooseColumns() As String
            Get
                Return ResourceManager.GetString("ChooseColumns", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ChooseWhetherToCreateABackup() As String
            Get
                Return ResourceManager.GetString("ChooseWhetherToCreateABackup", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Circle() As String
            Get
                Return ResourceManager.GetString("Circle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Circuit() As String
            Get
                Return ResourceManager.GetString("Circuit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CircuitDiagrams() As String
            Get
                Return ResourceManager.GetString("CircuitDiagrams", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CircuitDiagramsContent() As String
            Get
                Return ResourceManager.GetString("CircuitDiagramsContent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CircuitID() As String
            Get
                Return ResourceManager.GetString("CircuitID", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CircuitNumber() As String
            Get
                Return ResourceManager.GetString("CircuitNumber", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CircuitType() As String
            Get
                Return ResourceManager.GetString("CircuitType", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Circular() As String
            Get
                Return ResourceManager.GetString("Circular", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Clear() As String
            Get
                Return ResourceManager.GetString("Clear", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ClearDataOnInsertion() As String
            Get
                Return ResourceManager.GetString("ClearDataOnInsertion", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ClearErrorFlags() As String
            Get
                Return ResourceManager.GetString("ClearErrorFlags", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ClearSearch() As String
            Get
                Return ResourceManager.GetString("ClearSearch", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ClearSelection() As String
            Get
                Return ResourceManager.GetString("ClearSelection", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ClearTemplatePath() As String
            Get
                Return ResourceManager.GetString("ClearTemplatePath", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ClickCancelIfYouDoNotWantToMigrateTheSettingsAtThisTimeYouCanAccessTheMigrateSettingsCommandLaterThroughTheWindowsStartMenu() As String
            Get
                Return ResourceManager.GetString("ClickCancelIfYouDoNotWantToMigrateTheSettingsAtThisTimeYouCanAccessTheMigrateSe" &
                        "ttingsCommandLaterThroughTheWindowsStartMenu", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ClickCancelToCancelTheCommand() As String
            Get
                Return ResourceManager.GetString("ClickCancelToCancelTheCommand", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ClickOKToContinue() As String
            Get
                Return ResourceManager.GetString("ClickOKToContinue", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ClickOKToContinueTheCommandSolenoidIDWillNotBeAdded() As String
            Get
                Return ResourceManager.GetString("ClickOKToContinueTheCommandSolenoidIDWillNotBeAdded", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ClickOnBrowseAndSelectTheAuthorizationFileWhichYouReceivedFromJalriVio() As String
            Get
                Return ResourceManager.GetString("ClickOnBrowseAndSelectTheAuthorizationFileWhichYouReceivedFromJalriVio", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ClickYesToMigrateTheSettingsFromThePreviousVersionToHydrawCAD2021ThisWillOverwriteTheHydrawCAD2021DefaultInstallationSettings() As String
            Get
                Return ResourceManager.GetString("ClickYesToMigrateTheSettingsFromThePreviousVersionToHydrawCAD2021ThisWillOverwri" &
                        "teTheHydrawCAD2021DefaultInstallationSettings", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Close() As String
            Get
                Return ResourceManager.GetString("Close", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CloseAdvancedSearch() As String
            Get
                Return ResourceManager.GetString("CloseAdvancedSearch", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CloseLibraryEditor() As String
            Get
                Return ResourceManager.GetString("CloseLibraryEditor", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CManufacturer() As String
            Get
                Return ResourceManager.GetString("CManufacturer", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CModelFamily() As String
            Get
                Return ResourceManager.GetString("CModelFamily", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CollapseAll() As String
            Get
                Return ResourceManager.GetString("CollapseAll", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Collate() As String
            Get
                Return ResourceManager.GetString("Collate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CollateCADFiles() As String
            Get
                Return ResourceManager.GetString("CollateCADFiles", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CollateContent() As String
            Get
                Return ResourceManager.GetString("CollateContent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CollateDocuments() As String
            Get
                Return ResourceManager.GetString("CollateDocuments", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CollateTitle() As String
            Get
                Return ResourceManager.GetString("CollateTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Color() As String
            Get
                Return ResourceManager.GetString("Color", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ColumnAlignment() As String
            Get
                Return ResourceManager.GetString("ColumnAlignment", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ColumnName() As String
            Get
                Return ResourceManager.GetString("ColumnName", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ColumnNamesInErpExcelFileShouldNotContainAnySpace() As String
            Get
                Return ResourceManager.GetString("ColumnNamesInErpExcelFileShouldNotContainAnySpace", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ColumnNumberCanEitherBeNumericOrAlphabetic() As String
            Get
                Return ResourceManager.GetString("ColumnNumberCanEitherBeNumericOrAlphabetic", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ColumnNumberCanNotBeADecimalValue() As String
            Get
                Return ResourceManager.GetString("ColumnNumberCanNotBeADecimalValue", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ColumnNumberCanOnlyBeGreaterThanZero() As String
            Get
                Return ResourceManager.GetString("ColumnNumberCanOnlyBeGreaterThanZero", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Columns() As String
            Get
                Return ResourceManager.GetString("Columns", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ColumnsToDisplayInPortChart() As String
            Get
                Return ResourceManager.GetString("ColumnsToDisplayInPortChart", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CommaCavityname() As String
            Get
                Return ResourceManager.GetString("CommaCavityname", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CommaDescription() As String
            Get
                Return ResourceManager.GetString("CommaDescription", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CommandOptions() As String
            Get
                Return ResourceManager.GetString("CommandOptions", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CommandPane() As String
            Get
                Return ResourceManager.GetString("CommandPane", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CommaPortSize() As String
            Get
                Return ResourceManager.GetString("CommaPortSize", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CommaPressureLineMaxFlow() As String
            Get
                Return ResourceManager.GetString("CommaPressureLineMaxFlow", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CommaRatedPressure() As String
            Get
                Return ResourceManager.GetString("CommaRatedPressure", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CompanyName() As String
            Get
                Return ResourceManager.GetString("CompanyName", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CompleteCartridgeInformation_ToolTip() As String
            Get
                Return ResourceManager.GetString("CompleteCartridgeInformation_ToolTip", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Completed() As String
            Get
                Return ResourceManager.GetString("Completed", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CompletedExcel() As String
            Get
                Return ResourceManager.GetString("CompletedExcel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CompletedSucessfully() As String
            Get
                Return ResourceManager.GetString("CompletedSucessfully", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Component() As String
            Get
                Return ResourceManager.GetString("Component", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentAccessories() As String
            Get
                Return ResourceManager.GetString("ComponentAccessories", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentANDAccessories() As String
            Get
                Return ResourceManager.GetString("ComponentANDAccessories", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentBalloonType() As String
            Get
                Return ResourceManager.GetString("ComponentBalloonType", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentCavityNameIsMissingUnavailable() As String
            Get
                Return ResourceManager.GetString("ComponentCavityNameIsMissingUnavailable", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentClearance() As String
            Get
                Return ResourceManager.GetString("ComponentClearance", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentDataAvailable() As String
            Get
                Return ResourceManager.GetString("ComponentDataAvailable", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentDataAvailableContent() As String
            Get
                Return ResourceManager.GetString("ComponentDataAvailableContent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentDataMissing() As String
            Get
                Return ResourceManager.GetString("ComponentDataMissing", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentDataPathIsBlank() As String
            Get
                Return ResourceManager.GetString("ComponentDataPathIsBlank", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentGroup() As String
            Get
                Return ResourceManager.GetString("ComponentGroup", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentGroupName() As String
            Get
                Return ResourceManager.GetString("ComponentGroupName", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentGroupTooltip() As String
            Get
                Return ResourceManager.GetString("ComponentGroupTooltip", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentLibrary() As String
            Get
                Return ResourceManager.GetString("ComponentLibrary", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentModelProperties() As String
            Get
                Return ResourceManager.GetString("ComponentModelProperties", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentOutlineNotSpecifiedForAllTheComponents() As String
            Get
                Return ResourceManager.GetString("ComponentOutlineNotSpecifiedForAllTheComponents", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentOutlineOfOrifice() As String
            Get
                Return ResourceManager.GetString("ComponentOutlineOfOrifice", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Components() As String
            Get
                Return ResourceManager.GetString("Components", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentsANDAccessories() As String
            Get
                Return ResourceManager.GetString("ComponentsANDAccessories", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentsAndExternalPorts() As String
            Get
                Return ResourceManager.GetString("ComponentsAndExternalPorts", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentsAndOrifices() As String
            Get
                Return ResourceManager.GetString("ComponentsAndOrifices", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentsColon() As String
            Get
                Return ResourceManager.GetString("ComponentsColon", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentsInTheDrawingWillBeGroupedByComponentCodeDefinedForEachComponentTypeInTheHydrawLibraryManager() As String
            Get
                Return ResourceManager.GetString("ComponentsInTheDrawingWillBeGroupedByComponentCodeDefinedForEachComponentTypeInTheH" &
                        "ydrawLibraryManager", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentsWithoutCavityFootprintPropertyWillNotBeIncludedInTheManifold() As String
            Get
                Return ResourceManager.GetString("ComponentsWithoutCavityFootprintPropertyWillNotBeIncludedInTheManifold", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentType() As String
            Get
                Return ResourceManager.GetString("ComponentType", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ComponentTypeIsNotSpecifiedForTheSelectedSymbol() As String
            Get
                Return ResourceManager.GetString("ComponentTypeIsNotSpecifiedForTheSelectedSymbol", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Conduit() As String
            Get
                Return ResourceManager.GetString("Conduit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Configuration() As String
            Get
                Return ResourceManager.GetString("Configuration", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConfigurationFileNotFound() As String
            Get
                Return ResourceManager.GetString("ConfigurationFileNotFound", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Configure() As String
            Get
                Return ResourceManager.GetString("Configure", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConfigureColumns() As String
            Get
                Return ResourceManager.GetString("ConfigureColumns", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConfigureDrawingTemplates() As String
            Get
                Return ResourceManager.GetString("ConfigureDrawingTemplates", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConfigureErpSettings() As String
            Get
                Return ResourceManager.GetString("ConfigureErpSettings", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConfigureExternalPort() As String
            Get
                Return ResourceManager.GetString("ConfigureExternalPort", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConfigureItemid() As String
            Get
                Return ResourceManager.GetString("ConfigureItemid", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConfigureListsSettings() As String
            Get
                Return ResourceManager.GetString("ConfigureListsSettings", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConfigureModelCode_ToolTip() As String
            Get
                Return ResourceManager.GetString("ConfigureModelCode_ToolTip", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConfigurePort() As String
            Get
                Return ResourceManager.GetString("ConfigurePort", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConfigurePropertyDisplay() As String
            Get
                Return ResourceManager.GetString("ConfigurePropertyDisplay", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConfigureUpdateFromExcelSettings() As String
            Get
                Return ResourceManager.GetString("ConfigureUpdateFromExcelSettings", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Confine() As String
            Get
                Return ResourceManager.GetString("Confine", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Connect() As String
            Get
                Return ResourceManager.GetString("Connect", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectCrossPilotValvesUsingAngleHoles() As String
            Get
                Return ResourceManager.GetString("ConnectCrossPilotValvesUsingAngleHoles", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectingDot() As String
            Get
                Return ResourceManager.GetString("ConnectingDot", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectingToFluidpowertools() As String
            Get
                Return ResourceManager.GetString("ConnectingToFluidpowertools", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectingToFluidpowertoolsCom() As String
            Get
                Return ResourceManager.GetString("ConnectingToFluidpowertoolsCom", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectingToQuickmanifolds() As String
            Get
                Return ResourceManager.GetString("ConnectingToQuickmanifolds", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Connection() As String
            Get
                Return ResourceManager.GetString("Connection", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionData() As String
            Get
                Return ResourceManager.GetString("ConnectionData", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionDataWillBeMergedCheckForProperLineSizing() As String
            Get
                Return ResourceManager.GetString("ConnectionDataWillBeMergedCheckForProperLineSizing", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionDia() As String
            Get
                Return ResourceManager.GetString("ConnectionDia", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionDiameter() As String
            Get
                Return ResourceManager.GetString("ConnectionDiameter", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionDistanceY() As String
            Get
                Return ResourceManager.GetString("ConnectionDistanceY", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionDot() As String
            Get
                Return ResourceManager.GetString("ConnectionDot", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionJumper() As String
            Get
                Return ResourceManager.GetString("ConnectionJumper", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionLine() As String
            Get
                Return ResourceManager.GetString("ConnectionLine", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionLineHavingLineID() As String
            Get
                Return ResourceManager.GetString("ConnectionLineHavingLineID", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionLinePresentAtLocation() As String
            Get
                Return ResourceManager.GetString("ConnectionLinePresentAtLocation", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionLines() As String
            Get
                Return ResourceManager.GetString("ConnectionLines", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionLineShouldNotBeInclined() As String
            Get
                Return ResourceManager.GetString("ConnectionLineShouldNotBeInclined", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionProperties() As String
            Get
                Return ResourceManager.GetString("ConnectionProperties", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionPropertiesInSettings() As String
            Get
                Return ResourceManager.GetString("ConnectionPropertiesInSettings", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Connections() As String
            Get
                Return ResourceManager.GetString("Connections", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionSettings() As String
            Get
                Return ResourceManager.GetString("ConnectionSettings", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionSettingsContent() As String
            Get
                Return ResourceManager.GetString("ConnectionSettingsContent", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionSettingsTitle() As String
            Get
                Return ResourceManager.GetString("ConnectionSettingsTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ConnectionTimeout() As String
            Get
                Return ResourceManager.GetString("ConnectionTimeout", resourceCulture)
            End Get
        End Property
        
    End Module
End Namespace
