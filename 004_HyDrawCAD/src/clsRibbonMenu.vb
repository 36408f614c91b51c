' Builds and maintains the add-in's AutoCAD ribbon. On load it attaches the HyDrawCAD partial
' menu. Once the ribbon control exists, it reads the active drawing's settings, adds panels, combo
' boxes and dialog launchers to tabs it finds by name, recolours the connection buttons and moves
' its own tabs to the front. Connection button images are drawn at runtime by filling a colour
' band into an icon file; the colour and dash style come from the connection configuration or, for
' ByLayer, from the drawing's layers. A LayoutUpdated handler reads the document's AddEditType
' XData to show or hide editor contextual tabs and to restore the tab that was active before
' editing. Fields such as ribCntrl, DrgSetting, IsmanualConn, ActiveTabBeforeEdit and LoadComplete
' carry state between these handlers, and workspace changes and the end of CUI customization both
' lead back to CreateRibbon.
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports System.Drawing
Imports System.Windows.Media.Imaging
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Windows
Imports Autodesk.Windows.ToolBars
Imports HyDrawCAD2021_Utility
Imports RenneRo
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' HyDrawCADRibbon main class
''' </summary>
Public Class clsRibbonMenu
    Implements IExtensionApplication

#Region "Initialization and Variable declaration"
#Region "Initialization"

    Private mvrPressureLinePressed As Boolean = False
    ''' <summary>
    ''' Holds the drawing's IsManualConnection value. 0 means automatic connection, which
    ''' GetAutoConnectChecked turns into a checked Auto Connect button; the starting value 1 leaves
    ''' that button unchecked until the drawing settings have been read.
    ''' </summary>
    Private IsmanualConn As Integer = 1


#Region "Declaration Ribbon tab control"
    ''' <summary>
    ''' Declared WithEvents so that the LayoutUpdated and MouseEnter handlers below are attached to
    ''' it. When the class is created, ComponentManager.Ribbon may still be Nothing, so Initialize,
    ''' ApplicationsIdle and SetUINEvents assign it again once the ribbon exists.
    ''' </summary>
    Private WithEvents ribCntrl As RibbonControl = ComponentManager.Ribbon
#End Region

    Dim HyDrawEHandler As HyDrawEventHandler
    Dim asdoc As Autodesk.AutoCAD.ApplicationServices.Document
    ''' <summary>
    ''' Settings of the active drawing, read in SetUINEvents through CUtility.ReadData. LoadSettings
    ''' uses them to decide which palettes open at startup, and RefreshConnectionIcons reads them
    ''' itself if this field is still Nothing when the Auto Connect button is found.
    ''' </summary>
    Dim DrgSetting As HyDrawCAD2021_Utility.Settings
    Dim oUtil As HyDrawCAD2021_Utility.Settings

    Private Const strXDataAppName As String = "VESTHyDraw"
    Private Const BalloonXdataAppName As String = "HyDrawBalloon"

    Private OLicenseCheck As New RenneRen.CLicenseCheck
    ''' <summary>
    ''' Source of every localized panel title, tooltip and caption in this class, and of the current
    ''' culture that decides which of the two sets of editor tab IDs is used.
    ''' </summary>
    Private oResManager As New RenneRo.ResManager
#End Region

#Region "HyDrawCAD2021 Addin's startup initialization "
    'This function is executed when the dll is NETLOADED.
    ''' <summary>
    ''' hydrawcad startup initialization
    ''' </summary>
    ''' <remarks></remarks>
    Sub Initialize() Implements IExtensionApplication.Initialize
        ' Attaches the add-in's partial CUIX when it is not already loaded. It then either builds
        ' the UI now or defers that to an Idle handler when the ribbon control does not exist yet.
        ' Finally it sets a few display variables on the active drawing, registers the
        ' jumping-reference double-click action and makes sure the ACTRECPATH folder exists.
        Try
            log("HyDrawCAD Initialized")
            ' MENUNAME holds the main customization file path without its extension, so appending
            ' .cuix gives the file that CustomizationSection opens to read its partial menus and
            ' base name.
            Dim cui As String = AcApp.GetSystemVariable("MENUNAME").ToString & ".cuix"
            Dim customization As New Autodesk.AutoCAD.Customization.CustomizationSection(cui, False)

            Dim hyDrawcuixPath As String

            ' Removing the main file's base name and extension leaves its folder with the trailing
            ' separator. For example, a main file C:\Menus\acad.cuix yields C:\Menus\, and the
            ' add-in menu is then looked for as C:\Menus\HyDrawCAD.cuix.
            Dim cuistring As String = cui.Replace(customization.CUIFileBaseName & ".cuix", "")

            Dim partialMenus As Autodesk.AutoCAD.Customization.PartialCuiFileCollection
            partialMenus = customization.PartialCuiFiles

            hyDrawcuixPath = cuistring & "HyDrawCAD.cuix"
            If Not IO.File.Exists(hyDrawcuixPath) Then
                MsgBox("HyDrawCAD cuix file does not exist at the location : " + hyDrawcuixPath, , "HyDraw CAD")
            Else

                ' Loading only when the path is not already among the partial files keeps a second
                ' load from attaching the same menu twice.
                If Not partialMenus.Contains(hyDrawcuixPath) Then
                    ' Workaround for the partial menu disappearing problem
                    Application.LoadPartialMenu(hyDrawcuixPath)
                    log("HyDrawCAD CUI Loaded")
                End If

            End If
        Catch ex As System.Exception
            ' Menu loading failures are only logged, so start-up still continues to the ribbon
            ' set-up below.
            log(ex.Message())
        End Try

        ' Early in AutoCAD start-up the ribbon control may not exist yet. The Idle handler then
        ' retries on every idle cycle until it does, and it removes itself after the first
        ' successful set-up.
        If ComponentManager.Ribbon Is Nothing Then
            log("HydrawCAD ribbon is nothing")
            AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.Idle, New EventHandler(AddressOf ApplicationsIdle)
        Else
            ' A fresh resource manager is created once the ribbon exists, before any panel text is
            ' requested from it.
            oResManager = New RenneRo.ResManager()

            ' With a drawing open, the full set-up in SetUINEvents runs, and it calls CreateRibbon
            ' itself. With no drawing, only the ribbon is built, so the settings read, the event
            ' hooks and the extension loading are not done on this path.
            If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
                SetUINEvents()
            Else
                CreateRibbon()
            End If
        End If

        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            ' PushDbmod and PopDbmod bracket the system variable changes so that they do not leave
            ' the drawing marked as modified.
            Application.DocumentManager.MdiActiveDocument.PushDbmod()
            Try
                ' Errors from the view cube setting are ignored so that the remaining variables
                ' are still set.
                Application.SetSystemVariable("NAVVCUBEDISPLAY", 1)
            Catch ex As System.Exception

            End Try
            Try
                ' Writing 0 and then 1 leaves COLORTHEME at 1 after passing through the other
                ' value. A failure is shown to the user but does not stop start-up.
                Application.SetSystemVariable("COLORTHEME", 0)
                Application.SetSystemVariable("COLORTHEME", 1)
            Catch ex As System.Exception
                MsgBox(ex.Message)
            End Try
            ' VPCONTROL 0 turns off the viewport controls shown in the drawing area. Unlike the
            ' two settings above it has no Try, so a failure here leaves Initialize with an
            ' exception.
            Application.SetSystemVariable("VPCONTROL", 0)
            Application.DocumentManager.MdiActiveDocument.PopDbmod()
        End If

        ' Registers the double-click action for jumping references once per load, whether or not
        ' the ribbon was ready.
        HyDrawCommands.RegisterDoubleClickActionMethodForJumpingReference()

        ' ACTRECPATH is the action recorder folder. Creating it when absent means later use of
        ' that path finds an existing directory.
        Dim ACTRECPATH As String = AcApp.GetSystemVariable("ACTRECPATH")
        If Not Directory.Exists(ACTRECPATH) Then
            Directory.CreateDirectory(ACTRECPATH)
        End If

    End Sub

    ''' <summary>
    ''' Rewrites the QNEW template only when the current setting is empty or already names the
    ''' HyDraw template tested in that branch, so any other template the user chose is kept. The new
    ''' path is the configured title block folder plus a HyDraw template file name.
    ''' </summary>
    Private Sub ChangeQNewTemplate()
        Dim ExistTemplatePath As String = Application.Preferences.Files.QNewTemplateFile.ToString
        oUtil = New HyDrawCAD2021_Utility.Settings

        Dim NewTemplateFolder As String = oUtil.TitleBlockPath


        If oUtil.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric Then
            If ExistTemplatePath.Equals("") Or ExistTemplatePath.Contains("HyDraw Metric") Then
                Application.Preferences.Files.QNewTemplateFile = NewTemplateFolder + "\HyDraw Imperial.dwt"
            End If
        ElseIf oUtil.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial Then
            If ExistTemplatePath.Equals("") Or ExistTemplatePath.Contains("HyDraw Imperial") Then
                Application.Preferences.Files.QNewTemplateFile = NewTemplateFolder + "\HyDraw Metric.dwt"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Idle handler used when the ribbon was not ready at load. It runs on each idle cycle, and on
    ''' the first one where the ribbon exists it unhooks itself, so the set-up in SetUINEvents
    ''' happens once through this route.
    ''' </summary>
    Private Sub ApplicationsIdle(sender As Object, e As System.EventArgs)

        log("Application Idle")
        If ComponentManager.Ribbon IsNot Nothing Then
            RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.Idle, New EventHandler(AddressOf ApplicationsIdle)
            ribCntrl = ComponentManager.Ribbon
            log("SetUINEvents from Application Idle")
            SetUINEvents()
        End If
    End Sub

    ''' <summary>
    ''' Performs the full UI set-up: reads the active drawing's settings, builds the ribbon, hooks
    ''' the workspace and customization events, creates the event handler and loads the companion
    ''' extensions. LoadSettings relies on asdoc and DrgSetting, which are set at the top of this
    ''' method.
    ''' </summary>
    Private Sub SetUINEvents()
        Try
            log("HydrawCAD SetUINEvents")
            ribCntrl = ComponentManager.Ribbon
            If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
                ' The settings read and ribbon changes between PushDbmod and PopDbmod do not leave
                ' the drawing marked as modified.
                Application.DocumentManager.MdiActiveDocument.PushDbmod()
                asdoc = Application.DocumentManager.MdiActiveDocument
                DrgSetting = CUtility.ReadData(asdoc)

                ' Cached here so that GetAutoConnectChecked can set the Auto Connect button state
                ' during CreateRibbon.
                IsmanualConn = DrgSetting.IsManualConnection
            End If
            ' The resource manager must exist before CreateRibbon, since every panel title and
            ' tooltip is fetched through it.
            If oResManager Is Nothing Then
                oResManager = New ResManager
            End If

            CreateRibbon()

            log("HydrawCAD Set UIN After CreateRibbon")
            ' Workspace switches and the end of CUI customization both lead back to CreateRibbon
            ' through these handlers. Each call to this method adds the handlers again.
            AddHandler Application.SystemVariableChanged, New SystemVariableChangedEventHandler(AddressOf TrapWSCurrentChange)
            AddHandler Autodesk.AutoCAD.ApplicationServices.Application.EndCustomizationMode, New EventHandler(AddressOf Trapcustomization)
            log("Set UIN before HyDrawEventHandler")
            HyDrawEHandler = New HyDrawEventHandler()
            log("Set UIN after HyDrawEventHandler")
            LoadSettings()
            log("AFter LoadSettings")
            If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
                Application.DocumentManager.MdiActiveDocument.PopDbmod()
            End If
        Catch ex As System.Exception
            log("Exception as SetUINEvents" + ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Alternative readiness hook. Once the ribbon exists, it unhooks itself and runs SetUINEvents,
    ''' in the same way ApplicationsIdle does.
    ''' </summary>
    Private Sub ComponentManager_ItemInitialized(ByVal sender As Object, ByVal e As Autodesk.Windows.RibbonItemEventArgs)
        If ComponentManager.Ribbon IsNot Nothing Then
            RemoveHandler ComponentManager.ItemInitialized, AddressOf ComponentManager_ItemInitialized
            ribCntrl = ComponentManager.Ribbon
            SetUINEvents()
        End If
    End Sub

    ''' <summary>
    ''' Loads each companion extension from this add-in's assembly folder unless it is already
    ''' loaded. Then, if a document was captured and the license check passes, it opens the startup
    ''' palettes chosen in the drawing settings and finally hides the ISO building blocks.
    ''' </summary>
    Private Sub LoadSettings()
        Try
            ' The folder path ends with a backslash so the DLL file names can be appended
            ' directly.
            Dim apAppDir As String = My.Application.Info.DirectoryPath & "\"

            ' The IsLoaded check keeps a later pass through this method from loading the same
            ' assembly again.
            If Not ExtensionLoader.IsLoaded((apAppDir & "HyDrawCAD PropertyManager.dll")) Then
                ExtensionLoader.Load((apAppDir & "HyDrawCAD PropertyManager.dll"))

            End If

            If Not ExtensionLoader.IsLoaded((apAppDir & "HyDrawCAD LibraryExplorer.dll")) Then
                ExtensionLoader.Load((apAppDir & "HyDrawCAD LibraryExplorer.dll"))

            End If

            If Not ExtensionLoader.IsLoaded((apAppDir & "HyDrawCAD Connections.dll")) Then
                ExtensionLoader.Load((apAppDir & "HyDrawCAD Connections.dll"))
            End If
            If Not ExtensionLoader.IsLoaded((apAppDir & "HyDrawCAD DesignNote.dll")) Then
                ExtensionLoader.Load((apAppDir & "HyDrawCAD DesignNote.dll"))
            End If
            If Not ExtensionLoader.IsLoaded((apAppDir & "HyDrawCAD TitleBlock.dll")) Then
                ExtensionLoader.Load((apAppDir & "HyDrawCAD TitleBlock.dll"))
            End If

            ''Check Object manager dll loaded
            If Not ExtensionLoader.IsLoaded((apAppDir & "HyDrawCAD ObjectsManager.dll")) Then
                ExtensionLoader.Load((apAppDir & "HyDrawCAD ObjectsManager.dll"))
            End If
            If Not ExtensionLoader.IsLoaded((apAppDir & "HyDrawCAD AutoUpadatePartList.dll")) Then
                ExtensionLoader.Load((apAppDir & "HyDrawCAD AutoUpadatePartList.dll"))
            End If

            Try
                If Not asdoc Is Nothing Then
                    Dim DummyString As String = String.Empty
                    log("Before CheckLicenseOnCommandRun")
                    If OLicenseCheck.CheckLicenseOnCommandRun(DummyString) Then
                        log("After CheckLicenseOnCommandRun")
                        If DrgSetting.PropertyManagerLoadAtStartup Then
                            log("After PropertyManagerLoadAtStartup")
                            ' The two ChrW(3) characters cancel any running command before the
                            ' palette command, and the trailing space ends the command like Enter.
                            ' True activates the document before the string runs, and the final
                            ' False keeps it from echoing on the command line.
                            asdoc.SendStringToExecute(ChrW(3) & ChrW(3) & "_PropertyManager ", True, False, False)
                        End If
                        If DrgSetting.ExplorerLoadAtStartup Then
                            asdoc.SendStringToExecute(ChrW(3) & ChrW(3) & "_Libraryexplorer ", True, False, False)
                        End If

                    End If
                End If
            Catch ex As System.Exception
                ' Failures in the license or palette step are only logged, so the building blocks
                ' are still hidden below.
                log("Ex in Load setting")
            End Try

            ' Runs even when no document is open or the license check did not pass.
            HyDrawCAD_ISOBuidingBlocks.VESTCommands.HideISOBuildingBlocks()
        Catch ex As System.Exception
            log("Ex in Load setting" + ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Makes the HyDrawHome tab active by case-insensitive name and refreshes the connection
    ''' buttons on its first panel. It then restores the tab the user was on, refreshes the quick
    ''' access toolbar images and, if that palette exists, the library explorer.
    ''' </summary>
    Public Sub RefreshRibbonMenu()
        Const RibbonName As String = "HyDrawHome"
        Try
            ribCntrl = ComponentManager.Ribbon
            Dim tempActiveTab As New RibbonTab
            Dim ribTab As RibbonTab
            'get current active tab
            tempActiveTab = ribCntrl.ActiveTab

            Dim i As Integer = 0
            Try
                For i = 0 To ribCntrl.Tabs.Count - 1

                    ribTab = ribCntrl.Tabs(i)
                    If Not ribTab.Name Is Nothing Then
                        If ribTab.Name.ToUpperInvariant = RibbonName.ToUpperInvariant Then

                            If Not ribTab.IsActive Then
                                ribTab.IsActive = True
                            End If

                            ' Panels(0) is taken as the connection panel. RefreshConnectionIcons
                            ' only changes row panels with exactly nine items inside it.
                            RefreshConnectionIcons(ribTab.Panels(0))
                        End If
                    End If
                Next
            Catch ex As System.Exception
            End Try

            'Set to original tab
            ribCntrl.ActiveTab = tempActiveTab

            ChangeImageOnQAT()

            ' The library explorer is refreshed only when its palette set has been created.
            If Not HyDrawCAD_LibraryExplorer.VESTCommands.LibraryExplorerPaletteSet Is Nothing Then
                HyDrawCAD_LibraryExplorer.VESTCommands.UpdateLibraryExplorer(True)
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads Config.xml from the global settings folder and returns the permission flag that
    ''' matches the data location: IsLocalDataPermission when IsLocalData is true, otherwise
    ''' IsCorporateDataPermission. A missing file returns False, and any read or conversion error
    ''' ends in False through the Catch. If the chosen permission node is absent, the function
    ''' reaches its end and returns the Boolean default, False.
    ''' </summary>
    Public Function GetValuefromXML() As Boolean
        Try

            Dim obj As New CUtility
            Dim temppath As String
            temppath = obj.GlobalSettingsPath + "\Config.xml"
            obj = Nothing

            Dim xmlCinfig As New XmlDocument
            If My.Computer.FileSystem.FileExists(temppath) Then

                xmlCinfig.Load(temppath)
                Dim uniqNode As XmlElement = xmlCinfig.DocumentElement

                Dim xNode As XmlNode
                Dim xmlValue As Boolean

                xNode = uniqNode.SelectSingleNode("IsLocalData")
                xmlValue = False
                Dim IsCorporate As Boolean = False
                If Not xNode Is Nothing Then
                    ' InnerText is converted to Boolean, so text that is neither a Boolean word
                    ' nor a number throws, and the Catch then returns False.
                    xmlValue = xNode.InnerText
                Else
                    ' With no IsLocalData node, the empty string cannot become a Boolean, so this
                    ' path ends in the Catch with False.
                    xmlValue = String.Empty

                End If


                If xmlValue Then
                    xNode = uniqNode.SelectSingleNode("IsLocalDataPermission")
                    IsCorporate = False

                    If Not xNode Is Nothing Then
                        ' The node text is converted to the Boolean return value.
                        Return xNode.InnerText

                    End If

                Else
                    xNode = uniqNode.SelectSingleNode("IsCorporateDataPermission")
                    IsCorporate = False

                    If Not xNode Is Nothing Then
                        Return xNode.InnerText

                    End If

                End If
            Else
                Return False
            End If

        Catch ex As System.Exception
            Return False
        End Try

    End Function
#End Region

#End Region

#Region "HyDrawCAD2021 terminate function"

    ''' <summary>
    ''' function runs at the time of exiting
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Terminate() Implements IExtensionApplication.Terminate

        ' Drops the cached settings and event handler, checks the license back in, then hides the
        ' library explorer palettes. Errors from the check-in are ignored so the palette hide
        ' still runs.
        DrgSetting = Nothing
        HyDrawEHandler = Nothing
        Try
            Dim dummyString As String = String.Empty
            If Not OLicenseCheck.LicenseCheckIn Then
            End If
        Catch

        End Try
        HyDrawCAD_LibraryExplorer.VESTCommands.PalleteHide()
    End Sub

#End Region

#Region "Pallete create"
    ''' <summary>
    ''' Rebuilds only for WSCURRENT, the variable that changes when the user switches workspace.
    ''' Every other variable change is ignored.
    ''' </summary>
    Private Sub TrapWSCurrentChange(ByVal sender As Object, ByVal e As SystemVariableChangedEventArgs)

        If e.Name.Equals("WSCURRENT") Then
            CreateRibbon()
        End If
    End Sub

    ''' <summary>
    ''' The end of customization defers the rebuild to the next idle moment instead of running it
    ''' inside the event.
    ''' </summary>
    Private Sub Trapcustomization(ByVal sender As Object, ByVal e As EventArgs)
        AddHandler AcApp.Idle, AddressOf AppIsIdle
    End Sub

    ''' <summary>
    ''' One-shot handler. It is unhooked before CreateRibbon so the rebuild runs once per
    ''' customization session.
    ''' </summary>
    Private Sub AppIsIdle(ByVal sender As Object, ByVal e As EventArgs)
        RemoveHandler AcApp.Idle, AddressOf AppIsIdle
        CreateRibbon()

    End Sub

    ''' <summary>
    ''' Matches the tab Id, not its Name, without regard to case, and returns False when no tab
    ''' matches.
    ''' </summary>
    Private Function TabExist(ByVal ID As String) As Boolean
        ' Start controlling Ribbon Object
        Dim ribTab As Autodesk.Windows.RibbonTab
        For Each ribTab In ribCntrl.Tabs
            If ribTab.Id.ToLowerInvariant = ID.ToLowerInvariant Then
                Return True

            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Also registered as the CreateRibbon command. The order matters: panels and connection icons
    ''' are added first, then the QAT images, then the HyDraw tabs are moved to the front, and last
    ''' the first-run settings migration is checked. The panel builders skip any panel whose source
    ''' Id is already on the tab, so repeated calls on workspace changes do not stack those panels.
    ''' </summary>
    <CommandMethod("CreateRibbon")> _
    Public Sub CreateRibbon()
        log("CreateRibbon 1")
        ChangeRibbonAtRuntime()
        log("CreateRibbon 2")
        ' The quick access toolbar's images are WPF's, which Mono lacks: there they are left out.
        If IsWPFAvailable Then ChangeImageOnQAT()
        log("CreateRibbon 3")
        RearrangeRibbonTabs()
        log("CreateRibbon 4")
        MigrateSettingsForFirstTime()
        log("CreateRibbon 5")

    End Sub

    ''' <summary>
    ''' Runs the settings migration once after a new installation. It reads IsNewInstallation under
    ''' the first installation key and falls back to the second key when the first gives nothing. It
    ''' migrates only when IsMigrated is False and an earlier CAD version is available, then writes
    ''' IsNewInstallation False and points the help file at the Help folder beside the add-in's
    ''' binaries.
    ''' </summary>
    Private Sub MigrateSettingsForFirstTime()
        Try
            Dim subkeypath As String = "HKEY_LOCAL_MACHINE\Software\VEST\HyDraw\R2021\HyDraw-4101:409"
            Dim isNewInstallation As String
            ' The value is read from the HyDrawVariable subkey under the installation key.
            isNewInstallation = My.Computer.Registry.GetValue(subkeypath + "\HyDrawVariable", "IsNewInstallation", Nothing)

            ' A missing registry value comes back as Nothing, which VB string comparison treats as
            ' equal to String.Empty, so the second key is tried.
            If isNewInstallation = String.Empty Then
                subkeypath = "HKEY_LOCAL_MACHINE\Software\VEST\HyDraw\R2021\HyDraw-4101:410"
                isNewInstallation = My.Computer.Registry.GetValue(subkeypath + "\HyDrawVariable", "IsNewInstallation", Nothing)
            End If

            ' If neither key has the value, calling ToUpperInvariant on Nothing throws, and the
            ' outer Catch leaves the method without migrating.
            If isNewInstallation.ToUpperInvariant = "True".ToUpperInvariant Then
                Dim IsMigratedString As String
                Dim oMigration As HyDrawCAD_MigrateSettings.ClsMigration


                ' IsMigrated is read from the same key that supplied IsNewInstallation. When it is
                ' missing, the same Nothing rule applies and the outer Catch exits before the flag
                ' is cleared.
                IsMigratedString = My.Computer.Registry.GetValue(subkeypath + "\HyDrawVariable", "IsMigrated", Nothing)

                If IsMigratedString.ToUpperInvariant = "False".ToUpperInvariant Then
                    oMigration = New HyDrawCAD_MigrateSettings.ClsMigration
                    If oMigration.IsPreviousCADVersionAvailable = True Then
                        oMigration.MigrateSettings(True)
                    End If

                End If
                Try
                    ' Clearing this flag is what makes the migration and help-path step run only
                    ' once. A failed write is shown to the user, and the step is then tried again
                    ' on the next rebuild.
                    My.Computer.Registry.SetValue(subkeypath + "\HyDrawVariable", "IsNewInstallation", "False")
                Catch ex As System.Exception
                    MsgBox(ex.Message, , "migrate")
                End Try

                Try
                    ' Swapping the folder name HyDraw Bin for Help in the assembly's directory
                    ' gives the help folder. For example, C:\App\HyDraw Bin becomes C:\App\Help,
                    ' and the help file becomes C:\App\Help\HyDraw.chm.
                    Dim HelpPath As String = My.Application.Info.DirectoryPath.Replace("HyDraw Bin", "Help")
                    HelpPath += "\HyDraw.chm"
                    Application.Preferences.Files.HelpFilePath = HelpPath
                Catch ex As Autodesk.AutoCAD.Runtime.Exception

                End Try

            End If
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Read-and-clear: returns the newly-installed flag and resets it to False, so only the first
    ''' caller after installation sees True.
    ''' </summary>
    Private Function ReadIsNewlyInstalledFromRegistry() As Boolean
        Dim IsNewlyInstalled As Boolean = False
        IsNewlyInstalled = RenneRen.MLicenseCheck.oUtility.IsNewlyInstalled
        If IsNewlyInstalled = True Then
            RenneRen.MLicenseCheck.oUtility.IsNewlyInstalled = False
        End If

        Return IsNewlyInstalled
    End Function

    ''' <summary>
    ''' Also the AccessRibbon command. It walks all tabs by case-insensitive Name and extends the
    ''' HyDraw home, system and symbol editor tabs with dialog launchers, connection icons, combo
    ''' boxes and editor panels. When the home tab is found it becomes the active tab at the end;
    ''' otherwise the originally active tab is restored.
    ''' </summary>
    <CommandMethod("AccessRibbon")> _
    Public Sub ChangeRibbonAtRuntime()

        Dim ribTab As RibbonTab

        Try

            'get current active tab
            Dim tempActiveTab As RibbonTab = ribCntrl.ActiveTab

            For i As Integer = 0 To ribCntrl.Tabs.Count - 1


                ribTab = ribCntrl.Tabs(i)
                If Not ribTab.Name Is Nothing Then
                    If ribTab.Name.ToUpperInvariant = "HyDrawHome".ToUpperInvariant Then
                        ' Tabs are made active before their panels are read. Panels(0) below is
                        ' indexed directly, so a home tab without panels throws into the Catch,
                        ' which logs the error and stops the loop.
                        If Not ribTab.IsActive Then
                            ribTab.IsActive = True
                        End If
                        ' Replacing the saved tab means the home tab, not the user's previous one,
                        ' is active after the loop.
                        tempActiveTab = ribTab
                        AddCircuitTabDialogLaunchers(ribTab)
                        log("ChangeRibbonAtRuntime PanelCount " & ribTab.Panels.Count)
                        Dim ribpanel As RibbonPanel = ribTab.Panels(0)
                        ' The connection buttons' icons are WPF's, which Mono lacks: there they are left out.
                        If IsWPFAvailable Then RefreshConnectionIcons(ribpanel)
                    ElseIf ribTab.Name.ToUpperInvariant = "HyDrawSystem".ToUpperInvariant Then
                        If Not ribTab.IsActive Then
                            ribTab.IsActive = True
                        End If
                        ' The system tab is activated as well, but it is not remembered, so it
                        ' does not stay active after the loop.
                        AddSystemTabDialogLaunchers(ribTab)

                    ElseIf ribTab.Name.ToUpperInvariant = "HyDrawSYmbolEditor".ToUpperInvariant Then
                        ' The Type combo panel is added on every platform. Each Add method returns
                        ' early when its panel Id is already on the tab.
                        AddComboBoxInRibbonMenu(ribTab)
                        ' The other panels' buttons carry WPF images and layout, which Mono lacks: there they are left out.
                        If IsWPFAvailable Then
                            ' On a fresh tab the panels follow this call order: Building Blocks,
                            ' Draw, Annotation, Properties and Modify, all after the Type panel
                            ' added above.
                            AddISOGroup(ribTab)
                            addDrawPanel(ribTab)
                            AddAnnotationGroup(ribTab)
                            AddPropertiesGroup(ribTab)
                            AddModifySymbolGroup(ribTab)
                        End If
                    End If
                End If
            Next

            ribCntrl.ActiveTab = tempActiveTab
        Catch ex As System.Exception
            ' Logs the inner exception's message when there is one, otherwise the outer message.
            log("ChangeRibAtRun " + If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Adds a Building Blocks panel holding one large button for the ISO building blocks command.
    ''' The check on the source Id ID_BuildingBlocks makes a second call do nothing.
    ''' </summary>
    Private Sub AddISOGroup(ribTab As RibbonTab)
        Try
            If CheckPanelExists(ribTab, "ID_BuildingBlocks") Then
                Exit Sub
            End If

            Dim ISOPanelSrc As RibbonPanelSource
            ISOPanelSrc = New RibbonPanelSource()

            ' Panel titles are localized through the resource manager. Only the Id is fixed, and
            ' the Id is what CheckPanelExists matches.
            ISOPanelSrc.Title = oResManager.GetString("BuildingBlocks")
            ISOPanelSrc.Id = "ID_BuildingBlocks"


            Dim mISOPanel As New RibbonPanel
            mISOPanel.Source = ISOPanelSrc

            If ribTab.Panels.Contains(mISOPanel) Then
                Exit Sub
            End If

            ribTab.Panels.Add(mISOPanel)

            Dim mSpcr As New RibbonSeparator
            mSpcr.SeparatorStyle = Autodesk.Windows.RibbonSeparatorStyle.Space
            ' Space-style separators pad the panel before and after the button.
            ISOPanelSrc.Items.Add(mSpcr)

            Dim ToolTipDescription As RibbonToolTip
            ToolTipDescription = GetRibbonToolTip
            ToolTipDescription = GetRibbonToolTip()
            ToolTipDescription.Title = oResManager.GetString("ISOBuildingBlocks")
            ToolTipDescription.Content = oResManager.GetString("InsertElementsFromIsoBuildingBlocks")


            Dim ISOButton As RibbonButton = New RibbonButton()
            ISOButton = New RibbonButton()
            ISOButton.Text = oResManager.GetString("IsoElements")
            ISOButton.KeyTip = "ISO"
            ISOButton.Id = "ISOBuildingBlocks"

            ' CommandParameter is the text handed to the button's command handler. The Id is kept
            ' equal to it for this button.
            ISOButton.CommandParameter = "ISOBuildingBlocks"
            ISOButton.LargeImage = LoadImage("ISOBuildingBlocks")
            ISOButton.Size = RibbonItemSize.Large
            ISOButton.ShowText = True
            ISOButton.ShowImage = True
            ISOButton.CommandHandler = New AdskCommandHandler
            ISOButton.Orientation = System.Windows.Controls.Orientation.Vertical


            ISOButton.ToolTip = ToolTipDescription
            ' NoResize keeps the large icon and label when the panel narrows.
            ISOButton.ResizeStyle = RibbonItemResizeStyles.NoResize
            ISOPanelSrc.Items.Add(ISOButton)
            ISOPanelSrc.Items.Add(mSpcr)


        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Adds an Annotation panel with one large Text button. It is guarded by the ID_Annotation
    ''' source Id like the other panel builders.
    ''' </summary>
    Private Sub AddAnnotationGroup(ribTab As RibbonTab)
        Try
            If CheckPanelExists(ribTab, "ID_Annotation") Then
                Exit Sub
            End If

            Dim mAnnotationPanelSrc As RibbonPanelSource
            mAnnotationPanelSrc = New RibbonPanelSource()

            mAnnotationPanelSrc.Title = oResManager.GetString("Annotation")
            mAnnotationPanelSrc.Id = "ID_Annotation"


            Dim mAnnotationPanel As New RibbonPanel
            mAnnotationPanel.Source = mAnnotationPanelSrc

            If ribTab.Panels.Contains(mAnnotationPanel) Then
                Exit Sub
            End If

            ribTab.Panels.Add(mAnnotationPanel)

            Dim mSpcr As New RibbonSeparator
            mSpcr.SeparatorStyle = Autodesk.Windows.RibbonSeparatorStyle.Space
            mAnnotationPanelSrc.Items.Add(mSpcr)

            Dim ToolTipDescription As RibbonToolTip
            ToolTipDescription = GetRibbonToolTip
            ToolTipDescription = GetRibbonToolTip()
            ToolTipDescription.Title = oResManager.GetString("Text")
            ToolTipDescription.Content = oResManager.GetString("CreatesDescriptionTexts")

            Dim mTextButton As RibbonButton = New RibbonButton()
            mTextButton = New RibbonButton()
            mTextButton.Text = oResManager.GetString("Text")
            mTextButton.KeyTip = "Text"
            mTextButton.Id = "HyDrawText"

            mTextButton.CommandParameter = "HyDrawText "
            mTextButton.LargeImage = LoadImage("singletext_32")
            mTextButton.Size = RibbonItemSize.Large
            mTextButton.ShowText = True
            mTextButton.ShowImage = True

            mTextButton.CommandHandler = New AdskCommandHandler
            mTextButton.Orientation = System.Windows.Controls.Orientation.Vertical


            mTextButton.ToolTip = ToolTipDescription
            mTextButton.ResizeStyle = RibbonItemResizeStyles.NoResize
            mAnnotationPanelSrc.Items.Add(mTextButton)

        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Adds a Properties panel with a single Match Properties button, whose parameter is MatchProp
    ''' followed by a space.
    ''' </summary>
    Private Sub AddPropertiesGroup(ribTab As RibbonTab)
        Try
            If CheckPanelExists(ribTab, "ID_Properties") Then
                Exit Sub
            End If

            Dim mPropertiesPanelSrc As RibbonPanelSource
            mPropertiesPanelSrc = New RibbonPanelSource()

            mPropertiesPanelSrc.Title = oResManager.GetString("Properties")
            mPropertiesPanelSrc.Id = "ID_Properties"


            Dim mPropertiesPanel As New RibbonPanel
            mPropertiesPanel.Source = mPropertiesPanelSrc

            If ribTab.Panels.Contains(mPropertiesPanel) Then
                Exit Sub
            End If

            ribTab.Panels.Add(mPropertiesPanel)

            Dim mSpcr As New RibbonSeparator
            mSpcr.SeparatorStyle = Autodesk.Windows.RibbonSeparatorStyle.Space
            mPropertiesPanelSrc.Items.Add(mSpcr)

            Dim ToolTipDescription As RibbonToolTip
            ToolTipDescription = GetRibbonToolTip
            ToolTipDescription = GetRibbonToolTip()
            ToolTipDescription.Title = oResManager.GetString("MatchProperty")
            ToolTipDescription.Content = oResManager.GetString("AppliesThePropertiesOfASelectedObjectToOtherObjects")

            Dim mMatchPropertyButton As RibbonButton = New RibbonButton()
            mMatchPropertyButton.Text = oResManager.GetString("MatchProperties")
            mMatchPropertyButton.KeyTip = "HMP"
            mMatchPropertyButton.Id = "HyDrawMatchProp"
            mMatchPropertyButton.CommandParameter = "MatchProp "
            mMatchPropertyButton.LargeImage = LoadImage("_1_match_32")

            mMatchPropertyButton.Size = RibbonItemSize.Large
            mMatchPropertyButton.ShowText = True
            mMatchPropertyButton.ShowImage = True

            mMatchPropertyButton.CommandHandler = New AdskCommandHandler
            mMatchPropertyButton.Orientation = System.Windows.Controls.Orientation.Vertical


            mMatchPropertyButton.ToolTip = ToolTipDescription
            mMatchPropertyButton.ResizeStyle = RibbonItemResizeStyles.NoResize
            mPropertiesPanelSrc.Items.Add(mMatchPropertyButton)

        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Adds the Modify panel of the symbol editor tab with five large buttons in a fixed order: add
    ''' display format, add solenoid information, insert symbol port, edit symbol port and insertion
    ''' point. Each button is followed by a space separator.
    ''' </summary>
    Private Sub AddModifySymbolGroup(ribTab As RibbonTab)
        Try
            If CheckPanelExists(ribTab, "ID_Modify") Then
                Exit Sub
            End If

            Dim ModifyPanelSrc As RibbonPanelSource
            ModifyPanelSrc = New RibbonPanelSource()

            ModifyPanelSrc.Title = oResManager.GetString("Modify")
            ModifyPanelSrc.Id = "ID_Modify"


            Dim ModifyPanel As New RibbonPanel
            ModifyPanel.Source = ModifyPanelSrc

            If ribTab.Panels.Contains(ModifyPanel) Then
                Exit Sub
            End If

            ribTab.Panels.Add(ModifyPanel)

            Dim mSpcr As New RibbonSeparator
            mSpcr.SeparatorStyle = Autodesk.Windows.RibbonSeparatorStyle.Space
            ModifyPanelSrc.Items.Add(mSpcr)

            Dim ToolTipDescription As RibbonToolTip
            ToolTipDescription = GetRibbonToolTip
            ToolTipDescription = GetRibbonToolTip()
            ToolTipDescription.Title = oResManager.GetString("AddDisplayFormat")
            ToolTipDescription.Content = oResManager.GetString("AddDisplayFormatTextToDefineTheDefaultLocationAndOrientation")

            Dim ADFButton As RibbonButton = New RibbonButton()

            ADFButton = New RibbonButton()
            ADFButton.Text = oResManager.GetString("AddDisplayFormatRibbon")
            ADFButton.KeyTip = "ADF"
            ADFButton.Id = "HyDrawLibraryAddDisplayFormat"
            ADFButton.CommandParameter = "HyDrawLibraryAddDisplayFormat"
            ADFButton.LargeImage = LoadImage("AddDisplayFormatLibrary")
            ADFButton.Size = RibbonItemSize.Large
            ADFButton.ShowText = True
            ADFButton.ShowImage = True

            ADFButton.CommandHandler = New AdskCommandHandler
            ADFButton.Orientation = System.Windows.Controls.Orientation.Vertical
            ADFButton.ToolTip = ToolTipDescription
            ADFButton.ResizeStyle = RibbonItemResizeStyles.NoResize
            ModifyPanelSrc.Items.Add(ADFButton)
            ModifyPanelSrc.Items.Add(mSpcr)

            ' The tooltip variable is reused, so a fresh RibbonToolTip is created for each button.
            ' Setting Title on the previous object would also change the text shown on the button
            ' that already holds it.
            ToolTipDescription = GetRibbonToolTip()
            ToolTipDescription.Title = oResManager.GetString("AddSolenoidInformation")
            ToolTipDescription.Content = oResManager.GetString("AddSolenoidIdAndFunctionTexts")
            Dim ASIButton As RibbonButton = New RibbonButton()

            ASIButton = New RibbonButton()
            ASIButton.Text = oResManager.GetString("AddSolenoidInfoRibbon")
            ASIButton.KeyTip = "ASI"
            ' Id and CommandParameter differ for this button, so a lookup by Id must use SolInfo.
            ASIButton.Id = "SolInfo"
            ASIButton.CommandParameter = "HyDrawLibraryAddSolenoidID"
            ASIButton.LargeImage = LoadImage("AddSolenoidIDLibrary")
            ASIButton.Size = RibbonItemSize.Large
            ASIButton.ShowText = True
            ASIButton.ShowImage = True

            ASIButton.CommandHandler = New AdskCommandHandler
            ASIButton.Orientation = System.Windows.Controls.Orientation.Vertical
            ASIButton.ToolTip = ToolTipDescription
            ASIButton.ResizeStyle = RibbonItemResizeStyles.NoResize
            ModifyPanelSrc.Items.Add(ASIButton)
            ModifyPanelSrc.Items.Add(mSpcr)

            ToolTipDescription = GetRibbonToolTip()
            ToolTipDescription.Title = oResManager.GetString("SymbolPortTitle")
            ToolTipDescription.Content = oResManager.GetString("SymbolPortContent")
            Dim ISPButton As RibbonButton = New RibbonButton()

            ISPButton = New RibbonButton()
            ISPButton.Text = oResManager.GetString("InsertSymbolPortRibbon")
            ISPButton.KeyTip = "ISP"
            ISPButton.Id = "AddPort"
            ISPButton.CommandParameter = "HyDrawLibraryAddInsertPort"
            ISPButton.LargeImage = LoadImage("Add_Symbol_Port_Library")
            ISPButton.Size = RibbonItemSize.Large
            ISPButton.ShowText = True
            ISPButton.ShowImage = True

            ISPButton.CommandHandler = New AdskCommandHandler
            ISPButton.Orientation = System.Windows.Controls.Orientation.Vertical
            ISPButton.ToolTip = ToolTipDescription
            ISPButton.ResizeStyle = RibbonItemResizeStyles.NoResize
            ModifyPanelSrc.Items.Add(ISPButton)
            ModifyPanelSrc.Items.Add(mSpcr)

            ToolTipDescription = GetRibbonToolTip()
            ToolTipDescription.Title = oResManager.GetString("EditSymbolPort")
            ToolTipDescription.Content = oResManager.GetString("RenameSymbolPort")
            Dim ESpButton As RibbonButton = New RibbonButton()

            ESpButton = New RibbonButton()
            ESpButton.Text = oResManager.GetString("EditSymbolPortRibbon")
            ESpButton.KeyTip = "ESP"
            ESpButton.Id = "EditPort"
            ESpButton.CommandParameter = "HyDrawLibraryEditSymbolPort"
            ESpButton.LargeImage = LoadImage("Edit_Symbol_Port")
            ESpButton.Size = RibbonItemSize.Large
            ESpButton.ShowText = True
            ESpButton.ShowImage = True

            ESpButton.CommandHandler = New AdskCommandHandler
            ESpButton.Orientation = System.Windows.Controls.Orientation.Vertical
            ESpButton.ToolTip = ToolTipDescription
            ESpButton.ResizeStyle = RibbonItemResizeStyles.NoResize
            ModifyPanelSrc.Items.Add(ESpButton)
            ModifyPanelSrc.Items.Add(mSpcr)

            ToolTipDescription = GetRibbonToolTip()
            ToolTipDescription.Title = oResManager.GetString("InsertionPoint")
            ToolTipDescription.Content = oResManager.GetString("ChangeTheInsertionPoint")
            Dim IPButton As RibbonButton = New RibbonButton()

            IPButton = New RibbonButton()
            IPButton.Text = oResManager.GetString("InsertionPointRibbon")
            IPButton.KeyTip = "IP"
            IPButton.Id = "InsertionPoint"
            IPButton.CommandParameter = "InsPoint"
            IPButton.LargeImage = LoadImage("InsPoint")
            IPButton.Size = RibbonItemSize.Large
            IPButton.ShowText = True
            IPButton.ShowImage = True

            IPButton.CommandHandler = New AdskCommandHandler
            IPButton.Orientation = System.Windows.Controls.Orientation.Vertical
            IPButton.ToolTip = ToolTipDescription
            IPButton.ResizeStyle = RibbonItemResizeStyles.NoResize
            ModifyPanelSrc.Items.Add(IPButton)
            ModifyPanelSrc.Items.Add(mSpcr)

        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds the Draw panel. A row panel grouped under the localized RibbonConnection name holds
    ''' four large vertical buttons, for fluid, dashed fluid, universal and envelope lines. All four
    ''' use AdskCommandHandlerArx rather than the handler used on the other panels.
    ''' </summary>
    Private Sub addDrawPanel(ribTab As RibbonTab)
        Try
            If CheckPanelExists(ribTab, "ID_Draw") Then
                Exit Sub
            End If

            Dim DrawPanelSrc As RibbonPanelSource
            DrawPanelSrc = New RibbonPanelSource()

            DrawPanelSrc.Title = oResManager.GetString("Draw")
            ' This panel also sets a Name, unlike the other panel builders.
            DrawPanelSrc.Name = "Draw"
            DrawPanelSrc.Id = "ID_Draw"


            Dim DrawPanel As New RibbonPanel
            DrawPanel.Source = DrawPanelSrc

            If ribTab.Panels.Contains(DrawPanel) Then
                Exit Sub
            End If

            ribTab.Panels.Add(DrawPanel)

            Dim mSpcr As New RibbonSeparator

            mSpcr.SeparatorStyle = Autodesk.Windows.RibbonSeparatorStyle.Space
            DrawPanelSrc.Items.Add(mSpcr)


            Dim ToolTipDescription As RibbonToolTip
            ToolTipDescription = GetRibbonToolTip

            Dim VertPanel As New RibbonRowPanel
            ' The row break placed first starts the row panel's content on a fresh row.
            Dim rbrk As New RibbonRowBreak
            VertPanel.Items.Add(rbrk)

            VertPanel.GroupName = oResManager.GetString("RibbonConnection")

            Dim Line As RibbonButton

            ToolTipDescription = GetRibbonToolTip()
            ToolTipDescription.Title = "Fluid Line"
            ToolTipDescription.Content = oResManager.GetString("CreatesFluidLineSegments")
            Line = New RibbonButton()
            Line.Id = "FluidLine"
            Line.KeyTip = "PL"
            Line.Text = oResManager.GetString("FluidLine")
            Line.CommandParameter = "FluidLine "
            ' Size is set to Standard here and to Large below. The last assignment wins, so these
            ' buttons show large.
            Line.Size = RibbonItemSize.Standard
            Line.ResizeStyle = RibbonItemResizeStyles.LargePreference
            ' Image and LargeImage come from the same name. LoadImage sends a name without a
            ' connection word to GetImage, so Fluid returns the fluid line icon.
            Line.Image = LoadImage("Fluid")

            Line.LargeImage = LoadImage("Fluid")
            Line.Size = RibbonItemSize.Large
            Line.ShowText = True
            Line.ShowImage = True
            Line.Orientation = System.Windows.Controls.Orientation.Vertical


            Line.ToolTip = ToolTipDescription
            Line.CommandHandler = New AdskCommandHandlerArx

            VertPanel.Items.Add(Line)

            ToolTipDescription = GetRibbonToolTip()
            ToolTipDescription.Title = "Dashed Fluid Line"
            ToolTipDescription.Content = oResManager.GetString("CreatesDashedFluidLineSegments")
            Line = New RibbonButton()
            Line.Id = "DashedFluidLine"
            Line.Text = oResManager.GetString("DashedFluidLine")
            Line.KeyTip = "TL"
            Line.CommandParameter = "DashedFluidLine "
            Line.Size = RibbonItemSize.Standard
            Line.ResizeStyle = RibbonItemResizeStyles.LargePreference
            Line.Image = LoadImage("DashedFluid")

            Line.LargeImage = LoadImage("DashedFluid")
            Line.Size = RibbonItemSize.Large
            Line.ShowText = True
            Line.ShowImage = True
            Line.Orientation = System.Windows.Controls.Orientation.Vertical


            Line.ToolTip = ToolTipDescription
            Line.CommandHandler = New AdskCommandHandlerArx

            VertPanel.Items.Add(Line)

            ToolTipDescription = GetRibbonToolTip()
            ToolTipDescription.Title = "Universal Line"
            ToolTipDescription.Content = oResManager.GetString("CreatesUniversalLineSegments")
            Line = New RibbonButton()
            Line.Id = "UniversalLine"


            ' This button gets no ResizeStyle, so it keeps the ribbon's default, unlike its three
            ' neighbours.
            Line.KeyTip = "SL"
            Line.Text = oResManager.GetString("UniversalLine")
            Line.CommandParameter = "UniversalLine "
            Line.Image = LoadImage("Universal")
            Line.LargeImage = LoadImage("Universal")
            Line.Size = RibbonItemSize.Standard
            Line.Size = RibbonItemSize.Large
            Line.ShowText = True
            Line.ShowImage = True

            Line.Orientation = System.Windows.Controls.Orientation.Vertical
            Line.ToolTip = ToolTipDescription
            Line.CommandHandler = New AdskCommandHandlerArx

            VertPanel.Items.Add(Line)
            ToolTipDescription = GetRibbonToolTip()

            ToolTipDescription.Title = "Envelope Line"
            ToolTipDescription.Content = oResManager.GetString("CreatesAssemblyEnvelopes")
            Line = New RibbonButton
            Line.Id = "EnvelopeLine"
            Line.Text = oResManager.GetString("EnvelopeLineInRibbon")
            Line.KeyTip = "EOL"
            Line.CommandParameter = "EnvelopeLine "

            Line.Size = RibbonItemSize.Standard
            Line.ResizeStyle = RibbonItemResizeStyles.LargePreference
            Line.Image = LoadImage("EnvelopeRibbon")
            Line.LargeImage = LoadImage("EnvelopeRibbon")
            Line.Size = RibbonItemSize.Large
            Line.ShowText = True
            Line.ShowImage = True
            Line.Orientation = System.Windows.Controls.Orientation.Vertical


            Line.ToolTip = ToolTipDescription
            Line.CommandHandler = New AdskCommandHandlerArx
            VertPanel.Items.Add(Line)


            ' The row panel is added as one item, so the four buttons stay together as a group
            ' between the leading and trailing separators.
            DrawPanelSrc.Items.Add(VertPanel)
            DrawPanelSrc.Items.Add(mSpcr)

        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Application combo of the symbol editor Type panel. WithEvents ties its CurrentChanged event
    ''' to the handler below, and as a field the same instance is reused across ribbon rebuilds.
    ''' </summary>
    Private WithEvents ribbonCombo2 As New RibbonCombo
    ''' <summary>
    ''' Repopulates the component types only when the chosen application differs from the one stored
    ''' in CompTypeRibbon.Tag by the last fill, so choosing the same entry again does nothing.
    ''' e.NewValue is read late-bound to get its text.
    ''' </summary>
    Private Sub ribbonCombo2_CurrentChanged(ByVal sender As Object, ByVal e As RibbonPropertyChangedEventArgs) Handles ribbonCombo2.CurrentChanged
        If e.NewValue.text <> CompTypeRibbon.Tag Then
            PopulateComponentType(e.NewValue.text)
        End If
    End Sub

    ''' <summary>
    ''' Component type combo, filled by PopulateComponentType. Its Tag holds the application name
    ''' used for the last successful fill.
    ''' </summary>
    Dim CompTypeRibbon As New RibbonCombo
    ''' <summary>
    ''' Looks up the application's ID and reads the edit mode from the drawing's XData. Unless the
    ''' mode is None, it fills the combo with None followed by every component type that has a
    ''' symbol for that application, then selects None. In component edit mode the query passes
    ''' False; in any other mode it passes True.
    ''' </summary>
    Private Sub PopulateComponentType(ByVal ApplicationType As String)
        Try
            Dim ComponentData As New HyDrawCAD_DataInterface.ComponentData
            Dim oHyDrawGenData = New HyDrawCAD_DataInterface.HyDrawGenData()

            Dim ApplicationID As Integer
            ApplicationID = oHyDrawGenData.GetApplicationID(ApplicationType)
            ' Each data helper is disposed as soon as its result has been read: this one after the
            ' application ID, ComponentData after the type table.
            oHyDrawGenData.Dispose()
            oHyDrawGenData = Nothing

            Dim editModeString As String = ""
            Dim editMode As PublicModule.EditMode = PublicModule.ReadEditModeFromXData(editModeString)

            If editMode = PublicModule.EditMode.None Then
                ' Exiting here leaves the existing items and Tag unchanged, so a later selection
                ' of the same application still tries to repopulate.
                Exit Sub
            End If

            Dim drCompType As DataTable
            If editModeString.ToUpperInvariant.Equals("COMPONENT") Then
                drCompType = ComponentData.GetComponentTypesWithSymbol(ApplicationID, False)
            Else
                drCompType = ComponentData.GetComponentTypesWithSymbol(ApplicationID, True)
            End If


            ComponentData.Dispose()

            ComponentData = Nothing

            CompTypeRibbon.Items.Clear()

            Dim ToolTipTitle As RibbonToolTip
            ToolTipTitle = GetRibbonToolTip
            ToolTipTitle.Title = oResManager.GetString("ComponentType")
            ToolTipTitle.Content = oResManager.GetString("ComponentType")
            CompTypeRibbon.ToolTip = ToolTipTitle


            Dim ComponentTypeAll As RibbonButton
            ToolTipTitle = GetRibbonToolTip
            ComponentTypeAll = New RibbonButton() With {.Name = oResManager.GetString("None"), .Text = oResManager.GetString("None"), .ToolTip = ToolTipTitle}
            CompTypeRibbon.Items.Add(ComponentTypeAll)

            ' Column 1 of each row supplies both the Name and the Text of the entry, and rows are
            ' added in table order. For example, a table with two rows gives three entries, with
            ' None first.
            For i As Integer = 0 To drCompType.Rows.Count - 1

                Dim ComponentType = New RibbonButton() With {.Name = drCompType.Rows(i)(1), .Text = drCompType.Rows(i)(1), .ToolTip = ToolTipTitle}
                CompTypeRibbon.Items.Add(ComponentType)

            Next

            ' The Tag is stored only after a successful fill, and the change handler compares
            ' against it.
            CompTypeRibbon.Tag = ApplicationType

            ' Item 0 is the None entry added above.
            CompTypeRibbon.Current = CompTypeRibbon.Items.Item(0)
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Matches panels by their source Id. An exception while reading, such as a panel without a
    ''' source, is swallowed and treated as not found.
    ''' </summary>
    Private Function CheckPanelExists(ribTab As RibbonTab, PanleSrcID As String) As Boolean
        Try

            For Each ribPanel As RibbonPanel In ribTab.Panels
                If ribPanel.Source.Id = PanleSrcID Then
                    Return True
                End If
            Next

        Catch ex As System.Exception
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Builds the Type panel for the symbol editor tab: one row panel with the application combo on
    ''' top and the component type combo below it.
    ''' </summary>
    Private Sub AddComboBoxInRibbonMenu(ribTab As RibbonTab)
        Try
            If CheckPanelExists(ribTab, "ID_Type") Then
                Exit Sub
            End If
            Dim PanelSrc As RibbonPanelSource
            PanelSrc = New RibbonPanelSource()

            PanelSrc.Name = "Type"

            PanelSrc.Title = oResManager.GetString("Type")

            PanelSrc.Id = "ID_Type"


            Dim Panel As New RibbonPanel
            Panel.Source = PanelSrc
            ribTab.Panels.Add(Panel)

            Dim vertPanel As New RibbonRowPanel()
            AddApplicationComboBox(vertPanel)
            AddComponentTypeComboBox(vertPanel)
            PanelSrc.Items.Add(vertPanel)
            ' Selecting the first application, Hydraulic, raises CurrentChanged, and its handler
            ' fills the component type list.
            ribbonCombo2.Current = ribbonCombo2.Items.Item(0)
        Catch ex As System.Exception
        End Try


    End Sub

    ''' <summary>
    ''' Configures the shared application combo with three fixed entries, Hydraulic, Pneumatic and
    ''' Electrical, in that order. It then appends a space separator and four row breaks before the
    ''' component combo is added.
    ''' </summary>
    Public Sub AddApplicationComboBox(ByRef vertPanel As RibbonRowPanel)
        Try

            Dim appLabel As New RibbonLabel()
            appLabel.Name = "Application label"
            appLabel.Id = "ID_Applicationlabel"
            appLabel.Text = "  Application"
            appLabel.IsVisible = False

            Dim CompLabel As New RibbonLabel
            CompLabel.Name = "Component Type label"
            CompLabel.Id = "ID_Componentlabel"
            CompLabel.Text = "  Component Type"
            CompLabel.IsVisible = False

            ribbonCombo2.Name = "Application"
            ribbonCombo2.Id = "ID_Application"
            ribbonCombo2.IsEnabled = True
            ribbonCombo2.ShowText = True
            ribbonCombo2.MinWidth = 250


            Dim ToolTipTitle As RibbonToolTip
            ToolTipTitle = GetRibbonToolTip
            ToolTipTitle.Title = oResManager.GetString("Application")
            ToolTipTitle.Content = "Application"
            ribbonCombo2.ToolTip = ToolTipTitle


            Dim VertButton As RibbonButton
            ToolTipTitle = GetRibbonToolTip
            ' All three entries share one tooltip object. The entry's text is what the change
            ' handler passes to PopulateComponentType as the application type.
            VertButton = New RibbonButton() With {.Name = "Hydraulic", .Text = "Hydraulic", .ToolTip = ToolTipTitle}
            ribbonCombo2.Items.Add(VertButton)

            VertButton = New RibbonButton() With {.Name = "Pneumatic", .Text = "Pneumatic", .ToolTip = ToolTipTitle}
            ribbonCombo2.Items.Add(VertButton)

            VertButton = New RibbonButton() With {.Name = "Electrical", .Text = "Electrical", .ToolTip = ToolTipTitle}
            ribbonCombo2.Items.Add(VertButton)

            vertPanel.Items.Add(ribbonCombo2)

            Dim mSpcr As New RibbonSeparator
            mSpcr.SeparatorStyle = Autodesk.Windows.RibbonSeparatorStyle.Space
            vertPanel.Items.Add(mSpcr)
            vertPanel.Items.Add(New RibbonRowBreak())
            vertPanel.Items.Add(New RibbonRowBreak())
            vertPanel.Items.Add(New RibbonRowBreak())
            vertPanel.Items.Add(New RibbonRowBreak())
        Catch ex As System.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Resets the shared component combo's text, tooltip and width and adds it after four more row
    ''' breaks. Its items come only from PopulateComponentType.
    ''' </summary>
    Private Sub AddComponentTypeComboBox(ByRef vertPanel As RibbonRowPanel)
        Try
            CompTypeRibbon.Name = "Component Type"
            CompTypeRibbon.Id = "ID_ComponentType"
            CompTypeRibbon.Text = ""
            Dim ToolTipTitle As RibbonToolTip
            ToolTipTitle = GetRibbonToolTip()
            CompTypeRibbon.ToolTip = ToolTipTitle
            CompTypeRibbon.IsEnabled = True
            CompTypeRibbon.ShowText = True
            CompTypeRibbon.MinWidth = 250
            vertPanel.Items.Add(New RibbonRowBreak())
            vertPanel.Items.Add(New RibbonRowBreak())
            vertPanel.Items.Add(New RibbonRowBreak())
            vertPanel.Items.Add(New RibbonRowBreak())

            vertPanel.Items.Add(CompTypeRibbon)
        Catch ex As System.Exception
        End Try

    End Sub

    ''' <summary>
    ''' This function rearrange the tabs
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RearrangeRibbonTabs()
        ' The check below works only when HyDrawHome is not already first. Names are compared
        ' exactly here, with case, unlike the case-insensitive match in ChangeRibbonAtRuntime.
        log("RearrangeRibbonTabs")
        Try
            ' Each HyDraw tab found is removed and reinserted at its target slot. For example, [A,
            ' HyDrawHome, HyDrawSystem] becomes [HyDrawHome, A, HyDrawSystem] at i = 1, and then
            ' [HyDrawHome, HyDrawSystem, A] at i = 2.
            If ribCntrl.Tabs(0).Name <> "HyDrawHome" Then
                log(ribCntrl.Tabs(0).Name)
                Dim ribTab As RibbonTab
                For i As Integer = 0 To ribCntrl.Tabs.Count - 1

                    ribTab = ribCntrl.Tabs(i)
                    If ribTab.Name = "HyDrawHome" Then
                        ' The home tab is also made the active tab as it is moved.
                        ribCntrl.ActiveTab = ribTab
                        ribCntrl.Tabs.RemoveAt(i)
                        ribCntrl.Tabs.Insert(0, ribTab)
                        If Not ribTab.IsActive Then
                            ribTab.IsActive = True
                        End If
                        log(ribTab.Name)
                    ElseIf ribTab.Name = "HyDrawSystem" Then
                        ribCntrl.Tabs.RemoveAt(i)
                        ribCntrl.Tabs.Insert(1, ribTab)
                    ElseIf ribTab.Name = "HyDrawServices" Then
                        ribCntrl.Tabs.RemoveAt(i)
                        ribCntrl.Tabs.Insert(2, ribTab)
                    End If
                Next
            End If
        Catch ex As System.Exception
            log(ex.Message)
        End Try
    End Sub
#Region "cache editor"
    ''' <summary>
    ''' Contextual tab IDs hidden while the symbol editor or the block editor is in use. GetButtonID
    ''' refills both lists for the current culture.
    ''' </summary>
    Private blockEditorTabId As New List(Of String)
    Private SymbolEditorTabId As New List(Of String)
    ''' <summary>
    ''' Tab that was active before an editor session began. It is saved once at the start of a
    ''' session, and it is restored and cleared when the drawing leaves the editor.
    ''' </summary>
    Private ActiveTabBeforeEdit As RibbonTab
    ''' <summary>
    ''' Set True when the mouse enters the ribbon and reset to False when the drawing leaves edit
    ''' mode. While it is False, the layout handler keeps activating the editor tab, so this forced
    ''' activation lasts only until the user first reaches the ribbon.
    ''' </summary>
    Dim LoadComplete As Boolean = False

    ''' <summary>
    ''' Refills the two ID lists from scratch on each call, choosing the en-US set or the other set
    ''' from the resource manager's current culture. The IDs are compared literally and must match
    ''' the tab IDs in the loaded menu.
    ''' </summary>
    Private Sub GetButtonID()
        blockEditorTabId.Clear()
        SymbolEditorTabId.Clear()

        If oResManager.GetCurrentCulture().ToString = "en-US" Then
            blockEditorTabId.Add("HYDRAWCAD.RBNU_240_19D80")
            blockEditorTabId.Add("HYDRAWCAD.RBNU_240_9CDAC")

            SymbolEditorTabId.Add("HYDRAWCAD.RBNU_231_523D6")
            SymbolEditorTabId.Add("HYDRAWCAD.RBNU_240_62CB5")
        Else
            blockEditorTabId.Add("HYDRAWCAD.RBNU_240_E616F")
            blockEditorTabId.Add("HYDRAWCAD.RBNU_240_A2AA1")

            SymbolEditorTabId.Add("HYDRAWCAD.RBNU_231_A75D4")
            SymbolEditorTabId.Add("HYDRAWCAD.RBNU_240_7B877")
        End If
    End Sub

    ''' <summary>
    ''' Values stored at position 1 of the AddEditType XData. The layout handler converts that
    ''' number into this enum.
    ''' </summary>
    Public Enum EditModeType
        IsEditMaster = 1
        IsAddMaster = 2
        IsEditSymbol = 3
        IsBuildSymbol = 4
    End Enum

    ''' <summary>
    ''' Runs on every ribbon layout update. In the block editor, a position-7 value of 1 or 3 in
    ''' AddEditType marks a symbol editor session. That hides the block editor tabs, loads the
    ''' symbol editor palette, sets the Save New button and activates the editor tab until the mouse
    ''' enters the ribbon. Any other value hides the symbol editor tabs and shows the block editor
    ''' tab. Outside the block editor, an active editor tab makes it restore the tab saved before
    ''' editing.
    ''' </summary>
    Private Sub rbnctrl_LayoutUpdated(sender As Object, e As EventArgs) Handles ribCntrl.LayoutUpdated
        Try

            'Hide all Editor tab for CAD HyDRaw

            If PublicModule.IsOpenINBE() Then
                Dim oResultBuf As ResultBuffer = PublicModule.ReadDocumentXData("AddEditType")

                GetButtonID()
                ' XData positions used: 0 block name, 1 edit type, 3 file path, 4 searched flag
                ' and 7 editor selector. A shorter buffer throws, and the whole handler is skipped
                ' through the Catch.
                If Not oResultBuf Is Nothing AndAlso CBool(oResultBuf.AsArray()(7).Value = "1" Or oResultBuf.AsArray()(7).Value = "3") Then
                    'Selecte tab depends on Editor
                    'Disable Save new for existing symbol

                    If ActiveTabBeforeEdit Is Nothing Then
                        ' Saved only when empty, so repeated layout updates during one session
                        ' keep the tab from before the session.
                        ActiveTabBeforeEdit = ribCntrl.ActiveTab
                    End If
                    HideTab(blockEditorTabId)
                    Dim CADDoc As Document = Application.DocumentManager.MdiActiveDocument
                    ' CInt of the stored value gives the enum; for example, 2 becomes IsAddMaster.
                    Dim AddEditType As EditModeType = CInt(oResultBuf.AsArray()(1).Value)
                    Dim FilePath As String = CStr(oResultBuf.AsArray()(3).Value)
                    Dim BlockName As String = CStr(oResultBuf.AsArray()(0).Value)
                    ' The nested block count of the active drawing is passed, together with the
                    ' block name, edit type and file path, to load the symbol editor palette.
                    Dim blockCount As Integer = PublicModule.GetNestedBlockListCount(CADDoc)
                    HyDrawCAD_SymbolEditor.HyDrawSymbolEditor.LoadSymbolEditor(BlockName, CInt(AddEditType), FilePath, blockCount)

                    ' Save New is hidden when adding a master, editing a symbol, for a symbol
                    ' found by search, or when the selector value is 1. For example, edit type 4
                    ' with selector 3 and no search flag shows the button.
                    If AddEditType = EditModeType.IsAddMaster Or AddEditType = EditModeType.IsEditSymbol Then
                        ShowHideSaveNewBtn(False)
                    ElseIf IsSearchedSymbol(oResultBuf) Then
                        ShowHideSaveNewBtn(False)
                    ElseIf oResultBuf.AsArray()(7).Value = "1" Then
                        ShowHideSaveNewBtn(False)
                    Else

                        ShowHideSaveNewBtn(True)
                    End If

                    If Not LoadComplete Then

                        ' A SUBSYSTEM file path activates the circuit tab. Any other path
                        ' activates the culture's editor tab.
                        If FilePath.ToUpperInvariant.Equals("SUBSYSTEM") Then

                            Dim ribTabCircuit As RibbonTab = ribCntrl.FindTab("HYDRAWCAD.tabCircuit")
                            ribTabCircuit.IsActive = True
                        Else
                            Dim ribTabCircuit As RibbonTab

                            If oResManager.GetCurrentCulture().ToString = "en-US" Then

                                ribTabCircuit = ribCntrl.FindTab("HYDRAWCAD.RBNU_240_62CB5")
                            Else
                                ribTabCircuit = ribCntrl.FindTab("HYDRAWCAD.RBNU_240_7B877")

                            End If
                            ribTabCircuit.IsActive = True

                        End If
                    End If
                Else

                    If ActiveTabBeforeEdit Is Nothing Then
                        ActiveTabBeforeEdit = ribCntrl.ActiveTab
                    End If


                    ' In a block editor session that is not a symbol editor one, the symbol editor
                    ' tabs are hidden instead.
                    HideTab(SymbolEditorTabId)

                    If Not LoadComplete Then

                        Dim ribtabSymb As RibbonTab
                        If oResManager.GetCurrentCulture().ToString = "en-US" Then
                            ribtabSymb = ribCntrl.FindTab("HYDRAWCAD.RBNU_240_19D80")
                        Else
                            ribtabSymb = ribCntrl.FindTab("HYDRAWCAD.RBNU_240_E616F")
                        End If
                        ' Displays the culture's block editor tab through the ribbon's contextual
                        ' tab mechanism.
                        ribtabSymb.RibbonControl.ShowContextualTab(ribtabSymb, False, True)
                    End If

                    ' The symbol editor palette is hidden whenever the block editor session is not
                    ' a symbol editor one.
                    HyDrawCAD_SymbolEditor.HyDrawSymbolEditor.PalleteHide()

                End If

            Else

                ' These four IDs are the editor tabs of both cultures. The saved tab is restored
                ' only when one of them is still active, and clearing it lets the next session
                ' save a new one.
                If ribCntrl.ActiveTab.Id = "HYDRAWCAD.RBNU_240_E616F" Or ribCntrl.ActiveTab.Id = "HYDRAWCAD.RBNU_240_62CB5" Or ribCntrl.ActiveTab.Id = "HYDRAWCAD.RBNU_240_19D80" Or ribCntrl.ActiveTab.Id = "HYDRAWCAD.RBNU_240_7B877" Then

                    If Not ActiveTabBeforeEdit Is Nothing Then
                        ribCntrl.ActiveTab = ActiveTabBeforeEdit
                        ActiveTabBeforeEdit = Nothing
                    End If

                End If
                HyDrawCAD_SymbolEditor.HyDrawSymbolEditor.PalleteHide()
                ' Resetting here re-arms the tab activation for the next editor session.
                LoadComplete = False
            End If

        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Marks that the user has reached the ribbon, which stops the layout handler from forcing the
    ''' editor tab active again.
    ''' </summary>
    Private Sub ribCntrl_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles ribCntrl.MouseEnter
        LoadComplete = True
    End Sub
#End Region
    ''' <summary>
    ''' Hides one set of contextual tabs and shows another. It then activates either the shown tabs
    ''' or, for a SUBSYSTEM library, the circuit tab plus the culture's editor tab. The hidden set
    ''' is deactivated last, so the tab saved by ActivateTab can be restored.
    ''' </summary>
    Public Sub ShowHideTab(ByVal HideTabID As List(Of String), ByVal ShowTabID As List(Of String), ByVal LibraryType As String)
        Try

            HideTab(HideTabID)
            ShowTab(ShowTabID)
            If LibraryType.ToUpperInvariant.Equals("SUBSYSTEM") Then
                Dim TabIDList As New List(Of String)
                TabIDList.Add("HYDRAWCAD.tabCircuit")
                If oResManager.GetCurrentCulture().ToString = "en-US" Then

                    TabIDList.Add("HYDRAWCAD.RBNU_231_523D6")
                Else
                    TabIDList.Add("HYDRAWCAD.RBNU_231_A75D4")
                End If
                ActivateTab(TabIDList)
            Else
                ActivateTab(ShowTabID)
            End If
            DeactivateTab(HideTabID)

        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Looks each ID up with FindTab and hides it as a contextual tab. The first failure ends the
    ''' loop and leaves any later IDs unhidden.
    ''' </summary>
    Public Sub HideTab(ByVal HideTabID As List(Of String))
        Try
            For Each TabId As String In HideTabID
                ribCntrl.HideContextualTab(ribCntrl.FindTab(TabId))
            Next
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sets IsVisible on each found tab. An ID that is not present yields Nothing, which throws and
    ''' ends the loop silently.
    ''' </summary>
    Public Sub ShowTab(ByVal ShowTabID As List(Of String))
        Try
            For Each TabId As String In ShowTabID
                Dim ribtab As RibbonTab = ribCntrl.FindTab(TabId)
                ribtab.IsVisible = True
            Next
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Activates each listed tab that is not yet marked, and the Tag value Active marks it. A
    ''' repeated call therefore does not overwrite ActiveTabBeforeEdit with an editor tab.
    ''' previousTab is read once before any activation, so every tab in the list saves the same
    ''' original tab.
    ''' </summary>
    Public Sub ActivateTab(ByVal TabID As List(Of String))
        Try
            Dim previousTab As RibbonTab = ribCntrl.ActiveTab
            For Each CurrentTabId As String In TabID
                Dim ribtab As RibbonTab = ribCntrl.FindTab(CurrentTabId)
                ' Tag is compared late-bound; Nothing and an empty string both mean unmarked.
                If ribtab.Tag Is Nothing OrElse ribtab.Tag = "" Then
                    ActiveTabBeforeEdit = previousTab
                    ribtab.IsActive = True
                    ribtab.Tag = "Active"
                End If

            Next
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reverse of ActivateTab: only tabs carrying a non-empty Tag are deactivated and unmarked, and
    ''' after each one the saved tab is made active again. If no tab was saved, the call on Nothing
    ''' throws and ends the loop.
    ''' </summary>
    Public Sub DeactivateTab(ByVal TabID As List(Of String))
        Try
            For Each CurrentTabId As String In TabID
                Dim ribtab As RibbonTab = ribCntrl.FindTab(CurrentTabId)
                If ribtab.Tag IsNot Nothing AndAlso ribtab.Tag <> "" Then
                    ribtab.IsActive = False
                    ribtab.Tag = ""
                    ActiveTabBeforeEdit.IsActive = True
                End If
            Next
        Catch ex As System.Exception
        End Try
    End Sub


    ' Determines whether the symbol is searched from Library

    Public Function IsSearchedSymbol(ByVal orebuf As ResultBuffer) As Boolean
        ' The passed buffer is not read. The AddEditType XData is fetched again and position 4 is
        ' converted to Boolean. The result is False when the data is missing, has fewer than five
        ' entries or cannot be converted.
        Dim issearched As Boolean = False
        Try
            Dim oResultBuf As ResultBuffer = PublicModule.ReadDocumentXData("AddEditType")

            If Not oResultBuf Is Nothing Then

                Dim xDataArray As TypedValue() = oResultBuf.AsArray
                If xDataArray.Length > 4 Then
                    issearched = CBool(xDataArray(4).Value.ToString())
                End If

            End If

        Catch ex As System.Exception
        End Try
        Return issearched
    End Function

    ' Shows or hides the Save new button
    Public Function ShowHideSaveNewBtn(hide As Boolean) As Boolean
        Try
            Dim ribtab As RibbonTab
            ' Finds the culture's editor tab, takes its first panel and sets the visibility of the
            ' second item in that panel's source. The argument goes straight into IsVisible, so
            ' True shows the item. Returns False if the tab, panel or item is missing.
            If oResManager.GetCurrentCulture().ToString = "en-US" Then
                ribtab = ribCntrl.FindTab("HYDRAWCAD.RBNU_231_523D6")
            Else
                ribtab = ribCntrl.FindTab("HYDRAWCAD.RBNU_231_A75D4")
            End If
            Dim ribpanel As RibbonPanel = ribtab.Panels(0)
            Dim buttongroup As RibbonItemCollection = ribpanel.Source.Items
            ' Position 1 assumes the Save New button is the second item in the panel. Reordering
            ' that panel in the menu file changes which item this toggles.
            buttongroup.Item(1).IsVisible = hide
            Return True
        Catch
            Return False
        End Try
    End Function


#End Region

#Region "QAT manipulation"



    ''' <summary>
    ''' Also the AccessQAT command. Each quick access toolbar button whose text contains a localized
    ''' connection word gets an image built from its own text. A button whose text is exactly Line
    ''' keeps its image.
    ''' </summary>
    <CommandMethod("AccessQAT")> _
    Public Sub ChangeImageOnQAT()

        log("ChangeImageOnQAT")
        Try
            Dim Qtool As QuickAccessToolBarSource
            Qtool = ComponentManager.QuickAccessToolBar
            For Each baritem In Qtool.Items
                If TypeOf baritem Is RibbonButton Then
                    Dim button As RibbonButton = baritem

                    log("Button Text = " + button.Text)

                    ' A button with no text throws on Contains, and the Catch then stops
                    ' processing the remaining buttons.
                    If button.Text.Contains(oResManager.GetString("Line")) _
                        Or button.Text.Contains(oResManager.GetString("Pressure")) _
                        Or button.Text.Contains(oResManager.GetString("Tank")) _
                        Or button.Text.Contains(oResManager.GetString("Suction")) _
                        Or button.Text.Contains(oResManager.GetString("Pilot")) _
                        Or button.Text.Contains(oResManager.GetString("Drain")) _
                        Or button.Text.Contains(oResManager.GetString("Working")) Then
                        If Not button.Text.Equals("Line") Then
                            ' LoadImage sends names containing a connection word to
                            ' GetConnectionButtonImage, so the icon's colour band follows the
                            ' configured connection of that name.
                            button.Image = LoadImage(button.Text)
                        End If

                    End If

                End If
            Next baritem
        Catch ex As System.Exception
            log(ex.Message)
        End Try
    End Sub


#End Region

    ' Add dialog launchers to the Circuit tab panels

    Private Sub AddCircuitTabDialogLaunchers(ribTab As RibbonTab)

        ' Puts dialog launchers on panels 0 and 4 of the home tab: connection settings on the
        ' first, ERP settings on the fifth. The indexes are positional, so the panel order in the
        ' menu file must keep these panels in place. With too few panels the error is logged and
        ' only the first launcher is set.
        Try
            Dim dlgLaunchButton As New RibbonButton
            Dim ribPanel As RibbonPanel = ribTab.Panels.Item(0)

            Dim ToolTipDescription As RibbonToolTip
            ToolTipDescription = GetRibbonToolTip()
            ToolTipDescription.Title = oResManager.GetString("ConnectionSettingsTitle")
            ToolTipDescription.Content = oResManager.GetString("ConnectionSettingsContent")
            dlgLaunchButton = New RibbonButton()
            dlgLaunchButton.Name = oResManager.GetString("ConnectionSettings")
            dlgLaunchButton.CommandParameter = "ConfigCon"
            dlgLaunchButton.Id = "ConfigCon"
            dlgLaunchButton.ShowImage = False
            dlgLaunchButton.Text = "ConnectionSettings"
            dlgLaunchButton.CommandHandler = New AdskCommandHandler
            dlgLaunchButton.ToolTip = ToolTipDescription
            ' Assigning DialogLauncher replaces any earlier button, so repeated rebuilds leave one
            ' launcher per panel.
            ribPanel.Source.DialogLauncher = dlgLaunchButton

            Dim ribPanel4 As RibbonPanel = ribTab.Panels.Item(4)

            ToolTipDescription = GetRibbonToolTip()
            ToolTipDescription.Title = oResManager.GetString("UpdateFromExcelSettings")
            ToolTipDescription.Content = oResManager.GetString("ConfigureUpdateFromExcelSettings")


            dlgLaunchButton = New RibbonButton()
            dlgLaunchButton.Name = oResManager.GetString("ErpSettings")
            dlgLaunchButton.CommandParameter = "ConfigERP"
            dlgLaunchButton.Id = "ConfigERP"
            dlgLaunchButton.ShowImage = False
            dlgLaunchButton.Text = "ERP"
            dlgLaunchButton.CommandHandler = New AdskCommandHandler
            dlgLaunchButton.ToolTip = ToolTipDescription
            ribPanel4.Source.DialogLauncher = dlgLaunchButton
        Catch ex As System.Exception
            log(If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ex.Message))
        End Try


    End Sub
    ''' <summary>
    ''' Builds a Modify Property panel with two fixed combos: application (Hydraulic, Pneumatic,
    ''' Electrical) and component type (two pump entries and a check valve), each preset to its
    ''' first entry. There is no existence check, so each call adds another panel.
    ''' </summary>
    Private Sub AddPropertyComboBox(ribTab As RibbonTab)

        Dim configextButton As RibbonButton
        Dim PanelSrc As RibbonPanelSource
        PanelSrc = New RibbonPanelSource()

        PanelSrc.Name = "Modify Property"

        PanelSrc.Title = "Modify Property"

        PanelSrc.Id = "ID_ModifyProperty"


        Dim Panel As New RibbonPanel
        Panel.Source = PanelSrc
        ribTab.Panels.Add(Panel)

        Dim vertButton As RibbonButton
        vertButton = New RibbonButton() With {.Name = "Pump Fixed Single", .Text = "Pump Fixed Single", .Id = "ID_PFS"}
        vertButton.CommandHandler = New AdskCommandHandler
        Dim VertButton2 As RibbonButton
        VertButton2 = New RibbonButton() With {.Name = "Pump Fixed Double", .Text = "Pump Fixed Double", .Id = "ID_PFD"}
        VertButton2.CommandHandler = New AdskCommandHandler
        Dim VertButton3 As RibbonButton
        VertButton3 = New RibbonButton() With {.Name = "Check Valve", .Text = "Check Valve - Screw-in Cartridge", .Id = "ID_CheckValve"}
        VertButton3.CommandHandler = New AdskCommandHandler


        configextButton = New RibbonButton() With {.Name = "Hydraulic", .Text = "Hydraulic", .Id = "ID_Hydraulic"}
        configextButton.ShowText = True
        configextButton.CommandHandler = New AdskCommandHandler
        Dim configextButton2 = New RibbonButton() With {.Name = "Pneumatic", .Text = "Pneumatic", .Id = "ID_Pneumatic"}
        configextButton2.ShowText = True
        configextButton2.CommandHandler = New AdskCommandHandler
        Dim configextButton4 = New RibbonButton() With {.Name = "Electrical", .Text = "Electrical", .Id = "ID_Electrical"}
        configextButton4.ShowText = True
        configextButton4.Size = RibbonItemSize.Large
        configextButton4.Orientation = System.Windows.Controls.Orientation.Vertical

        configextButton4.CommandHandler = New AdskCommandHandler
        Dim CombPartDetails As RibbonCombo
        CombPartDetails = New RibbonCombo() With {.Name = "Component Type", .Id = "ID_ComponentType", .Text = "Component Type"}
        CombPartDetails.IsEnabled = True

        CombPartDetails.ShowText = True
        CombPartDetails.MinWidth = 250

        CombPartDetails.Items.Add(vertButton)
        CombPartDetails.Items.Add(VertButton2)

        CombPartDetails.Items.Add(VertButton3)

        CombPartDetails.Current = vertButton


        Dim Combo1 As RibbonCombo
        Combo1 = New RibbonCombo() With {.Name = "Application", .Id = "ID_Application", .Text = "         Application"}
        Combo1.IsEnabled = True

        Combo1.ShowText = True
        Combo1.MinWidth = 250

        Combo1.Items.Add(configextButton)
        Combo1.Items.Add(configextButton2)

        Combo1.Items.Add(configextButton4)


        Combo1.Current = configextButton

        Dim vertRowPanel As New RibbonRowPanel
        vertRowPanel.Items.Add(New RibbonRowBreak())

        vertRowPanel.Items.Add(Combo1)
        vertRowPanel.Items.Add(New RibbonRowBreak())

        vertRowPanel.Items.Add(CombPartDetails)
        PanelSrc.Items.Add(vertRowPanel)

    End Sub
    ''' <summary>
    ''' Uses the same pattern as the circuit tab. Launchers for show/hide, item ID, list and title
    ''' block settings go on panels 1, 2, 3 and 8 of the system tab by position. A failure partway
    ''' leaves the earlier launchers in place and logs the message.
    ''' </summary>
    Private Sub AddSystemTabDialogLaunchers(ribTab As RibbonTab)

        Try
            Dim dlgLaunchButton As New RibbonButton
            Dim ribPanel As RibbonPanel = ribTab.Panels.Item(1)

            Dim ToolTipDescription As RibbonToolTip
            ToolTipDescription = GetRibbonToolTip()
            ToolTipDescription.Title = oResManager.GetString("ShowHideSettings")
            ToolTipDescription.Content = oResManager.GetString("ConfigurePropertyDisplay")
            dlgLaunchButton = New RibbonButton()
            dlgLaunchButton.Name = oResManager.GetString("ShowHideSettings")
            dlgLaunchButton.CommandParameter = "ConfigShowHide"
            dlgLaunchButton.Id = "ConfigShowHide"
            dlgLaunchButton.ShowImage = False
            dlgLaunchButton.Text = "ShowHide"
            dlgLaunchButton.CommandHandler = New AdskCommandHandler
            dlgLaunchButton.ToolTip = ToolTipDescription
            ribPanel.Source.DialogLauncher = dlgLaunchButton

            Dim ribPanel2 As RibbonPanel = ribTab.Panels.Item(2)

            ToolTipDescription = GetRibbonToolTip()
            ToolTipDescription.Title = oResManager.GetString("ItemidSettings")
            ToolTipDescription.Content = oResManager.GetString("ConfigureItemid")
            dlgLaunchButton = New RibbonButton()
            dlgLaunchButton.Name = oResManager.GetString("ItemidSettings")
            dlgLaunchButton.CommandParameter = "ConfigID"
            dlgLaunchButton.Id = "ConfigID"
            dlgLaunchButton.ShowImage = False
            dlgLaunchButton.Text = "ItemID"
            dlgLaunchButton.CommandHandler = New AdskCommandHandler
            dlgLaunchButton.ToolTip = ToolTipDescription
            ribPanel2.Source.DialogLauncher = dlgLaunchButton

            Dim ribPanel3 As RibbonPanel = ribTab.Panels.Item(3)


            ToolTipDescription = GetRibbonToolTip()
            ToolTipDescription.Title = oResManager.GetString("ListsSettings")
            ToolTipDescription.Content = oResManager.GetString("ConfigureListsSettings")
            dlgLaunchButton = New RibbonButton()
            dlgLaunchButton.Name = oResManager.GetString("ListsSettings")
            dlgLaunchButton.CommandParameter = "ConfigLists"
            dlgLaunchButton.Id = "ConfigLists"
            dlgLaunchButton.ShowImage = False
            dlgLaunchButton.Text = "Lists"
            dlgLaunchButton.CommandHandler = New AdskCommandHandler
            dlgLaunchButton.ToolTip = ToolTipDescription
            ribPanel3.Source.DialogLauncher = dlgLaunchButton

            Dim ribPanel8 As RibbonPanel = ribTab.Panels.Item(8)

            ToolTipDescription = GetRibbonToolTip()
            ToolTipDescription.Title = oResManager.GetString("TitleBlockSettings")
            ToolTipDescription.Content = oResManager.GetString("ConfigureDrawingTemplates")
            dlgLaunchButton = New RibbonButton()
            dlgLaunchButton.Name = oResManager.GetString("TitleBlockSettings")
            dlgLaunchButton.CommandParameter = "ConfigTitle"
            dlgLaunchButton.Id = "ConfigTitle"
            dlgLaunchButton.ShowImage = False
            dlgLaunchButton.Text = "TitleBlock"
            dlgLaunchButton.CommandHandler = New AdskCommandHandler
            dlgLaunchButton.ToolTip = ToolTipDescription
            ribPanel8.Source.DialogLauncher = dlgLaunchButton
        Catch ex As System.Exception
            log(If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ex.Message))
        End Try

    End Sub
    ''' <summary>
    ''' Renames the Tank and Pilot connection types to the localized Reservoir and Control in the
    ''' loaded configuration object. It matches the internal name in either its literal or its
    ''' localized form; the display name and the type text change, while the internal name stays.
    ''' </summary>
    Private Sub UpdateXmlForPilotNControl(ByRef oConnData As ConnectionConfig.Connections)
        Try
            For index As Integer = 0 To oConnData.ConnectionTypes.Count - 1
                If oConnData.ConnectionTypes(index).InternalName = oResManager.GetString("Tank") Or oConnData.ConnectionTypes(index).InternalName = "Tank" Then
                    oConnData.ConnectionTypes(index).ConnectionTypeName = oResManager.GetString("Reservoir")
                    oConnData.ConnectionTypes(index).ConnectionType = oResManager.GetString("Reservoir")
                ElseIf oConnData.ConnectionTypes(index).InternalName = "Pilot" Or oConnData.ConnectionTypes(index).InternalName = oResManager.GetString("Pilot") Then
                    oConnData.ConnectionTypes(index).ConnectionTypeName = oResManager.GetString("Control")
                    oConnData.ConnectionTypes(index).ConnectionType = oResManager.GetString("Control")
                End If

            Next

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub
#Region "Refesh Connection synbol icons"


    ''' <summary>
    ''' Refresh connection button images
    ''' </summary>
    ''' <param name="ribPanel"></param>
    ''' <remarks></remarks>
    Public Sub RefreshConnectionIcons(ByVal ribPanel As RibbonPanel)

        Dim IsNewLyInstalled As Boolean
        Try
            ' Reads the connection configuration once. This object, with Tank and Pilot renamed
            ' below, supplies the names looked up for every button.
            Dim oConnXml As New ConnectionConfig
            Dim oConnData As ConnectionConfig.Connections

            oConnData = oConnXml.ConnectionLines

            PublicModule.log("LoadISOLayers in Refresh")


            ' Generates layer settings XData in the active drawing when it has none yet. With no
            ' drawing open the step is skipped.
            If Not Application.DocumentManager.MdiActiveDocument Is Nothing Then

                Dim oLayerSettings = New HyDrawCAD2021_Utility.LayerSettings
                If Not oLayerSettings.CheckIfLayerSettingsXDataExist(Application.DocumentManager.MdiActiveDocument) Then
                    log("oLayerSettings.CheckIfLayerSettingsXDataExist")
                    oLayerSettings.GenerateLayerXData(Application.DocumentManager.MdiActiveDocument)
                    oLayerSettings = Nothing
                End If
            End If
            log("After oLayerSettings.CheckIfLayerSettingsXDataExist")

            UpdateXmlForPilotNControl(oConnData)
            IsNewLyInstalled = ReadIsNewlyInstalledFromRegistry()

            ' Right after installation, the method pauses three seconds while still pumping window
            ' messages before reordering the tabs. ReadIsNewlyInstalledFromRegistry clears the
            ' flag, so the pause happens once.
            If IsNewLyInstalled = True Then
                wait(3000)
            End If
            log("Before RearrangeRibbonTabs")

            RearrangeRibbonTabs()
            log("After RearrangeRibbonTabs")

            Dim rbRowPanel As RibbonRowPanel
            For Each rtItem In ribPanel.Source.Items
                If TypeOf rtItem Is RibbonRowPanel Then
                    rbRowPanel = rtItem
                    ' Only a row panel with exactly nine items is treated as the connection row;
                    ' other rows are left alone.
                    If rbRowPanel.Items.Count = 9 Then
                        For Each ribItem In rbRowPanel.Items
                            If TypeOf ribItem Is RibbonButton Then
                                log(ribItem.Text)
                                ' The old More Connections entry is removed and the loop exits at
                                ' once, since continuing a For Each after Remove would fail.
                                ' Buttons after it in the row are not renamed or re-imaged on this
                                ' pass.
                                If ribItem.Text = oResManager.GetString("MoreConn") Then
                                    rbRowPanel.Items.Remove(ribItem)
                                    Exit For
                                ElseIf ribItem.Text.Equals("TANK", StringComparison.InvariantCultureIgnoreCase) Then
                                    ' TANK and PILOT captions, in any case, get the names the
                                    ' configuration now uses, so the lookup below finds them.
                                    ribItem.Text = "Reservoir"
                                ElseIf ribItem.Text.Equals("PILOT", StringComparison.InvariantCultureIgnoreCase) Then
                                    ribItem.Text = "Control"
                                End If

                                log("RibbonItem = " + ribItem.Text)

                                ' InternalNameByName maps the caption to the configuration key.
                                ' Nothing skips the image, and an empty key is rebuilt from the
                                ' caption; for example, Reservoir gives Tank.
                                Dim InternalName As String = oConnData.InternalNameByName(ribItem.Text)
                                log("RibbonItem InternalName = " + InternalName)
                                If Not InternalName Is Nothing Then
                                    If InternalName = "" Then
                                        InternalName = GenerateInternalNameIfBlank(ribItem.Text)
                                    End If
                                    log("RibbonItem before LoadImage = " + InternalName)

                                    ribItem.Image = LoadImage(InternalName)
                                    log("RibbonItem after LoadImage = " + InternalName)
                                End If

                            End If
                        Next
                        log("AFter 6 conn")

                        ' Line1 is translated to its configured display name for the menu button's
                        ' tooltip.
                        Dim lineName As String = GetUpdateLineCaption("Line1")

                        Dim ToolTipLineIcon As RibbonToolTip
                        ToolTipLineIcon = GetRibbonToolTip()
                        ToolTipLineIcon.Title = oResManager.GetString("CustomConnTitle") + lineName
                        ToolTipLineIcon.Content = oResManager.GetString("CustomConnContent") + lineName + "."

                        ' A new More Connections menu button is built on every refresh. It carries
                        ' the tear-off list style and the Arx handler used by the line buttons.
                        Dim AllTypeLine As New RibbonMenuButton
                        AllTypeLine.Id = "AC9E0AC2-4D96-47B9-9FF2-D1C98A6457A1"

                        AllTypeLine.Text = oResManager.GetString("MoreConn")
                        AllTypeLine.KeyTip = "M"
                        AllTypeLine.Orientation = System.Windows.Controls.Orientation.Horizontal

                        AllTypeLine.Size = RibbonItemSize.Standard

                        ' The image is set but ShowImage is False, so only the text shows on the
                        ' button.
                        AllTypeLine.Image = LoadImage("Line1")
                        AllTypeLine.ShowText = True
                        AllTypeLine.ShowImage = False
                        AllTypeLine.ToolTip = ToolTipLineIcon
                        AllTypeLine.ResizeStyle = RibbonItemResizeStyles.NoResize
                        AllTypeLine.ListButtonStyle = Autodesk.Private.Windows.RibbonListButtonStyle.AppRibbonTearoff
                        AllTypeLine.CommandHandler = New AdskCommandHandlerArx

                        Try
                            If oConnData.ConnectionTypes.Count > 0 Then
                                ' Entries from index 6 onward go into the menu, and the first six
                                ' connection types are left to the row's own buttons. Key tips
                                ' count from L2: index 6 gives L2 and index 7 gives L3.
                                For index As Integer = 6 To oConnData.ConnectionTypes.Count - 1
                                    Dim LineName1 As String = oConnData.ConnectionTypes(index).ConnectionTypeName()


                                    Dim InternalLineName As String = oConnData.ConnectionTypes(index).InternalName

                                    lineName = GetUpdateLineCaption(LineName1)

                                    ToolTipLineIcon = GetRibbonToolTip()
                                    ToolTipLineIcon.Title = oResManager.GetString("CustomConnTitle") + lineName
                                    ToolTipLineIcon.Content = oResManager.GetString("CustomConnContent") + lineName + "."

                                    Dim CustomConn As New RibbonMenuItem
                                    CustomConn.Id = InternalLineName
                                    CustomConn.Text = lineName
                                    CustomConn.KeyTip = "L" & (index - 4)
                                    ' Every menu entry sends the same CustomLine parameter. What
                                    ' differs between entries is the Id, which holds the internal
                                    ' name, along with the text and image.
                                    CustomConn.CommandParameter = "CustomLine "
                                    CustomConn.Size = RibbonItemSize.Standard
                                    ' Each entry's icon is drawn from its internal name through
                                    ' LoadImage. It carries the connection colour when the name
                                    ' contains a connection word; any other name goes to GetImage
                                    ' and its default icon.
                                    CustomConn.Image = LoadImage(InternalLineName)
                                    CustomConn.ShowText = False
                                    CustomConn.ShowImage = True
                                    CustomConn.ToolTip = oResManager.GetString("CustomConnContent") + lineName + "."
                                    CustomConn.Tag = "CustomLine"
                                    CustomConn.CommandHandler = New AdskCommandHandlerArx
                                    AllTypeLine.Items.Add(CustomConn)
                                Next index
                                oConnData = Nothing
                            End If
                        Catch ex As System.Exception
                            log("custom exception " + ex.Message)
                        End Try

                        ' Added at the end of the row, taking the place of the entry removed
                        ' above.
                        rbRowPanel.Items.Add(AllTypeLine)
                    End If
                ElseIf TypeOf rtItem Is RibbonButton Then
                    Dim BtnConn As RibbonButton = rtItem
                    ' The Auto Connect button is found by its two-line localized caption. Its
                    ' checked state comes from IsManualConnection, with the settings read first if
                    ' DrgSetting is still Nothing, and it gets the handler that changes settings.
                    If BtnConn.Text.Trim() = oResManager.GetString("Auto") & System.Environment.NewLine & oResManager.GetString("Connect") Then
                        If DrgSetting Is Nothing Then
                            DrgSetting = CUtility.ReadData(Application.DocumentManager.MdiActiveDocument)
                        End If
                        IsmanualConn = DrgSetting.IsManualConnection
                        BtnConn.IsChecked = GetAutoConnectChecked()
                        BtnConn.CommandHandler = New AdskCommandHandlerChangeSettings
                    End If
                End If
            Next

        Catch ex As System.Exception

            ' Any failure in the refresh is shown to the user as a message box, unlike the logging
            ' used in most other methods.
            MsgBox("System.Exception: " + ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Maps a localized display caption back to an internal connection name by case-insensitive
    ''' comparison. An unknown caption falls back to Pressure.
    ''' </summary>
    Private Function GenerateInternalNameIfBlank(Name As String) As String
        If Name.ToUpperInvariant.Equals(oResManager.GetString("Reservoir").ToUpperInvariant) Then
            Return "Tank"
        ElseIf Name.ToUpperInvariant.Equals(oResManager.GetString("Pressure").ToUpperInvariant) Then
            Return "Pressure"
        ElseIf Name.ToUpperInvariant.Equals(oResManager.GetString("Control").ToUpperInvariant) Then
            Return "Control"
        ElseIf Name.ToUpperInvariant.Equals(oResManager.GetString("Drain").ToUpperInvariant) Then
            Return "Drain"
        ElseIf Name.ToUpperInvariant.Equals(oResManager.GetString("Suction").ToUpperInvariant) Then
            Return "Suction"
        ElseIf Name.ToUpperInvariant.Equals(oResManager.GetString("Working").ToUpperInvariant) Then
            Return "Working"
        Else
            Return "Pressure"
        End If
    End Function

    ''' <summary>
    ''' Busy-waits for the given number of milliseconds while calling DoEvents on each pass, so the
    ''' window keeps processing messages. The calling thread stays occupied the whole time.
    ''' </summary>
    Private Sub wait(interval As Integer)
        Dim sw As New Stopwatch
        sw.Start()
        Do While sw.ElapsedMilliseconds < interval
            System.Windows.Forms.Application.DoEvents()
        Loop
        sw.Stop()
    End Sub

    ''' <summary>
    ''' Returns True only when manual connection is 0. With manual connection set and a drawing
    ''' open, it turns the drawing's Orthomode off and returns the default False. With no drawing,
    ''' it reads the settings without a document and decides from them.
    ''' </summary>
    Private Function GetAutoConnectChecked() As Boolean
        Try
            If IsmanualConn = 0 Then
                Return True
            Else

                If Not Application.DocumentManager.MdiActiveDocument Is Nothing Then

                    Application.DocumentManager.MdiActiveDocument.Database.Orthomode = False
                Else
                    Dim oSettings As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(Nothing)
                    IsmanualConn = oSettings.IsManualConnection
                    If IsmanualConn = 0 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        Catch ex As System.Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Every tooltip in this class comes from here, so help is disabled on all of them; callers
    ''' then set Title and Content.
    ''' </summary>
    Private Function GetRibbonToolTip() As RibbonToolTip

        Dim retToolTip As New RibbonToolTip()
        retToolTip.IsHelpEnabled = False
        Return retToolTip
    End Function

#End Region

    Friend Const AutoConnectUID As String = "FB8A80FE-CD20-4987-A83C-09712A4EEE76"


#Region "Load button image and Line new command"

    ''' <summary>
    ''' Load button image from embedded icon
    ''' </summary>
    ''' <param name="ImageName">Image Name</param>
    ''' <returns>BitmapImage</returns>
    ''' <remarks></remarks>
    Private Function LoadImage(ByVal ImageName As String) As BitmapImage
        log("Load Image " + ImageName)
        Try
            Dim stream As New System.IO.MemoryStream()
            ' Picks a bitmap source by name, writes it into a memory stream and wraps the stream
            ' in a WPF BitmapImage. The order of tests matters: NoImage first, then any name
            ' containing a literal or localized connection word, which gets a generated coloured
            ' icon, then the two PNG resources, and GetImage for everything else. For example,
            ' Pressure is generated and InsPoint comes from GetImage.
            If ImageName = "NoImage" Then
                Dim bitmapImages As Bitmap
                bitmapImages = My.Resources.Denied_Cross

                bitmapImages.Save(stream, System.Drawing.Imaging.ImageFormat.Png)

            ElseIf ImageName.Contains("Line") Or ImageName.Contains("Pressure") _
                Or ImageName.Contains("Tank") Or ImageName.Contains("Suction") _
                Or ImageName.Contains("Pilot") Or ImageName.Contains("Drain") _
                Or ImageName.Contains("Working") Or ImageName.Contains(oResManager.GetString("Line")) _
                Or ImageName.Contains(oResManager.GetString("Pressure")) _
                Or ImageName.Contains(oResManager.GetString("Tank")) _
                Or ImageName.Contains(oResManager.GetString("Suction")) _
                Or ImageName.Contains(oResManager.GetString("Pilot")) _
                Or ImageName.Contains(oResManager.GetString("Drain")) _
                Or ImageName.Contains(oResManager.GetString("Working")) Then
                'Choose  line colour from color wheel
                Dim bitmapImages As Bitmap
                bitmapImages = GetConnectionButtonImage(ImageName)
                bitmapImages.Save(stream, System.Drawing.Imaging.ImageFormat.Png)


            ElseIf ImageName.Equals("singletext_32") Then
                Dim bitmapImages As Bitmap
                bitmapImages = My.Resources.singletext_32
                bitmapImages.Save(stream, System.Drawing.Imaging.ImageFormat.Png)
            ElseIf ImageName.Equals("_1_match_32") Then
                Dim bitmapImages As Bitmap
                bitmapImages = My.Resources._1_match_32
                bitmapImages.Save(stream, System.Drawing.Imaging.ImageFormat.Png)

            Else
                Dim img As System.Drawing.Icon
                img = GetImage(ImageName)
                ' Icons are saved in icon format into the stream, and BitmapImage decodes them
                ' just like the PNGs.
                img.Save(stream)
            End If


            Dim imgClass As New BitmapImage
            Dim image As BitmapImage
            image = imgClass
            image.BeginInit()
            ' BeginInit and EndInit bracket the StreamSource assignment. Any exception above is
            ' logged, and the function then returns Nothing.
            image.StreamSource = stream
            image.EndInit()

            Return image
        Catch ex As System.Exception
            log("LoadImage " + ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Get icon from the resources by image name
    ''' </summary>
    ''' <param name="imageName">Image name</param>
    ''' <returns>Icon</returns>
    ''' <remarks></remarks>
    Public Function GetImage(ByVal imageName As String) As System.Drawing.Icon
        ' Maps a button image name to an icon resource by exact, case-sensitive comparison.
        ' Several names share a resource, and any unknown name returns the default 32-pixel add-in
        ' icon rather than Nothing.
        If imageName = "HyDraw" Then
            Return My.Resources.HyDrawCAD2017_32
        ElseIf imageName = "HyDraw_16" Then
            Return My.Resources.HyDrawCAD2017_16
        ElseIf imageName = "HyDraw_LI" Then
            Return My.Resources.HyDrawCAD2017_32
        ElseIf imageName = "Refresh" Then
            Return My.Resources.Refresh_Properties_16_n_i32
        ElseIf imageName = "ShowHideProp" Then
            Return My.Resources.Show_Hide_Properties_16_n_i32
        ElseIf imageName = "ShowHideProp32" Then
            Return My.Resources.Show_Hide_Properties_32_n_i32
        ElseIf imageName = "StackSymbols_16" Then
            Return My.Resources.Stack_16_n_i32
        ElseIf imageName = "StackSymbols" Then
            Return My.Resources.Stack_32_n_i32
        ElseIf imageName = "Insert" Then
            Return My.Resources.Insert_From_Library_32_n_i32
        ElseIf imageName = "Insert_16" Then
            Return My.Resources.Insert_From_Library_16_n_i32
        ElseIf imageName = "RequestQuotes" Then
            Return My.Resources.Request_Manifold_Quote_32_n_i32
        ElseIf imageName = "Insert_PartList" Then
            Return My.Resources.Insert_From_Part_List_16_n_i32
        ElseIf imageName = "Settings" Then
            Return My.Resources.Options_32_n_i32
        ElseIf imageName = "Settings_16" Then
            Return My.Resources.Options_16_n_i32
        ElseIf imageName = "Envelop_16" Then
            Return My.Resources.Insert__Envelope_16_n_i322
        ElseIf imageName = "Envelop" Then
            Return My.Resources.Insert__Envelope_32_n_i32
        ElseIf imageName = "FlipRight" Then
            Return My.Resources.Rotate_Clockwise_16_n_i32
        ElseIf imageName = "FlipLeft" Then
            Return My.Resources.Rotate_Counter_Clockwise_16_n_i32
        ElseIf imageName = "FlipHorizontal" Then
            Return My.Resources.Flip_Horizontal_16_n_i32
        ElseIf imageName = "FlipVertical" Then
            Return My.Resources.Flip_Vertical_16_n_i32
        ElseIf imageName = "AlignPorts" Then
            Return My.Resources.Align_Symbol_Ports_16_n_i32
        ElseIf imageName = "AlignSymbols" Then
            Return My.Resources.Align_Symbols_Left_16_n_i32
        ElseIf imageName = "AlignSystemPortName" Then
            Return My.Resources.Align_External_Port_Names_16_n_i32
        ElseIf imageName = "InsertTerminator" Then
            Return My.Resources.Insert_Terminator_16_n_i32
        ElseIf imageName = "InsertConnctionPoint" Then
            Return My.Resources.Insert_a_Connection_Point_16_n_i32
        ElseIf imageName = "EditProperty" Then
            Return My.Resources.Edit_Properties_32_n_i32
        ElseIf imageName = "EditProperty_16" Then
            Return My.Resources.Edit_Properties_16_n_i32
        ElseIf imageName = "EditPortName" Then
            Return My.Resources.Edit_Symbol_Port_16_n_i32
        ElseIf imageName = "ShowHidePortName" Then
            Return My.Resources.Show_Hide_Port_Name_16_n_i32
        ElseIf imageName = "PurgePrice" Then
            Return My.Resources.Purge_Price_Data_16_n_i32
        ElseIf imageName = "CopyProp" Then
            Return My.Resources.Copy_Properties_16_n_i32
        ElseIf imageName = "InsertBalloon" Then
            Return My.Resources.Recreate_Balloon_16_n_i32
        ElseIf imageName = "InsertBalloonNo" Then
            Return My.Resources.Reassign_Item_ID_16_n_i32
        ElseIf imageName = "MDTools" Then
            Return My.Resources.Export_to_MDTools_32_n_i32
        ElseIf imageName = "MDTools_16" Then
            Return My.Resources.Export_to_MDTools_16_n_i32
        ElseIf imageName = "ChangeText" Then
            Return My.Resources.Change_Text_Height_32_n_i32
        ElseIf imageName = "ChangeText_16" Then
            Return My.Resources.Change_Text_Height_16_n_i32
        ElseIf imageName = "CostEstimation" Then
            Return My.Resources.estimatemanifoldcost
        ElseIf imageName = "CollatelinkedDocs_32" Then
            Return My.Resources.Collate_Document_32_n_i32
        ElseIf imageName = "CollatelinkedDocs_16" Then
            Return My.Resources.Collate_Document_16_n_i32
        ElseIf imageName = "CollateCAD" Then
            Return My.Resources.Collate_CAD_Files_32_n_i32
        ElseIf imageName = "CollateCAD_16" Then
            Return My.Resources.Collate_CAD_Files_16_n_i32
        ElseIf imageName = "CreatePartList" Then
            Return My.Resources.Parts_List_16_n_i32
        ElseIf imageName = "CreatePartList32" Then
            Return My.Resources.Parts_List_32_n_i32
        ElseIf imageName = "CreatePortList" Then
            Return My.Resources.Port_List_32_n_i32
        ElseIf imageName = "CreatePortList_16" Then
            Return My.Resources.Port_List_16_n_i32
        ElseIf imageName = "CreateNetList" Then
            Return My.Resources.Net_List_16_n_i32
        ElseIf imageName = "EditinPlace" Then
            Return My.Resources.Edit_Symbol_16_n_i32
        ElseIf imageName = "Help" Then
            Return My.Resources.Help
        ElseIf imageName = "ChekPointerTools" Then
            Return My.Resources.Check_Image
        ElseIf imageName = "RelocateSymbol" Then
            Return My.Resources.Move_Symbol_32_n_i32
        ElseIf imageName = "RelocateSymbol_16" Then
            Return My.Resources.Move_Symbol_16_n_i32
        ElseIf imageName = "PurgeProperty" Then
            Return My.Resources.Purge_Properties_16_n_i32
        ElseIf imageName = "RotateText" Then
            Return My.Resources.Rotate_Text_32_n_i32
        ElseIf imageName = "RotateText_16" Then
            Return My.Resources.Rotate_Text_16_n_i32
        ElseIf imageName = "CADText" Then
            Return My.Resources.Text
        ElseIf imageName = "LargeCADText" Then
            Return My.Resources.Text
        ElseIf imageName = "QMHome" Then
            Return My.Resources.Go_to_16_n_i32
        ElseIf imageName = "eFASTHome" Then
            Return My.Resources.Goto_ralvoVikManifolds_b
        ElseIf imageName = "QMConnectionSettings" Then
            Return My.Resources.Internet_Settings_32_n_i32
        ElseIf imageName = "QMConnectionSettings_16" Then
            Return My.Resources.Internet_Settings_16_n_i32
        ElseIf imageName = "PurgeQmData" Then
            Return My.Resources.Purge_Data_16_n_i32
        ElseIf imageName = "SubmitToQM" Then
            Return My.Resources.Submit_Circuit_32_n_i32
        ElseIf imageName = "SubmitToQM_16" Then
            Return My.Resources.Submit_Circuit_16_n_i32
        ElseIf imageName = "QMCheckDesign" Then
            Return My.Resources.Check_Design_Status_16_n_i32
        ElseIf imageName = "StretchConn" Then
            Return My.Resources.Stretch_Connection_32_n_i32
        ElseIf imageName = "StretchConn_16" Then
            Return My.Resources.Stretch_Connection_16
        ElseIf imageName = "AutoConnect" Then
            Return My.Resources.Auto_Connect_32_n_i32
        ElseIf imageName = "AutoConnect_16" Then
            Return My.Resources.Auto_Connect_16_n_i32
        ElseIf imageName = "DeleteSymbol_16" Then
            Return My.Resources.Delete_Symbol_16_n_i32
        ElseIf imageName = "DeleteSymbol" Then
            Return My.Resources.DeleteSymbol
        ElseIf imageName = "MatchConProp" Then
            Return My.Resources.Match_Connection_Properties_32_n_i32
        ElseIf imageName = "MatchConProp_16" Then
            Return My.Resources.Match_Connection_Properties_16
        ElseIf imageName = "DataAcessSettings" Then
            Return My.Resources.Data_Access_Settings_32_n_i32
        ElseIf imageName = "DataAcessSettings_16" Then
            Return My.Resources.Data_Access_Settings_16_n_i32
        ElseIf imageName = "FPTSubscriptionInfo" Then
            Return My.Resources.Subscription_Information_16_n_i32
        ElseIf imageName = "DataLibrary" Then
            Return My.Resources.Component_Data_Available_16_n_i32
        ElseIf imageName = "TermsOfUsage" Then
            Return My.Resources.Terms_of_Usage_16_n_i32
        ElseIf imageName = "ContactInfo" Then
            Return My.Resources.Contact_Info_16_n_i32
        ElseIf imageName = "CheckStatus" Then
            Return My.Resources.Check_Design_Status_16_n_i32
        ElseIf imageName = "SolenoidList" Then
            Return My.Resources.Create_Solenoid_Actuation_Chart_16_n_i32
        ElseIf imageName = "SolenoidInfo" Then
            Return My.Resources.Edit_Solenoid_Info_32_n_i32
        ElseIf imageName = "SolenoidInfo_16" Then
            Return My.Resources.Edit_Solenoid_Info_16_n_i32
        ElseIf imageName = "UpdateProp" Then
            Return My.Resources.Update_Property_List_16_n_i32
        ElseIf imageName = "Help_2D" Then
            Return My.Resources.AutoCAD_Help_16_n_i32
        ElseIf imageName = "Help_CD" Then
            Return My.Resources.HyDraw_User_Manual_16_n_i32
        ElseIf imageName = "AddNewDispProp_16" Then
            Return My.Resources.Add_New_Properties_16_n_i32
        ElseIf imageName = "AddNewDispProp" Then
            Return My.Resources.Add_New_Properties_32_n_i32
        ElseIf imageName = "UnitConveter" Then
            Return My.Resources.Unit_Converter
        ElseIf imageName = "ERP_Interface_16_n_i32" Then
            Return My.Resources.ERPInterface
        ElseIf imageName = "ERPInterface32" Then
            Return My.Resources.ERPInterface32
        ElseIf imageName = "DesignNoteList" Then
            Return My.Resources.DesignNoteList
        ElseIf imageName = "DesignNoteShow" Then
            Return My.Resources.DesignNote_Hide
        ElseIf imageName = "InsertGaugePort" Then
            Return My.Resources.Insert_GaugePort
        ElseIf imageName = "InsertGaugePort_16" Then
            Return My.Resources.Insert_Gauge_Port_16_n_i32
        ElseIf imageName = "HosesList" Then
            Return My.Resources.Hose_List
        ElseIf imageName = "HosesList_16" Then
            Return My.Resources.Create_Hose_List_16_n_i32
        ElseIf imageName = "ReassignHoseID" Then
            Return My.Resources.Reassign_Hose_ID
        ElseIf imageName = "InsertTitleBlock" Then
            Return My.Resources.Insert_Title_Block_32_n_i32
        ElseIf imageName = "InsertTitleBlock_16" Then
            Return My.Resources.Insert_Title_Block_16_n_i32
        ElseIf imageName = "EditTitleBlock" Then
            Return My.Resources.Edit_Title_Properties_32_n_i32
        ElseIf imageName = "EditTitleBlock_16" Then
            Return My.Resources.Edit_Title_Properties_16_n_i32
        ElseIf imageName = "joinConnection_16" Then
            Return My.Resources.Merge_Connection_Line_16_n_i32
        ElseIf imageName = "joinConnection" Then
            Return My.Resources.Merge_Connection_Line_32_n_i32
        ElseIf imageName = "ConvertToHyDraw" Then
            Return My.Resources.Convert_to_HyDraw_32
        ElseIf imageName = "ConvertToHyDraw_16" Then
            Return My.Resources.Convert_to_HyDraw16
        ElseIf imageName = "QMSettings" Then
            Return My.Resources.HyDrawCAD2017_32
        ElseIf imageName = "HyDrawSchematicCheck_16" Then
            Return My.Resources.Schematic_Check_161
        ElseIf imageName = "HyDrawSchematicCheck_32" Then
            Return My.Resources.Schematic_Check___32
        ElseIf imageName = "UpdateDrawing_32" Then
            Return My.Resources.Update_Drawing_32
        ElseIf imageName = "UpdateDrawing_16" Then
            Return My.Resources.Update_Drawing_16
        ElseIf imageName = "InsertAOrificeDisc_32" Then
            Return My.Resources.Insert_Orifice_Disc_32
        ElseIf imageName = "InsertAOrificeDisc_16" Then
            Return My.Resources.Insert_Orifice_Disc_16
        ElseIf imageName = "HyDrawInsertJumpingReferance_16" Then
            Return My.Resources.Insert_Jumping_Reference
        ElseIf imageName = "FindJumpingReference" Then
            Return My.Resources.Find_Jumping_Reference
        ElseIf imageName = "EditJumpingReference" Then
            Return My.Resources.Edit_Jumping_Reference
        ElseIf imageName = "AddDisplayFormatLibrary" Then
            Return My.Resources.AddDisplayFormatLibrary_32_24_16
        ElseIf imageName = "AddSolenoidIDLibrary" Then
            Return My.Resources.AddSolenoidIDLibrary_32_24_16
        ElseIf imageName = "ISOBuildingBlocks" Then
            Return My.Resources.ISO_32
        ElseIf imageName = "Add_Symbol_Port_Library" Then
            Return My.Resources.Insert_Symbol_Port_32
        ElseIf imageName = "Edit_Symbol_Port" Then
            Return My.Resources.Edit_Symbol_Port_32
        ElseIf imageName = "InsPoint" Then
            Return My.Resources.Insertion_point_32
        ElseIf imageName = "Fluid" Then
            Return My.Resources.Fluid_Line_32
        ElseIf imageName = "DashedFluid" Then
            Return My.Resources.Dashed_Fluid_Line_32
        ElseIf imageName = "Universal" Then
            Return My.Resources.Universal_Line_32
        ElseIf imageName = "EnvelopeRibbon" Then
            Return My.Resources.Envelope_32
        Else
            Return My.Resources.HyDrawCAD2017_32
        End If
    End Function

    ''' <summary>
    ''' Get embedded resource stream for specific assembly of current project
    ''' </summary>
    ''' <param name="ImageName">Embedded resource name</param>
    ''' <returns>Stream</returns>
    ''' <remarks></remarks>
    Protected Shared Function GetEmbeddedResourceStream(ByVal ImageName As String) As Stream
        ' Builds the resource name from the first manifest resource name, a dot and the image
        ' name; for example, Root.resources and Line.ico give Root.resources.Line.ico. The stream
        ' is Nothing when no resource has that name.
        Dim names As String() = _
            Assembly.GetExecutingAssembly().GetManifestResourceNames()
        Return Assembly.GetExecutingAssembly().GetManifestResourceStream(names(0) + "." + ImageName)
    End Function

    ''' <summary>
    ''' Create Connection button image with specific color
    ''' </summary>
    ''' <param name="ButtonName">Connection Button name</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetConnectionButtonImage(ByVal ButtonName As String) As Bitmap

        ' Asks GetLineColor for the colour and dash style of the named connection and draws the
        ' dashed or solid icon with it. A colour of -1 leaves the bitmap Nothing before it is
        ' passed to ScaleImage. Errors are logged and Nothing is returned.
        Dim bitmapImages As Bitmap = Nothing
        Try
            log("GetConnectionButtonImage " + ButtonName)
            Dim Colornum As Integer

            Dim bisDashLine As Boolean = False
            Colornum = GetLineColor(ButtonName, bisDashLine)
            If Not Colornum = -1 Then
                If bisDashLine Then
                    bitmapImages = GetButtonImageforDASH(Colornum)
                Else
                    bitmapImages = GetButtonImage(Colornum)
                End If

            End If

            bitmapImages = PublicModule.ScaleImage(bitmapImages)
            Return bitmapImages

        Catch ex As System.Exception
            log("GetConButImage " + ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Returns the configured display name for a connection key, or the key itself when no
    ''' configuration is loaded or the lookup throws.
    ''' </summary>
    Private Function GetUpdateLineCaption(LineName As String) As String
        Try

            Dim LineType As New HyDrawCAD2021_Utility.ConnectionConfig

            Dim oConnData As ConnectionConfig.Connections = LineType.ConnectionLines
            If oConnData Is Nothing Then
                Return LineName
            Else
                Return oConnData.ConnectionType(LineName).ConnectionTypeName.ToString
            End If
        Catch ex As System.Exception
            Return LineName
        End Try
    End Function

    ''' <summary>
    ''' Resolves the OLE colour number and dash flag for a connection. It looks the name up as a
    ''' key, and if that throws, converts a display name to its key and tries again. ByLayer colour
    ''' and pattern are taken from the layer named in the configuration, and any pattern other than
    ''' Continuous sets IsDashLine.
    ''' </summary>
    Private Function GetLineColor(LineName As String, ByRef IsDashLine As Boolean) As Integer
        ' As an OLE colour, 255 is red, with red in the low byte. This value is returned if
        ' reading the configuration fails before parsing.
        Dim ColorNumber As Integer = 255 'Red

        Try
            IsDashLine = False
            Dim LineType As New HyDrawCAD2021_Utility.ConnectionConfig
            Dim oconnData As ConnectionConfig.Connections = LineType.ConnectionLines
            Dim ColornumString As String
            Dim LineTypeString As String
            Try
                If oconnData Is Nothing Then
                    ' With no configuration the colour text is -1, which parses to -1 and makes
                    ' GetConnectionButtonImage skip drawing.
                    ColornumString = -1
                    LineTypeString = "Continuous"
                Else
                    ColornumString = oconnData.ConnectionType(LineName).ConnectionLineColor
                    LineTypeString = oconnData.ConnectionType(LineName).LinePattern
                End If
            Catch ex As System.Exception
                ' The retry treats the name as a display caption. If that lookup also fails, the
                ' exception reaches the outer Catch and the default red is returned.
                Dim tempname As String = oconnData.InternalNameByName(LineName)
                LineName = tempname

                LineTypeString = oconnData.ConnectionType(LineName).LinePattern
                ColornumString = oconnData.ConnectionType(tempname).ConnectionLineColor
            End Try

            If ColornumString.ToUpperInvariant = "ByLayer".ToUpperInvariant Then
                ' ByLayer resolves to the colour recorded for the connection's layer.
                ColornumString = GetColorByLayerFromLayersXData(oconnData.ConnectionType(LineName).Layer)
            End If

            If LineTypeString.ToUpperInvariant = "ByLayer".ToUpperInvariant Then
                ' With no drawing open this returns an empty string, which is not Continuous, so
                ' the icon is drawn dashed.
                LineTypeString = GetLinePatternByLayer(oconnData.ConnectionType(LineName).Layer)
            End If

            ' TryParse stores the parsed number, or zero when the text is not a number. For
            ' example, 16711680 is blue and 65280 is green as OLE colours.
            Integer.TryParse(ColornumString, ColorNumber)

            If Not LineTypeString.ToUpperInvariant = "Continuous".ToUpperInvariant Then
                IsDashLine = True
            End If

        Catch ex As System.Exception
            log(ex.Message)
        End Try


        Return ColorNumber
    End Function

    ''' <summary>
    ''' Finds the layer by case-insensitive name in the active drawing and returns its colour as an
    ''' OLE number. When no layer matches, it creates one with that name and the default colour
    ''' inside the same transaction and returns the new layer's colour. With no drawing open it
    ''' returns red.
    ''' </summary>
    Private Function GetColorByLayer(LayerName As String) As Integer

        Dim collectionColorStringVal As System.Drawing.Color = System.Drawing.Color.Red
        If Application.DocumentManager.MdiActiveDocument Is Nothing Then
            Return System.Drawing.ColorTranslator.ToOle(collectionColorStringVal)
        End If
        Dim flag As Boolean = False
        asdoc = Application.DocumentManager.MdiActiveDocument
        Dim trans As Transaction = asdoc.Database.TransactionManager.StartTransaction
        Try
            Dim slt As LayerTable = trans.GetObject(asdoc.Database.LayerTableId, OpenMode.ForRead)

            ' Read every layer in the layer table and compare its name
            For Each slRec As ObjectId In slt
                Dim ltr As LayerTableRecord = trans.GetObject(slRec, OpenMode.ForRead)

                If ltr.Name.ToUpperInvariant = LayerName.ToUpperInvariant Then
                    collectionColorStringVal = ltr.Color.ColorValue

                    flag = True
                    Exit For

                End If
            Next
            If Not flag Then
                ' UpgradeOpen switches the table to write mode so the new record can be added. The
                ' transaction must commit for the layer to stay in the drawing.
                slt.UpgradeOpen()
                Dim trec As New LayerTableRecord

                trec.Name = LayerName
                collectionColorStringVal = trec.Color.ColorValue

                slt.Add(trec)
                trans.AddNewlyCreatedDBObject(trec, True)

            End If

            trans.Commit()
        Catch ex As System.Exception
            ' On failure the transaction is aborted, so a layer created here is discarded, and the
            ' colour read so far is returned.
            trans.Abort()
        Finally
            trans.Dispose()
        End Try


        Return System.Drawing.ColorTranslator.ToOle(collectionColorStringVal)

    End Function

    ''' <summary>
    ''' Read-only lookup through an open-close transaction. It returns the linetype name of the
    ''' first layer that matches without regard to case, Continuous when none matches, and an empty
    ''' string when no drawing is open.
    ''' </summary>
    Private Function GetLinePatternByLayer(LayerName As String) As String

        Dim collectionColorStringVal As System.Drawing.Color = System.Drawing.Color.Red
        If Application.DocumentManager.MdiActiveDocument Is Nothing Then
            Return String.Empty
        End If
        Dim tempLinePattern As String
        tempLinePattern = "Continuous"

        asdoc = Application.DocumentManager.MdiActiveDocument
        Dim trans As Transaction = asdoc.Database.TransactionManager.StartOpenCloseTransaction()
        Try
            Dim slt As LayerTable = trans.GetObject(asdoc.Database.LayerTableId, OpenMode.ForRead)

            ' Read every layer in the layer table and compare its name
            For Each slRec As ObjectId In slt
                Dim ltr As LayerTableRecord = trans.GetObject(slRec, OpenMode.ForRead)

                If ltr.Name.ToUpperInvariant = LayerName.ToUpperInvariant Then
                    ' The linetype record is opened from the layer's LinetypeObjectId, and its
                    ' name, such as Continuous or a dashed type, becomes the pattern.
                    Dim LType As LinetypeTableRecord = trans.GetObject(ltr.LinetypeObjectId, OpenMode.ForRead)
                    tempLinePattern = LType.Name

                    Exit For

                End If
            Next
            trans.Commit()
        Catch ex As System.Exception
            trans.Abort()
        Finally
            trans.Dispose()
        End Try


        Return tempLinePattern

    End Function

    ''' <summary>
    ''' Loads Line.ico from the add-in's folder, copies it into a new bitmap and fills a rectangle
    ''' in the given OLE colour. The rectangle starts at x = -1, y = 10 and is 18 wide and 8 high,
    ''' so it covers columns 0 to 16 and rows 10 to 17. Errors show a message and return Nothing.
    ''' </summary>
    Private Function GetButtonImage(ColorNumber As Integer) As Bitmap
        Dim strImageFile As String
        Try
            Dim rectImage As New System.Drawing.Rectangle

            Dim myImg As System.Drawing.Image = Nothing
            strImageFile = My.Application.Info.DirectoryPath & "\Line.ico"
            myImg = Bitmap.FromFile(strImageFile)
            myImg.HorizontalResolution.Equals(256.0F)
            myImg.VerticalResolution.Equals(256.0F)

            ' Copying into a new Bitmap gives a drawable image independent of the file, so the
            ' loaded image can be disposed before returning.
            Dim ImgWidth As System.Drawing.Bitmap = New System.Drawing.Bitmap(myImg)

            ' FromOle turns the OLE number back into a colour; for example, 255 gives red.
            Dim fillBrush As SolidBrush = New SolidBrush(ColorTranslator.FromOle(ColorNumber))
            Dim g As Graphics = Graphics.FromImage(ImgWidth)
            g.FillRectangle(fillBrush, -1, 10, 18, 8)
            g.Save()
            g.Dispose()
            fillBrush.Dispose()
            myImg.Dispose()
            Return ImgWidth

        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Draws the same band as GetButtonImage but from Line-Dash.ico and without its own error
    ''' handling. A missing file therefore throws to the caller, where GetConnectionButtonImage logs
    ''' it.
    ''' </summary>
    Private Function GetButtonImageforDASH(ColorNumber As Integer) As Bitmap
        Dim rectImage As New System.Drawing.Rectangle

        Dim myImg As System.Drawing.Image = Nothing
        Dim strImageFile As String = My.Application.Info.DirectoryPath & "\Line-Dash.ico"
        myImg = Bitmap.FromFile(strImageFile)
        myImg.HorizontalResolution.Equals(256.0F)
        myImg.VerticalResolution.Equals(256.0F)

        Dim ImgWidth As System.Drawing.Bitmap = New System.Drawing.Bitmap(myImg)

        Dim fillBrush As SolidBrush = New SolidBrush(ColorTranslator.FromOle(ColorNumber))
        Dim g As Graphics = Graphics.FromImage(ImgWidth)

        g.FillRectangle(fillBrush, -1, 10, 18, 8)

        g.Save()
        g.Dispose()
        fillBrush.Dispose()
        myImg.Dispose()
        Return ImgWidth
    End Function

    ''' <summary>
    ''' Draws the same colour band on Line.ico and returns it as an Icon built from the bitmap's
    ''' HICON handle.
    ''' </summary>
    Private Function GetLineIcon(ColorNumber As Integer) As System.Drawing.Icon
        Dim myImg As System.Drawing.Image = Nothing
        Dim strImageFile As String = My.Application.Info.DirectoryPath & "\Line.ico"
        myImg = Bitmap.FromFile(strImageFile)
        myImg.HorizontalResolution.Equals(256.0F)
        myImg.VerticalResolution.Equals(256.0F)

        Dim ImgWidth As System.Drawing.Bitmap = New System.Drawing.Bitmap(myImg)

        Dim fillBrush As SolidBrush = New SolidBrush(ColorTranslator.FromOle(ColorNumber))
        Dim g As Graphics = Graphics.FromImage(ImgWidth)

        g.FillRectangle(fillBrush, -1, 10, 18, 8)
        g.Save()
        Dim icon As System.Drawing.Icon = System.Drawing.Icon.FromHandle(ImgWidth.GetHicon())

        Return icon
    End Function

#End Region

End Class
