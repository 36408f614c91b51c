Namespace RalvoVo
Partial Module HyDrawCADLocalization

    '''<summary>
    '''  Looks up a localized string similar to There is some issue with Microsoft Office. Please repair manually to export smoothly!.
    '''</summary>
    Friend ReadOnly Property ThereIsSomeIssueWithMicrosoftOfficePleaseRepairManuallyToExportSmoothly() As String
        Get
            Return ResourceManager.GetString("ThereIsSomeIssueWithMicrosoftOfficePleaseRepairManuallyToExportSmoothly", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to There&apos;s no job to display.
    '''</summary>
    Friend ReadOnly Property TheresNoJobToDisplay() As String
        Get
            Return ResourceManager.GetString("TheresNoJobToDisplay", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to The schematic has been updated successfully..
    '''</summary>
    Friend ReadOnly Property TheSchematicHasBeenUpdatedSuccessfully() As String
        Get
            Return ResourceManager.GetString("TheSchematicHasBeenUpdatedSuccessfully", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to The selected symbol is used in multiple libraries. Editing the symbol will automatically update all the references..
    '''</summary>
    Friend ReadOnly Property TheSelectedSymbolIsUsedInMultipleLibrariesEditingTheSymbolWillAutomaticallyUpdateAllTheReferences() As String
        Get
            Return ResourceManager.GetString("TheSelectedSymbolIsUsedInMultipleLibrariesEditingTheSymbolWillAutomaticallyUpdateAllTh" &
                    "eReferences", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to The symbol does not exist in your corporate library.
    '''</summary>
    Friend ReadOnly Property TheSymbolDoesnotExistInYourCorporateLibrary() As String
        Get
            Return ResourceManager.GetString("TheSymbolDoesnotExistInYourCorporateLibrary", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to The symbol does not exists in your library.
    '''</summary>
    Friend ReadOnly Property TheSymbolDoesnotExistInYourLibrary() As String
        Get
            Return ResourceManager.GetString("TheSymbolDoesnotExistInYourLibrary", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to The symbol does not exists in your local library.
    '''</summary>
    Friend ReadOnly Property TheSymbolDoesnotExistInYourLocalLibrary() As String
        Get
            Return ResourceManager.GetString("TheSymbolDoesnotExistInYourLocalLibrary", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to The Transfer Request has been created and saved in the file.
    '''</summary>
    Friend ReadOnly Property TheTransferRequestHasBeenCreatedAndSavedInTheFile() As String
        Get
            Return ResourceManager.GetString("TheTransferRequestHasBeenCreatedAndSavedInTheFile", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Third Angle.
    '''</summary>
    Friend ReadOnly Property ThirdAngle() As String
        Get
            Return ResourceManager.GetString("ThirdAngle", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to This delivery period doesn&apos;t include plating and shipping time.
    '''</summary>
    Friend ReadOnly Property ThisDeliveryPeriodDoesntIncludePlatingAndShippingTime() As String
        Get
            Return ResourceManager.GetString("ThisDeliveryPeriodDoesntIncludePlatingAndShippingTime", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to This Month.
    '''</summary>
    Friend ReadOnly Property ThisMonth() As String
        Get
            Return ResourceManager.GetString("ThisMonth", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to This will restore all the default Line Properties.
    '''</summary>
    Friend ReadOnly Property ThisWillRestoreAllTheDefaultLineProperties() As String
        Get
            Return ResourceManager.GetString("ThisWillRestoreAllTheDefaultLineProperties", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to This will Restore all the Default units.
    '''</summary>
    Friend ReadOnly Property ThisWillRestoreAllTheDefaultUnits() As String
        Get
            Return ResourceManager.GetString("ThisWillRestoreAllTheDefaultUnits", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to This Year.
    '''</summary>
    Friend ReadOnly Property ThisYear() As String
        Get
            Return ResourceManager.GetString("ThisYear", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Threaded Bolt Hole.
    '''</summary>
    Friend ReadOnly Property ThreadedBoltHole() As String
        Get
            Return ResourceManager.GetString("ThreadedBoltHole", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Threaded Ports.
    '''</summary>
    Friend ReadOnly Property ThreadedPorts() As String
        Get
            Return ResourceManager.GetString("ThreadedPorts", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Thru Hole.
    '''</summary>
    Friend ReadOnly Property ThruHole() As String
        Get
            Return ResourceManager.GetString("ThruHole", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Time Unit.
    '''</summary>
    Friend ReadOnly Property TimeUnit() As String
        Get
            Return ResourceManager.GetString("TimeUnit", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Title.
    '''</summary>
    Friend ReadOnly Property Title() As String
        Get
            Return ResourceManager.GetString("Title", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Title Block.
    '''</summary>
    Friend ReadOnly Property TitleBlock() As String
        Get
            Return ResourceManager.GetString("TitleBlock", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Title Block Information.
    '''</summary>
    Friend ReadOnly Property TitleBlockInformation() As String
        Get
            Return ResourceManager.GetString("TitleBlockInformation", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Title Block is not assigned for .
    '''</summary>
    Friend ReadOnly Property TitleBlockIsNotAssignedFor() As String
        Get
            Return ResourceManager.GetString("TitleBlockIsNotAssignedFor", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Title Block Name and Border Name cannot be same.
    '''</summary>
    Friend ReadOnly Property TitleBlockNameAndBorderNameCannotBeSame() As String
        Get
            Return ResourceManager.GetString("TitleBlockNameAndBorderNameCannotBeSame", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Title Block Settings.
    '''</summary>
    Friend ReadOnly Property TitleBlockSettings() As String
        Get
            Return ResourceManager.GetString("TitleBlockSettings", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to To borrow a license, select a license and then click borrow. To return a license in use, select the borrowed license and click return..
    '''</summary>
    Friend ReadOnly Property ToBorrowALicenseSelectALicenseAndThenClickBorrowToReturnALicenseSelectTheBorrowedLicenseAndClickReturn() As String
        Get
            Return ResourceManager.GetString("ToBorrowALicenseSelectALicenseAndThenClickBorrowToReturnALicenseSelectTheBorrowedLicens" &
                    "eAndClickReturn", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to To buy more credit please contact.
    '''</summary>
    Friend ReadOnly Property ToBuyMoreCreditPleaseContactAdmin_QuickmanifoldsCom() As String
        Get
            Return ResourceManager.GetString("ToBuyMoreCreditPleaseContactAdmin@QuickmanifoldsCom", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to &quot;To cancel the command click Cancel&quot;.
    '''</summary>
    Friend ReadOnly Property ToCancelTheCommandClickCancel() As String
        Get
            Return ResourceManager.GetString("ToCancelTheCommandClickCancel", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to To change your design unit go to.
    '''</summary>
    Friend ReadOnly Property ToChangeYourDesignUnitGoTo() As String
        Get
            Return ResourceManager.GetString("ToChangeYourDesignUnitGoTo", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to To complete the transfer process:\t
    '''ÿ\tUpdate the following in the schematic to establish connectivity with the hydraulic system: Outer border tag details and attributes.\t
    '''ÿ\tImport the following data from Excel to update the system: Tubes, rotating fittings, grooved pipe fittings, elbows, flanges and clamps.\t
    '''ÿ\tImport the following data from Excel to the schematic directly to ensure complete transfer: Threaded fittings, welded fittings, flanges and clam [rest of string was truncated]&quot;;.
    '''</summary>
    Friend ReadOnly Property ToCompleteTheTransferProcess() As String
        Get
            Return ResourceManager.GetString("ToCompleteTheTransferProcess", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to To discard changes click OK.
    '''</summary>
    Friend ReadOnly Property ToDiscardChangesClickOK() As String
        Get
            Return ResourceManager.GetString("ToDiscardChangesClickOK", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to To Display.
    '''</summary>
    Friend ReadOnly Property ToDisplay() As String
        Get
            Return ResourceManager.GetString("ToDisplay", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to To Over Ride The Component Tolerance In Options.
    '''</summary>
    Friend ReadOnly Property ToInOptions() As String
        Get
            Return ResourceManager.GetString("ToInOptions", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Tolerance.
    '''</summary>
    Friend ReadOnly Property Tolerance() As String
        Get
            Return ResourceManager.GetString("Tolerance", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to To migrate the settings from the previous release to HydrawCAD, this will overwrite the HydrawCAD 2021 default installation settings?.
    '''</summary>
    Friend ReadOnly Property ToMigrateTheSettingsFromThePreviousReleaseToHydrawCADThisWillOverwriteTheHydrawCAD2021DefaultInstallationSettings() As String
        Get
            Return ResourceManager.GetString("ToMigrateTheSettingsFromThePreviousReleaseToHydrawCADThisWillOverwriteTheHydrawCAD2021De" &
                    "faultInstallationSettings", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Toolstrip1.
    '''</summary>
    Friend ReadOnly Property Toolstrip1() As String
        Get
            Return ResourceManager.GetString("Toolstrip1", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Top.
    '''</summary>
    Friend ReadOnly Property Top() As String
        Get
            Return ResourceManager.GetString("Top", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Top Align.
    '''</summary>
    Friend ReadOnly Property TopAlign() As String
        Get
            Return ResourceManager.GetString("TopAlign", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Torque Unit.
    '''</summary>
    Friend ReadOnly Property TorqueUnit() As String
        Get
            Return ResourceManager.GetString("TorqueUnit", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to To save changes click OK.
    '''</summary>
    Friend ReadOnly Property ToSaveChangesClickOK() As String
        Get
            Return ResourceManager.GetString("ToSaveChangesClickOK", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Total.
    '''</summary>
    Friend ReadOnly Property Total() As String
        Get
            Return ResourceManager.GetString("Total", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Total Number Of Working ports.
    '''</summary>
    Friend ReadOnly Property TotalNumberOfWorkingPorts() As String
        Get
            Return ResourceManager.GetString("TotalNumberOfWorkingPorts", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to To use this command.
    '''</summary>
    Friend ReadOnly Property ToUseThisCommand() As String
        Get
            Return ResourceManager.GetString("ToUseThisCommand", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Transfer.
    '''</summary>
    Friend ReadOnly Property Transfer() As String
        Get
            Return ResourceManager.GetString("Transfer", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Trial license is activated on the server. You cannot borrow a trial license..
    '''</summary>
    Friend ReadOnly Property TrialLicenseIsActivatedOnTheServerYouCannotBorrowATrialLicense() As String
        Get
            Return ResourceManager.GetString("TrialLicenseIsActivatedOnTheServerYouCannotBorrowATrialLicense", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Trial ends in {0} days. Register now to activate your software! Activation is quick and easy..
    '''</summary>
    Friend ReadOnly Property TrialMsg() As String
        Get
            Return ResourceManager.GetString("TrialMsg", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Try Again.
    '''</summary>
    Friend ReadOnly Property TryAgain() As String
        Get
            Return ResourceManager.GetString("TryAgain", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Try HydrawCAD 2021.
    '''</summary>
    Friend ReadOnly Property TryHydrawCAD2021() As String
        Get
            Return ResourceManager.GetString("TryHydrawCAD2021", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Tube.
    '''</summary>
    Friend ReadOnly Property Tube() As String
        Get
            Return ResourceManager.GetString("Tube", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to 2D Drafting.
    '''</summary>
    Friend ReadOnly Property TwoDDrafting() As String
        Get
            Return ResourceManager.GetString("TwoDDrafting", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Two or more connectors have same line ID.
    '''</summary>
    Friend ReadOnly Property TwoOrMoreConnectorsHaveSameLineID() As String
        Get
            Return ResourceManager.GetString("TwoOrMoreConnectorsHaveSameLineID", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Two or more same solenoid Ids cannot be added to a single symbol..
    '''</summary>
    Friend ReadOnly Property TwoOrMoreSameSolenoidIdsCannotBeAddedToASingleSymbol() As String
        Get
            Return ResourceManager.GetString("TwoOrMoreSameSolenoidIdsCannotBeAddedToASingleSymbol", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Type.
    '''</summary>
    Friend ReadOnly Property Type() As String
        Get
            Return ResourceManager.GetString("Type", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to connect to the server. Probable causes are: \r\n\r\n   1. You are not connected to the internet. \r\n   2. Proxy settings are required/invalid. \r\n   3. The server is encountering problems. .
    '''</summary>
    Friend ReadOnly Property UnableToConnectToFluidpowertoolsComServerProbableCausesAre1___YouAreNotConnectedToTheInternet2___ProxySettingsAreRequiredInvalid3___TheServerIsEncounteringProblems() As String
        Get
            Return ResourceManager.GetString("UnableToConnectToFluidpowertoolsComServerProbableCausesAre1" & ChrW(160) & ChrW(160) & ChrW(160) & "YouAreNotCo" &
                    "nnectedToTheInternet2" & ChrW(160) & ChrW(160) & ChrW(160) & "ProxySettingsAreRequiredInvalid3" & ChrW(160) & ChrW(160) & ChrW(160) & "TheServerIsEncounter" &
                    "ingProblems", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to connect to the server. Your system clock time exceeds maximum allowed clock skew (5 minutes) is allowed. Please make sure that the system is set to the correct time zone and the system clock is set to the correct time. You may check the Internet to find the correct time or contact your IT administrator..
    '''</summary>
    Friend ReadOnly Property UnableToConnectToFluidpowertoolsComServerYourSystemClockTimeExceedsMaximumAllowedClockSkew5MinutesIsAllowedPleaseMakeSureThatTheSystemIsSetToTheCorrectTimeZoneAndTheSystemClockIsSetToTheCorrectTimeYouMayCheckTheInternetToFindTheCorrectTimeOrContactYourITAdministrator() As String
        Get
            Return ResourceManager.GetString("UnableToConnectToFluidpowertoolsComServerYourSystemClockTimeExceedsMaximumAllowedClockS" &
                    "kew5MinutesIsAllowedPleaseMakeSureThatTheSystemIsSetToTheCorrectTimeZoneAndTheSy" &
                    "stemClockIsSetToTheCorrectTimeYouMayCheckTheInternetToFindTheCorrectTimeOrConta" &
                    "ctYourITAdministrator", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to connect to Fluidpowertools Server.
    '''</summary>
    Friend ReadOnly Property UnableToConnectToFluidpowertoolsServer() As String
        Get
            Return ResourceManager.GetString("UnableToConnectToFluidpowertoolsServer", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to connect to Quickmanifolds Server.
    '''</summary>
    Friend ReadOnly Property UnableToConnectToQuickManifoldsServer() As String
        Get
            Return ResourceManager.GetString("UnableToConnectToQuickManifoldsServer", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to connect to Quickmanifolds Server. Check your connection settings for proxy settings (Quickmanifolds > Connection Settings)..
    '''</summary>
    Friend ReadOnly Property UnableToConnectToQuickmanifoldsServerCheckYourConnectionSettingsForProxySettingsQuickmanifolds_ConnectionSettings() As String
        Get
            Return ResourceManager.GetString("UnableToConnectToQuickmanifoldsServerCheckYourConnectionSettingsForProxySettingsQuickma" &
                    "nifolds>ConnectionSettings", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to connect to quickmanifolds server. Connection timeout..
    '''</summary>
    Friend ReadOnly Property UnableToConnectToQuickmanifoldsServerConnectionTimeout() As String
        Get
            Return ResourceManager.GetString("UnableToConnectToQuickmanifoldsServerConnectionTimeout", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to connect to quickmanifolds server. Probable causes are: \r\n\r\n   1. Invalid user name or password, Please verify that your user name and password are correct.\r\n        (Warning: 5 unsuccessful attempts would lock your account) \r\n   2. Your system clock time exceeds maximum allowed clock skew (5 minutes) is allowed. Please make\r\n        sure that the system is set to the correct time zone and the system clock is set to the correct\r\n        time. You may check the Internet to find the correct time or contact your IT administrator..
    '''</summary>
    Friend ReadOnly Property UnableToConnectToQuickmanifoldsServerProbableCausesAre1___InvalidUserNameOrPasswordPleaseVerifyThatYourUserNameAndPasswordAreCorrectWarning5UnsuccessfulAttemptsWouldLockYourAccount2___YourSystemClockTimeExceedsMaximumAllowedClockSkew5MinutesIsAllowedPleaseMakeSureThatTheSystemIsSetToTheCorrectTimeZoneAndTheSystemClockIsSetToTheCorrectTimeYouMayCheckTheInternetToFindTheCorrectTimeOrContactYourITAdministrator() As String
        Get
            Return ResourceManager.GetString("UnableToConnectToQuickmanifoldsServerProbableCausesAre1" & ChrW(160) & ChrW(160) & ChrW(160) & "InvalidUserName" &
                    "OrPasswordPleaseVerifyThatYourUserNameAndPasswordAreCorrectWarning5Unsuccessful" &
                    "AttemptsWouldLockYourAccount2" & ChrW(160) & ChrW(160) & ChrW(160) & "YourSystemClockTimeExceedsMaximum" &
                    "AllowedClockSkew5MinutesIsAllowedPleaseMakeSureThatTheSystemIsSetToTheCorrectTi" &
                    "meZoneAndTheSystemClockIsSetToTheCorrectTimeYouMayCheckTheInternetToFindTheCorr" &
                    "ectTimeOrContactYourITAdministrator", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to connect to Quickmanifolds Server. Probable causes are: \r\n\r\n   1. You are not connected to the internet. \r\n   2. Proxy settings are required/invalid. \r\n   3. The server is encountering problems. .
    '''</summary>
    Friend ReadOnly Property UnableToConnectToQuickmanifoldsServerProbableCausesAre1___YouAreNotConnectedToTheInternet2___ProxySettingsAreRequiredInvalid3___TheServerIsEncounteringProblems() As String
        Get
            Return ResourceManager.GetString("UnableToConnectToQuickmanifoldsServerProbableCausesAre1" & ChrW(160) & ChrW(160) & ChrW(160) & "YouAreNotConnec" &
                    "tedToTheInternet2" & ChrW(160) & ChrW(160) & ChrW(160) & "ProxySettingsAreRequiredInvalid3" & ChrW(160) & ChrW(160) & ChrW(160) & "TheServerIsEncounteringP" &
                    "roblems", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to connect to the server.\r\nFollowing errors occurred while connecting to the server: \r\n.
    '''</summary>
    Friend ReadOnly Property UnableToConnectToTheFluidpowertoolsComServerMakeSureThat1YouAreConnectedToTheInternet2YourHydrawInternetConnectionSettingsAreCorrect() As String
        Get
            Return ResourceManager.GetString("UnableToConnectToTheFluidpowertoolsComServerMakeSureThat1YouAreConnectedToTheInternet2Yo" &
                    "urHydrawInternetConnectionSettingsAreCorrect", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to connect to the server.\r\nFollowing error occurred while connecting to the server: \r\n.
    '''</summary>
    Friend ReadOnly Property UnableToConnectToTheServerFollowingErrorOccurredWhileConnectingToTheServer() As String
        Get
            Return ResourceManager.GetString("UnableToConnectToTheServerFollowingErrorOccurredWhileConnectingToTheServer", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to fetch cavities availability from mdtools cavity library..
    '''</summary>
    Friend ReadOnly Property UnableToFetchCavitiesAvailabilityFromMdtoolsCavityLibrary() As String
        Get
            Return ResourceManager.GetString("UnableToFetchCavitiesAvailabilityFromMdtoolsCavityLibrary", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to fetch cavities availability in quickmanifolds cavity library..
    '''</summary>
    Friend ReadOnly Property UnableToFetchCavitiesAvailabilityInQuickmanifoldsCavityLibrary() As String
        Get
            Return ResourceManager.GetString("UnableToFetchCavitiesAvailabilityInQuickmanifoldsCavityLibrary", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to find two port cavities for Orifices from mdtools library..
    '''</summary>
    Friend ReadOnly Property UnableToFindTwoPortCavitiesForOrificesFromMdtoolsLibrary() As String
        Get
            Return ResourceManager.GetString("UnableToFindTwoPortCavitiesForOrificesFromMdtoolsLibrary", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to open drawing.
    '''</summary>
    Friend ReadOnly Property UnableToOpenDrawing() As String
        Get
            Return ResourceManager.GetString("UnableToOpenDrawing", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to open mail client.
    '''</summary>
    Friend ReadOnly Property UnableToOpenMailClient() As String
        Get
            Return ResourceManager.GetString("UnableToOpenMailClient", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to populate drill tools in input. Please check the specified library path..
    '''</summary>
    Friend ReadOnly Property UnableToPopulateDrillToolsInInputPleaseCheckTheSpecifiedLibraryPath() As String
        Get
            Return ResourceManager.GetString("UnableToPopulateDrillToolsInInputPleaseCheckTheSpecifiedLibraryPath", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to populate material and sections in input. Please check the specified library path..
    '''</summary>
    Friend ReadOnly Property UnableToPopulateMaterialXSectionsInInputPleaseCheckTheSpecifiedLibraryPath() As String
        Get
            Return ResourceManager.GetString("UnableToPopulateMaterialXSectionsInInputPleaseCheckTheSpecifiedLibraryPath", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to read design parameters from mdtools library. Please check the specified library path..
    '''</summary>
    Friend ReadOnly Property UnableToReadDesignParametersFromMdtoolsLibraryPleaseCheckTheSpecifiedLibraryPath() As String
        Get
            Return ResourceManager.GetString("UnableToReadDesignParametersFromMdtoolsLibraryPleaseCheckTheSpecifiedLibraryPath", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unable to verify cavities from mdtools cavity library. Please check the library path specified in input dialog is valid..
    '''</summary>
    Friend ReadOnly Property UnableToVerifyCavitiesFromMdtoolsCavityLibraryPleaseCheckTheLibraryPathSpecified() As String
        Get
            Return ResourceManager.GetString("UnableToVerifyCavitiesFromMdtoolsCavityLibraryPleaseCheckTheLibraryPathSpecified", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unconnected Connection Lines.
    '''</summary>
    Friend ReadOnly Property UnconnectedConnectionLines() As String
        Get
            Return ResourceManager.GetString("UnconnectedConnectionLines", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unconnected Port.
    '''</summary>
    Friend ReadOnly Property UnconnectedPort() As String
        Get
            Return ResourceManager.GetString("UnconnectedPort", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unit.
    '''</summary>
    Friend ReadOnly Property Unit() As String
        Get
            Return ResourceManager.GetString("Unit", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unit Category.
    '''</summary>
    Friend ReadOnly Property UnitCategory() As String
        Get
            Return ResourceManager.GetString("UnitCategory", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unit Converter.
    '''</summary>
    Friend ReadOnly Property UnitConverter() As String
        Get
            Return ResourceManager.GetString("UnitConverter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unit Conveter.
    '''</summary>
    Friend ReadOnly Property UnitConveter() As String
        Get
            Return ResourceManager.GetString("UnitConveter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unit in Inches.
    '''</summary>
    Friend ReadOnly Property UnitInches() As String
        Get
            Return ResourceManager.GetString("UnitInches", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unit in Millimeters.
    '''</summary>
    Friend ReadOnly Property UnitMillimeters() As String
        Get
            Return ResourceManager.GetString("UnitMillimeters", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Units.
    '''</summary>
    Friend ReadOnly Property Units() As String
        Get
            Return ResourceManager.GetString("Units", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Units are not updated. Reset Units from Hydraw Options..
    '''</summary>
    Friend ReadOnly Property UnitsAreNotUpdatedResetUnitsFromHydrawOptions() As String
        Get
            Return ResourceManager.GetString("UnitsAreNotUpdatedResetUnitsFromHydrawOptions", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Universal Line.
    '''</summary>
    Friend ReadOnly Property UniversalLine() As String
        Get
            Return ResourceManager.GetString("UniversalLine", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Unstack.
    '''</summary>
    Friend ReadOnly Property Unstack() As String
        Get
            Return ResourceManager.GetString("Unstack", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Up.
    '''</summary>
    Friend ReadOnly Property Up() As String
        Get
            Return ResourceManager.GetString("Up", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update.
    '''</summary>
    Friend ReadOnly Property Update() As String
        Get
            Return ResourceManager.GetString("Update", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update All.
    '''</summary>
    Friend ReadOnly Property UpdateAll() As String
        Get
            Return ResourceManager.GetString("UpdateAll", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update Balloon.
    '''</summary>
    Friend ReadOnly Property UpdateBalloon() As String
        Get
            Return ResourceManager.GetString("UpdateBalloon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update Completed.
    '''</summary>
    Friend ReadOnly Property UpdateCompleted() As String
        Get
            Return ResourceManager.GetString("UpdateCompleted", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update Component Code.
    '''</summary>
    Friend ReadOnly Property UpdateComponentCode() As String
        Get
            Return ResourceManager.GetString("UpdateComponentCode", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update Content.
    '''</summary>
    Friend ReadOnly Property UpdateContent() As String
        Get
            Return ResourceManager.GetString("UpdateContent", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update drawing.
    '''</summary>
    Friend ReadOnly Property UpdateDrawing() As String
        Get
            Return ResourceManager.GetString("UpdateDrawing", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update From Excel.
    '''</summary>
    Friend ReadOnly Property UpdateFromExcel() As String
        Get
            Return ResourceManager.GetString("UpdateFromExcel", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update From Library Manager Login.
    '''</summary>
    Friend ReadOnly Property UpdateFromExcelLogin() As String
        Get
            Return ResourceManager.GetString("UpdateFromExcelLogin", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update From Excel.
    '''</summary>
    Friend ReadOnly Property UpdateFromExcelRibbon() As String
        Get
            Return ResourceManager.GetString("UpdateFromExcelRibbon", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update From Library Manager.
    '''</summary>
    Friend ReadOnly Property UpdateFromExcelSettings() As String
        Get
            Return ResourceManager.GetString("UpdateFromExcelSettings", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update Function.
    '''</summary>
    Friend ReadOnly Property UpdateFunction() As String
        Get
            Return ResourceManager.GetString("UpdateFunction", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update Hose ID.
    '''</summary>
    Friend ReadOnly Property UpdateHoseID() As String
        Get
            Return ResourceManager.GetString("UpdateHoseID", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update Item ID.
    '''</summary>
    Friend ReadOnly Property UpdateItemID() As String
        Get
            Return ResourceManager.GetString("UpdateItemID", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update Parts List.
    '''</summary>
    Friend ReadOnly Property UpdatePartsList() As String
        Get
            Return ResourceManager.GetString("UpdatePartsList", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update Properties.
    '''</summary>
    Friend ReadOnly Property UpdateProperties() As String
        Get
            Return ResourceManager.GetString("UpdateProperties", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update property and display format definitions.
    '''</summary>
    Friend ReadOnly Property UpdatePropertyAndDisplayFormatDefinitions() As String
        Get
            Return ResourceManager.GetString("UpdatePropertyAndDisplayFormatDefinitions", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update property text.
    '''</summary>
    Friend ReadOnly Property UpdatePropertyText() As String
        Get
            Return ResourceManager.GetString("UpdatePropertyText", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update Solenoid Text.
    '''</summary>
    Friend ReadOnly Property UpdateSolenoidText() As String
        Get
            Return ResourceManager.GetString("UpdateSolenoidText", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update the properties of selected entities in the drawing to current version.
    '''</summary>
    Friend ReadOnly Property UpdateThePropertiesOfSelectedEntitiesInTheDrawingToCurrentVersion() As String
        Get
            Return ResourceManager.GetString("UpdateThePropertiesOfSelectedEntitiesInTheDrawingToCurrentVersion", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to update the properties values in to the symbol.
    '''</summary>
    Friend ReadOnly Property UpdateThePropertiesValuesInToTheSymbol() As String
        Get
            Return ResourceManager.GetString("UpdateThePropertiesValuesInToTheSymbol", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Update the symbol library using the Hydraw Library Manager. If you do not have access permissions to update the library, contact your system administrator..
    '''</summary>
    Friend ReadOnly Property UpdateTheSymbolLibraryUsingTheHydrawLibraryManagerIfYouDoNotHaveAccessPermissionsToUpdateTheLibraryContactYourSystemAdministrator() As String
        Get
            Return ResourceManager.GetString("UpdateTheSymbolLibraryUsingTheHydrawLibraryManagerIfYouDoNotHaveAccessPermissionsToUpdat" &
                    "eTheLibraryContactYourSystemAdministrator", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Updating.
    '''</summary>
    Friend ReadOnly Property Updating() As String
        Get
            Return ResourceManager.GetString("Updating", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Updating Component Accessories.
    '''</summary>
    Friend ReadOnly Property UpdatingComponentAccessories() As String
        Get
            Return ResourceManager.GetString("UpdatingComponentAccessories", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Updating Components.
    '''</summary>
    Friend ReadOnly Property UpdatingComponents() As String
        Get
            Return ResourceManager.GetString("UpdatingComponents", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Updating Hoses.
    '''</summary>
    Friend ReadOnly Property UpdatingHoses() As String
        Get
            Return ResourceManager.GetString("UpdatingHoses", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Updating Properties.
    '''</summary>
    Friend ReadOnly Property UpdatingProperties() As String
        Get
            Return ResourceManager.GetString("UpdatingProperties", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Updating System Accessories.
    '''</summary>
    Friend ReadOnly Property UpdatingSystemAccessories() As String
        Get
            Return ResourceManager.GetString("UpdatingSystemAccessories", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Updating the drawing.
    '''</summary>
    Friend ReadOnly Property UpdatingTheDrawing() As String
        Get
            Return ResourceManager.GetString("UpdatingTheDrawing", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to US.
    '''</summary>
    Friend ReadOnly Property US() As String
        Get
            Return ResourceManager.GetString("US", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to HydrawCAD Usage Terms &amp; Conditions.
    '''</summary>
    Friend ReadOnly Property UsageTermsANDConditions() As String
        Get
            Return ResourceManager.GetString("UsageTermsANDConditions", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Use AutoInsert.
    '''</summary>
    Friend ReadOnly Property UseAutoInsert() As String
        Get
            Return ResourceManager.GetString("UseAutoInsert", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Use Circuit Type.
    '''</summary>
    Friend ReadOnly Property UseCircuitType() As String
        Get
            Return ResourceManager.GetString("UseCircuitType", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Use construction port at angle.
    '''</summary>
    Friend ReadOnly Property UseConstructionPortAtAngle() As String
        Get
            Return ResourceManager.GetString("UseConstructionPortAtAngle", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Use Current Balloon Type.
    '''</summary>
    Friend ReadOnly Property UseCurrentBalloonType() As String
        Get
            Return ResourceManager.GetString("UseCurrentBalloonType", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Use Grid Square.
    '''</summary>
    Friend ReadOnly Property UseGridSquare() As String
        Get
            Return ResourceManager.GetString("UseGridSquare", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Use Gird Squre.
    '''</summary>
    Friend ReadOnly Property UseGridSqure() As String
        Get
            Return ResourceManager.GetString("UseGridSqure", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Use Maximum Diameter.
    '''</summary>
    Friend ReadOnly Property UseMaximumDiameter() As String
        Get
            Return ResourceManager.GetString("UseMaximumDiameter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Use Proxy Server.
    '''</summary>
    Friend ReadOnly Property UseProxyServer() As String
        Get
            Return ResourceManager.GetString("UseProxyServer", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to User Comment.
    '''</summary>
    Friend ReadOnly Property UserComment() As String
        Get
            Return ResourceManager.GetString("UserComment", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to The user manual file HydrawCAD 2021 User Manual.pdf is not found in the hydraw installation path. Would you like to reinstall hydrawcad?.
    '''</summary>
    Friend ReadOnly Property UserManualNotFound() As String
        Get
            Return ResourceManager.GetString("UserManualNotFound", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to User Name.
    '''</summary>
    Friend ReadOnly Property UserName() As String
        Get
            Return ResourceManager.GetString("UserName", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Use Spot Face Diameter.
    '''</summary>
    Friend ReadOnly Property UseSpotFaceDiameter() As String
        Get
            Return ResourceManager.GetString("UseSpotFaceDiameter", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Validating....
    '''</summary>
    Friend ReadOnly Property Validating() As String
        Get
            Return ResourceManager.GetString("Validating", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Validating Input.
    '''</summary>
    Friend ReadOnly Property ValidatingInput() As String
        Get
            Return ResourceManager.GetString("ValidatingInput", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Validating User.
    '''</summary>
    Friend ReadOnly Property ValidatingTheUser() As String
        Get
            Return ResourceManager.GetString("ValidatingTheUser", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Updating Properties...
    '''</summary>
    Friend ReadOnly Property ValidatingUser() As String
        Get
            Return ResourceManager.GetString("ValidatingUser", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Value.
    '''</summary>
    Friend ReadOnly Property Value() As String
        Get
            Return ResourceManager.GetString("Value", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Value should be Greater Than Zero.
    '''</summary>
    Friend ReadOnly Property ValueShouldBeGreaterThanZero() As String
        Get
            Return ResourceManager.GetString("ValueShouldBeGreaterThanZero", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Value should be numeric.
    '''</summary>
    Friend ReadOnly Property ValueShouldBeNumeric() As String
        Get
            Return ResourceManager.GetString("ValueShouldBeNumeric", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Valves.
    '''</summary>
    Friend ReadOnly Property Valves() As String
        Get
            Return ResourceManager.GetString("Valves", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Valves and Ports.
    '''</summary>
    Friend ReadOnly Property ValvesANDPorts() As String
        Get
            Return ResourceManager.GetString("ValvesANDPorts", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Valves/Ports.
    '''</summary>
    Friend ReadOnly Property ValvesPorts() As String
        Get
            Return ResourceManager.GetString("ValvesPorts", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Varies.
    '''</summary>
    Friend ReadOnly Property VariesS() As String
        Get
            Return ResourceManager.GetString("VariesS", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Velocity.
    '''</summary>
    Friend ReadOnly Property Velocity() As String
        Get
            Return ResourceManager.GetString("Velocity", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Version number.
    '''</summary>
    Friend ReadOnly Property VersionNumber() As String
        Get
            Return ResourceManager.GetString("VersionNumber", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Vertical.
    '''</summary>
    Friend ReadOnly Property Vertical() As String
        Get
            Return ResourceManager.GetString("Vertical", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Vertical Center Align.
    '''</summary>
    Friend ReadOnly Property VerticalCenterAlign() As String
        Get
            Return ResourceManager.GetString("VerticalCenterAlign", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Vertically.
    '''</summary>
    Friend ReadOnly Property Vertically() As String
        Get
            Return ResourceManager.GetString("Vertically", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Will email you the Authorization code within two working days from the date this activation request is received..
    '''</summary>
    Friend ReadOnly Property JalriVioWillEmailYouTheAuthorizationCodeWithinTwoWorkingDaysFromTheDateThisActivationRequestIsReceived() As String
        Get
            Return ResourceManager.GetString("JalriVioWillEmailYouTheAuthorizationCodeWithinTwoWorkingDaysFromTheDateThisActivationReq" &
                    "uestIsReceived", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to View DataSheet.
    '''</summary>
    Friend ReadOnly Property ViewDataSheet() As String
        Get
            Return ResourceManager.GetString("ViewDataSheet", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to File (*.txt)|*.txt.
    '''</summary>
    Friend ReadOnly Property ViewerFileTxt() As String
        Get
            Return ResourceManager.GetString("ViewerFileTxt", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Mdtools.
    '''</summary>
    Friend ReadOnly Property ViewerMdtools() As String
        Get
            Return ResourceManager.GetString("ViewerMdtools", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to View In A Text File.
    '''</summary>
    Friend ReadOnly Property ViewInATextFile() As String
        Get
            Return ResourceManager.GetString("ViewInATextFile", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to View Job Details.
    '''</summary>
    Friend ReadOnly Property ViewJobDetails() As String
        Get
            Return ResourceManager.GetString("ViewJobDetails", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to View Log.
    '''</summary>
    Friend ReadOnly Property ViewLog() As String
        Get
            Return ResourceManager.GetString("ViewLog", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to View Model Properties.
    '''</summary>
    Friend ReadOnly Property ViewModelProperties() As String
        Get
            Return ResourceManager.GetString("ViewModelProperties", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to View Sub System Model Properties.
    '''</summary>
    Friend ReadOnly Property ViewSubSystemModelProperties() As String
        Get
            Return ResourceManager.GetString("ViewSubSystemModelProperties", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Volume Unit.
    '''</summary>
    Friend ReadOnly Property VolumeUnit() As String
        Get
            Return ResourceManager.GetString("VolumeUnit", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Wall Thickness.
    '''</summary>
    Friend ReadOnly Property WallThickness() As String
        Get
            Return ResourceManager.GetString("WallThickness", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Wall Thickness Between .
    '''</summary>
    Friend ReadOnly Property WallThicknessBetween() As String
        Get
            Return ResourceManager.GetString("WallThicknessBetween", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Warning.
    '''</summary>
    Friend ReadOnly Property WarningTitle() As String
        Get
            Return ResourceManager.GetString("WarningTitle", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Weight.
    '''</summary>
    Friend ReadOnly Property Weight() As String
        Get
            Return ResourceManager.GetString("Weight", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to What Would You Like To Do.
    '''</summary>
    Friend ReadOnly Property WhatWouldYouLikeToDo() As String
        Get
            Return ResourceManager.GetString("WhatWouldYouLikeToDo", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Width.
    '''</summary>
    Friend ReadOnly Property Width() As String
        Get
            Return ResourceManager.GetString("Width", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Width should be Numeric.
    '''</summary>
    Friend ReadOnly Property WidthShouldBeNumeric() As String
        Get
            Return ResourceManager.GetString("WidthShouldBeNumeric", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Width (W).
    '''</summary>
    Friend ReadOnly Property WidthW() As String
        Get
            Return ResourceManager.GetString("WidthW", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Will be deducted from your account for this job. If the manifold is not routed successfully, then the amount will be credited back to your account. Please click OK to continue..
    '''</summary>
    Friend ReadOnly Property WillBeDeductedFromYourAccountForThisJobIfTheManifoldIsNotRoutedSuccessfullyThenTheAmountWillBeCreditedBackToYourAccountPleaseClickOKToContinue() As String
        Get
            Return ResourceManager.GetString("WillBeDeductedFromYourAccountForThisJobIfTheManifoldIsNotRoutedSuccessfullyThenTheAmountWi" &
                    "llBeCreditedBackToYourAccountPleaseClickOKToContinue", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Will reduce and the routing time will increase drastically..
    '''</summary>
    Friend ReadOnly Property WillReduceAndTheRoutingTimeWillIncreaseDrastically() As String
        Get
            Return ResourceManager.GetString("WillReduceAndTheRoutingTimeWillIncreaseDrastically", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Wire.
    '''</summary>
    Friend ReadOnly Property Wire() As String
        Get
            Return ResourceManager.GetString("Wire", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to With Non-Numeric Port names.
    '''</summary>
    Friend ReadOnly Property WithNonNumericPortNames() As String
        Get
            Return ResourceManager.GetString("WithNonNumericPortNames", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to With ORings.
    '''</summary>
    Friend ReadOnly Property WithORing() As String
        Get
            Return ResourceManager.GetString("WithORing", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to With Through Bolt Holes.
    '''</summary>
    Friend ReadOnly Property WithThroughBoltHoles() As String
        Get
            Return ResourceManager.GetString("WithThroughBoltHoles", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Working.
    '''</summary>
    Friend ReadOnly Property Working() As String
        Get
            Return ResourceManager.GetString("Working", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Working Connection Line.
    '''</summary>
    Friend ReadOnly Property WorkingConnContent() As String
        Get
            Return ResourceManager.GetString("WorkingConnContent", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Working Connection Lines.
    '''</summary>
    Friend ReadOnly Property WorkingConnTitle() As String
        Get
            Return ResourceManager.GetString("WorkingConnTitle", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Working Ports.
    '''</summary>
    Friend ReadOnly Property WorkingPorts() As String
        Get
            Return ResourceManager.GetString("WorkingPorts", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to X.
    '''</summary>
    Friend ReadOnly Property X() As String
        Get
            Return ResourceManager.GetString("X", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to X-Axis.
    '''</summary>
    Friend ReadOnly Property XAxis() As String
        Get
            Return ResourceManager.GetString("XAxis", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to X-Distance.
    '''</summary>
    Friend ReadOnly Property XDistance() As String
        Get
            Return ResourceManager.GetString("XDistance", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to X-Distance(X).
    '''</summary>
    Friend ReadOnly Property XDistanceX() As String
        Get
            Return ResourceManager.GetString("XDistanceX", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to X Drill Standard.
    '''</summary>
    Friend ReadOnly Property XDrillStandard() As String
        Get
            Return ResourceManager.GetString("XDrillStandard", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Y.
    '''</summary>
    Friend ReadOnly Property Y() As String
        Get
            Return ResourceManager.GetString("Y", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Y-Axis.
    '''</summary>
    Friend ReadOnly Property YAxis() As String
        Get
            Return ResourceManager.GetString("YAxis", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Y-Distance.
    '''</summary>
    Friend ReadOnly Property YDistance() As String
        Get
            Return ResourceManager.GetString("YDistance", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Y-Distance(Y).
    '''</summary>
    Friend ReadOnly Property YDistanceY() As String
        Get
            Return ResourceManager.GetString("YDistanceY", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Yes.
    '''</summary>
    Friend ReadOnly Property Yes() As String
        Get
            Return ResourceManager.GetString("Yes", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Yes/No.
    '''</summary>
    Friend ReadOnly Property YesNo() As String
        Get
            Return ResourceManager.GetString("YesNo", resourceCulture)
        End Get
    End Property

End Module
End Namespace
