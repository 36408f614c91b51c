Namespace RalvoVo

    Partial Friend Module HyDrawCADLocalization

        Friend ReadOnly Property ConnectionType() As String
            Get
                Return ResourceManager.GetString("ConnectionType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConnectionTypeDifferent() As String
            Get
                Return ResourceManager.GetString("ConnectionTypeDifferent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Connector() As String
            Get
                Return ResourceManager.GetString("Connector", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConnectorList() As String
            Get
                Return ResourceManager.GetString("ConnectorList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConnectorsList() As String
            Get
                Return ResourceManager.GetString("ConnectorsList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConnectorType() As String
            Get
                Return ResourceManager.GetString("ConnectorType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConnectUsingAngleHoles() As String
            Get
                Return ResourceManager.GetString("ConnectUsingAngleHoles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConnSize() As String
            Get
                Return ResourceManager.GetString("ConnSize", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Constraints() As String
            Get
                Return ResourceManager.GetString("Constraints", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Constraints_DesignJob() As String
            Get
                Return ResourceManager.GetString("Constraints_DesignJob", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Contact() As String
            Get
                Return ResourceManager.GetString("Contact", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ContactFluidpowertoolsCom() As String
            Get
                Return ResourceManager.GetString("ContactFluidpowertoolsCom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ContactInfo() As String
            Get
                Return ResourceManager.GetString("ContactInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ContactInfoContent() As String
            Get
                Return ResourceManager.GetString("ContactInfoContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ContactYourItAdministratorToGiveYouAccessToTheFolder() As String
            Get
                Return ResourceManager.GetString("ContactYourItAdministratorToGiveYouAccessToTheFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ContinueHydrawCAD2021() As String
            Get
                Return ResourceManager.GetString("ContinueHydrawCAD2021", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Continueous() As String
            Get
                Return ResourceManager.GetString("Continueous", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Continuous() As String
            Get
                Return ResourceManager.GetString("Continuous", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Control() As String
            Get
                Return ResourceManager.GetString("Control", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Convert() As String
            Get
                Return ResourceManager.GetString("Convert", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConvertAutocadEntitiesToHydrawEntities() As String
            Get
                Return ResourceManager.GetString("ConvertAutocadEntitiesToHydrawEntities", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConvertConnectionLines() As String
            Get
                Return ResourceManager.GetString("ConvertConnectionLines", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Converter() As String
            Get
                Return ResourceManager.GetString("Converter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConvertingToConnectionLines() As String
            Get
                Return ResourceManager.GetString("ConvertingToConnectionLines", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConvertingToHydrawSymbol() As String
            Get
                Return ResourceManager.GetString("ConvertingToHydrawSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConvertSymbols() As String
            Get
                Return ResourceManager.GetString("ConvertSymbols", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConvertTo() As String
            Get
                Return ResourceManager.GetString("ConvertTo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConvertToHydraw() As String
            Get
                Return ResourceManager.GetString("ConvertToHydraw", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConvertToHydrawConnection() As String
            Get
                Return ResourceManager.GetString("ConvertToHydrawConnection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConvertToHydrawSymbol() As String
            Get
                Return ResourceManager.GetString("ConvertToHydrawSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConvertToSubsystem() As String
            Get
                Return ResourceManager.GetString("ConvertToSubsystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConvertToSymbol() As String
            Get
                Return ResourceManager.GetString("ConvertToSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Cooling() As String
            Get
                Return ResourceManager.GetString("Cooling", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CoolingLubricant() As String
            Get
                Return ResourceManager.GetString("CoolingLubricant", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Copy() As String
            Get
                Return ResourceManager.GetString("Copy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CopyConnectionProperties() As String
            Get
                Return ResourceManager.GetString("CopyConnectionProperties", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CopyContent() As String
            Get
                Return ResourceManager.GetString("CopyContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CopyFullFilePath() As String
            Get
                Return ResourceManager.GetString("CopyFullFilePath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Copying() As String
            Get
                Return ResourceManager.GetString("Copying", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CopyProperties() As String
            Get
                Return ResourceManager.GetString("CopyProperties", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CopyTitle() As String
            Get
                Return ResourceManager.GetString("CopyTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CopyToClipboard() As String
            Get
                Return ResourceManager.GetString("CopyToClipboard", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CorporateLibrary() As String
            Get
                Return ResourceManager.GetString("CorporateLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Costs() As String
            Get
                Return ResourceManager.GetString("Costs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CouldNotBeUpdatedBecause() As String
            Get
                Return ResourceManager.GetString("CouldNotBeUpdatedBecause", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CouldNotFindOrificeDiscPort() As String
            Get
                Return ResourceManager.GetString("CouldNotFindOrificeDiscPort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CouldNotFindOrificeDiscSymbol() As String
            Get
                Return ResourceManager.GetString("CouldNotFindOrificeDiscSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CouldNotOpenExcel() As String
            Get
                Return ResourceManager.GetString("CouldNotOpenExcel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CouldNotOpenFile() As String
            Get
                Return ResourceManager.GetString("CouldNotOpenFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CouldNotRetrieveSolenoidIDFromTheSelectedSymbol() As String
            Get
                Return ResourceManager.GetString("CouldNotRetrieveSolenoidIDFromTheSelectedSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CouldNotRetrieveSolenoidNameFromTheSelectedSymbol() As String
            Get
                Return ResourceManager.GetString("CouldNotRetrieveSolenoidNameFromTheSelectedSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Count() As String
            Get
                Return ResourceManager.GetString("Count", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Country() As String
            Get
                Return ResourceManager.GetString("Country", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateABackupBeforeMigrating() As String
            Get
                Return ResourceManager.GetString("CreateABackupBeforeMigrating", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateActuationChart() As String
            Get
                Return ResourceManager.GetString("CreateActuationChart", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateADesignNoteListAndDisplayInDrawingOrExportToExcel() As String
            Get
                Return ResourceManager.GetString("CreateADesignNoteListAndDisplayInDrawingOrExportToExcel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateADesignNoteListAndDisplayInDrawingOrExportToExcel1() As String
            Get
                Return ResourceManager.GetString("CreateADesignNoteListAndDisplayInDrawingOrExportToExcel1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateAHoseListAndDisplayInDrawingOrExportToExcel() As String
            Get
                Return ResourceManager.GetString("CreateAHoseListAndDisplayInDrawingOrExportToExcel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateAHoseListAndDisplayInDrawingOrExportToExcel1() As String
            Get
                Return ResourceManager.GetString("CreateAHoseListAndDisplayInDrawingOrExportToExcel1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateConnectorList() As String
            Get
                Return ResourceManager.GetString("CreateConnectorList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Created() As String
            Get
                Return ResourceManager.GetString("Created", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreatedBy() As String
            Get
                Return ResourceManager.GetString("CreatedBy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateDesignNoteList() As String
            Get
                Return ResourceManager.GetString("CreateDesignNoteList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateHoseAssemblyList() As String
            Get
                Return ResourceManager.GetString("CreateHoseAssemblyList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateHoseList() As String
            Get
                Return ResourceManager.GetString("CreateHoseList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateNetList() As String
            Get
                Return ResourceManager.GetString("CreateNetList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateNewSymbol() As String
            Get
                Return ResourceManager.GetString("CreateNewSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreatePartsList() As String
            Get
                Return ResourceManager.GetString("CreatePartsList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreatePortsList() As String
            Get
                Return ResourceManager.GetString("CreatePortsList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateRequest() As String
            Get
                Return ResourceManager.GetString("CreateRequest", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreatesAssemblyEnvelopes() As String
            Get
                Return ResourceManager.GetString("CreatesAssemblyEnvelopes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreatesDashedFluidLineSegments() As String
            Get
                Return ResourceManager.GetString("CreatesDashedFluidLineSegments", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreatesDescriptionTexts() As String
            Get
                Return ResourceManager.GetString("CreatesDescriptionTexts", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreatesFluidLineSegments() As String
            Get
                Return ResourceManager.GetString("CreatesFluidLineSegments", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreateStack() As String
            Get
                Return ResourceManager.GetString("CreateStack", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreatesUniversalLineSegments() As String
            Get
                Return ResourceManager.GetString("CreatesUniversalLineSegments", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreatingDot() As String
            Get
                Return ResourceManager.GetString("CreatingDot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CreatingNetList() As String
            Get
                Return ResourceManager.GetString("CreatingNetList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CrossPilot() As String
            Get
                Return ResourceManager.GetString("CrossPilot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CrossPilotConnections() As String
            Get
                Return ResourceManager.GetString("CrossPilotConnections", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Currency() As String
            Get
                Return ResourceManager.GetString("Currency", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CurrentDesignCharges() As String
            Get
                Return ResourceManager.GetString("CurrentDesignCharges", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CurrentUnit() As String
            Get
                Return ResourceManager.GetString("CurrentUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Custom() As String
            Get
                Return ResourceManager.GetString("Custom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomConnContent() As String
            Get
                Return ResourceManager.GetString("CustomConnContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomConnectionLine() As String
            Get
                Return ResourceManager.GetString("CustomConnectionLine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomConnsContent() As String
            Get
                Return ResourceManager.GetString("CustomConnsContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomConnsTitle() As String
            Get
                Return ResourceManager.GetString("CustomConnsTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomConnTitle() As String
            Get
                Return ResourceManager.GetString("CustomConnTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Customer() As String
            Get
                Return ResourceManager.GetString("Customer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomNumberingIsSelectedInHydrawOptionYouCanNotReassignItemsInCaseOfCustomNumbering() As String
            Get
                Return ResourceManager.GetString("CustomNumberingIsSelectedInHydrawOptionYouCanNotReassignItemsInCaseOfCustomNumbe" &
                        "ring", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomOutline() As String
            Get
                Return ResourceManager.GetString("CustomOutline", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CutLength() As String
            Get
                Return ResourceManager.GetString("CutLength", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dash() As String
            Get
                Return ResourceManager.GetString("Dash", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DashedFluidLine() As String
            Get
                Return ResourceManager.GetString("DashedFluidLine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Data() As String
            Get
                Return ResourceManager.GetString("Data", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DataAccess() As String
            Get
                Return ResourceManager.GetString("DataAccess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DataAccessContent() As String
            Get
                Return ResourceManager.GetString("DataAccessContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DataAccessSettings() As String
            Get
                Return ResourceManager.GetString("DataAccessSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DataAccessTitle() As String
            Get
                Return ResourceManager.GetString("DataAccessTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DataBaseIsNotMigratedMigrateYourDataBaseFromHydrawLibraryManager() As String
            Get
                Return ResourceManager.GetString("DataBaseIsNotMigratedMigrateYourDataBaseFromHydrawLibraryManager", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DataFolderDoesNotExist() As String
            Get
                Return ResourceManager.GetString("DataFolderDoesNotExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DataLibrary() As String
            Get
                Return ResourceManager.GetString("DataLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DataLibraryANDHelp() As String
            Get
                Return ResourceManager.GetString("DataLibraryANDHelp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DataLibraryFolderDoesNotExist() As String
            Get
                Return ResourceManager.GetString("DataLibraryFolderDoesNotExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DataLibraryHelp() As String
            Get
                Return ResourceManager.GetString("DataLibraryHelp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DataLibraryNameNotBeEmpty() As String
            Get
                Return ResourceManager.GetString("DataLibraryNameNotBeEmpty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DataLibraryPathIsEmpty() As String
            Get
                Return ResourceManager.GetString("DataLibraryPathIsEmpty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DataPath() As String
            Get
                Return ResourceManager.GetString("DataPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DataSheet() As String
            Get
                Return ResourceManager.GetString("DataSheet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DataWillBeSavedToTheHyDrawLibraryClickOKToContinue() As String
            Get
                Return ResourceManager.GetString("DataWillBeSavedToTheHyDrawLibraryClickOKToContinue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DateTime() As String
            Get
                Return ResourceManager.GetString("DateTime", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DaysExceeded() As String
            Get
                Return ResourceManager.GetString("DaysExceeded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DaysLeft() As String
            Get
                Return ResourceManager.GetString("DaysLeft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DDraftingContent() As String
            Get
                Return ResourceManager.GetString("DDraftingContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DefaultSymbolForAutomaticInsertionOnEnvelope() As String
            Get
                Return ResourceManager.GetString("DefaultSymbolForAutomaticInsertionOnEnvelope", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DefineMoreCriteria() As String
            Get
                Return ResourceManager.GetString("DefineMoreCriteria", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Delete() As String
            Get
                Return ResourceManager.GetString("Delete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteDisplayFormat() As String
            Get
                Return ResourceManager.GetString("DeleteDisplayFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteFolder() As String
            Get
                Return ResourceManager.GetString("DeleteFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteFunction() As String
            Get
                Return ResourceManager.GetString("DeleteFunction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteMasterPortSymbols() As String
            Get
                Return ResourceManager.GetString("DeleteMasterPortSymbols", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteMasterSubSystem() As String
            Get
                Return ResourceManager.GetString("DeleteMasterSubSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteMasterSymbols() As String
            Get
                Return ResourceManager.GetString("DeleteMasterSymbols", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeletePort() As String
            Get
                Return ResourceManager.GetString("DeletePort", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteSelectedItem() As String
            Get
                Return ResourceManager.GetString("DeleteSelectedItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteSelectedItem_ToolTip() As String
            Get
                Return ResourceManager.GetString("DeleteSelectedItem_ToolTip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteSubsystem() As String
            Get
                Return ResourceManager.GetString("DeleteSubsystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteSymb() As String
            Get
                Return ResourceManager.GetString("DeleteSymb", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteSymbol() As String
            Get
                Return ResourceManager.GetString("DeleteSymbol", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteSymbolContent() As String
            Get
                Return ResourceManager.GetString("DeleteSymbolContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteTheSelectedFolder() As String
            Get
                Return ResourceManager.GetString("DeleteTheSelectedFolder", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteUnusedPropertiesAndDisplayFormats() As String
            Get
                Return ResourceManager.GetString("DeleteUnusedPropertiesAndDisplayFormats", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Delivery() As String
            Get
                Return ResourceManager.GetString("Delivery", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DemoSchematic() As String
            Get
                Return ResourceManager.GetString("DemoSchematic", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Description() As String
            Get
                Return ResourceManager.GetString("Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DescriptionPane() As String
            Get
                Return ResourceManager.GetString("DescriptionPane", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Descriptions() As String
            Get
                Return ResourceManager.GetString("Descriptions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Design() As String
            Get
                Return ResourceManager.GetString("Design", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DesignData() As String
            Get
                Return ResourceManager.GetString("DesignData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DesignJobs() As String
            Get
                Return ResourceManager.GetString("DesignJobs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DesignNote() As String
            Get
                Return ResourceManager.GetString("DesignNote", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DesignNoteList() As String
            Get
                Return ResourceManager.GetString("DesignNoteList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DesignNotes() As String
            Get
                Return ResourceManager.GetString("DesignNotes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DesignParameters() As String
            Get
                Return ResourceManager.GetString("DesignParameters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DesignReport() As String
            Get
                Return ResourceManager.GetString("DesignReport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DesignRequirements() As String
            Get
                Return ResourceManager.GetString("DesignRequirements", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DesignUnit() As String
            Get
                Return ResourceManager.GetString("DesignUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DestinationSheet() As String
            Get
                Return ResourceManager.GetString("DestinationSheet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Diameter() As String
            Get
                Return ResourceManager.GetString("Diameter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Direction() As String
            Get
                Return ResourceManager.GetString("Direction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DiscardChanges() As String
            Get
                Return ResourceManager.GetString("DiscardChanges", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Displacement() As String
            Get
                Return ResourceManager.GetString("Displacement", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplacementUnit() As String
            Get
                Return ResourceManager.GetString("DisplacementUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Display() As String
            Get
                Return ResourceManager.GetString("Display", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplayAlternateUnit() As String
            Get
                Return ResourceManager.GetString("DisplayAlternateUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplayAssemblyID() As String
            Get
                Return ResourceManager.GetString("DisplayAssemblyID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplayFormat() As String
            Get
                Return ResourceManager.GetString("DisplayFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplayFormats() As String
            Get
                Return ResourceManager.GetString("DisplayFormats", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplayFormatSettings() As String
            Get
                Return ResourceManager.GetString("DisplayFormatSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplayInDrawing() As String
            Get
                Return ResourceManager.GetString("DisplayInDrawing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplayInUpperCase() As String
            Get
                Return ResourceManager.GetString("DisplayInUpperCase", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplayName() As String
            Get
                Return ResourceManager.GetString("DisplayName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplayNameShouldNotBeBlank() As String
            Get
                Return ResourceManager.GetString("DisplayNameShouldNotBeBlank", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplaySetting() As String
            Get
                Return ResourceManager.GetString("DisplaySetting", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplayText() As String
            Get
                Return ResourceManager.GetString("DisplayText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplayUnit() As String
            Get
                Return ResourceManager.GetString("DisplayUnit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplayWithColumnHeader() As String
            Get
                Return ResourceManager.GetString("DisplayWithColumnHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplayWithPropertyValue() As String
            Get
                Return ResourceManager.GetString("DisplayWithPropertyValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DispText() As String
            Get
                Return ResourceManager.GetString("DispText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DispTextContent() As String
            Get
                Return ResourceManager.GetString("DispTextContent", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DispTextTitle() As String
            Get
                Return ResourceManager.GetString("DispTextTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DistanceBetweenLines() As String
            Get
                Return ResourceManager.GetString("DistanceBetweenLines", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DistanceFromMainPortX() As String
            Get
                Return ResourceManager.GetString("DistanceFromMainPortX", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Docs() As String
            Get
                Return ResourceManager.GetString("Docs", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DocumentCategory() As String
            Get
                Return ResourceManager.GetString("DocumentCategory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Documentid() As String
            Get
                Return ResourceManager.GetString("Documentid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Documents() As String
            Get
                Return ResourceManager.GetString("Documents", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DocumentSettings() As String
            Get
                Return ResourceManager.GetString("DocumentSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DocumentsIncluded() As String
            Get
                Return ResourceManager.GetString("DocumentsIncluded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoesnotExistInQuickmanifoldsComCavityLibrary() As String
            Get
                Return ResourceManager.GetString("DoesnotExistInQuickmanifoldsComCavityLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoesNotExistInQuickManifoldsLibrary() As String
            Get
                Return ResourceManager.GetString("DoesNotExistInQuickManifoldsLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoesNotExistInYourMdtoolsLibrary() As String
            Get
                Return ResourceManager.GetString("DoesNotExistInYourMdtoolsLibrary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoesNotExistsInTheLibraryOrNoSymboIIsLinkedWithIt() As String
            Get
                Return ResourceManager.GetString("DoesNotExistsInTheLibraryOrNoSymboIIsLinkedWithIt", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoNotHaveCavityFootprintPropertyAndNotIncludedInTheManifold() As String
            Get
                Return ResourceManager.GetString("DoNotHaveCavityFootprintPropertyAndNotIncludedInTheManifold", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoNotHaveCavityFootprintPropertySoTheyAreNotIncludedInTheManifold() As String
            Get
                Return ResourceManager.GetString("DoNotHaveCavityFootprintPropertySoTheyAreNotIncludedInTheManifold", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DonotShowAgain() As String
            Get
                Return ResourceManager.GetString("DonotShowAgain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DontShowAgain() As String
            Get
                Return ResourceManager.GetString("DontShowAgain", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dot() As String
            Get
                Return ResourceManager.GetString("Dot", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DotConn() As String
            Get
                Return ResourceManager.GetString("DotConn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DotSize() As String
            Get
                Return ResourceManager.GetString("DotSize", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DotSizeCannotBeBlank() As String
            Get
                Return ResourceManager.GetString("DotSizeCannotBeBlank", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DotSizeShouldBeGreaterThanZero() As String
            Get
                Return ResourceManager.GetString("DotSizeShouldBeGreaterThanZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DotSizeShouldBeNumeric() As String
            Get
                Return ResourceManager.GetString("DotSizeShouldBeNumeric", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DotSizeShouldBeNumericValue() As String
            Get
                Return ResourceManager.GetString("DotSizeShouldBeNumericValue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DotSizeShouldNotBeZero() As String
            Get
                Return ResourceManager.GetString("DotSizeShouldNotBeZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoubleClickOrDragAndDropSymbolToInsert() As String
            Get
                Return ResourceManager.GetString("DoubleClickOrDragAndDropSymbolToInsert", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoubleClickOrDragAndDropToInsert() As String
            Get
                Return ResourceManager.GetString("DoubleClickOrDragAndDropToInsert", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoubleClickTheBlankCellToEdit() As String
            Get
                Return ResourceManager.GetString("DoubleClickTheBlankCellToEdit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Down() As String
            Get
                Return ResourceManager.GetString("Down", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DownloadFiles() As String
            Get
                Return ResourceManager.GetString("DownloadFiles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DownloadingListOfSymbols() As String
            Get
                Return ResourceManager.GetString("DownloadingListOfSymbols", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DownloadingModelProperties() As String
            Get
                Return ResourceManager.GetString("DownloadingModelProperties", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DownloadingModelPropertiesPleaseWait() As String
            Get
                Return ResourceManager.GetString("DownloadingModelPropertiesPleaseWait", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoYouWantToContinue() As String
            Get
                Return ResourceManager.GetString("DoYouWantToContinue", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoYouWantToExcludeAccessoriesFromPartsList() As String
            Get
                Return ResourceManager.GetString("DoYouWantToExcludeAccessoriesFromPartsList", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoYouWantToImportSettingFiles() As String
            Get
                Return ResourceManager.GetString("DoYouWantToImportSettingFiles", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoYouWantToPopulate() As String
            Get
                Return ResourceManager.GetString("DoYouWantToPopulate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoYouWantToReplaceAll() As String
            Get
                Return ResourceManager.GetString("DoYouWantToReplaceAll", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoYouWantToSearchForModelCode() As String
            Get
                Return ResourceManager.GetString("DoYouWantToSearchForModelCode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoYouWantToSearchUsingModelCode() As String
            Get
                Return ResourceManager.GetString("DoYouWantToSearchUsingModelCode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoYouWantToUpdateTheCavityNameInTheDrawing() As String
            Get
                Return ResourceManager.GetString("DoYouWantToUpdateTheCavityNameInTheDrawing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoYouWantToUpdateTheCavityNameInTheDrawingAlso() As String
            Get
                Return ResourceManager.GetString("DoYouWantToUpdateTheCavityNameInTheDrawingAlso", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoYouWantToUpdateTheDrawing() As String
            Get
                Return ResourceManager.GetString("DoYouWantToUpdateTheDrawing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoYouWantToUseCurrentBalloonType() As String
            Get
                Return ResourceManager.GetString("DoYouWantToUseCurrentBalloonType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoYouWantToUseDiffrentBalloonForHose() As String
            Get
                Return ResourceManager.GetString("DoYouWantToUseDiffrentBalloonForHose", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoYouWantToUseDiffrentBalloonStyleForSubSystems() As String
            Get
                Return ResourceManager.GetString("DoYouWantToUseDiffrentBalloonStyleForSubSystems", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Drain() As String
            Get
                Return ResourceManager.GetString("Drain", resourceCulture)
            End Get
        End Property

    End Module
End Namespace
