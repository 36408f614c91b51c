Namespace Global.HyDrawCAD_MigrateSettings

    ''' <summary>
    ''' Takes the settings of an earlier release of HyDraw CAD over into this one, at the first start
    ''' after installing (clsRibbonMenu.MigrateSettingsForFirstTime). An earlier release keeps its
    ''' settings in a folder "HyDraw CAD year" beside this release's settings folder
    ''' (CUtility.LocalSettingsPath); the latest earlier one is taken. Each settings file found there
    ''' is copied into this release's folder, and each copy is noted in Migration.log there.
    ''' </summary>
    Public Class ClsMigration

        Private Const ReleaseFolder As String = "HyDraw CAD "
        Private Const ThisRelease As Integer = 2021

        ''' <summary>
        ''' The settings files, each with the message that tells it was taken over.
        ''' </summary>
        Private ReadOnly SettingsFiles As New Dictionary(Of String, String) From {
            {"Settings.xml", "HydrawCadSettingsAreSuccessfullyMigrated"},
            {"Config.xml", "HydrawCadConfigurationFileIsSuccessfullyMigrated"},
            {"ConnectionLineProperty.xml", "HydrawCadConnectionLinesSettingsAreSuccessfullyMigrated"},
            {"OnlineDataAccessSettings.xml", "HydrawCadOnlineDataAccessSettingsAreSuccessfullyMigrated"},
            {"ProxySettings.dat", "HydrawCadProxyServerSettingsAreSuccessfullyMigrated"},
            {"UnitCategories.xml", "HydrawCadUnitconverterUnitCategorySettingFileIsSuccessfullyMigrated"},
            {"UnitConversion.xml", "HydrawCadUnitconverterUnitConversionSettingFileIsSuccessfullyMigrated"},
            {"Units.xml", "HydrawCadUnitconverterUnitsSettingFileIsSuccessfullyMigrated"},
            {"HyDrawUnits.xml", "HydrawCadUnitsAdvanceUnitsSettingAreSuccessfullyMigrated"}}

        Private oResManager As New RenneRo.ResManager
        Private SettingsPath As String = New HyDrawCAD2021_Utility.CUtility().LocalSettingsPath

        Public ReadOnly Property IsPreviousCADVersionAvailable As Boolean
            Get
                Return PreviousSettingsPath() IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Copies the earlier release's settings files; Overwrite replaces the files that this release
        ''' already has, otherwise only the missing ones are copied. Returns the files copied.
        ''' </summary>
        Public Function MigrateSettings(ByVal Overwrite As Boolean) As List(Of String)
            Dim Migrated As New List(Of String)
            Dim FromPath As String = PreviousSettingsPath()
            If FromPath Is Nothing Then Return Migrated
            Dim Log As New List(Of String) From {Now.ToString() & " " & oResManager.GetString("MigratingSettingFiles") & ": " & FromPath}
            For Each SettingsFile As KeyValuePair(Of String, String) In SettingsFiles
                Dim Source As String = FromPath & "\" & SettingsFile.Key
                Dim Target As String = SettingsPath & "\" & SettingsFile.Key
                If Not IO.File.Exists(Source) OrElse (IO.File.Exists(Target) AndAlso Not Overwrite) Then Continue For
                IO.File.Copy(Source, Target, True)
                Migrated.Add(SettingsFile.Key)
                Log.Add(oResManager.GetString(SettingsFile.Value))
            Next
            IO.File.AppendAllLines(SettingsPath & "\Migration.log", Log)
            Return Migrated
        End Function

        ''' <summary>
        ''' The settings folder of the latest earlier release, or Nothing.
        ''' </summary>
        Private Function PreviousSettingsPath() As String
            Dim Parent As String = SettingsPath.Substring(0, SettingsPath.LastIndexOfAny({"\"c, "/"c}))
            If Not IO.Directory.Exists(Parent) Then Return Nothing
            Dim Latest As Integer = 0
            For Each Folder As String In IO.Directory.GetDirectories(Parent, ReleaseFolder & "*")
                Dim Release As Integer
                Dim Name As String = Folder.Substring(Folder.LastIndexOfAny({"\"c, "/"c}) + 1)
                If Integer.TryParse(Name.Substring(ReleaseFolder.Length), Release) AndAlso Release < ThisRelease AndAlso Release > Latest Then Latest = Release
            Next
            If Latest = 0 Then Return Nothing
            Return Parent & "\" & ReleaseFolder & Latest
        End Function

    End Class

End Namespace
