Namespace RalvoVo
Partial Friend Module HyDrawCADLocalization
    
    Friend ReadOnly Property ExportToMdtools() As String
        Get
            Return ResourceManager.GetString("ExportToMdtools", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property ExportToMdtoolsReport() As String
        Get
            Return ResourceManager.GetString("ExportToMdtoolsReport", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property External() As String
        Get
            Return ResourceManager.GetString("External", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property ExternalPort() As String
        Get
            Return ResourceManager.GetString("ExternalPort", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property ExternalPortLibrary() As String
        Get
            Return ResourceManager.GetString("ExternalPortLibrary", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property ExternalPortName() As String
        Get
            Return ResourceManager.GetString("ExternalPortName", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property ExternalPorts() As String
        Get
            Return ResourceManager.GetString("ExternalPorts", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Face() As String
        Get
            Return ResourceManager.GetString("Face", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FaceConstraints() As String
        Get
            Return ResourceManager.GetString("FaceConstraints", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FaceNotAssignedForOneOrMorePorts() As String
        Get
            Return ResourceManager.GetString("FaceNotAssignedForOneOrMorePorts", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FaceNotAssignedForOneOrMoreValves() As String
        Get
            Return ResourceManager.GetString("FaceNotAssignedForOneOrMoreValves", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FacePreferance() As String
        Get
            Return ResourceManager.GetString("FacePreferance", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FacesToBeKeptFreeOfPorts() As String
        Get
            Return ResourceManager.GetString("FacesToBeKeptFreeOfPorts", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FacesToBeKeptFreeOfValves() As String
        Get
            Return ResourceManager.GetString("FacesToBeKeptFreeOfValves", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FaceToFaceLength() As String
        Get
            Return ResourceManager.GetString("FaceToFaceLength", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FailedToAccessTheDatabase() As String
        Get
            Return ResourceManager.GetString("FailedToAccessTheDatabase", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FailedToConnectToTheLicenseServerOrOperationsServer() As String
        Get
            Return ResourceManager.GetString("FailedToConnectToTheLicenseServerOrOperationsServer", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Family() As String
        Get
            Return ResourceManager.GetString("Family", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FetchDataFromERP() As String
        Get
            Return ResourceManager.GetString("FetchDataFromERP", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FetchDataFromExcel() As String
        Get
            Return ResourceManager.GetString("FetchDataFromExcel", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FetchingDataFromERP() As String
        Get
            Return ResourceManager.GetString("FetchingDataFromERP", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FetchingManufacturerDetails() As String
        Get
            Return ResourceManager.GetString("FetchingManufacturerDetails", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FetchingModelCodes() As String
        Get
            Return ResourceManager.GetString("FetchingModelCodes", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FetchingModelProperties() As String
        Get
            Return ResourceManager.GetString("FetchingModelProperties", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FetchPipeTubeFromLibrary() As String
        Get
            Return ResourceManager.GetString("FetchPipeTubeFromLibrary", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FetchPipeTubeHoseFromLibrary() As String
        Get
            Return ResourceManager.GetString("FetchPipeTubeHoseFromLibrary", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FetchPortFromLibrary() As String
        Get
            Return ResourceManager.GetString("FetchPortFromLibrary", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property File() As String
        Get
            Return ResourceManager.GetString("File", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FileDoesnotExist() As String
        Get
            Return ResourceManager.GetString("FileDoesnotExist", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FileDoesnotExistInTheSelectedPath() As String
        Get
            Return ResourceManager.GetString("FileDoesnotExistInTheSelectedPath", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FileName() As String
        Get
            Return ResourceManager.GetString("FileName", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FileNamed() As String
        Get
            Return ResourceManager.GetString("FileNamed", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Files() As String
        Get
            Return ResourceManager.GetString("Files", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FillOutTheFieldsBelowAndClickCreateRequest() As String
        Get
            Return ResourceManager.GetString("FillOutTheFieldsBelowAndClickCreateRequest", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FindJumpingReference() As String
        Get
            Return ResourceManager.GetString("FindJumpingReference", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FirstAngle() As String
        Get
            Return ResourceManager.GetString("FirstAngle", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FixTheFollowingErrorAndResubmit() As String
        Get
            Return ResourceManager.GetString("FixTheFollowingErrorAndResubmit", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FixTheFollowingErrorsAndResubmit() As String
        Get
            Return ResourceManager.GetString("FixTheFollowingErrorsAndResubmit", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Flanges() As String
        Get
            Return ResourceManager.GetString("Flanges", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Flip() As String
        Get
            Return ResourceManager.GetString("Flip", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FlipHorizontal() As String
        Get
            Return ResourceManager.GetString("FlipHorizontal", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FlipHorizontalContent() As String
        Get
            Return ResourceManager.GetString("FlipHorizontalContent", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FlipVertical() As String
        Get
            Return ResourceManager.GetString("FlipVertical", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FlipVerticalContent() As String
        Get
            Return ResourceManager.GetString("FlipVerticalContent", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Flow() As String
        Get
            Return ResourceManager.GetString("Flow", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FlowShouldBeNumeric() As String
        Get
            Return ResourceManager.GetString("FlowShouldBeNumeric", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FlowToActuator() As String
        Get
            Return ResourceManager.GetString("FlowToActuator", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FlowToTank() As String
        Get
            Return ResourceManager.GetString("FlowToTank", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FlowUnit() As String
        Get
            Return ResourceManager.GetString("FlowUnit", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FluidLine() As String
        Get
            Return ResourceManager.GetString("FluidLine", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FluidPowerTools() As String
        Get
            Return ResourceManager.GetString("FluidPowerTools", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FluidPowerTools_comERPService() As String
        Get
            Return ResourceManager.GetString("FluidPowerTools.comERPService", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FluidpowertoolsCom() As String
        Get
            Return ResourceManager.GetString("FluidpowertoolsCom", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FluidpowertoolsComConnectionSettings() As String
        Get
            Return ResourceManager.GetString("FluidpowertoolsComConnectionSettings", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FluidpowertoolsComDataAccessSettings() As String
        Get
            Return ResourceManager.GetString("FluidpowertoolsComDataAccessSettings", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FluidpowertoolsComDataLibrary_Help() As String
        Get
            Return ResourceManager.GetString("FluidpowertoolsComDataLibrary&Help", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FluidpowertoolsComDataService() As String
        Get
            Return ResourceManager.GetString("FluidpowertoolsComDataService", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FluidpowertoolsComUsageTerms_Conditions() As String
        Get
            Return ResourceManager.GetString("FluidpowertoolsComUsageTerms&Conditions", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Folder() As String
        Get
            Return ResourceManager.GetString("Folder", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FolderNameAlreadyExists() As String
        Get
            Return ResourceManager.GetString("FolderNameAlreadyExists", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FolderNameAlreadyExistsEnterADifferentName() As String
        Get
            Return ResourceManager.GetString("FolderNameAlreadyExistsEnterADifferentName", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingComponentTypeDoesNotExistInTheHyDrawLibrary() As String
        Get
            Return ResourceManager.GetString("FollowingComponentTypeDoesNotExistInTheHyDrawLibrary", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingErrorInAuthantication() As String
        Get
            Return ResourceManager.GetString("FollowingErrorInAuthantication", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingErrorInUserManual() As String
        Get
            Return ResourceManager.GetString("FollowingErrorInUserManual", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingErrorInWebPage() As String
        Get
            Return ResourceManager.GetString("FollowingErrorInWebPage", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingErrorOccurred() As String
        Get
            Return ResourceManager.GetString("FollowingErrorOccurred", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingErrorOccurredWhileAuthenticatingTheUser() As String
        Get
            Return ResourceManager.GetString("FollowingErrorOccurredWhileAuthenticatingTheUser", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingErrorOccurredWhileConnectingToTheServer() As String
        Get
            Return ResourceManager.GetString("FollowingErrorOccurredWhileConnectingToTheServer", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingErrorOccurredWhileCopying() As String
        Get
            Return ResourceManager.GetString("FollowingErrorOccurredWhileCopying", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingErrorOccurredWhileCreatingDatabaseConnection() As String
        Get
            Return ResourceManager.GetString("FollowingErrorOccurredWhileCreatingDatabaseConnection", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingErrorOccurredWhileDownloadingTheFile() As String
        Get
            Return ResourceManager.GetString("FollowingErrorOccurredWhileDownloadingTheFile", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingErrorOccurredWhileOpeningTheFile() As String
        Get
            Return ResourceManager.GetString("FollowingErrorOccurredWhileOpeningTheFile", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingErrorOccurredWhileProcessingTheAuthorizationFile() As String
        Get
            Return ResourceManager.GetString("FollowingErrorOccurredWhileProcessingTheAuthorizationFile", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingErrorOccurredWhileReadingPortNames() As String
        Get
            Return ResourceManager.GetString("FollowingErrorOccurredWhileReadingPortNames", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingErrorOccurredWhileReadingTheDrawing() As String
        Get
            Return ResourceManager.GetString("FollowingErrorOccurredWhileReadingTheDrawing", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingErrorOccurredWhileSavingTheFile() As String
        Get
            Return ResourceManager.GetString("FollowingErrorOccurredWhileSavingTheFile", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingErrorOccurredWhileUpdatingSymbol() As String
        Get
            Return ResourceManager.GetString("FollowingErrorOccurredWhileUpdatingSymbol", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingErrorOccurredWhileUpdatingTheDrawing() As String
        Get
            Return ResourceManager.GetString("FollowingErrorOccurredWhileUpdatingTheDrawing", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingFilesDoesnotExistInTheSelectedPath() As String
        Get
            Return ResourceManager.GetString("FollowingFilesDoesnotExistInTheSelectedPath", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingItemsAreNotConnected() As String
        Get
            Return ResourceManager.GetString("FollowingItemsAreNotConnected", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingItemsAreNotConnectedInTheSchematicClickOKToContinue() As String
        Get
            Return ResourceManager.GetString("FollowingItemsAreNotConnectedInTheSchematicClickOKToContinue", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingItemsAreNotConnectedInTheSchematicClickOKToContinueGaugePort() As String
        Get
            Return ResourceManager.GetString("FollowingItemsAreNotConnectedInTheSchematicClickOKToContinueGaugePort", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingLineTypesAreNotExist() As String
        Get
            Return ResourceManager.GetString("FollowingLineTypesAreNotExist", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingModelsCouldNotBeUpdatedBecause() As String
        Get
            Return ResourceManager.GetString("FollowingModelsCouldNotBeUpdatedBecause", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingPropertyDataTypesChanges() As String
        Get
            Return ResourceManager.GetString("FollowingPropertyDataTypesChanges", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FollowingUnusedPropertiesAreDeleted() As String
        Get
            Return ResourceManager.GetString("FollowingUnusedPropertiesAreDeleted", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property ForConnectionLine() As String
        Get
            Return ResourceManager.GetString("ForConnectionLine", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Format() As String
        Get
            Return ResourceManager.GetString("Format", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FormatAlreadyExistsEnterADifferentName() As String
        Get
            Return ResourceManager.GetString("FormatAlreadyExistsEnterADifferentName", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FormatNameAlreadyExistsEnterADifferentName() As String
        Get
            Return ResourceManager.GetString("FormatNameAlreadyExistsEnterADifferentName", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Formats() As String
        Get
            Return ResourceManager.GetString("Formats", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property ForMoreInformationOnThisFacilitiesPleaseClickOnTheLinkMyOnlineDatabaseInHydraw() As String
        Get
            Return ResourceManager.GetString("ForMoreInformationOnThisFacilitiesPleaseClickOnTheLinkMyOnlineDatabaseInHydraw", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FpEnvelope() As String
        Get
            Return ResourceManager.GetString("FpEnvelope", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FrameSize() As String
        Get
            Return ResourceManager.GetString("FrameSize", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FreePortsAvailable() As String
        Get
            Return ResourceManager.GetString("FreePortsAvailable", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FrequencyUnit() As String
        Get
            Return ResourceManager.GetString("FrequencyUnit", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property From() As String
        Get
            Return ResourceManager.GetString("From", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FromInOptions() As String
        Get
            Return ResourceManager.GetString("FromInOptions", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FromPartsList() As String
        Get
            Return ResourceManager.GetString("FromPartsList", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Front() As String
        Get
            Return ResourceManager.GetString("Front", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property FullOrPartial() As String
        Get
            Return ResourceManager.GetString("FullOrPartial", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property GasEngineering() As String
        Get
            Return ResourceManager.GetString("GasEngineering", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Gauge() As String
        Get
            Return ResourceManager.GetString("Gauge", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property GaugePort() As String
        Get
            Return ResourceManager.GetString("GaugePort", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property GenerateActivationRequest() As String
        Get
            Return ResourceManager.GetString("GenerateActivationRequest", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property GenerateTransferRequest() As String
        Get
            Return ResourceManager.GetString("GenerateTransferRequest", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Geometry() As String
        Get
            Return ResourceManager.GetString("Geometry", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Geometry_DesignJob() As String
        Get
            Return ResourceManager.GetString("Geometry_DesignJob", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Go() As String
        Get
            Return ResourceManager.GetString("Go", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property GoToMenu() As String
        Get
            Return ResourceManager.GetString("GoToMenu", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property GoToOptionsToChangeTheUnit() As String
        Get
            Return ResourceManager.GetString("GoToOptionsToChangeTheUnit", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property GoToQuickmanifoldsComToChangeYourDesignUnit() As String
        Get
            Return ResourceManager.GetString("GoToQuickmanifoldsComToChangeYourDesignUnit", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property GoToTitle() As String
        Get
            Return ResourceManager.GetString("GoToTitle", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property GridSquare() As String
        Get
            Return ResourceManager.GetString("GridSquare", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property GroupByComponentCode() As String
        Get
            Return ResourceManager.GetString("GroupByComponentCode", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property GroupIdenticalItems() As String
        Get
            Return ResourceManager.GetString("GroupIdenticalItems", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Grouping() As String
        Get
            Return ResourceManager.GetString("Grouping", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property GroupingOfItemsIsSelectedInHydrawOptionsItemIdShouldBeNumeric() As String
        Get
            Return ResourceManager.GetString("GroupingOfItemsIsSelectedInHydrawOptionsItemIdShouldBeNumeric", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HangingConnection() As String
        Get
            Return ResourceManager.GetString("HangingConnection", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Header() As String
        Get
            Return ResourceManager.GetString("Header", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Heading() As String
        Get
            Return ResourceManager.GetString("Heading", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Height() As String
        Get
            Return ResourceManager.GetString("Height", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HELP() As String
        Get
            Return ResourceManager.GetString("HELP", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HelpContent() As String
        Get
            Return ResourceManager.GetString("HelpContent", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HelpContentFPT() As String
        Get
            Return ResourceManager.GetString("HelpContentFPT", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HelpContents() As String
        Get
            Return ResourceManager.GetString("HelpContents", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HelpMenu() As String
        Get
            Return ResourceManager.GetString("HelpMenu", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HelpOptions() As String
        Get
            Return ResourceManager.GetString("HelpOptions", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Hexagon() As String
        Get
            Return ResourceManager.GetString("Hexagon", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Hide() As String
        Get
            Return ResourceManager.GetString("Hide", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HideStausMessage() As String
        Get
            Return ResourceManager.GetString("HideStausMessage", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Horizontal() As String
        Get
            Return ResourceManager.GetString("Horizontal", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HorizontalCenterAlign() As String
        Get
            Return ResourceManager.GetString("HorizontalCenterAlign", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Horizontally() As String
        Get
            Return ResourceManager.GetString("Horizontally", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Hose() As String
        Get
            Return ResourceManager.GetString("Hose", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HoseAssemblyList() As String
        Get
            Return ResourceManager.GetString("HoseAssemblyList", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HoseBalloonType() As String
        Get
            Return ResourceManager.GetString("HoseBalloonType", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HoseConnector() As String
        Get
            Return ResourceManager.GetString("HoseConnector", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HoseID() As String
        Get
            Return ResourceManager.GetString("HoseID", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HoseIDOptions() As String
        Get
            Return ResourceManager.GetString("HoseIDOptions", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HoseIDStartWith() As String
        Get
            Return ResourceManager.GetString("HoseIDStartWith", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HoseList() As String
        Get
            Return ResourceManager.GetString("HoseList", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Hoses() As String
        Get
            Return ResourceManager.GetString("Hoses", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HosesList() As String
        Get
            Return ResourceManager.GetString("HosesList", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Hybrid() As String
        Get
            Return ResourceManager.GetString("Hybrid", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDawGenData() As String
        Get
            Return ResourceManager.GetString("HyDawGenData", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Hydraulic() As String
        Get
            Return ResourceManager.GetString("Hydraulic", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydraulicAccessories() As String
        Get
            Return ResourceManager.GetString("HydraulicAccessories", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydraulicComponentTypes() As String
        Get
            Return ResourceManager.GetString("HydraulicComponentTypes", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property Hydraulics() As String
        Get
            Return ResourceManager.GetString("Hydraulics", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDraw() As String
        Get
            Return ResourceManager.GetString("HyDraw", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawAtuationList() As String
        Get
            Return ResourceManager.GetString("HydrawAtuationList", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawCAD() As String
        Get
            Return ResourceManager.GetString("HyDrawCAD", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawCAD2021() As String
        Get
            Return ResourceManager.GetString("HydrawCAD2021", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawCAD2021IsRunningCloseTheApplicationAndTryAgain() As String
        Get
            Return ResourceManager.GetString("HyDrawCAD2021IsRunningCloseTheApplicationAndTryAgain", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawCADAuthorization() As String
        Get
            Return ResourceManager.GetString("HydrawCADAuthorization", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawCadConfigurationFileIsSuccessfullyMigrated() As String
        Get
            Return ResourceManager.GetString("HydrawCadConfigurationFileIsSuccessfullyMigrated", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawCadConnectionLinesSettingsAreSuccessfullyMigrated() As String
        Get
            Return ResourceManager.GetString("HydrawCadConnectionLinesSettingsAreSuccessfullyMigrated", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawCADConnections() As String
        Get
            Return ResourceManager.GetString("HyDrawCADConnections", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawCADLicenseCheck() As String
        Get
            Return ResourceManager.GetString("HydrawCADLicenseCheck", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawCADLicenseDetails() As String
        Get
            Return ResourceManager.GetString("HyDrawCADLicenseDetails", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawCADLicenseInformation() As String
        Get
            Return ResourceManager.GetString("HydrawCADLicenseInformation", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawCADLicenseManager() As String
        Get
            Return ResourceManager.GetString("HydrawCADLicenseManager", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawCadOnlineDataAccessSettingsAreSuccessfullyMigrated() As String
        Get
            Return ResourceManager.GetString("HydrawCadOnlineDataAccessSettingsAreSuccessfullyMigrated", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawCadProxyServerSettingsAreSuccessfullyMigrated() As String
        Get
            Return ResourceManager.GetString("HydrawCadProxyServerSettingsAreSuccessfullyMigrated", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawCadSettingsAreSuccessfullyMigrated() As String
        Get
            Return ResourceManager.GetString("HydrawCadSettingsAreSuccessfullyMigrated", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawCadSettingsMigratedSuccessfullyWouldYouLikeToViewLogFileNow() As String
        Get
            Return ResourceManager.GetString("HydrawCadSettingsMigratedSuccessfullyWouldYouLikeToViewLogFileNow", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawCadUnitconverterUnitCategorySettingFileIsSuccessfullyMigrated() As String
        Get
            Return ResourceManager.GetString("HydrawCadUnitconverterUnitCategorySettingFileIsSuccessfullyMigrated", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawCadUnitconverterUnitConversionSettingFileIsSuccessfullyMigrated() As String
        Get
            Return ResourceManager.GetString("HydrawCadUnitconverterUnitConversionSettingFileIsSuccessfullyMigrated", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawCadUnitconverterUnitsSettingFileIsSuccessfullyMigrated() As String
        Get
            Return ResourceManager.GetString("HydrawCadUnitconverterUnitsSettingFileIsSuccessfullyMigrated", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawCadUnitsAdvanceUnitsSettingAreSuccessfullyMigrated() As String
        Get
            Return ResourceManager.GetString("HydrawCadUnitsAdvanceUnitsSettingAreSuccessfullyMigrated", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawComponentData() As String
        Get
            Return ResourceManager.GetString("HyDrawComponentData", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawConnection() As String
        Get
            Return ResourceManager.GetString("HyDrawConnection", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawDataManager() As String
        Get
            Return ResourceManager.GetString("HyDrawDataManager", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawERPInterface() As String
        Get
            Return ResourceManager.GetString("HyDrawERPInterface", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawExportToMDTools() As String
        Get
            Return ResourceManager.GetString("HyDrawExportToMDTools", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawExternalPorts() As String
        Get
            Return ResourceManager.GetString("HyDrawExternalPorts", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawGaugePort() As String
        Get
            Return ResourceManager.GetString("HydrawGaugePort", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawGeometry() As String
        Get
            Return ResourceManager.GetString("HyDrawGeometry", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawHoseTemplate() As String
        Get
            Return ResourceManager.GetString("HydrawHoseTemplate", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawImportSettings() As String
        Get
            Return ResourceManager.GetString("HydrawImportSettings", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawInternetConnectionSettings() As String
        Get
            Return ResourceManager.GetString("HyDrawInternetConnectionSettings", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawJumpingReference() As String
        Get
            Return ResourceManager.GetString("HyDrawJumpingReference", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawJumpingReferenceFind() As String
        Get
            Return ResourceManager.GetString("HyDrawJumpingReferenceFind", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawLibraryData() As String
        Get
            Return ResourceManager.GetString("HydrawLibraryData", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawLibraryExplorer() As String
        Get
            Return ResourceManager.GetString("HyDrawLibraryExplorer", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawLibrarySubSystem() As String
        Get
            Return ResourceManager.GetString("HydrawLibrarySubSystem", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawLibrarySymbolLibrary() As String
        Get
            Return ResourceManager.GetString("HydrawLibrarySymbolLibrary", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawLicenseAgreement() As String
        Get
            Return ResourceManager.GetString("HydrawLicenseAgreement", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawLicenseKey() As String
        Get
            Return ResourceManager.GetString("HydrawLicenseKey", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawLicenseManager() As String
        Get
            Return ResourceManager.GetString("HydrawLicenseManager", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawOptions() As String
        Get
            Return ResourceManager.GetString("HyDrawOptions", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawPartsList() As String
        Get
            Return ResourceManager.GetString("HydrawPartsList", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawPartslistTemplate() As String
        Get
            Return ResourceManager.GetString("HydrawPartslistTemplate", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawPipe_TubeTemplate() As String
        Get
            Return ResourceManager.GetString("HydrawPipe_TubeTemplate", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawPropertyEditor() As String
        Get
            Return ResourceManager.GetString("HydrawPropertyEditor", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawPropertyManager() As String
        Get
            Return ResourceManager.GetString("HyDrawPropertyManager", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawQuoteGeneration() As String
        Get
            Return ResourceManager.GetString("HyDrawQuoteGeneration", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawSerialNumberIsInvalid() As String
        Get
            Return ResourceManager.GetString("HyDrawSerialNumberIsInvalid", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HyDrawSubSystems() As String
        Get
            Return ResourceManager.GetString("HyDrawSubSystems", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawUnitConverter() As String
        Get
            Return ResourceManager.GetString("HydrawUnitConverter", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawUpdateFromExcelInterfaceManager() As String
        Get
            Return ResourceManager.GetString("HydrawUpdateFromExcelInterfaceManager", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property HydrawVersion() As String
        Get
            Return ResourceManager.GetString("HydrawVersion", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property ID() As String
        Get
            Return ResourceManager.GetString("ID", resourceCulture)
        End Get
    End Property
    
    Friend ReadOnly Property IfErrorPersistsContactFptsupportCymeroCom() As String
        Get
            Return ResourceManager.GetString("IfErrorPersistsContactFptsupportCymeroCom", resourceCulture)
        End Get
    End Property
    
End Module
End Namespace
