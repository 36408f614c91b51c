' Exposes localized user-interface text as read-only String properties of one Friend module, so
' code anywhere in the assembly asks for a message by property name rather than by resource key.
' Every getter makes the same single call: it passes its own fixed key and the module's shared
' resourceCulture to the shared ResourceManager and returns the result unchanged. Control goes
' from the caller to the property, then to GetString, then through the resource sets for the
' chosen culture and its parents, and back. No getter branches or keeps state. The only shared
' state is that ResourceManager and resourceCulture, so the one ordering rule is to set
' resourceCulture before the reads that are meant to use it.
Namespace RalvoVo
Partial Friend Module HyDrawCADLocalization

    ''' <summary>
    ''' Each property runs a fresh lookup on every read and caches nothing. A change to
    ''' resourceCulture or to the thread's UI culture therefore shows on the next read. If the
    ''' chosen culture lacks the key, the lookup falls back through the parent cultures to the
    ''' neutral resources. If no level has the key, the property returns Nothing.
    ''' </summary>
    Friend ReadOnly Property ListsSettings() As String
        Get
            ' The key string is the only link to the resource entry. Renaming the property leaves
            ' the lookup working, but editing the key text makes it miss. Matching is exact and
            ' case-sensitive unless IgnoreCase is set on the ResourceManager.
            Return ResourceManager.GetString("ListsSettings", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Each getter passes resourceCulture straight to GetString. While resourceCulture is Nothing,
    ''' GetString uses the calling thread's CurrentUICulture, so two threads with different UI
    ''' cultures can read different text from this property at the same moment.
    ''' </summary>
    Friend ReadOnly Property LoadingExportToMdtools() As String
        Get
            ' A worked fallback: with resourceCulture set to fr-CA and resources only for fr and
            ' the neutral culture, GetString misses in fr-CA, finds the key in fr and returns that
            ' text without consulting the neutral set.
            Return ResourceManager.GetString("LoadingExportToMdtools", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This entry is separate from LoadingLibraryExplorer further down, so the two can be worded
    ''' differently per culture. Swapping one for the other changes the text the user sees.
    ''' </summary>
    Friend ReadOnly Property LoadingHyDrawLibraryExplorer() As String
        Get
            ' The stored text comes back untouched. Nothing is trimmed, formatted or escaped here,
            ' so any placeholder, ampersand or line break written in the resource reaches the
            ' caller exactly as entered.
            Return ResourceManager.GetString("LoadingHyDrawLibraryExplorer", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Text copied from this property into a label or field stays in the language that was current
    ''' when it was read. After resourceCulture changes, only a fresh read gives the new
    ''' translation.
    ''' </summary>
    Friend ReadOnly Property LoadingHyDrawManagePorts() As String
        Get
            Return ResourceManager.GetString("LoadingHyDrawManagePorts", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property LoadingHyDrawManageSubsystems() As String
        Get
            ' ManageSubsystems further down reads its own key, so this loading message and the
            ' plain command text are translated separately and can differ in wording.
            Return ResourceManager.GetString("LoadingHyDrawManageSubsystems", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property LoadingHyDrawManageSymbols() As String
        Get
            ' Each read costs one resource lookup. A caller can read the text once into a local,
            ' but that local then won't follow a later culture change.
            Return ResourceManager.GetString("LoadingHyDrawManageSymbols", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This entry is separate from LoadingPropertyManager. Each has its own translation, and
    ''' neither falls back to the other.
    ''' </summary>
    Friend ReadOnly Property LoadingHyDrawPropertyManager() As String
        Get
            Return ResourceManager.GetString("LoadingHyDrawPropertyManager", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property LoadingLibraryExplorer() As String
        Get
            ' A culture's resource set may hold only one of this pair. The missing one falls back
            ' to neutral text while the other shows the translation, so two neighbouring messages
            ' can appear in different languages.
            Return ResourceManager.GetString("LoadingLibraryExplorer", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property LoadingPropertyManager() As String
        Get
            ' When no culture level holds this key, the result is Nothing. The & operator treats
            ' Nothing as an empty string, so a message built by concatenation silently drops this
            ' part instead of failing.
            Return ResourceManager.GetString("LoadingPropertyManager", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property LoadList() As String
        Get
            ' The getter is Friend inside a Friend module, so only code compiled into this
            ' assembly can read this text through it.
            Return ResourceManager.GetString("LoadList", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property LoadOnStartup() As String
        Get
            ' This returns caption text and holds no setting. Reading it has no side effect beyond
            ' the lookup, so it can be read any number of times, in any order.
            Return ResourceManager.GetString("LoadOnStartup", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property LocalLibrary() As String
        Get
            ' The key names a resource entry, not a location on disk. A missing translation here
            ' changes only the word displayed.
            Return ResourceManager.GetString("LocalLibrary", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Module members can be reached unqualified anywhere in this namespace. A bare Location, Name
    ''' or Move inside a class binds to that class's own member first, such as a Form's
    ''' Control.Location. It reaches this text only where no closer member exists. Qualify with the
    ''' module name when the localized text is meant.
    ''' </summary>
    Friend ReadOnly Property Location() As String
        Get
            Return ResourceManager.GetString("Location", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This key begins with the same word as the Location key above, but GetString matches whole
    ''' keys, so neither property can return the other's entry.
    ''' </summary>
    Friend ReadOnly Property LocationForBackup() As String
        Get
            Return ResourceManager.GetString("LocationForBackup", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Login() As String
        Get
            ' Login and LogonInformation are independent entries. A culture may supply one and
            ' leave the other to fallback, and editing either entry leaves the other unchanged.
            Return ResourceManager.GetString("Login", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property LogonInformation() As String
        Get
            Return ResourceManager.GetString("LogonInformation", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Lubricant() As String
        Get
            ' An absent key yields Nothing, not the key text. A caller that needs visible text in
            ' that case must supply its own default, for example If(Lubricant, "Lubricant").
            Return ResourceManager.GetString("Lubricant", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ManageComponents() As String
        Get
            ' The getter takes no parameters, so it always reads the same key. Choosing another
            ' message means calling another property, not passing an argument.
            Return ResourceManager.GetString("ManageComponents", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ManageFolder() As String
        Get
            Return ResourceManager.GetString("ManageFolder", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ManagePorts() As String
        Get
            ' ManagePorts and LoadingHyDrawManagePorts share a stem but nothing at lookup time.
            ' Each key resolves to its own entry in every culture.
            Return ResourceManager.GetString("ManagePorts", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ManageSubsystems() As String
        Get
            Return ResourceManager.GetString("ManageSubsystems", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ManageSymbol() As String
        Get
            ' ManageSymbol and ManageSymbols differ by one trailing letter in both the property
            ' name and the key. The compiler accepts either at a call site, so that choice decides
            ' which translation appears.
            Return ResourceManager.GetString("ManageSymbol", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ManageSymbols() As String
        Get
            Return ResourceManager.GetString("ManageSymbols", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ManifoldMaterial() As String
        Get
            ' The Manifold properties are grouped only by the alphabetical order of their names.
            ' The lookup has no notion of grouping, so moving a getter within the module changes
            ' nothing at run time.
            Return ResourceManager.GetString("ManifoldMaterial", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ManifoldPressure() As String
        Get
            Return ResourceManager.GetString("ManifoldPressure", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ManifoldProperties() As String
        Get
            ' The getter consults only resources, so it returns the same caption whether or not
            ' any manifold is loaded.
            Return ResourceManager.GetString("ManifoldProperties", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ManifoldQuote() As String
        Get
            Return ResourceManager.GetString("ManifoldQuote", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ManifoldsWithThruMountingHolesAreDifficultToRouteEvenManually() As String
        Get
            ' The property name and the key are the same text, so a search for either finds the
            ' accessor. The sentence the user reads lives only in the resource entry.
            Return ResourceManager.GetString("ManifoldsWithThruMountingHolesAreDifficultToRouteEvenManually", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Manufacturable() As String
        Get
            ' Manufacturable and Manufacturer share a prefix but read separate keys, so the
            ' adjective and the noun can be worded independently in each culture.
            Return ResourceManager.GetString("Manufacturable", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Manufacturer() As String
        Get
            Return ResourceManager.GetString("Manufacturer", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ManufacturerMsg() As String
        Get
            ' The Msg suffix is part of the key literal, and it must stay for this lookup to reach
            ' its own entry rather than Manufacturer's.
            Return ResourceManager.GetString("ManufacturerMsg", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MasterSymbolWillGetEditedAndTheChangesAreIrreversible() As String
        Get
            ' This warning is only text. Showing it neither blocks nor confirms the edit, so any
            ' chance to cancel depends on how the caller presents it and reads the reply.
            Return ResourceManager.GetString("MasterSymbolWillGetEditedAndTheChangesAreIrreversible", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Match() As String
        Get
            ' Match, MatchConn and MatchConnContent are three separate keys. Lookups compare whole
            ' keys, so the shorter key never answers for the longer ones.
            Return ResourceManager.GetString("Match", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MatchConn() As String
        Get
            Return ResourceManager.GetString("MatchConn", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MatchConnContent() As String
        Get
            Return ResourceManager.GetString("MatchConnContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MatchingPairIsnotAvailable() As String
        Get
            ' The key keeps a lowercase "not". Under default case-sensitive matching, the literal
            ' must keep that casing even if the property were renamed.
            Return ResourceManager.GetString("MatchingPairIsnotAvailable", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MatchProperties() As String
        Get
            ' MatchProperties and MatchProperty read different entries, so the singular and the
            ' plural label can use different grammatical forms in each language.
            Return ResourceManager.GetString("MatchProperties", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MatchProperty() As String
        Get
            Return ResourceManager.GetString("MatchProperty", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Material() As String
        Get
            ' Material returns only what the resource set stores under this exact name. Longer
            ' keys such as MaterialAndPlating contribute nothing to it.
            Return ResourceManager.GetString("Material", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MaterialAndPlating() As String
        Get
            Return ResourceManager.GetString("MaterialAndPlating", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MaterialBlankSizes() As String
        Get
            Return ResourceManager.GetString("MaterialBlankSizes", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MaterialXSectionsAndDrills() As String
        Get
            ' The capital X in XSections is part of the key. A lowercase x would miss the entry
            ' and return Nothing.
            Return ResourceManager.GetString("MaterialXSectionsAndDrills", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MaximizeSearchOptions() As String
        Get
            ' MaximizeSearchOptions, MinimizeSearchOptions and MoreSearchOptions are three
            ' distinct keys. Code that switches a caption between them must read the matching
            ' property at each switch.
            Return ResourceManager.GetString("MaximizeSearchOptions", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This property returns only the label text. Nothing in it enforces a count, so the limit
    ''' shown to the user and any limit checked elsewhere are kept apart.
    ''' </summary>
    Friend ReadOnly Property Maximum5Pieces() As String
        Get
            Return ResourceManager.GetString("Maximum5Pieces", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This entry is separate from Maximum5Pieces. Each resolves to its own translated text.
    ''' </summary>
    Friend ReadOnly Property Maximum67Pieces() As String
        Get
            Return ResourceManager.GetString("Maximum67Pieces", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MaximumBorrowPeriod() As String
        Get
            ' This getter returns a label only. It carries no duration, and it computes or checks
            ' no period.
            Return ResourceManager.GetString("MaximumBorrowPeriod", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MaximumQuantityAllowedIs() As String
        Get
            ' Nothing is appended here. For example, MaximumQuantityAllowedIs & " 5" gives the
            ' stored text followed by " 5", or just " 5" when the lookup returns Nothing.
            Return ResourceManager.GetString("MaximumQuantityAllowedIs", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MDTools() As String
        Get
            ' This key is spelled MDTools, while the related keys below use Mdtools.
            ' Case-sensitive matching treats these as different, so each literal keeps the casing
            ' of its own entry.
            Return ResourceManager.GetString("MDTools", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MdtoolsCavityLibraryCouldNotBeOpenedPleaseCheckTheLibraryExistsAtSpecifiedLibraryPath() As String
        Get
            ' This long key is one literal on one line, so, unlike the split keys, it has no seam
            ' to keep clean when it is edited.
            Return ResourceManager.GetString("MdtoolsCavityLibraryCouldNotBeOpenedPleaseCheckTheLibraryExistsAtSpecifiedLibraryPath", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MdtoolsLibrary() As String
        Get
            Return ResourceManager.GetString("MdtoolsLibrary", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MdtoolsLibraryPath() As String
        Get
            ' The path caption is read from its own key and is not derived from the MdtoolsLibrary
            ' caption, so rewording one entry leaves the other as stored.
            Return ResourceManager.GetString("MdtoolsLibraryPath", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MdtoolsLibraryPathDoesNotExist() As String
        Get
            ' The getter checks no path. It returns this message whether or not any path exists,
            ' and the existence test belongs to the caller.
            Return ResourceManager.GetString("MdtoolsLibraryPathDoesNotExist", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MdtoolsLibraryPathIsBlank() As String
        Get
            ' Blank and nonexistent paths have separate messages, so a caller reports the two
            ' cases differently by reading the matching property.
            Return ResourceManager.GetString("MdtoolsLibraryPathIsBlank", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MediumCode() As String
        Get
            ' A culture that lacks MediumCode falls back to the neutral text, never to the key
            ' name itself.
            Return ResourceManager.GetString("MediumCode", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Meform() As String
        Get
            Return ResourceManager.GetString("Meform", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Merge() As String
        Get
            ' Merge, MergeConnection and the long merge message are independent keys, so a button
            ' caption and its explanation can be translated separately.
            Return ResourceManager.GetString("Merge", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MergeAllTheUnconnectedConnectionsInTheDrawing() As String
        Get
            Return ResourceManager.GetString("MergeAllTheUnconnectedConnectionsInTheDrawing", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MergeConnection() As String
        Get
            Return ResourceManager.GetString("MergeConnection", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Metric() As String
        Get
            ' Metric is a label key only. No unit conversion happens here, and the word returned
            ' has no effect on how values are measured.
            Return ResourceManager.GetString("Metric", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This entry and the next differ only by the "32" and "64" digits inside the key. Picking the
    ''' wrong property shows the message for the other bitness.
    ''' </summary>
    Friend ReadOnly Property MicrosoftAccessDatabaseEngine201032BitVersionIsNotInstalledPleaseInstallTheAccessDatabaseEngineFromTheHydrawSetup() As String
        Get
            ' The two literals are constants, so they are joined at compile time into one key. The
            ' split only shortens the line. The joined text must equal the resource name with no
            ' space or line break at the seam.
            Return ResourceManager.GetString("MicrosoftAccessDatabaseEngine201032BitVersionIsNotInstalledPleaseInstallTheAccessDatab" &
                    "aseEngineFromTheHydrawSetup", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Neither bitness getter looks at the running process. Both return unconditionally, so the
    ''' caller alone decides which message applies.
    ''' </summary>
    Friend ReadOnly Property MicrosoftAccessDatabaseEngine201064BitVersionIsNotInstalledPleaseInstallTheAccessDatabaseEngineFromTheHydrawSetup() As String
        Get
            ' The seam here must also join cleanly. This key must keep "64" where the previous one
            ' has "32", or both properties resolve to the same entry.
            Return ResourceManager.GetString("MicrosoftAccessDatabaseEngine201064BitVersionIsNotInstalledPleaseInstallTheAccessDatab" &
                    "aseEngineFromTheHydrawSetup", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MiddleAlign() As String
        Get
            ' MiddleAlign returns a caption. Reading it aligns nothing and touches no drawing or
            ' control.
            Return ResourceManager.GetString("MiddleAlign", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Migrate() As String
        Get
            ' Migrate, MigrateDataLibrary and MigrateHydrawSettings share a prefix but each
            ' resolves alone. A missing translation of one doesn't pull the others back to neutral
            ' text.
            Return ResourceManager.GetString("Migrate", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MigrateDataLibrary() As String
        Get
            Return ResourceManager.GetString("MigrateDataLibrary", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MigrateHydrawSettings() As String
        Get
            Return ResourceManager.GetString("MigrateHydrawSettings", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MigratingSettingFiles() As String
        Get
            ' This getter starts no migration. It can be read before, during or after one with no
            ' effect on it.
            Return ResourceManager.GetString("MigratingSettingFiles", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MigratingSettingsWillOverwriteYourPreviousMigration() As String
        Get
            Return ResourceManager.GetString("MigratingSettingsWillOverwriteYourPreviousMigration", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This property reads its own entry, separate from the one without the "1" suffix. The two may
    ''' carry different wording in a given culture. Pointing both call sites at one property changes
    ''' what one of them shows.
    ''' </summary>
    Friend ReadOnly Property MigratingSettingsWillOverwriteYourPreviousMigration1() As String
        Get
            Return ResourceManager.GetString("MigratingSettingsWillOverwriteYourPreviousMigration1", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MinimizeSearchOptions() As String
        Get
            ' MinimizeSearchOptions reads its own key, so a culture lacking it shows fallback text
            ' only for this state, not for MaximizeSearchOptions.
            Return ResourceManager.GetString("MinimizeSearchOptions", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MinimumConnectionLenghtToInsertDualDisplayTextShouldBeGreaterThanZero() As String
        Get
            ' The key is matched as written, character for character, against the resource name.
            ' Respelling it here alone makes the lookup return Nothing.
            Return ResourceManager.GetString("MinimumConnectionLenghtToInsertDualDisplayTextShouldBeGreaterThanZero", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MinimumConnectionLenghtToInsertDualDisplayTextShouldBeNumeric() As String
        Get
            ' This is a separate entry from the "GreaterThanZero" one above, so the numeric check
            ' and the zero check can show different messages.
            Return ResourceManager.GetString("MinimumConnectionLenghtToInsertDualDisplayTextShouldBeNumeric", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MinimumFaceToFaceLength() As String
        Get
            ' This is a caption with no length in it. Any minimum compared against user input is
            ' held outside this getter.
            Return ResourceManager.GetString("MinimumFaceToFaceLength", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Misc() As String
        Get
            ' Misc and Miscellaneous are distinct keys, so a short form and a long form of the
            ' word can be translated separately.
            Return ResourceManager.GetString("Misc", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Miscellaneous() As String
        Get
            Return ResourceManager.GetString("Miscellaneous", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MiscellaneousLibrary() As String
        Get
            ' The blank-path error is read from its own key and isn't built from the
            ' MiscellaneousLibrary caption, so both entries need translating for full
            ' localization.
            Return ResourceManager.GetString("MiscellaneousLibrary", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MiscellaneousLibraryPathIsBlank() As String
        Get
            Return ResourceManager.GetString("MiscellaneousLibraryPathIsBlank", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Model() As String
        Get
            Return ResourceManager.GetString("Model", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModelCode() As String
        Get
            ' ModelCode, ModelCodeColumnNumber, ModelCodeConfigurator and ModelCodeID each map to
            ' their own entry. A longer key never falls back to a shorter key that starts the same
            ' way.
            Return ResourceManager.GetString("ModelCode", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModelCodeColumnNumber() As String
        Get
            Return ResourceManager.GetString("ModelCodeColumnNumber", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModelCodeConfigurator() As String
        Get
            Return ResourceManager.GetString("ModelCodeConfigurator", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModelCodeID() As String
        Get
            ' The capital ID is part of this key. A respelling such as ModelCodeId would miss
            ' under case-sensitive matching.
            Return ResourceManager.GetString("ModelCodeID", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModelCodeIsEmpty() As String
        Get
            Return ResourceManager.GetString("ModelCodeIsEmpty", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModelCodeMissing() As String
        Get
            ' ModelCodeIsEmpty and ModelCodeMissing are two keys, so a caller can tell an empty
            ' value from an absent one by choosing which property it reads.
            Return ResourceManager.GetString("ModelCodeMissing", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModelCodeModelFamily() As String
        Get
            Return ResourceManager.GetString("ModelCodeModelFamily", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModelCodeModelFamilyManufacturerAndDescriptionCanNotBeBlank() As String
        Get
            ' This message is read as one unit. The getter cannot say which of the named fields is
            ' blank, so any per-field detail must come from the caller.
            Return ResourceManager.GetString("ModelCodeModelFamilyManufacturerAndDescriptionCanNotBeBlank", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' A key that ends in a period cannot be a Visual Basic identifier. The property name therefore
    ''' ends in an underscore where the key has the period.
    ''' </summary>
    Friend ReadOnly Property ModelCodeModelFamilyManufacturerAndDescriptioNotBeBlank_() As String
        Get
            ' The trailing period is part of the key and must stay for the lookup to hit. This
            ' entry is separate from the "CanNotBeBlank" key above, and the two are translated
            ' independently.
            Return ResourceManager.GetString("ModelCodeModelFamilyManufacturerAndDescriptioNotBeBlank.", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModelCodeMustBeThereInTheDataToUpdateExistingModels() As String
        Get
            ' The text is fixed. It doesn't check whether a model code is present in any data, so
            ' the caller decides when the condition holds.
            Return ResourceManager.GetString("ModelCodeMustBeThereInTheDataToUpdateExistingModels", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModelCodeRlreadyExistsYouWantToOverwrite() As String
        Get
            ' The key is matched as written against the resource name. Correcting its spelling
            ' here without renaming the resource entry makes the lookup return Nothing.
            Return ResourceManager.GetString("ModelCodeRlreadyExistsYouWantToOverwrite", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModelData() As String
        Get
            Return ResourceManager.GetString("ModelData", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModelFamily() As String
        Get
            Return ResourceManager.GetString("ModelFamily", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModelFamilyDatabase() As String
        Get
            ' ModelFamilyDatabase is a label key only. Reading it opens no database and needs no
            ' connection.
            Return ResourceManager.GetString("ModelFamilyDatabase", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModelFamilySearchIsCompleteThereIsNoResultToDisplay() As String
        Get
            ' The getter knows nothing of search results. Showing this message only when the row
            ' count is 0 is up to the caller.
            Return ResourceManager.GetString("ModelFamilySearchIsCompleteThereIsNoResultToDisplay", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModelProperties() As String
        Get
            Return ResourceManager.GetString("ModelProperties", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModelProperty() As String
        Get
            ' ModelProperty and ModelProperties are separate keys, which lets each culture use its
            ' own singular and plural forms instead of deriving one from the other.
            Return ResourceManager.GetString("ModelProperty", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModelsLinkedToSymbol() As String
        Get
            ' This returns caption text only. It queries no links, so any list or count of linked
            ' models must be fetched separately.
            Return ResourceManager.GetString("ModelsLinkedToSymbol", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Modify() As String
        Get
            ' The plain Modify word is not used as a prefix to build the longer Modify captions.
            ' Each is an independent lookup.
            Return ResourceManager.GetString("Modify", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModifyConnection() As String
        Get
            Return ResourceManager.GetString("ModifyConnection", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModifySearch() As String
        Get
            Return ResourceManager.GetString("ModifySearch", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModifySymbols() As String
        Get
            Return ResourceManager.GetString("ModifySymbols", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModifyTitle() As String
        Get
            ' ModifyTitle has its own key, separate from Modify, so a window title and its command
            ' caption can differ in each culture.
            Return ResourceManager.GetString("ModifyTitle", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ModifyUnits() As String
        Get
            ' ModifyUnits returns a caption only. This getter reads and changes no units.
            Return ResourceManager.GetString("ModifyUnits", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property More() As String
        Get
            ' MoreConn doesn't combine More's text with anything. It reads its own stored entry.
            Return ResourceManager.GetString("More", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MoreConn() As String
        Get
            Return ResourceManager.GetString("MoreConn", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MoreSearchOptions() As String
        Get
            Return ResourceManager.GetString("MoreSearchOptions", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Motor() As String
        Get
            ' Motor and the long motor-and-pump message are unrelated at lookup, so editing one
            ' entry leaves the other untouched.
            Return ResourceManager.GetString("Motor", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MotorOrPumpIsEitherNotOverlapingWithinProxomityOfTheMotorPumpAdaptorSymbolOrTheExpectedComponentTypeOfMotorPumpOrAdaptorAreNotDefined() As String
        Get
            ' The two literals join at compile time into one key, and the seam must add no space.
            ' The key's spelling must match the resource name exactly, whatever the English text
            ' reads.
            Return ResourceManager.GetString("MotorOrPumpIsEitherNotOverlapingWithinProxomityOfTheMotorPumpAdaptorSymbolOrTheExpecte" &
                    "dComponentTypeOfMotorPumpOrAdaptorAreNotDefined", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Mount() As String
        Get
            ' Mount, Mounting, MountingFace and MountingHoles each resolve to their own entry, so
            ' each inflected form can carry the grammar its language needs.
            Return ResourceManager.GetString("Mount", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Mounting() As String
        Get
            Return ResourceManager.GetString("Mounting", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MountingFace() As String
        Get
            Return ResourceManager.GetString("MountingFace", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MountingHoles() As String
        Get
            Return ResourceManager.GetString("MountingHoles", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Move() As String
        Get
            Return ResourceManager.GetString("Move", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MoveContent() As String
        Get
            ' MoveContent is not composed from Move, so its wording can change without affecting
            ' the Move caption.
            Return ResourceManager.GetString("MoveContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MoveDown() As String
        Get
            Return ResourceManager.GetString("MoveDown", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MoveTheSelectedFolderDown() As String
        Get
            ' The up and down folder messages share no value. A culture that supplies only one
            ' shows neutral text for the other.
            Return ResourceManager.GetString("MoveTheSelectedFolderDown", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MoveTheSelectedFolderUp() As String
        Get
            Return ResourceManager.GetString("MoveTheSelectedFolderUp", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MoveTitle() As String
        Get
            Return ResourceManager.GetString("MoveTitle", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MoveUp() As String
        Get
            ' MoveUp and MoveDown are looked up independently, so each culture can word the
            ' directions without code changes.
            Return ResourceManager.GetString("MoveUp", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MsgQMCaption() As String
        Get
            ' The capital QM is part of the key. Changing its case misses the entry under default
            ' matching.
            Return ResourceManager.GetString("MsgQMCaption", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MultipleConnection() As String
        Get
            Return ResourceManager.GetString("MultipleConnection", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MultipleConnectionFromSinglePort() As String
        Get
            ' The short label and the longer single-port description are separate entries for the
            ' same topic and are translated independently.
            Return ResourceManager.GetString("MultipleConnectionFromSinglePort", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MultipleConnectionsFoundForTheFollowingPortsInTheDrawing() As String
        Get
            ' The getter returns only the stored sentence with no port names. Any list of ports
            ' must be appended by the caller.
            Return ResourceManager.GetString("MultipleConnectionsFoundForTheFollowingPortsInTheDrawing", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MustBeConnectionLine() As String
        Get
            ' MustBeConnectionLine and MustbeJumpingReference capitalize "be" differently. Each
            ' literal keeps its own casing to match its entry under case-sensitive lookup.
            Return ResourceManager.GetString("MustBeConnectionLine", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MustbeJumpingReference() As String
        Get
            Return ResourceManager.GetString("MustbeJumpingReference", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MyCompany() As String
        Get
            ' MyCompany returns a translated caption from resources only. It reads no name from
            ' settings.
            Return ResourceManager.GetString("MyCompany", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MyCorporateDatabase() As String
        Get
            ' MyCorporateDatabase, MyLocalDatabase and MyOnlineDatabase are three captions with
            ' three keys, so a culture may render the shared word differently in each.
            Return ResourceManager.GetString("MyCorporateDatabase", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MyFluidpowertoolsComSubscriptionInformation() As String
        Get
            Return ResourceManager.GetString("MyFluidpowertoolsComSubscriptionInformation", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MyLocalDatabase() As String
        Get
            Return ResourceManager.GetString("MyLocalDatabase", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MyLocalERPData() As String
        Get
            Return ResourceManager.GetString("MyLocalERPData", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MyLocalExcelData() As String
        Get
            ' The capitals in ERP are part of this key, and the sibling MyLocalExcelData reads a
            ' separate entry.
            Return ResourceManager.GetString("MyLocalExcelData", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MyMdtoolsLibrary() As String
        Get
            Return ResourceManager.GetString("MyMdtoolsLibrary", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MyOnlineDatabase() As String
        Get
            Return ResourceManager.GetString("MyOnlineDatabase", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MySubscriptionInformation() As String
        Get
            ' MySubscriptionInformation and the longer subscription caption above read different
            ' keys, so the two labels can carry different text in any culture.
            Return ResourceManager.GetString("MySubscriptionInformation", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' A bare Name inside any class of this namespace resolves to that class's own Name member
    ''' first. Outside such classes, it resolves to this text.
    ''' </summary>
    Friend ReadOnly Property Name() As String
        Get
            Return ResourceManager.GetString("Name", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NameCanNotBeEmpty() As String
        Get
            ' The getter checks no name. Callers test the value first, then read this text to
            ' report the failure.
            Return ResourceManager.GetString("NameCanNotBeEmpty", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NameIPAddress() As String
        Get
            ' The capital IP is part of the key. The getter parses and validates nothing.
            Return ResourceManager.GetString("NameIPAddress", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NavigateThroughSubSystemLibrary() As String
        Get
            Return ResourceManager.GetString("NavigateThroughSubSystemLibrary", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NavigateThroughSymbolLibrary() As String
        Get
            ' The two Navigate captions differ only in SubSystem versus Symbol. Each resolves
            ' alone, so the two library kinds can be named separately per culture.
            Return ResourceManager.GetString("NavigateThroughSymbolLibrary", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Net() As String
        Get
            ' Net, NetContent and NetInformation are independent entries. None is built from a
            ' shorter key, and each falls back on its own when a culture lacks it.
            Return ResourceManager.GetString("Net", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NetContent() As String
        Get
            Return ResourceManager.GetString("NetContent", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NetInformation() As String
        Get
            Return ResourceManager.GetString("NetInformation", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NetInformationHasChangedForOneOrMoreConnectionLinesClickOnRecreateButtonInTheCreateNetListWindowToRegenerateTheNetList() As String
        Get
            ' This is one key split across two lines. The joined string must equal the resource
            ' name exactly, with nothing added at the join.
            Return ResourceManager.GetString("NetInformationHasChangedForOneOrMoreConnectionLinesClickOnRecreateButtonInTheCreateNetL" &
                    "istWindowToRegenerateTheNetList", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NetList() As String
        Get
            ' NetList and NetlistIsNotCreatedPleaseCreateNetList capitalize "list" differently in
            ' their keys. Each literal keeps the case of its own entry.
            Return ResourceManager.GetString("NetList", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NetListHasChanged() As String
        Get
            Return ResourceManager.GetString("NetListHasChanged", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NetlistIsNotCreatedPleaseCreateNetList() As String
        Get
            Return ResourceManager.GetString("NetlistIsNotCreatedPleaseCreateNetList", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NetListNeedToBeCreatedDoYouWantToContinue() As String
        Get
            ' The question is returned as stored. The getter neither asks nor waits, so the caller
            ' owns any yes or no handling.
            Return ResourceManager.GetString("NetListNeedToBeCreatedDoYouWantToContinue", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NetName() As String
        Get
            Return ResourceManager.GetString("NetName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NetNameIsMissingEnterName() As String
        Get
            ' The getter takes no argument, so the missing net name can't appear in this text
            ' unless the caller adds it.
            Return ResourceManager.GetString("NetNameIsMissingEnterName", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NetPressure() As String
        Get
            Return ResourceManager.GetString("NetPressure", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Nets() As String
        Get
            ' Nets is not derived by adding a letter to a singular key. The plural caption needs
            ' its own translation.
            Return ResourceManager.GetString("Nets", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NetTitle() As String
        Get
            Return ResourceManager.GetString("NetTitle", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Network() As String
        Get
            ' Reading NetworkLicense or Network checks no license and contacts nothing.
            Return ResourceManager.GetString("Network", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NetworkLicense() As String
        Get
            Return ResourceManager.GetString("NetworkLicense", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NewProperty() As String
        Get
            ' NewProperty, NewString and NewSubSystem each map to their own key. The shared "New"
            ' is not a separate entry joined at run time.
            Return ResourceManager.GetString("NewProperty", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NewString() As String
        Get
            Return ResourceManager.GetString("NewString", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NewSubSystem() As String
        Get
            Return ResourceManager.GetString("NewSubSystem", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property No() As String
        Get
            ' Comparing a dialog result against this text depends on the language. MsgBoxResult.No
            ' is an enum value and stays the same whatever string this returns.
            Return ResourceManager.GetString("No", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoActuationListFormatExistsCreateAPartsListFormatAndTryAgain() As String
        Get
            ' The getter tests for no list format. It returns the whole message, and the caller
            ' decides when none exists.
            Return ResourceManager.GetString("NoActuationListFormatExistsCreateAPartsListFormatAndTryAgain", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoBalloonsOnExternalPorts() As String
        Get
            Return ResourceManager.GetString("NoBalloonsOnExternalPorts", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoCADFileLinkedToSelectedSymbols() As String
        Get
            ' NoCADFileLinkedToSelectedSymbols and NoDocumentLinkedToSelectedSymbols have parallel
            ' names but separate entries. The CAD capitals are part of this key.
            Return ResourceManager.GetString("NoCADFileLinkedToSelectedSymbols", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoColumnIsSelected() As String
        Get
            Return ResourceManager.GetString("NoColumnIsSelected", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoComponentIsSelected() As String
        Get
            ' NoComponentIsSelected and NoComponentSelected are different keys with near-identical
            ' names. The one named at a call site decides which translation shows.
            Return ResourceManager.GetString("NoComponentIsSelected", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoComponentOrAccessoryInSpecifiedSelection() As String
        Get
            ' The singular form here and the plural
            ' NoComponentsOrAccessoriesInTheSpecifiedSelection are separate entries, so swapping
            ' them at a call site changes the text shown.
            Return ResourceManager.GetString("NoComponentOrAccessoryInSpecifiedSelection", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoComponentSelected() As String
        Get
            Return ResourceManager.GetString("NoComponentSelected", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoComponentsOrAccessoriesInTheSpecifiedSelection() As String
        Get
            Return ResourceManager.GetString("NoComponentsOrAccessoriesInTheSpecifiedSelection", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoComponentTypeIsSelectedPleaseSelectComponentType() As String
        Get
            ' The getter takes no argument, so no component type name can be inserted into this
            ' message here.
            Return ResourceManager.GetString("NoComponentTypeIsSelectedPleaseSelectComponentType", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoCompoundAngleHole() As String
        Get
            Return ResourceManager.GetString("NoCompoundAngleHole", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoConnectionFree() As String
        Get
            Return ResourceManager.GetString("NoConnectionFree", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoConnectionIsPresentInDrawing() As String
        Get
            ' The getter cannot see the drawing. It returns this text even when connections exist,
            ' so the caller must test first.
            Return ResourceManager.GetString("NoConnectionIsPresentInDrawing", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoConnectorListFormatExistsCreateAFormatBeforeRunningThisCommand() As String
        Get
            ' The connector and hose list-format messages have parallel wording in their keys but
            ' separate entries, so each is translated on its own.
            Return ResourceManager.GetString("NoConnectorListFormatExistsCreateAFormatBeforeRunningThisCommand", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoConnectorSelected() As String
        Get
            Return ResourceManager.GetString("NoConnectorSelected", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoDesignNoteFormatExistsCreateADesignNoteListFormatAndTryAgain() As String
        Get
            Return ResourceManager.GetString("NoDesignNoteFormatExistsCreateADesignNoteListFormatAndTryAgain", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This property reads an entry separate from the one without the "1" suffix, so the two texts
    ''' can differ per culture.
    ''' </summary>
    Friend ReadOnly Property NoDesignNoteFormatExistsCreateADesignNoteListFormatAndTryAgain1() As String
        Get
            Return ResourceManager.GetString("NoDesignNoteFormatExistsCreateADesignNoteListFormatAndTryAgain1", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoDisplayFormatFoundForComponentType() As String
        Get
            ' The component-type and subsystem-type display messages are separate keys, so a
            ' culture can word "type" differently in each.
            Return ResourceManager.GetString("NoDisplayFormatFoundForComponentType", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoDisplayFormatFoundForSubsystemType() As String
        Get
            Return ResourceManager.GetString("NoDisplayFormatFoundForSubsystemType", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoDocumentLinkedToSelectedSymbols() As String
        Get
            Return ResourceManager.GetString("NoDocumentLinkedToSelectedSymbols", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoDrillToolWasFoundPleasePopulateTheToolsLibrary() As String
        Get
            ' The getter neither reads nor fills any tools library. It only returns the request as
            ' text.
            Return ResourceManager.GetString("NoDrillToolWasFoundPleasePopulateTheToolsLibrary", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoEntitiesArePresentInTheDrawing() As String
        Get
            ' NoEntitiesArePresentInTheDrawing and NoEntitySelected cover different cases by key.
            ' The property the caller reads fixes which one shows.
            Return ResourceManager.GetString("NoEntitiesArePresentInTheDrawing", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoEntitySelected() As String
        Get
            Return ResourceManager.GetString("NoEntitySelected", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoErrorFound() As String
        Get
            ' This is stored text, not an empty value for the success case. A caller that shows
            ' nothing on success has to branch before reading it.
            Return ResourceManager.GetString("NoErrorFound", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoExternalPortIsSelected() As String
        Get
            ' The two external-port keys differ in the middle, so a lookup for one never returns
            ' the other.
            Return ResourceManager.GetString("NoExternalPortIsSelected", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoExternalPortSymbolSelected() As String
        Get
            Return ResourceManager.GetString("NoExternalPortSymbolSelected", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoFileSelectedToSave() As String
        Get
            ' This is a message only. The getter opens no dialog and saves nothing.
            Return ResourceManager.GetString("NoFileSelectedToSave", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoHoseListFormatExistsCreateAFormatBeforeRunningThisCommand() As String
        Get
            Return ResourceManager.GetString("NoHoseListFormatExistsCreateAFormatBeforeRunningThisCommand", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This is a separate entry from the unsuffixed hose-list message above. Each call site shows
    ''' whichever of the two it names.
    ''' </summary>
    Friend ReadOnly Property NoHoseListFormatExistsCreateAFormatBeforeRunningThisCommand1() As String
        Get
            Return ResourceManager.GetString("NoHoseListFormatExistsCreateAFormatBeforeRunningThisCommand1", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoHoseSelected() As String
        Get
            ' NoHoseSelected, NoHyDrawConnectionSelected and NoHyDrawSymbolSelected each read
            ' their own entry, so every selection case can be worded independently.
            Return ResourceManager.GetString("NoHoseSelected", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoHyDrawConnectionSelected() As String
        Get
            Return ResourceManager.GetString("NoHyDrawConnectionSelected", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoHyDrawSymbolSelected() As String
        Get
            Return ResourceManager.GetString("NoHyDrawSymbolSelected", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoItemSelected() As String
        Get
            ' NoItemSelected and NoItemToInsert share a prefix only. They are separate keys with
            ' separate translations.
            Return ResourceManager.GetString("NoItemSelected", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoItemToInsert() As String
        Get
            Return ResourceManager.GetString("NoItemToInsert", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoManifoldSelected() As String
        Get
            Return ResourceManager.GetString("NoManifoldSelected", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoManufacturableCavitiesPresentForSelectedOrifice() As String
        Get
            ' The orifice and port cavity messages differ only in their last word, and each key
            ' keeps that word to match its own entry.
            Return ResourceManager.GetString("NoManufacturableCavitiesPresentForSelectedOrifice", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoManufacturableCavitiesPresentForSelectedPort() As String
        Get
            Return ResourceManager.GetString("NoManufacturableCavitiesPresentForSelectedPort", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoManufacturerSelected() As String
        Get
            Return ResourceManager.GetString("NoManufacturerSelected", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NominalId() As String
        Get
            ' The lowercase d in NominalId is part of this key, unlike the capital ID in
            ' ModelCodeID, and the two casings must stay as written.
            Return ResourceManager.GetString("NominalId", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NominalSize() As String
        Get
            Return ResourceManager.GetString("NominalSize", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoModelCodeToDisplay() As String
        Get
            ' NoModelCodeToDisplay and NoModelDataAvailable report different empty states. Neither
            ' getter tests for its state, so the caller chooses.
            Return ResourceManager.GetString("NoModelCodeToDisplay", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoModelDataAvailable() As String
        Get
            Return ResourceManager.GetString("NoModelDataAvailable", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This returns the translated word, which changes with culture. Any code that compares
    ''' user-visible text against it gets a different answer in each language.
    ''' </summary>
    Friend ReadOnly Property None() As String
        Get
            Return ResourceManager.GetString("None", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoneComponentTypeWillBeAssignedToTheSymbol() As String
        Get
            ' This warning is fixed text. The getter assigns no component type to any symbol.
            Return ResourceManager.GetString("NoneComponentTypeWillBeAssignedToTheSymbol", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The key is kept exactly as the resource name is spelled, because the lookup compares the
    ''' text literally.
    ''' </summary>
    Friend ReadOnly Property NoNetToDispaySelectedSymbolsAreNotConnected() As String
        Get
            Return ResourceManager.GetString("NoNetToDispaySelectedSymbolsAreNotConnected", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The "XDrills" casing is part of the key. Under the default case-sensitive matching, changing
    ''' the case misses the entry.
    ''' </summary>
    Friend ReadOnly Property NoOfXDrills() As String
        Get
            Return ResourceManager.GetString("NoOfXDrills", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property NoOrificeIsSelected() As String
        Get
            ' NoOrificeIsSelected and the orifice cavity message share a topic only. Their keys
            ' share no entry and are translated separately.
            Return ResourceManager.GetString("NoOrificeIsSelected", resourceCulture)
        End Get
    End Property

End Module
End Namespace
