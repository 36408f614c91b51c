Option Strict On
Option Explicit On


Namespace RalvoVo
    Partial Module HyDrawCADLocalization

        Friend ReadOnly Property SearchLibraryWithComponentType() As String
            Get
                Return ResourceManager.GetString("SearchLibraryWithComponentType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchResult() As String
            Get
                Return ResourceManager.GetString("SearchResult", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchResults() As String
            Get
                Return ResourceManager.GetString("SearchResults", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchSubsystemsBy() As String
            Get
                Return ResourceManager.GetString("SearchSubsystemsBy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchSymbolsBy() As String
            Get
                Return ResourceManager.GetString("SearchSymbolsBy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchUsing() As String
            Get
                Return ResourceManager.GetString("SearchUsing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Section() As String
            Get
                Return ResourceManager.GetString("Section", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectA() As String
            Get
                Return ResourceManager.GetString("SelectA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAAdaptor() As String
            Get
                Return ResourceManager.GetString("SelectAAdaptor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAccessoriesFromLibrary() As String
            Get
                Return ResourceManager.GetString("SelectAccessoriesFromLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAccessory() As String
            Get
                Return ResourceManager.GetString("SelectAccessory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAComponentTypeForTheSubsystemAndTryAgain() As String
            Get
                Return ResourceManager.GetString("SelectAComponentTypeForTheSubsystemAndTryAgain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAComponentTypeForTheSymbolAndTryAgain() As String
            Get
                Return ResourceManager.GetString("SelectAComponentTypeForTheSymbolAndTryAgain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAConnectionLineToEdit() As String
            Get
                Return ResourceManager.GetString("SelectAConnectionLineToEdit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAList() As String
            Get
                Return ResourceManager.GetString("SelectAList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAll() As String
            Get
                Return ResourceManager.GetString("SelectAll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAManufacturer() As String
            Get
                Return ResourceManager.GetString("SelectAManufacturer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAnEquivalentCavityUsingTheAssignCavity() As String
            Get
                Return ResourceManager.GetString("SelectAnEquivalentCavityUsingTheAssignCavity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAPartsListFormat() As String
            Get
                Return ResourceManager.GetString("SelectAPartsListFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAPipe() As String
            Get
                Return ResourceManager.GetString("SelectAPipe", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAPropertyToDisplay() As String
            Get
                Return ResourceManager.GetString("SelectAPropertyToDisplay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAreaToCreateActuationListSpecifyFirstCorner() As String
            Get
                Return ResourceManager.GetString("SelectAreaToCreateActuationListSpecifyFirstCorner", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAreaToCreateConnectorListSpecifyFirstCorner() As String
            Get
                Return ResourceManager.GetString("SelectAreaToCreateConnectorListSpecifyFirstCorner", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAreaToCreateDesignNoteListSpecifyFirstCorner() As String
            Get
                Return ResourceManager.GetString("SelectAreaToCreateDesignNoteListSpecifyFirstCorner", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAreaToCreateHoseListSpecifyFirstCorner() As String
            Get
                Return ResourceManager.GetString("SelectAreaToCreateHoseListSpecifyFirstCorner", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAreaToCreateNetListSpecifyFirstCorner() As String
            Get
                Return ResourceManager.GetString("SelectAreaToCreateNetListSpecifyFirstCorner", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAreaToCreatePartsListSpecifyFirstCorner() As String
            Get
                Return ResourceManager.GetString("SelectAreaToCreatePartsListSpecifyFirstCorner", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAreaToCreatePortsListSpecifyFirstCorner() As String
            Get
                Return ResourceManager.GetString("SelectAreaToCreatePortsListSpecifyFirstCorner", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAreaToInsertPartsList() As String
            Get
                Return ResourceManager.GetString("SelectAreaToInsertPartsList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAreaToInsertPortsList() As String
            Get
                Return ResourceManager.GetString("SelectAreaToInsertPortsList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectAreaToInsertSolenoidActuationChart() As String
            Get
                Return ResourceManager.GetString("SelectAreaToInsertSolenoidActuationChart", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectASymbol() As String
            Get
                Return ResourceManager.GetString("SelectASymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectASymbolToMove() As String
            Get
                Return ResourceManager.GetString("SelectASymbolToMove", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectCADFile() As String
            Get
                Return ResourceManager.GetString("SelectCADFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectCategory() As String
            Get
                Return ResourceManager.GetString("SelectCategory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectCavityName() As String
            Get
                Return ResourceManager.GetString("SelectCavityName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectComponentDataPath() As String
            Get
                Return ResourceManager.GetString("SelectComponentDataPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectComponentGroup() As String
            Get
                Return ResourceManager.GetString("SelectComponentGroup", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectComponentType() As String
            Get
                Return ResourceManager.GetString("SelectComponentType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectConnectionLine() As String
            Get
                Return ResourceManager.GetString("SelectConnectionLine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectConnections() As String
            Get
                Return ResourceManager.GetString("SelectConnections", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectConnectorListFormat() As String
            Get
                Return ResourceManager.GetString("SelectConnectorListFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectConnectors() As String
            Get
                Return ResourceManager.GetString("SelectConnectors", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectDataFromERP() As String
            Get
                Return ResourceManager.GetString("SelectDataFromERP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectDataLibraryPath() As String
            Get
                Return ResourceManager.GetString("SelectDataLibraryPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectDestinationConnection() As String
            Get
                Return ResourceManager.GetString("SelectDestinationConnection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectDestinationFolder() As String
            Get
                Return ResourceManager.GetString("SelectDestinationFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectDestinationLine() As String
            Get
                Return ResourceManager.GetString("SelectDestinationLine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectDestinationSymbols() As String
            Get
                Return ResourceManager.GetString("SelectDestinationSymbols", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectDocument_Msg() As String
            Get
                Return ResourceManager.GetString("SelectDocument_Msg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectDocumentAndClickOKToLinkToTheSelectedComponent() As String
            Get
                Return ResourceManager.GetString("SelectDocumentAndClickOKToLinkToTheSelectedComponent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectDocuments() As String
            Get
                Return ResourceManager.GetString("SelectDocuments", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectDot() As String
            Get
                Return ResourceManager.GetString("SelectDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectedAccessories() As String
            Get
                Return ResourceManager.GetString("SelectedAccessories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectedCADFilePreview() As String
            Get
                Return ResourceManager.GetString("SelectedCADFilePreview", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectedConnectionLinesCannotBeMerged() As String
            Get
                Return ResourceManager.GetString("SelectedConnectionLinesCannotBeMerged", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectedDataRemovedSuccessfully() As String
            Get
                Return ResourceManager.GetString("SelectedDataRemovedSuccessfully", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectedDataUpdatedSuccessfully() As String
            Get
                Return ResourceManager.GetString("SelectedDataUpdatedSuccessfully", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectedDataWillBePermanentlyRemoved() As String
            Get
                Return ResourceManager.GetString("SelectedDataWillBePermanentlyRemoved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectedEntitiesAreAlreadyAHydrawcadConnection() As String
            Get
                Return ResourceManager.GetString("SelectedEntitiesAreAlreadyAHydrawcadConnection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectedEntityIsAlreadyAHydrawcadConnection() As String
            Get
                Return ResourceManager.GetString("SelectedEntityIsAlreadyAHydrawcadConnection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectedEntityIsAlreadyAHydrawcadSymbol() As String
            Get
                Return ResourceManager.GetString("SelectedEntityIsAlreadyAHydrawcadSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectedFolderDoNotHaveValidSettingFilesToImportInHydrawCAD2021() As String
            Get
                Return ResourceManager.GetString("SelectedFolderDoNotHaveValidSettingFilesToImportInHydrawCAD2021", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectedItem() As String
            Get
                Return ResourceManager.GetString("SelectedItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectedManufacturerCanNotManufactureTheCavity() As String
            Get
                Return ResourceManager.GetString("SelectedManufacturerCanNotManufactureTheCavity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectedSymbols() As String
            Get
                Return ResourceManager.GetString("SelectedSymbols", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectEnableLibraryModificationInTheHydrawOptionsAndTryAgain() As String
            Get
                Return ResourceManager.GetString("SelectEnableLibraryModificationInTheHydrawOptionsAndTryAgain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectEntityToAddIntoLibrary() As String
            Get
                Return ResourceManager.GetString("SelectEntityToAddIntoLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectEquivalentUnitCategory() As String
            Get
                Return ResourceManager.GetString("SelectEquivalentUnitCategory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectEquivalentUnits() As String
            Get
                Return ResourceManager.GetString("SelectEquivalentUnits", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectERP() As String
            Get
                Return ResourceManager.GetString("SelectERP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectExternalPortToAdd() As String
            Get
                Return ResourceManager.GetString("SelectExternalPortToAdd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectFile() As String
            Get
                Return ResourceManager.GetString("SelectFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectFileAndClickOKToLinkToTheSelectedComponent() As String
            Get
                Return ResourceManager.GetString("SelectFileAndClickOKToLinkToTheSelectedComponent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectFilesToSave() As String
            Get
                Return ResourceManager.GetString("SelectFilesToSave", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectFileToImport() As String
            Get
                Return ResourceManager.GetString("SelectFileToImport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectFolder() As String
            Get
                Return ResourceManager.GetString("SelectFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectFolder1() As String
            Get
                Return ResourceManager.GetString("SelectFolder1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectFolderToExportSetingsFiles() As String
            Get
                Return ResourceManager.GetString("SelectFolderToExportSetingsFiles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectFolderToSaveFiles() As String
            Get
                Return ResourceManager.GetString("SelectFolderToSaveFiles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectFromLibrary() As String
            Get
                Return ResourceManager.GetString("SelectFromLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectfromLibrary_ToolTip() As String
            Get
                Return ResourceManager.GetString("SelectfromLibrary_ToolTip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectFromLinkedAccessories() As String
            Get
                Return ResourceManager.GetString("SelectFromLinkedAccessories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectFunction() As String
            Get
                Return ResourceManager.GetString("SelectFunction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectHoseAssemblyListColumns() As String
            Get
                Return ResourceManager.GetString("SelectHoseAssemblyListColumns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectHoseConnectorListColumns() As String
            Get
                Return ResourceManager.GetString("SelectHoseConnectorListColumns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectHoseListColumns() As String
            Get
                Return ResourceManager.GetString("SelectHoseListColumns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectHoseListFormat() As String
            Get
                Return ResourceManager.GetString("SelectHoseListFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectHosesListColumns() As String
            Get
                Return ResourceManager.GetString("SelectHosesListColumns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectHoseSymbols() As String
            Get
                Return ResourceManager.GetString("SelectHoseSymbols", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectHoseTemplate() As String
            Get
                Return ResourceManager.GetString("SelectHoseTemplate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectInsertionPoint() As String
            Get
                Return ResourceManager.GetString("SelectInsertionPoint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Selection() As String
            Get
                Return ResourceManager.GetString("Selection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectionCouldnotBeMoreThanOne() As String
            Get
                Return ResourceManager.GetString("SelectionCouldnotBeMoreThanOne", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectItemInList() As String
            Get
                Return ResourceManager.GetString("SelectItemInList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectItemsToInclude() As String
            Get
                Return ResourceManager.GetString("SelectItemsToInclude", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectItemToInsert() As String
            Get
                Return ResourceManager.GetString("SelectItemToInsert", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectJumpingReference() As String
            Get
                Return ResourceManager.GetString("SelectJumpingReference", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectLocalExcelERPPath() As String
            Get
                Return ResourceManager.GetString("SelectLocalExcelERPPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectManifold() As String
            Get
                Return ResourceManager.GetString("SelectManifold", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectManufacturer() As String
            Get
                Return ResourceManager.GetString("SelectManufacturer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectMaterialAndPlatingType() As String
            Get
                Return ResourceManager.GetString("SelectMaterialAndPlatingType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectMdtoolsLibraryPath() As String
            Get
                Return ResourceManager.GetString("SelectMdtoolsLibraryPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectModel() As String
            Get
                Return ResourceManager.GetString("SelectModel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectModelCode() As String
            Get
                Return ResourceManager.GetString("SelectModelCode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectModelDoubleClickOrDragAndDropSymbolToInsert() As String
            Get
                Return ResourceManager.GetString("SelectModelDoubleClickOrDragAndDropSymbolToInsert", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectNextCorner() As String
            Get
                Return ResourceManager.GetString("SelectNextCorner", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectObjects() As String
            Get
                Return ResourceManager.GetString("SelectObjects", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectOrificeType() As String
            Get
                Return ResourceManager.GetString("SelectOrificeType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectOutline() As String
            Get
                Return ResourceManager.GetString("SelectOutline", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPartListTable() As String
            Get
                Return ResourceManager.GetString("SelectPartListTable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPartlistTemplate() As String
            Get
                Return ResourceManager.GetString("SelectPartlistTemplate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPartsListColumns() As String
            Get
                Return ResourceManager.GetString("SelectPartsListColumns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPartsListExcelFile() As String
            Get
                Return ResourceManager.GetString("SelectPartsListExcelFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPipe_TubeTemplate() As String
            Get
                Return ResourceManager.GetString("SelectPipe_TubeTemplate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPipeAndTubeListColumns() As String
            Get
                Return ResourceManager.GetString("SelectPipeAndTubeListColumns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPipeTubeListColumns() As String
            Get
                Return ResourceManager.GetString("SelectPipeTubeListColumns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPlatingTypeAndColor() As String
            Get
                Return ResourceManager.GetString("SelectPlatingTypeAndColor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPorts() As String
            Get
                Return ResourceManager.GetString("SelectPorts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPortsListColumns() As String
            Get
                Return ResourceManager.GetString("SelectPortsListColumns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPortsListFormat() As String
            Get
                Return ResourceManager.GetString("SelectPortsListFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPortsToInsertGaugePort() As String
            Get
                Return ResourceManager.GetString("SelectPortsToInsertGaugePort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPortToAddIntoLibrary() As String
            Get
                Return ResourceManager.GetString("SelectPortToAddIntoLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPortType() As String
            Get
                Return ResourceManager.GetString("SelectPortType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPosition() As String
            Get
                Return ResourceManager.GetString("SelectPosition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPropertiesToPurge() As String
            Get
                Return ResourceManager.GetString("SelectPropertiesToPurge", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPropertiesToUpdate() As String
            Get
                Return ResourceManager.GetString("SelectPropertiesToUpdate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectProperty() As String
            Get
                Return ResourceManager.GetString("SelectProperty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectPumpMotorAdaptor() As String
            Get
                Return ResourceManager.GetString("SelectPumpMotorAdaptor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSearchCriteria() As String
            Get
                Return ResourceManager.GetString("SelectSearchCriteria", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSourceConnection() As String
            Get
                Return ResourceManager.GetString("SelectSourceConnection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSourceConnectionLine() As String
            Get
                Return ResourceManager.GetString("SelectSourceConnectionLine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSourceSymbol() As String
            Get
                Return ResourceManager.GetString("SelectSourceSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSubSystemsPath() As String
            Get
                Return ResourceManager.GetString("SelectSubSystemsPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSubSystemToAdd() As String
            Get
                Return ResourceManager.GetString("SelectSubSystemToAdd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSubSystemToAddToLibrary() As String
            Get
                Return ResourceManager.GetString("SelectSubSystemToAddToLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSymbol() As String
            Get
                Return ResourceManager.GetString("SelectSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSymbolLibraryPath() As String
            Get
                Return ResourceManager.GetString("SelectSymbolLibraryPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSymbolPort() As String
            Get
                Return ResourceManager.GetString("SelectSymbolPort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSymbolPortsToEdit() As String
            Get
                Return ResourceManager.GetString("SelectSymbolPortsToEdit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSymbolPortToAlignWith() As String
            Get
                Return ResourceManager.GetString("SelectSymbolPortToAlignWith", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSymbolPortToMove() As String
            Get
                Return ResourceManager.GetString("SelectSymbolPortToMove", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSymbols() As String
            Get
                Return ResourceManager.GetString("SelectSymbols", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSymbolsAndConnections() As String
            Get
                Return ResourceManager.GetString("SelectSymbolsAndConnections", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSymbolsToMove() As String
            Get
                Return ResourceManager.GetString("SelectSymbolsToMove", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSymbolsToStack() As String
            Get
                Return ResourceManager.GetString("SelectSymbolsToStack", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSymbolToAdd() As String
            Get
                Return ResourceManager.GetString("SelectSymbolToAdd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSymbolToAddIntoLibrary() As String
            Get
                Return ResourceManager.GetString("SelectSymbolToAddIntoLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSymbolToAlignWith() As String
            Get
                Return ResourceManager.GetString("SelectSymbolToAlignWith", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSymbolToEdit() As String
            Get
                Return ResourceManager.GetString("SelectSymbolToEdit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSymbolToInsertPort() As String
            Get
                Return ResourceManager.GetString("SelectSymbolToInsertPort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSymboltoMove() As String
            Get
                Return ResourceManager.GetString("SelectSymboltoMove", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSystemPorts() As String
            Get
                Return ResourceManager.GetString("SelectSystemPorts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectThePropertiesYouWantToUpdate() As String
            Get
                Return ResourceManager.GetString("SelectThePropertiesYouWantToUpdate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectTheRequiredOptionAndClickNext() As String
            Get
                Return ResourceManager.GetString("SelectTheRequiredOptionAndClickNext", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectThisOptionToGenerateActivationRequestOrProcessTheAuthorizationFileYouHaveReceivedFromJalriVio() As String
            Get
                Return ResourceManager.GetString("SelectThisOptionToGenerateActivationRequestOrProcessTheAuthorizationFileYouHaveReceivedFromJalriVio", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectThisOptionToRunThisProductNow() As String
            Get
                Return ResourceManager.GetString("SelectThisOptionToRunThisProductNow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectThisOptionToTakeTheLicenseFromLicenseSelectThisOptionToTakeTheLicenseFromLicenseServer() As String
            Get
                Return ResourceManager.GetString("SelectThisOptionToTakeTheLicenseFromLicenseSelectThisOptionToTakeTheLicenseFromLicenseServer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectThisOptionToTakeTheLicenseFromLicenseServer() As String
            Get
                Return ResourceManager.GetString("SelectThisOptionToTakeTheLicenseFromLicenseServer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectTitleBlockFolderPath() As String
            Get
                Return ResourceManager.GetString("SelectTitleBlockFolderPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectTitleBlockSize() As String
            Get
                Return ResourceManager.GetString("SelectTitleBlockSize", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectURLExcelERPPath() As String
            Get
                Return ResourceManager.GetString("SelectURLExcelERPPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelfCrossingConnection() As String
            Get
                Return ResourceManager.GetString("SelfCrossingConnection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Separator() As String
            Get
                Return ResourceManager.GetString("Separator", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SequentialNumbering() As String
            Get
                Return ResourceManager.GetString("SequentialNumbering", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ServerName() As String
            Get
                Return ResourceManager.GetString("ServerName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ServiceURL() As String
            Get
                Return ResourceManager.GetString("ServiceURL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ServiceURLIsNotDefinedForOnlineERP() As String
            Get
                Return ResourceManager.GetString("ServiceURLIsNotDefinedForOnlineERP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SetLibraryPath() As String
            Get
                Return ResourceManager.GetString("SetLibraryPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SetTheDisplayOf() As String
            Get
                Return ResourceManager.GetString("SetTheDisplayOf", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SetTheOrificesSize() As String
            Get
                Return ResourceManager.GetString("SetTheOrificesSize", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Settings() As String
            Get
                Return ResourceManager.GetString("Settings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Setup() As String
            Get
                Return ResourceManager.GetString("Setup", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SeverName() As String
            Get
                Return ResourceManager.GetString("SeverName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShaftLength() As String
            Get
                Return ResourceManager.GetString("ShaftLength", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SheetSize() As String
            Get
                Return ResourceManager.GetString("SheetSize", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Show() As String
            Get
                Return ResourceManager.GetString("Show", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowAdvancedUnit() As String
            Get
                Return ResourceManager.GetString("ShowAdvancedUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowAllCavities() As String
            Get
                Return ResourceManager.GetString("ShowAllCavities", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowAllFootprints() As String
            Get
                Return ResourceManager.GetString("ShowAllFootprints", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowAllModels() As String
            Get
                Return ResourceManager.GetString("ShowAllModels", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowAllPatterns() As String
            Get
                Return ResourceManager.GetString("ShowAllPatterns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowConfigurationDialog() As String
            Get
                Return ResourceManager.GetString("ShowConfigurationDialog", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowHide() As String
            Get
                Return ResourceManager.GetString("ShowHide", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowHideDesignNotes() As String
            Get
                Return ResourceManager.GetString("ShowHideDesignNotes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowHideProperties() As String
            Get
                Return ResourceManager.GetString("ShowHideProperties", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowHideSettings() As String
            Get
                Return ResourceManager.GetString("ShowHideSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowInFolder() As String
            Get
                Return ResourceManager.GetString("ShowInFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowLinkedModel() As String
            Get
                Return ResourceManager.GetString("ShowLinkedModel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowLinkedModels() As String
            Get
                Return ResourceManager.GetString("ShowLinkedModels", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowOnBothEndsIfLength() As String
            Get
                Return ResourceManager.GetString("ShowOnBothEndsIfLength", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowOptionsOnCommandLine() As String
            Get
                Return ResourceManager.GetString("ShowOptionsOnCommandLine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowPortNames() As String
            Get
                Return ResourceManager.GetString("ShowPortNames", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowPortNamesContent() As String
            Get
                Return ResourceManager.GetString("ShowPortNamesContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowPortNamesTitle() As String
            Get
                Return ResourceManager.GetString("ShowPortNamesTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ShowStatusMessage() As String
            Get
                Return ResourceManager.GetString("ShowStatusMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SidePortAndConnectingCavity() As String
            Get
                Return ResourceManager.GetString("SidePortAndConnectingCavity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Size() As String
            Get
                Return ResourceManager.GetString("Size", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SlendernessRatio() As String
            Get
                Return ResourceManager.GetString("SlendernessRatio", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Solenoid() As String
            Get
                Return ResourceManager.GetString("Solenoid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SolenoidActuationChart() As String
            Get
                Return ResourceManager.GetString("SolenoidActuationChart", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SolenoidCanOnlyBeAddedToAComponent() As String
            Get
                Return ResourceManager.GetString("SolenoidCanOnlyBeAddedToAComponent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SolenoidContent() As String
            Get
                Return ResourceManager.GetString("SolenoidContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SolenoidID() As String
            Get
                Return ResourceManager.GetString("SolenoidID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SolenoidInfo() As String
            Get
                Return ResourceManager.GetString("SolenoidInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SolenoidInfoRibbon() As String
            Get
                Return ResourceManager.GetString("SolenoidInfoRibbon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SolenoidInformation() As String
            Get
                Return ResourceManager.GetString("SolenoidInformation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SolenoidInformationDoesNotExistForTheSelectedSymbols() As String
            Get
                Return ResourceManager.GetString("SolenoidInformationDoesNotExistForTheSelectedSymbols", resourceCulture)
            End Get
        End Property

    End Module
End Namespace
