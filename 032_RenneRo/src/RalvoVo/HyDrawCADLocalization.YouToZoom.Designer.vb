Option Strict On
Option Explicit On

Namespace RalvoVo
    
    Partial Friend Module HyDrawCADLocalization
        
        '''<summary>
        '''  Looks up a localized string similar to You are a HyDraw evaluation user. You will be able to view data but you will not be able to insert data into your HyDraw drawing..
        '''</summary>
        Friend ReadOnly Property YouAreAHyDrawEvaluationUserYouWillBeAbleToViewData() As String
            Get
                Return ResourceManager.GetString("YouAreAHyDrawEvaluationUserYouWillBeAbleToViewData", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You are not subscribed to this service.
        '''</summary>
        Friend ReadOnly Property YouAreNotSubscribedToThisService() As String
            Get
                Return ResourceManager.GetString("YouAreNotSubscribedToThisService", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You are using a 32-bit Microsoft Access Driver in a 64-bit Operating system. Please reconfigure a 64-bit Microsoft Access Driver and try again..
        '''</summary>
        Friend ReadOnly Property YouAreUsing32BitMicrosoftAccessDriverIn64BitOperatingSystemPleaseReconfigure64BitMicrosoftAccessDriverAndTryAgain() As String
            Get
                Return ResourceManager.GetString("YouAreUsing32BitMicrosoftAccessDriverIn64BitOperatingSystemPleaseReconfigure64BitMicro" &
                        "softAccessDriverAndTryAgain", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You are using a 32-bit Microsoft Access Driver which is causing Inconsistencies with the 64-bit Microsoft Access Driver used in the Program. Please reconfigure a 64-bit Microsoft Access Driver and try again..
        '''</summary>
        Friend ReadOnly Property YouAreUsing32BitMicrosoftAccessDriverWhichIsCausingInconsistenciesWithThe64BitMicrosoftAccessDriverUsedInTheProgramPleaseReconfigure64BitMicrosoftAccessDriverAndTryAgain() As String
            Get
                Return ResourceManager.GetString("YouAreUsing32BitMicrosoftAccessDriverWhichIsCausingInconsistenciesWithThe64BitMicroso" &
                        "ftAccessDriverUsedInTheProgramPleaseReconfigure64BitMicrosoftAccessDriverAndTry" &
                        "Again", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You are using an Evaluation library.Switch to Demo symbols library to insert symbols into the drawing.
        '''</summary>
        Friend ReadOnly Property YouAreUsingAnEvaluationLibrarySwitchToDemoSymbolsLibraryToInsertSymbolsIntoTheDrawing() As String
            Get
                Return ResourceManager.GetString("YouAreUsingAnEvaluationLibrarySwitchToDemoSymbolsLibraryToInsertSymbolsIntoTheDrawing" &
                        "", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You can export settings and files from your HyDraw CAD English Installation to migrate to Same or Other Computer.
        '''</summary>
        Friend ReadOnly Property YouCanExportSettingsAndFilesFromYourHydrawCadEnglishInstallationToMigrateToSameOrOtherComputer() As String
            Get
                Return ResourceManager.GetString("YouCanExportSettingsAndFilesFromYourHydrawCadEnglishInstallationToMigrateToSameOrOther" &
                        "Computer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You can export settings and files from your HyDraw CAD English Installation to migrate to Same or Other Computer..
        '''</summary>
        Friend ReadOnly Property YouCanExportSettingsAndFilesFromYourHydrawCADEnglishInstallationToMigrateToSameOrOtherComputer1() As String
            Get
                Return ResourceManager.GetString("YouCanExportSettingsAndFilesFromYourHydrawCADEnglishInstallationToMigrateToSameOrOther" &
                        "Computer1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You cannot delete the last property.
        '''</summary>
        Friend ReadOnly Property YouCanNotDeleteTheLastProperty() As String
            Get
                Return ResourceManager.GetString("YouCanNotDeleteTheLastProperty", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You donot have access to this facility. Please contact support. If you have been provided to this facilility and it is not working.
        '''</summary>
        Friend ReadOnly Property YouDonotHaveAccessToThisFacilityPleaseContactSupport_CymeroComIfYouHaveBeenProvidedToThisFacililtyAndItIsNotWorking() As String
            Get
                Return ResourceManager.GetString("YouDonotHaveAccessToThisFacilityPleaseContactSupport@CymeroComIfYouHaveBeenProvidedT" &
                        "oThisFacililtyAndItIsNotWorking", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You do not have access to this facility.Please contact support. If you have been provided to this facililty and it is not working.
        '''</summary>
        Friend ReadOnly Property YouDoNotHaveAccessToThisFacilityPleaseContactToSupport_cymero_comIfYouHaveBeenProvidedToThisFacililtyAndItIsNotWorking() As String
            Get
                Return ResourceManager.GetString("YouDoNotHaveAccessToThisFacilityPleaseContactToSupport@cymero.comIfYouHaveBeenProvided" &
                        "ToThisFacililtyAndItIsNotWorking", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You do not have permission to modify the library.
        '''</summary>
        Friend ReadOnly Property YouDoNotHavePermissionToModifyTheLibrary() As String
            Get
                Return ResourceManager.GetString("YouDoNotHavePermissionToModifyTheLibrary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You don&apos;t have sufficient credit to submit the design.
        '''</summary>
        Friend ReadOnly Property YouDonTHaveSufficientCreditToSubmitTheDesign() As String
            Get
                Return ResourceManager.GetString("YouDonTHaveSufficientCreditToSubmitTheDesign", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You haven&apos;t made any change to the design input.
        '''</summary>
        Friend ReadOnly Property YouHavenotMadeAnyChangeToTheDesignInput() As String
            Get
                Return ResourceManager.GetString("YouHavenotMadeAnyChangeToTheDesignInput", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You have not subscribed to this service.
        '''</summary>
        Friend ReadOnly Property YouHaveNotSubscribedToThisService() As String
            Get
                Return ResourceManager.GetString("YouHaveNotSubscribedToThisService", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You have not subscribed to this service or your subscription has expired. You will have limited access to the Fluidpowertools.com Component database..
        '''</summary>
        Friend ReadOnly Property YouHaveNotSubscribedToThisServiceOrYourSubscriptionHasExpiredYouWillHaveLimitedAccessToTheFluidpowertoolsComComponentDatabase() As String
            Get
                Return ResourceManager.GetString("YouHaveNotSubscribedToThisServiceOrYourSubscriptionHasExpiredYouWillHaveLimitedAccessT" &
                        "oTheFluidpowertoolsComComponentDatabase", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You have not subscribed to this service or your subscription has expired. You will have limited access to the Fluidpowertools.com Database..
        '''</summary>
        Friend ReadOnly Property YouHaveNotSubscribedToThisServiceOrYourSubscriptionHasExpiredYouWillHaveLimitedAccessToTheFluidpowertoolsComDatabase() As String
            Get
                Return ResourceManager.GetString("YouHaveNotSubscribedToThisServiceOrYourSubscriptionHasExpiredYouWillHaveLimitedAccessT" &
                        "oTheFluidpowertoolsComDatabase", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You have previously migrated settings to this HyDrawCAD 2021.
        '''</summary>
        Friend ReadOnly Property YouHavePreviouslyMigratedSettingsToThisHydrawCad2021() As String
            Get
                Return ResourceManager.GetString("YouHavePreviouslyMigratedSettingsToThisHydrawCad2021", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must select a future date.
        '''</summary>
        Friend ReadOnly Property YouMustSelectAFutureDate() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAFutureDate", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You&apos;r.
        '''</summary>
        Friend ReadOnly Property Your() As String
            Get
                Return ResourceManager.GetString("Your", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your component database can be made available to you over the web so that you can continue to use your data in office or from your home or while traveling.
        '''</summary>
        Friend ReadOnly Property YourComponentDatabaseCanBeMadeAvailableToYouOverTheWebSoThatYouCanContinueToUseYourDataInOfficeOrFromYourHomeOrWhileTraveling() As String
            Get
                Return ResourceManager.GetString("YourComponentDatabaseCanBeMadeAvailableToYouOverTheWebSoThatYouCanContinueToUseYourDat" &
                        "aInOfficeOrFromYourHomeOrWhileTraveling", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your database need to migrate to compatible with the current version.
        '''</summary>
        Friend ReadOnly Property YourDatabaseNeedToMigrateToCompatibleWithTheCurentVersion() As String
            Get
                Return ResourceManager.GetString("YourDatabaseNeedToMigrateToCompatibleWithTheCurentVersion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your Data Library is already migrated to this HyDrawCAD 2021 Version..
        '''</summary>
        Friend ReadOnly Property YourDataLibraryIsAlreadyMigrated() As String
            Get
                Return ResourceManager.GetString("YourDataLibraryIsAlreadyMigrated", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your data library migrated successfully..
        '''</summary>
        Friend ReadOnly Property YourDataLibraryMigratedSuccessfully() As String
            Get
                Return ResourceManager.GetString("YourDataLibraryMigratedSuccessfully", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your HyDrawCAD 2021 settings have been successfully exported..
        '''</summary>
        Friend ReadOnly Property YourHydrawCAD2021SettingsHaveBeenSuccessfullyExported() As String
            Get
                Return ResourceManager.GetString("YourHydrawCAD2021SettingsHaveBeenSuccessfullyExported", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your HyDrawCAD 2021 settings have been successfully imported..
        '''</summary>
        Friend ReadOnly Property YourHydrawCAD2021SettingsHaveBeenSuccessfullyImported() As String
            Get
                Return ResourceManager.GetString("YourHydrawCAD2021SettingsHaveBeenSuccessfullyImported", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your HyDraw Installation has been authorized successfully.
        '''</summary>
        Friend ReadOnly Property YourHydrawInstallationHasBeenAuthorizedSuccessfully() As String
            Get
                Return ResourceManager.GetString("YourHydrawInstallationHasBeenAuthorizedSuccessfully", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your Job has been submitted successfully.
        '''</summary>
        Friend ReadOnly Property YourJobHasBeenSubmittedSuccessfully() As String
            Get
                Return ResourceManager.GetString("YourJobHasBeenSubmittedSuccessfully", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your Job is being submitted to Quickmanifolds.com.
        '''</summary>
        Friend ReadOnly Property YourJobIsBeingSubmittedToQuickmanifolds() As String
            Get
                Return ResourceManager.GetString("YourJobIsBeingSubmittedToQuickmanifolds", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your job request has been submitted successfully.
        '''</summary>
        Friend ReadOnly Property YourJobRequestHasBeenSubmittedSuccessfully() As String
            Get
                Return ResourceManager.GetString("YourJobRequestHasBeenSubmittedSuccessfully", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your license is broken.
        '''</summary>
        Friend ReadOnly Property YourLicenseIsBroken() As String
            Get
                Return ResourceManager.GetString("YourLicenseIsBroken", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your License will be disabled when you generate transfer request..
        '''</summary>
        Friend ReadOnly Property YourLicenseWillBeDisabledWhenYouGenerateTransferRequest() As String
            Get
                Return ResourceManager.GetString("YourLicenseWillBeDisabledWhenYouGenerateTransferRequest", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your License will expire on.
        '''</summary>
        Friend ReadOnly Property YourLicenseWillExpireOn() As String
            Get
                Return ResourceManager.GetString("YourLicenseWillExpireOn", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your Quickmanifolds.com Credit.
        '''</summary>
        Friend ReadOnly Property YourQuickmanifoldsComCredit() As String
            Get
                Return ResourceManager.GetString("YourQuickmanifoldsComCredit", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your quote request has been submitted successfully.
        '''</summary>
        Friend ReadOnly Property YourQuoteRequestHasBeenSubmittedSuccessfully() As String
            Get
                Return ResourceManager.GetString("YourQuoteRequestHasBeenSubmittedSuccessfully", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your quote request has been submitted successfully. The Quotation will be mailed to you in a few minutes.
        '''</summary>
        Friend ReadOnly Property YourQuoteRequestHasBeenSubmittedSuccessfullyTheQuotationWillBeMailedToYouInAFewMinutes() As String
            Get
                Return ResourceManager.GetString("YourQuoteRequestHasBeenSubmittedSuccessfullyTheQuotationWillBeMailedToYouInAFewMinutes" &
                        "", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your term license has been expired.
        '''</summary>
        Friend ReadOnly Property YourTermLicenseHasBeenExpired() As String
            Get
                Return ResourceManager.GetString("YourTermLicenseHasBeenExpired", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your term license is broken.
        '''</summary>
        Friend ReadOnly Property YourTermLicenseIsBroken() As String
            Get
                Return ResourceManager.GetString("YourTermLicenseIsBroken", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your Term license period has expired.
        '''</summary>
        Friend ReadOnly Property YourTermLicensePeriodHasExpired() As String
            Get
                Return ResourceManager.GetString("YourTermLicensePeriodHasExpired", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your trial license is broken.
        '''</summary>
        Friend ReadOnly Property YourTrialLicenseIsBroken() As String
            Get
                Return ResourceManager.GetString("YourTrialLicenseIsBroken", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your trial period has expired.
        '''</summary>
        Friend ReadOnly Property YourTrialPeriodHasExpired() As String
            Get
                Return ResourceManager.GetString("YourTrialPeriodHasExpired", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You selected.
        '''</summary>
        Friend ReadOnly Property YouSelected() As String
            Get
                Return ResourceManager.GetString("YouSelected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You will be able to view data but you will not be able to insert data into your HyDraw drawing..
        '''</summary>
        Friend ReadOnly Property YouWillBeAbleToViewDataButYouWillNotBeAbleToInsertDataIntoYourHydrawDrawing() As String
            Get
                Return ResourceManager.GetString("YouWillBeAbleToViewDataButYouWillNotBeAbleToInsertDataIntoYourHydrawDrawing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You will need full administrator privileges for the following folder.
        '''</summary>
        Friend ReadOnly Property YouWillNeedFullAdministratorPrivilegesForTheFollowingFolder() As String
            Get
                Return ResourceManager.GetString("YouWillNeedFullAdministratorPrivilegesForTheFollowingFolder", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Zoom on selection.
        '''</summary>
        Friend ReadOnly Property ZoomOnSelection() As String
            Get
                Return ResourceManager.GetString("ZoomOnSelection", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
