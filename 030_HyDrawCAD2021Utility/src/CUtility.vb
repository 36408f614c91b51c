' Keeps the configuration and per-drawing state for an AutoCAD add-in and exposes it to COM
' clients. A nested PathConfig object is loaded from an XML config file, and most wrapper
' properties rewrite that file as soon as they are set. Settings files live in a shared
' application-data folder when it can be written, or otherwise in a per-user copy seeded from the
' shared folder or from embedded resources. Drawing settings are serialized to XML and stored as
' chunked binary Xrecords in the named-objects dictionary's extension dictionary. The same storage
' holds running item, hose and component counters, and each new counter is made by incrementing
' the last stored value.
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports RenneRo
Imports Autodesk.AutoCAD.Colors
Imports System.Reflection
Imports Autodesk.AutoCAD.DatabaseServices

<ComClass(CUtility.ClassId, CUtility.InterfaceId, CUtility.EventsId)> _
Public Class CUtility

#Region "COM GUIDs"
    ''' <summary>
    ''' These three GUIDs are the class, interface and event identities that the ComClass attribute
    ''' registers, so COM clients bind to them. Changing any of them gives the class a different COM
    ''' identity.
    ''' </summary>
    Public Const ClassId As String = "D47FE92F-E1ED-4E1C-923A-9685A3A46E55"
    Public Const InterfaceId As String = "D0F60160-3401-4F4B-B042-C6F722AE7A65"
    Public Const EventsId As String = "2F816AA2-ACB6-426B-8E55-F589B730CD14"
#End Region

    Private mvarApplicationType As String
    Private mvarLockLicenseFileName As String
    Private mvarLockIsStandAlone As String
    Private mvarLockLicenseFilePath As String
    Private mvarLockComputerName As String
    Private mvarLockHyDrawFeatureName As String
    Private mvarLockHyDrawVersion As String
    Private mvarEmailAddressProductActivate As String
    Private mvarHyDrawPaymentPage As String
    Private Const TotalSymbolsAllowedIndemo As Integer = 10
    Private Const TotalComponentsAllowedIndemo As Integer = 5

    ''' <summary>
    ''' The values 1 and 2 are what COM callers receive. GetDrawingUnitLength maps every non-inch
    ''' setting to kMm, so no third value is produced.
    ''' </summary>
    Public Enum EnumDrawingLengthUnit
        kInch = 1
        kMm = 2
    End Enum

    
    ''' <summary>
    ''' Reads the merged settings for the active drawing through ReadDataFromActiveDocument. Only an
    ''' explicit inch unit returns kInch; any other stored unit falls to kMm.
    ''' </summary>
    Public Function GetDrawingUnitLength() As EnumDrawingLengthUnit
        Dim ReadData As Settings
        ReadData = ReadDataFromActiveDocument()
        If ReadData.GetUnitLength = Settings.UnitLength.kINCH Then
            Return EnumDrawingLengthUnit.kInch
        Else
            Return EnumDrawingLengthUnit.kMm
        End If
    End Function
    Public Function HyDrawEvalVersionSymbolsLimitExceeded(ByVal acDoc As Object) As Boolean
        If IsRelease Then
            Return False
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property HyDrawPaymentPage() As String
        Get
            Return "http://www.northwind.example/HyDrawA500Buy.asp"
        End Get
    End Property

    Public ReadOnly Property EmailAddressProductActivate() As String
        Get
            Return "Support@northwind.example"
        End Get
    End Property

    Public ReadOnly Property LockHyDrawVersion() As String
        Get
            Return "CAD 2021"
        End Get
    End Property

    Public ReadOnly Property LockHyDrawFeatureName() As String
        Get
            Return "HyDrawCAD2021"
        End Get
    End Property

    ''' <summary>
    ''' The setter writes into the shared PathConfiguration object and then rewrites the whole
    ''' config file through SaveConfigFile. The same read-write pattern is used by most persisted
    ''' properties below.
    ''' </summary>
    Public Property LockComputerName() As String
        Get
            Return PathConfiguration.LockComputerName
        End Get
        Set(ByVal value As String)
            PathConfiguration.LockComputerName = value
            SaveConfigFile()
        End Set
    End Property

    ''' <summary>
    ''' This path is built from GlobalSettingsPath rather than LocalSettingsPath, so reading it does
    ''' not run the write probe or the per-user seeding.
    ''' </summary>
    Public ReadOnly Property LockLicenseFilePath() As String
        Get
            Return GlobalSettingsPath & "\LicCode"
        End Get
    End Property

    ''' <summary>
    ''' Every read goes through LocalSettingsPath, which probes write access each time. The
    ''' settings-file properties below therefore touch the disk on every access.
    ''' </summary>
    Public ReadOnly Property DispSettingsFile() As String
        Get
            Return LocalSettingsPath & "\DisplaySettings.xml"
        End Get
    End Property

    Public ReadOnly Property SearchSettingsFile() As String
        Get
            Return LocalSettingsPath & "\SearchSettings.xml"
        End Get
    End Property

    Public ReadOnly Property SearchCriteriaSettingsFile() As String
        Get
            Return LocalSettingsPath & "\SearchCriteriaSettings.xml"
        End Get
    End Property

    ''' <summary>
    ''' Joins the machine-wide CommonApplicationData folder with two fixed subfolder names. Nothing
    ''' is created here; LocalSettingsPath tests whether this folder can be written.
    ''' </summary>
    Public ReadOnly Property GlobalSettingsPath() As String
        Get
            Return System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & "Northwind".Trim & "\" & "HyDraw CAD 2021".Trim
        End Get
    End Property

    ''' <summary>
    ''' Runs the permission-restricted sample and shows any exception message that escapes it in a
    ''' message box.
    ''' </summary>
    Public Shared Sub FileIOPermissionAttributeDemo()

        Try
            PermitOnlyMethod()

        Catch e As Exception
            MsgBox(e.Message.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Scales a dimension by the form's horizontal DPI relative to 96. For example, at 144 DPI the
    ''' factor is 1.5, so 20 becomes 30. With no form the value is returned unchanged. If creating
    ''' the Graphics throws before the result is assigned, the function returns 0, the default
    ''' Double.
    ''' </summary>
    Public Shared Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal CurrentForm As Form) As Double
        Dim g As System.Drawing.Graphics
        Dim DpiX As Double
        Try
            If CurrentForm IsNot Nothing Then
                g = CurrentForm.CreateGraphics
                ' 96 DPI is the 100% scale baseline, so DpiX holds a ratio rather than a DPI
                ' value.
                DpiX = g.DpiX / 96.0F
                ChangeDimValueAccordingToDPI = Value * DpiX
                g.Dispose()
            Else
                ChangeDimValueAccordingToDPI = Value
            End If

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Hands the form to HighDpiHelper to rescale control images and discards any exception. No
    ''' value is assigned to the result, so it returns 0.
    ''' </summary>
    Public Shared Function SetImageScaling(ByVal CurrentForm As Form) As Double
        Try
            HighDpiHelper.AdjustControlImagesDpiScale(CurrentForm)
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Overload for a control collection, for callers that scale only part of a form. Exceptions
    ''' are discarded in the same way.
    ''' </summary>
    Public Shared Function SetImageScaling(ByVal ControlCol As Control.ControlCollection) As Double
        Try
            HighDpiHelper.AdjustControlImagesDpiScale(ControlCol)
        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Each PermitOnly FileIOPermissionAttribute restricts file access during this method and its
    ''' callees to the stated access kind on the stated path, under .NET code access security. Read
    ''' on the drive root is the broadest grant in the list.
    ''' </summary>
    <System.Security.Permissions.FileIOPermissionAttribute(System.Security.Permissions.SecurityAction.PermitOnly, _
        All:="C:\Documents and Settings\All Users\Application Data\Northwind\HyDraw CAD2020"), _
        System.Security.Permissions.FileIOPermissionAttribute(System.Security.Permissions.SecurityAction.PermitOnly, _
        Write:="C:\Documents and Settings\All Users\Application Data\Northwind"), _
        System.Security.Permissions.FileIOPermissionAttribute(System.Security.Permissions.SecurityAction.PermitOnly, _
        Append:="C:\Documents and Settings\All Users\Application Data"), _
        System.Security.Permissions.FileIOPermissionAttribute(System.Security.Permissions.SecurityAction.PermitOnly, _
        PathDiscovery:="C:\Documents and Settings\All Users"), _
        System.Security.Permissions.FileIOPermissionAttribute(System.Security.Permissions.SecurityAction.PermitOnly, Read:="C:\")> _
    Public Shared Sub PermitOnlyMethod()
        ' ResManager supplies the localized message text. The path printed after it is a fixed
        ' literal and is not read from the attributes.
        Dim LocRes As New ResManager

        MsgBox(LocRes.GetString("PermitonlyTheWritePermissionFor") & "  " & vbLf & vbTab & "C:\Documents and Settings\All Users\Application Data\Northwind.")
        MsgBox(LocRes.GetString("PermitonlyTheAllPermissionFor") & "  " & vbLf & vbTab & "C:\Documents and Settings\All Users\Application Data\Northwind.")

        ' Runs while the PermitOnly restrictions of this frame are in effect, so demands made
        ' inside it are checked against the permitted paths.
        PermitOnlyTestMethod()
        LocRes = Nothing
    End Sub

    Public Shared Sub PermitOnlyTestMethod()
        ' Create a permission set.
        Try
            ' Starts from an empty permission set (PermissionState.None), so each Demand checks
            ' only the permissions added before it.
            Dim fioperm As New System.Security.PermissionSet(System.Security.Permissions.PermissionState.None)
            Dim appath As String
            ' The folder tested here is the shared application-data root for the add-in, one level
            ' above GlobalSettingsPath.
            appath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\Northwind"
            Try
                ' A failure to add this permission is shown but does not stop the Demand that
                ' follows.
                fioperm.AddPermission(New System.Security.Permissions.FileIOPermission _
            (System.Security.Permissions.FileIOPermissionAccess.Write, appath))
            Catch e As Exception
                MsgBox(e.Message)

            End Try
            ' Demand checks every caller on the stack for write access to the folder. A refusal
            ' throws into the outer catch, which reports it.
            fioperm.Demand()
            Console.WriteLine("Demand succeeded.")
            ' The set is widened to include write access to the drive root before the second
            ' Demand. That access lies outside the paths PermitOnlyMethod grants, so this check is
            ' checked against the restriction.
            fioperm.AddPermission(New System.Security.Permissions.FileIOPermission(System.Security.Permissions.FileIOPermissionAccess.Write, "C:\"))
            fioperm.Demand()

        Catch e As Exception
            MsgBox("An exception was thrown because of a write demand: " & e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the folder that holds settings files. If a file can be created in the shared folder,
    ''' the shared folder is used; otherwise a per-user folder is built and filled. Opening the
    ''' StreamWriter creates DocSettings.xml or truncates it to zero length, so each read of this
    ''' property empties that file when the shared folder is writable.
    ''' </summary>
    Public ReadOnly Property LocalSettingsPath() As String
        Get
            Dim commonSettings As String = GlobalSettingsPath
            Dim TestWriteFile As System.IO.StreamWriter
            Try
                TestWriteFile = New System.IO.StreamWriter(commonSettings & "\DocSettings.xml")
                TestWriteFile.Close()
                TestWriteFile.Dispose()
                TestWriteFile = Nothing
                Return GlobalSettingsPath
            Catch ex As Exception
                ' The fallback folder sits under the user's roaming ApplicationData with the same
                ' two subfolder names as the shared folder. It is created on first use.
                Dim LocalSource As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Northwind\HyDraw CAD 2021"
                If Not System.IO.Directory.Exists(LocalSource) Then
                    System.IO.Directory.CreateDirectory(LocalSource)
                End If

                ' CopyFileToLocal returns False only when the file is missing from both folders or
                ' the copy fails. An embedded default is written only in that case, so an existing
                ' per-user file is never overwritten.
                If Not CopyFileToLocal("Config.xml", LocalSource, commonSettings) Then
                    System.IO.File.WriteAllText(LocalSource & "\Config.xml", My.Resources.Config)
                End If

                Dim LocRes As New ResManager

                ' An it-IT UI culture picks the Italian embedded variants. The culture matters
                ' only for files absent from both folders; for example, with no Settings.xml
                ' anywhere, the Settings_IT resource is written.
                If LocRes.GetCurrentCulture.ToString = "it-IT" Then
                    If Not CopyFileToLocal("HyDrawUnits.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\HyDrawUnits.xml", My.Resources.HyDrawUnits_IT)
                    End If
                    If Not CopyFileToLocal("ListsSettings.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\ListsSettings.xml", My.Resources.ListsSettings_IT)
                    End If
                    If Not CopyFileToLocal("Settings.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\Settings.xml", My.Resources.Settings_IT)
                    End If
                    If Not CopyFileToLocal("ConnectionLineProperty.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\ConnectionLineProperty.xml", My.Resources.ConnectionLineProperty_IT)
                    End If
                    If Not CopyFileToLocal("DisplaySettings.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\DisplaySettings.xml", My.Resources.DisplaySettings_IT)
                    End If
                    If Not CopyFileToLocal("UnitCategories.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\UnitCategories.xml", My.Resources.UnitCategories_IT)
                    End If
                    If Not CopyFileToLocal("UnitConversion.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\UnitConversion.xml", My.Resources.UnitConversion_IT)
                    End If
                    If Not CopyFileToLocal("Units.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\Units.xml", My.Resources.Units_IT)
                    End If
                    If Not CopyFileToLocal("SearchCriteriaSettings.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\SearchCriteriaSettings.xml", My.Resources.SearchCriteriaSettings_IT)
                    End If
                Else
                    ' Non-Italian cultures get the default embedded resources for the same nine
                    ' files, in the same order.
                    If Not CopyFileToLocal("HyDrawUnits.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\HyDrawUnits.xml", My.Resources.HyDrawUnits)
                    End If
                    If Not CopyFileToLocal("ListsSettings.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\ListsSettings.xml", My.Resources.ListsSettings)
                    End If
                    If Not CopyFileToLocal("Settings.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\Settings.xml", My.Resources.Settings)
                    End If
                    If Not CopyFileToLocal("ConnectionLineProperty.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\ConnectionLineProperty.xml", My.Resources.ConnectionLineProperty)
                    End If
                    If Not CopyFileToLocal("DisplaySettings.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\DisplaySettings.xml", My.Resources.DisplaySettings)
                    End If
                    If Not CopyFileToLocal("UnitCategories.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\UnitCategories.xml", My.Resources.UnitCategories)
                    End If
                    If Not CopyFileToLocal("UnitConversion.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\UnitConversion.xml", My.Resources.UnitConversion)
                    End If
                    If Not CopyFileToLocal("Units.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\Units.xml", My.Resources.Units)
                    End If
                    If Not CopyFileToLocal("SearchCriteriaSettings.xml", LocalSource, commonSettings) Then
                        System.IO.File.WriteAllText(LocalSource & "\SearchCriteriaSettings.xml", My.Resources.SearchCriteriaSettings)
                    End If

                End If
                LocRes = Nothing

                ' The proxy and online-access files do not depend on culture. They are seeded
                ' after the culture branch for every language.
                If Not CopyFileToLocal("ProxySettings.dat", LocalSource, commonSettings) Then
                    System.IO.File.WriteAllText(LocalSource & "\ProxySettings.dat", My.Resources.ProxySettings)
                End If
                If Not CopyFileToLocal("OnlineDataAccessSettings.xml", LocalSource, commonSettings) Then
                    System.IO.File.WriteAllText(LocalSource & "\OnlineDataAccessSettings.xml", My.Resources.OnlineDataAccessSettings)
                End If
                ' In Visual Basic, assigning to the property's own name inside Get sets its return
                ' value, so the per-user folder is returned after seeding.
                LocalSettingsPath = LocalSource
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns True when the per-user file already exists (nothing is copied) or when it is copied
    ''' from the shared folder. Returns False when neither copy exists or File.Copy throws.
    ''' Exceptions are discarded, so callers see False rather than an error.
    ''' </summary>
    Private Function CopyFileToLocal(ByVal FileName As String, ByVal LocalPath As String, ByVal CommonPath As String) As Boolean
        Try
            If Not System.IO.File.Exists(LocalPath & "\" & FileName) Then
                If System.IO.File.Exists(CommonPath & "\" & FileName) Then
                    System.IO.File.Copy(CommonPath & "\" & FileName, LocalPath & "\" & FileName)
                    Return True
                End If
            Else
                Return True
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Persists the migration flag in the config file on every set, so it is kept across sessions.
    ''' </summary>
    Public Property IsSettingsMigrated() As Boolean
        Get
            Return PathConfiguration.IsSettingsMigrated
        End Get
        Set(ByVal value As Boolean)
            PathConfiguration.IsSettingsMigrated = value
            SaveConfigFile()
        End Set
    End Property

    Public ReadOnly Property ListsSettingsFile() As String
        Get
            Return LocalSettingsPath & "\ListsSettings.xml"
        End Get
    End Property

    ''' <summary>
    ''' PortListSettings.xml is not among the files LocalSettingsPath seeds, so in the per-user
    ''' folder this path can point to a file that does not exist.
    ''' </summary>
    Public ReadOnly Property PortsLsitSettingsFile() As String
        Get
            Return LocalSettingsPath & "\PortListSettings.xml"
        End Get
    End Property

    Public ReadOnly Property ConfigFile() As String
        Get
            Return LocalSettingsPath & "\Config.xml"
        End Get
    End Property

    Public ReadOnly Property SettingsFile() As String
        Get
            Return LocalSettingsPath & "\Settings.xml"
        End Get
    End Property
    ''' <summary>
    ''' The one in-memory configuration that every wrapper property reads and writes. SaveConfigFile
    ''' serializes the whole object, so any save also persists earlier changes made through setters
    ''' that do not save by themselves, such as the SQL properties near the end of the class.
    ''' </summary>
    Private PathConfiguration As PathConfig
    ''' <summary>
    ''' Exposes the Integer port as a String. Visual Basic converts implicitly in both directions,
    ''' so "8085" round-trips, while non-numeric text throws an InvalidCastException in the setter
    ''' before anything is saved.
    ''' </summary>
    Public Property LockServerPort() As String
        Get
            Return PathConfiguration.LockServerPort
        End Get
        Set(ByVal value As String)
            PathConfiguration.LockServerPort = value
            SaveConfigFile()
        End Set
    End Property

     ''' <summary>
     ''' The config stores the flag as an Integer. The getter converts it to text and treats only
     ''' "0" as False. Any other value, for example 2, and any exception both return True.
     ''' </summary>
     Public Property LockIsStandAlone() As Boolean
        Get
            Dim RetVal As Boolean
            Dim retvalStr As String
            Try
                retvalStr = PathConfiguration.LockIsStandAlone
                If Trim(retvalStr) = "1" Then
                    RetVal = True
                ElseIf Trim(retvalStr) = "0" Then
                    RetVal = False
                Else
                    RetVal = True
                End If
                Return RetVal
            Catch e As Exception
                Return True
            End Try
        End Get
        Set(ByVal value As Boolean)
            ' Writes "1" or "0", which the Integer property converts back. This keeps the stored
            ' value within the two values the getter tests for.
            Dim RetVal As String
            If value = True Then
                RetVal = "1"
            Else
                RetVal = "0"
            End If
            PathConfiguration.LockIsStandAlone = RetVal
            SaveConfigFile()
        End Set
    End Property

    ''' <summary>
    ''' When the SQL library is selected, the permission is read from the SQL modification flag
    ''' instead of the local-data flag. The setter routes to the same field, so both directions stay
    ''' consistent.
    ''' </summary>
    Public Property IsLocalDataPermission() As Boolean
        Get
            If PathConfiguration.UseSQLLibrary Then
                Return PathConfiguration.SQLEnableLibraryModification
            Else
                Return PathConfiguration.IsLocalDataPermission
            End If
        End Get
        Set(ByVal value As Boolean)
            If PathConfiguration.UseSQLLibrary Then
                PathConfiguration.SQLEnableLibraryModification = value
            Else
                PathConfiguration.IsLocalDataPermission = value
            End If
            SaveConfigFile()
        End Set
    End Property

    Public Property IsCorporateDataPermission() As Boolean
        Get
            Return PathConfiguration.IsCorporateDataPermission
        End Get
        Set(ByVal value As Boolean)
            PathConfiguration.IsCorporateDataPermission = value
            SaveConfigFile()
        End Set
    End Property
    ''' <summary>
    ''' Besides storing the flag, the setter copies the local or corporate path set into the active
    ''' data, symbol and subsystem paths. These active paths are snapshots: later edits to
    ''' LocalDataPath or CorporateDataPath reach them only when this property is set again.
    ''' </summary>
    Public Property IsLocalData() As Boolean
        Get
            Return PathConfiguration.IsLocalData
        End Get
        Set(ByVal value As Boolean)
            PathConfiguration.IsLocalData = value
            If (value) Then
                PathConfiguration.DataLibraryPath = PathConfiguration.LocalDataLibraryPath
                PathConfiguration.SymbolLibraryPath = PathConfiguration.LocalSymbolLibraryPath
                PathConfiguration.SubSystemDataPath = PathConfiguration.LocalSubSystemDataPath
            Else
                PathConfiguration.DataLibraryPath = PathConfiguration.CorporateDataLibraryPath
                PathConfiguration.SymbolLibraryPath = PathConfiguration.CorporateSymbolLibraryPath
                PathConfiguration.SubSystemDataPath = PathConfiguration.CorporateSubSystemDataPath
            End If
            SaveConfigFile()
        End Set
    End Property

    Public ReadOnly Property ProductName() As String
        Get
            Return "HyDraw CAD 2021"
        End Get
    End Property

    Public ReadOnly Property ProductVersion() As String
        Get
            Return "CAD 2021"
        End Get
    End Property

    Public ReadOnly Property ProductBuildVersion() As String
        Get
            Return "2021.0.0.1"
        End Get
    End Property

    ''' <summary>
    ''' Constant True. Code that branches on IsRelease always takes the release path.
    ''' </summary>
    Public ReadOnly Property IsRelease() As Boolean
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property CompanyName() As String
        Get
            Return "Northwind, Inc."
        End Get
    End Property

    Public ReadOnly Property CopyRightInfo() As String
        Get
            Return "2020 Northwind, Inc."
        End Get
    End Property

    Public ReadOnly Property LibraryName() As String
        Get
            Return "HyDrawData.mdb"
        End Get
    End Property

    Public ReadOnly Property SubsystemDatabaseName() As String
        Get
            Return "MyStacksData.mdb"
        End Get
    End Property

    Public ReadOnly Property UserLibraryData() As String
        Get
            Return "ComponentData.mdb"
        End Get
    End Property

    ''' <summary>
    ''' Returns System.Math.PI converted implicitly to a String. Visual Basic formats it with the
    ''' current culture, so the decimal separator follows the user's locale.
    ''' </summary>
    Public ReadOnly Property PI() As String
        Get
            Return System.Math.PI
        End Get
    End Property


    Public Property UseMDToolsData() As Boolean
        Get
            Return PathConfiguration.UseMDToolsData
        End Get
        Set(ByVal value As Boolean)
            PathConfiguration.UseMDToolsData = value
            SaveConfigFile()
        End Set
    End Property

    Public Property QMUserName() As String
        Get
            Return PathConfiguration.QMUserName
        End Get
        Set(ByVal value As String)
            PathConfiguration.QMUserName = value
            SaveConfigFile()
        End Set
    End Property
    ''' <summary>
    ''' The config holds the password in the binary-digit text form built by SavePassword. The
    ''' getter decodes it with ReadPassword and returns Nothing if decoding throws.
    ''' </summary>
    Public Property QMPassword() As String
        Get
            Dim TempStr As String = ReadPassword(PathConfiguration.QMPassword)
            Return TempStr
        End Get
        Set(ByVal value As String)
            ' SavePassword wraps the value in asterisks and encodes it before it is stored, so the
            ' config file never holds the typed text as entered.
            Dim TempStr As String = SavePassword(value)
            PathConfiguration.QMPassword = TempStr
            SaveConfigFile()
        End Set
    End Property
    Public Property MDToolLibraryPath() As String
        Get
            Return PathConfiguration.MDToolsLibraryPath
        End Get
        Set(ByVal value As String)
            PathConfiguration.MDToolsLibraryPath = value
            SaveConfigFile()
        End Set
    End Property

    ''' <summary>
    ''' In SQL mode this property carries the SQL server name instead of a folder path.
    ''' IsValidLibraryPaths depends on that distinction.
    ''' </summary>
    Public Property DataPath() As String
        Get
            If UseSQLLibrary Then
                Return PathConfiguration.SQLServerName
            Else
                Return PathConfiguration.DataLibraryPath
            End If
        End Get
        Set(ByVal value As String)
            If UseSQLLibrary Then
                PathConfiguration.SQLServerName = value
            Else
                PathConfiguration.DataLibraryPath = value
            End If
            SaveConfigFile()
        End Set
    End Property

    ''' <summary>
    ''' Switches between the SQL symbol-library setting and the file-based symbol path, following
    ''' the UseSQLLibrary flag in the current configuration.
    ''' </summary>
    Public Property SymbolLibraryPath() As String
        Get
            If UseSQLLibrary Then
                Return PathConfiguration.SQLSymbolLibrary
            Else
                Return PathConfiguration.SymbolLibraryPath
            End If
        End Get
        Set(ByVal value As String)
            If UseSQLLibrary Then
                PathConfiguration.SQLSymbolLibrary = value
            Else
                PathConfiguration.SymbolLibraryPath = value
            End If
            SaveConfigFile()
        End Set
    End Property

    Public Property IsNewlyInstalled() As Boolean
        Get
            Return PathConfiguration.IsNewlyInstalled
        End Get
        Set(ByVal value As Boolean)
            PathConfiguration.IsNewlyInstalled = value
            SaveConfigFile()
        End Set
    End Property

    ''' <summary>
    ''' The first assignment to RetVal is replaced in both branches. The result depends only on
    ''' UseSQLLibrary.
    ''' </summary>
    Public Property SubSystemDataPath() As String
        Get
            Dim RetVal As String = PathConfiguration.SubSystemDataPath
            If UseSQLLibrary Then
                RetVal = PathConfiguration.SQLSubSystemLibrary
            Else
                RetVal = PathConfiguration.SubSystemDataPath
            End If
            Return RetVal
        End Get
        Set(ByVal value As String)
            If UseSQLLibrary Then
                PathConfiguration.SQLSubSystemLibrary = value
            Else
                PathConfiguration.SubSystemDataPath = value
            End If
            SaveConfigFile()
        End Set
    End Property

    ''' <summary>
    ''' These local and corporate path properties are the stored sources that IsLocalData copies
    ''' into the active paths. Setting them does not change the active paths.
    ''' </summary>
    Public Property LocalDataPath() As String
        Get
            Return PathConfiguration.LocalDataLibraryPath
        End Get
        Set(ByVal value As String)
            PathConfiguration.LocalDataLibraryPath = value
            SaveConfigFile()
        End Set
    End Property
    ''' <summary>
    ''' PortSymbol defaults to "Circle" in PathConfig. ReadData and ReadDefaultData copy it into
    ''' every Settings object they return.
    ''' </summary>
    Public Property PortSymbol() As String
        Get
            Return PathConfiguration.PortSymbol
        End Get
        Set(ByVal value As String)
            PathConfiguration.PortSymbol = value
            SaveConfigFile()
        End Set
    End Property
    Public Property LocalSymbolLibraryPath() As String
        Get
            Return PathConfiguration.LocalSymbolLibraryPath
        End Get
        Set(ByVal value As String)
            PathConfiguration.LocalSymbolLibraryPath = value
            SaveConfigFile()
        End Set
    End Property

    Public Property LocalSubSystemDataPath() As String
        Get
            Return PathConfiguration.LocalSubSystemDataPath
        End Get
        Set(ByVal value As String)
            PathConfiguration.LocalSubSystemDataPath = value
            SaveConfigFile()
        End Set
    End Property

    Public Property CorporateDataPath() As String
        Get
            Return PathConfiguration.CorporateDataLibraryPath
        End Get
        Set(ByVal value As String)
            PathConfiguration.CorporateDataLibraryPath = value
            SaveConfigFile()
        End Set
    End Property
    Public Property CorporateSymbolLibraryPath() As String
        Get
            Return PathConfiguration.CorporateSymbolLibraryPath
        End Get
        Set(ByVal value As String)
            PathConfiguration.CorporateSymbolLibraryPath = value
            SaveConfigFile()
        End Set
    End Property

    Public Property CorporateSubSystemDataPath() As String
        Get
            Return PathConfiguration.CorporateSubSystemDataPath
        End Get
        Set(ByVal value As String)
            PathConfiguration.CorporateSubSystemDataPath = value
            SaveConfigFile()
        End Set
    End Property
    ''' <summary>
    ''' Persists the serial number string. PathConfig supplies a trial default when the config has
    ''' none.
    ''' </summary>
    Public Property ProductSerialNo() As String
        Get
            Return PathConfiguration.ProductSerialNumber
        End Get
        Set(ByVal value As String)
            PathConfiguration.ProductSerialNumber = value
            SaveConfigFile()
        End Set
    End Property

    Public Property ERPPath() As String
        Get
            Return PathConfiguration.ERPPath
        End Get
        Set(ByVal value As String)
            PathConfiguration.ERPPath = value
            SaveConfigFile()
        End Set
    End Property
    Public Property ERPOnlinePath() As String
        Get
            Return PathConfiguration.ERPOnlinePath
        End Get
        Set(ByVal value As String)
            PathConfiguration.ERPOnlinePath = value
            SaveConfigFile()
        End Set
    End Property
    ''' <summary>
    ''' PathConfig declares ERPIsOnline as a String backed by a Boolean field. This Boolean wrapper
    ''' converts through text, so "True" and "False" are the stored forms.
    ''' </summary>
    Public Property ERPIsOnline() As Boolean
        Get
            Return PathConfiguration.ERPIsOnline
        End Get
        Set(ByVal value As Boolean)
            PathConfiguration.ERPIsOnline = value
            SaveConfigFile()
        End Set
    End Property
    Public Property ERPColumnName() As String
        Get
            Return PathConfiguration.ERPColumnName
        End Get
        Set(ByVal value As String)
            PathConfiguration.ERPColumnName = value
            SaveConfigFile()
        End Set
    End Property
    Public Property ERPSearchUsingModelCode() As Boolean
        Get
            Return PathConfiguration.ERPSearchUsingModelCode
        End Get
        Set(ByVal value As Boolean)
            PathConfiguration.ERPSearchUsingModelCode = value
            SaveConfigFile()
        End Set
    End Property

    ''' <summary>
    ''' Checks run in a fixed order. In SQL mode, an empty DataPath returns True at once. Otherwise
    ''' the symbol and subsystem paths must be non-empty, and only then is DataPath tested as a
    ''' folder. A SQL server name that is not a folder returns True there. In file mode, all three
    ''' folders and the library file inside DataPath must exist.
    ''' </summary>
    Public Function IsValidLibraryPaths() As Boolean
        Dim DatabasePath As String

        If DataPath.Trim = String.Empty Then
            If UseSQLLibrary Then
                Return True
            Else
                Return False
            End If
        End If
        If SymbolLibraryPath.Trim = String.Empty Then
            Return False
        End If
        If SubSystemDataPath.Trim = String.Empty Then
            Return False
        End If
        If Not System.IO.Directory.Exists(DataPath) Then
            If UseSQLLibrary Then
                Return True
            Else
                Return False
            End If
        End If
        If Not System.IO.Directory.Exists(SymbolLibraryPath) Then
            Return False
        End If
        If Not System.IO.Directory.Exists(SubSystemDataPath) Then
            Return False
        End If
        ' The library file name is fixed by LibraryName and is looked up directly inside DataPath,
        ' not in a subfolder.
        DatabasePath = DataPath & "\" & LibraryName

        If Not System.IO.File.Exists(DatabasePath) Then
            Return False
        End If

        Return True
    End Function


    Public Function IsFileExist(ByVal FilePath As String) As Boolean
        Return System.IO.File.Exists(FilePath)
    End Function

    Public Function IsFolderExist(ByVal folderPath As String) As Boolean
        Return System.IO.Directory.Exists(folderPath)
    End Function

    ' Removes trailing backslashes from the end of a path.
    Public Function UnqualifyPath(ByVal strPath As String) As String
        Dim TempPath As String
        If Right(strPath, 1) = "\" Then
            TempPath = Left(strPath, Len(strPath) - 1)
            Return UnqualifyPath(TempPath)
        Else
            Return strPath
        End If
    End Function

    ''' <summary>
    ''' Doubles each single quote and wraps the result in single quotes, in the form of a SQL string
    ''' literal; for example, it's becomes 'it''s'.
    ''' </summary>
    Public Function AddQuotes(ByVal strVal As String) As String
        Return "'" & Replace(strVal, "'", "''") & "'"
    End Function



#Region "File Related Functions"

    ''' <summary>
    ''' ReadConfig uses UserSpecifiedPath only when it is non-empty and the file exists. Otherwise
    ''' it falls back to ConfigFile under LocalSettingsPath.
    ''' </summary>
    Public Sub New(ByVal UserSpecifiedPath As String)
        ReadConfig(UserSpecifiedPath)
    End Sub

    ''' <summary>
    ''' The parameterless constructor always reads ConfigFile, which resolves LocalSettingsPath and
    ''' may seed the per-user folder on the way.
    ''' </summary>
    Public Sub New()
        ReadConfig()
    End Sub

    ''' <summary>
    ''' Returns the text after the last backslash. "C:\a\b.txt" gives "b.txt", a path ending in a
    ''' backslash gives "", and forward slashes are not treated as separators.
    ''' </summary>
    Public Function GetFileName(ByVal FilePath As String) As String
        Dim AllPart
        GetFileName = String.Empty
        If Trim$(FilePath) = "" Then
            GetFileName = ""
            Exit Function
        End If
        AllPart = Split(FilePath, "\")
        GetFileName = AllPart(UBound(AllPart))
    End Function

    ''' <summary>
    ''' Removes only the extension found by GetFileExt and keeps any folder part; "C:\a\b.txt"
    ''' becomes "C:\a\b".
    ''' </summary>
    Public Function GetFileNameWithOutExt(ByVal FileName As String) As String

        Dim sExt As String
        Dim sFileName As String

        If Trim$(FileName) = "" Then
            GetFileNameWithOutExt = ""
            Exit Function
        End If

        sExt = GetFileExt(FileName)
        sFileName = Left(FileName, Len(FileName) - Len(sExt))
        GetFileNameWithOutExt = sFileName
    End Function

    ''' <summary>
    ''' Rebuilds the folder with a trailing backslash. When the file name starts with "Custom_" and
    ''' the folder two levels up is not named CUSTOM (case-insensitive), the parent folder moves
    ''' under a Custom folder. For example, "D:\Lib\Valves\Custom_x.dwg" becomes
    ''' "D:\Lib\Custom\Valves\". The Custom_ branch needs at least three path segments to index.
    ''' </summary>
    Public Function GetFolderPath(ByVal FilePath As String) As String
        Dim i As Int16
        Dim strPath As String
        Dim AllPart() As String
        If Trim$(FilePath) = "" Then
            GetFolderPath = ""
            Exit Function
        End If
        AllPart = Split(FilePath, "\")
        strPath = ""
        For i = 0 To UBound(AllPart) - 1
            strPath = strPath & AllPart(i) & "\"
        Next
        If AllPart(AllPart.Length - 1).StartsWith("Custom_") Then
            If AllPart(AllPart.Length - 3).ToUpperInvariant = "CUSTOM" Then
                GetFolderPath = strPath
            Else
                ' String.Replace removes every occurrence of the parent-folder segment followed by
                ' a backslash, not only the last one.
                strPath = strPath.Replace(AllPart(AllPart.Length - 2) & "\", "")
                GetFolderPath = strPath & "Custom\" & AllPart(AllPart.Length - 2) & "\"
            End If
        Else
            GetFolderPath = strPath
        End If
    End Function

    ''' <summary>
    ''' Returns the last dot-separated part with its dot, so "a.tar.gz" gives ".gz". A name with no
    ''' dot gives "".
    ''' </summary>
    Public Function GetFileExt(ByVal FileName As String) As String
        Dim AllPart
        If Trim$(FileName) = "" Then
            GetFileExt = ""
            Exit Function
        End If
        AllPart = Split(FileName, ".")
        If UBound(AllPart) > 0 Then
            GetFileExt = "." & AllPart(UBound(AllPart))
        Else
            GetFileExt = ""
        End If
    End Function
#End Region
    ''' <summary>
    ''' Turns a database null into an empty string. Any other value is converted implicitly to a
    ''' String.
    ''' </summary>
    Public Function isNullThenBlank(ByVal strVal) As String
        If IsDBNull(strVal) Then
            isNullThenBlank = ""
        Else
            isNullThenBlank = strVal
        End If

    End Function
#Region "Data Related Functions"
    ''' <summary>
    ''' Formats with en-US number rules, so the decimal separator is always a period; 1234.5 becomes
    ''' "1234.5" even under an Italian culture.
    ''' </summary>
    Public Function ConvertToEnUSLocale(ByVal strVal As Double) As String
        Dim cult As Globalization.CultureInfo = Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Return strVal.ToString(cult.NumberFormat)
    End Function
    ''' <summary>
    ''' Val ignores culture and stops at the first character it cannot read, so "3.5" gives 3.5 but
    ''' "3,5" gives 3. The result is then formatted with the current culture and converted back to
    ''' Double by the implicit return conversion.
    ''' </summary>
    Public Function ConvertToCurrentLocale(ByVal strVal As String) As Double
        Dim cult As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
        Dim RetVal As Double
        RetVal = Val(strVal)

        Return RetVal.ToString(cult.NumberFormat)
    End Function
    ''' <summary>
    ''' Uses the MDI active document. If reading the drawing throws, the message is shown and
    ''' settings are read again with no document, which yields the file-based values only.
    ''' </summary>
    Public Function ReadDataFromActiveDocument() As Settings
        Dim Doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim DocData As Settings = Nothing
        Try
            DocData = ReadData(Doc)
        Catch ex As Exception
            MsgBox(ex.Message)
            DocData = ReadData(Nothing)
        End Try
        Return DocData
    End Function

    ''' <summary>
    ''' Deserializes the settings file, or falls back to a new Settings object, then merges it with
    ''' the copy stored in the drawing. It creates a new CUtility on each call, so the config file
    ''' is reread and LocalSettingsPath is probed every time.
    ''' </summary>
    Public Shared Function ReadData(ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document) As Settings
        Dim DocSetting As Settings = Nothing
        Dim obj As Settings = Nothing
        Dim myXMLSerializer As System.Xml.Serialization.XmlSerializer
        Dim MystreamR As System.IO.StreamReader
        Dim myFileStreamR As System.IO.FileStream
        Dim CorporateObj As New CUtility
        Dim settingsPath As String
        myXMLSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Settings))
        settingsPath = CorporateObj.SettingsFile
        Try
            MystreamR = New System.IO.StreamReader(settingsPath)
            obj = CType(myXMLSerializer.Deserialize(MystreamR), Settings)
            MystreamR.Close()
            MystreamR = Nothing
            myXMLSerializer = Nothing
        Catch ex As Exception
            ' The reader is closed on failure so the settings file is not left open. The
            ' deserialization error is replaced by a default Settings object.
            If MystreamR IsNot Nothing Then MystreamR.Close()
            obj = New Settings
        End Try
        ' These two values are forced on every result. ShowDesignNote is set to True, and
        ' PortSymbol comes from the config file rather than the settings file.
        obj.ShowDesignNote = True
        obj.PortSymbol = CorporateObj.PortSymbol
        If Doc Is Nothing Then
            Try
                If obj.TitleBlockPath IsNot Nothing Then
                End If
            Catch ex As Exception
            End Try
            Return obj
        End If
        Try
            ' Any failure to read the drawing's stored settings is treated the same as having
            ' none, which sends control to the branch below.
            DocSetting = GetDocSetting(Doc)
        Catch ex As Exception
        End Try

        ' A drawing without stored settings gets the file settings written into it, and its
        ' solenoid layers are set to match. Errors in either step are discarded and the file
        ' settings are still returned.
        If DocSetting Is Nothing Then
            Try
                SaveDocSetting(obj, Doc)
                SetSolenoidLayerVisibility(obj, Doc)

            Catch ex As Exception

            End Try
            Return obj
        End If

        ' A drawing that has stored settings keeps them, except that the application-level fields
        ' listed here are overwritten from the file. Fields not listed, such as the unit length
        ' and the solenoid naming style, stay per drawing.
        DocSetting.PropertyManagerLoadAtStartup = obj.PropertyManagerLoadAtStartup
        DocSetting.ExplorerLoadAtStartup = obj.ExplorerLoadAtStartup
        DocSetting.ISOElementLoadAtStartup = obj.ISOElementLoadAtStartup
        DocSetting.IsManualConnection = obj.IsManualConnection
        DocSetting.GaugePortType = obj.GaugePortType
        DocSetting.GaugePortSize = obj.GaugePortSize
        DocSetting.GaugePortPrefix = obj.GaugePortPrefix
        DocSetting.GaugeOpenPortShapeName = obj.GaugeOpenPortShapeName
        DocSetting.GaugeClosePortShapeName = obj.GaugeClosePortShapeName
        DocSetting.PortDistanceIN = obj.PortDistanceIN
        DocSetting.ConnectionDistanceIN = obj.ConnectionDistanceIN
        DocSetting.PortDistanceMM = obj.PortDistanceMM
        DocSetting.ConnectionDistanceMM = obj.ConnectionDistanceMM
        DocSetting.TitleBlockName = obj.TitleBlockName
        DocSetting.TitleBlockPath = obj.TitleBlockPath
        DocSetting.TitleBoderName = obj.TitleBoderName
        DocSetting.TitleInchSize = obj.TitleInchSize
        DocSetting.TitleMMSize = obj.TitleMMSize
        DocSetting.OrificeDiscShapeName = obj.OrificeDiscShapeName
        DocSetting.OrificePortDiscShapeName = obj.OrificePortDiscShapeName
        DocSetting.UseCommandLine = obj.UseCommandLine
        DocSetting.DefaultPortShapeName = obj.DefaultPortShapeName
        Try
            ' PortSymbol is taken from the config again so that the drawing's stored copy cannot
            ' override it.
            DocSetting.PortSymbol = CorporateObj.PortSymbol
        Catch ex As Exception
        End Try
        Return DocSetting
    End Function


    ''' <summary>
    ''' Deserializes the default settings and returns them, merged with the settings stored in the drawing.
    ''' </summary>
    Public Shared Function ReadDefaultData(ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document) As Settings
        Dim DocSetting As Settings = Nothing
        Dim Obj As Settings = Nothing
        Dim myXMLSerializer As System.Xml.Serialization.XmlSerializer
        Dim MyStreamR As System.IO.Stream
        ' ReadDefaultConfig replaces the configuration just read with the embedded default, so the
        ' PortSymbol applied below is the shipped default, not the user's choice.
        Dim CorporateObj As New CUtility
        CorporateObj.ReadDefaultConfig()

        myXMLSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Settings))
        Dim LocRes As New ResManager
        ' The embedded Italian default settings are chosen for an it-IT UI culture. Any failure to
        ' open or deserialize the resource falls back to a new Settings object.
        If LocRes.GetCurrentCulture.ToString = "it-IT" Then
            MyStreamR = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("HyDrawCAD2021_Utility.Settings_IT.xml")
        Else
            MyStreamR = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("HyDrawCAD2021_Utility.Settings.xml")
        End If
        LocRes = Nothing
        Try
            Obj = CType(myXMLSerializer.Deserialize(MyStreamR), Settings)
            MyStreamR.Close()
            MyStreamR = Nothing
            myXMLSerializer = Nothing
        Catch ex As Exception
            Obj = New Settings
        End Try
        Obj.ShowDesignNote = True
        Obj.PortSymbol = CorporateObj.PortSymbol
        If Doc Is Nothing Then
            Try
                If Obj.TitleBlockPath IsNot Nothing Then
                End If
            Catch ex As Exception
            End Try
            Return Obj
        End If
        Try
            DocSetting = GetDocSetting(Doc)
        Catch ex As Exception
        End Try

        ' As in ReadData, a drawing with no stored settings receives the defaults, and its
        ' solenoid layers are set. Errors are discarded.
        If DocSetting Is Nothing Then
            Try

                SaveDocSetting(Obj, Doc)
                SetSolenoidLayerVisibility(Obj, Doc)
            Catch ex As Exception

            End Try
            Return Obj
        End If

        ' This overlay list is shorter than ReadData's: ISOElementLoadAtStartup, UseCommandLine
        ' and DefaultPortShapeName are left as stored in the drawing.
        DocSetting.PropertyManagerLoadAtStartup = Obj.PropertyManagerLoadAtStartup
        DocSetting.ExplorerLoadAtStartup = Obj.ExplorerLoadAtStartup
        DocSetting.IsManualConnection = Obj.IsManualConnection
        DocSetting.GaugePortType = Obj.GaugePortType
        DocSetting.GaugePortSize = Obj.GaugePortSize
        DocSetting.GaugePortPrefix = Obj.GaugePortPrefix
        DocSetting.GaugeOpenPortShapeName = Obj.GaugeOpenPortShapeName
        DocSetting.GaugeClosePortShapeName = Obj.GaugeClosePortShapeName
        DocSetting.PortDistanceIN = Obj.PortDistanceIN
        DocSetting.ConnectionDistanceIN = Obj.ConnectionDistanceIN
        DocSetting.PortDistanceMM = Obj.PortDistanceMM
        DocSetting.ConnectionDistanceMM = Obj.ConnectionDistanceMM
        DocSetting.TitleBlockName = Obj.TitleBlockName
        DocSetting.TitleBlockPath = Obj.TitleBlockPath
        DocSetting.TitleBoderName = Obj.TitleBoderName
        DocSetting.TitleInchSize = Obj.TitleInchSize
        DocSetting.TitleMMSize = Obj.TitleMMSize
        DocSetting.OrificeDiscShapeName = Obj.OrificeDiscShapeName
        DocSetting.OrificePortDiscShapeName = Obj.OrificePortDiscShapeName

        Try
            DocSetting.PortSymbol = CorporateObj.PortSymbol
        Catch ex As Exception
        End Try

        Return DocSetting
    End Function

    ''' <summary>
    ''' Overwrites the settings file with obj and copies its PortSymbol into the config file through
    ''' the persisting setter. When a document is given, it also stores obj in the drawing. No
    ''' exceptions are caught here, so a failed write reaches the caller.
    ''' </summary>
    Public Shared Sub SaveData(ByVal obj As Settings, ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document)
        Dim myFileStreamW As System.IO.StreamWriter
        Dim tempStream As System.IO.Stream
        Dim CorporateObj As New CUtility
        Dim myXMLSerializer As System.Xml.Serialization.XmlSerializer
        Dim settingsPath As String
        myXMLSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Settings))
        settingsPath = CorporateObj.SettingsFile
        myFileStreamW = New System.IO.StreamWriter(settingsPath)
        myXMLSerializer.Serialize(myFileStreamW, obj)
        myFileStreamW.Close()
        myXMLSerializer = Nothing
        myFileStreamW = Nothing
        CorporateObj.PortSymbol = obj.PortSymbol
        CorporateObj = Nothing
        If Not Doc Is Nothing Then
            SaveDocSetting(obj, Doc)
        End If

    End Sub

   ''' <summary>
    ''' Controls whether database items can be created/modified
    ''' </summary>
    ''' <param name="LoadSetting">Boolean used to pop-up messages when user is initiating HyDraw.</param>
    ''' <returns>Boolean value indicating whether HyDraw items can be created.</returns>
    ''' <remarks>This function checks existence of path and, whether user has enabled Library Modification in Hydraw options or not.</remarks>
    Public Function CheckDataWritePermission(Optional ByVal LoadSetting As Boolean = False) As Boolean
        Dim RetVal As Boolean = False
        Try
            Dim myXMLSerializer As System.Xml.Serialization.XmlSerializer
            Dim MystreamR As System.IO.StreamReader
            Dim PathConfiguration As New PathConfig
            myXMLSerializer = New System.Xml.Serialization.XmlSerializer(GetType(PathConfig))
            Try
                MystreamR = New System.IO.StreamReader(ConfigFile)
                PathConfiguration = CType(myXMLSerializer.Deserialize(MystreamR), PathConfig)
                MystreamR.Close()
                If PathConfiguration.UseSQLLibrary Then
                    RetVal = PathConfiguration.SQLEnableLibraryModification
                Else
                    If PathConfiguration.IsLocalData Then
                        RetVal = PathConfiguration.IsLocalDataPermission
                    Else
                        RetVal = PathConfiguration.IsCorporateDataPermission
                    End If
                End If
            Catch ex As Exception
                If MystreamR IsNot Nothing Then MystreamR.Close()
            End Try
            myXMLSerializer = Nothing
            MystreamR = Nothing
        Catch ex As Exception
        End Try
        ' On refusal, a localized warning is shown unless LoadSetting is True. LoadSetting
        ' suppresses it for checks made at startup.
        If Not RetVal Then
            If Not LoadSetting Then
                Dim LocalRes As New ResManager
                MsgBox(LocalRes.GetString("YouDoNotHavePermissionToModifyTheLibrary") & System.Environment.NewLine & LocalRes.GetString("SelectEnableLibraryModificationInTheHydrawOptionsAndTryAgain"), MsgBoxStyle.Exclamation, "HyDraw CAD")
                LocalRes = Nothing
            End If
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' With the kus naming style, the _US layer is turned on and the _EU layer off; every other
    ''' style does the reverse. This keeps exactly one of the two layers visible.
    ''' </summary>
    Private Shared Sub SetSolenoidLayerVisibility(ByVal AppSetting As Settings, ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document)
        If AppSetting.SolinoidNamingStyle = Settings.EnumSolenoidNamingStyle.kus Then
            ChangeSolinoidLayer("ISO_TEX_DES_EU", False, Doc)
            ChangeSolinoidLayer("ISO_TEX_DES_US", True, Doc)
        Else
            ChangeSolinoidLayer("ISO_TEX_DES_EU", True, Doc)
            ChangeSolinoidLayer("ISO_TEX_DES_US", False, Doc)
        End If
    End Sub

    ''' <summary>
    ''' Locks the document and looks up the layer by exact, case-sensitive name in an open-close
    ''' transaction. An existing layer has only its IsOff flag changed. A missing layer is created
    ''' yellow with a 0.25 mm lineweight and the requested visibility. Any exception aborts the
    ''' transaction, so nothing is half-applied.
    ''' </summary>
    Private Shared Sub ChangeSolinoidLayer(ByVal LayerName As String, ByVal IsVisible As Boolean, ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document)
        Dim lock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Doc.LockDocument
        Using lock
            Dim AcTr As Autodesk.AutoCAD.DatabaseServices.OpenCloseTransaction
            AcTr = Doc.Database.TransactionManager.StartOpenCloseTransaction()
            Try
                ' Despite its name, bSunken records whether the layer was found in the table.
                Dim bSunken As Boolean = False
                Dim ThisLayerTbl As LayerTable
                ThisLayerTbl = CType(AcTr.GetObject(Doc.Database.LayerTableId, OpenMode.ForRead), LayerTable)

                Dim ThisLayerRecord As LayerTableRecord

                For Each DesignLayerId As ObjectId In ThisLayerTbl

                    ThisLayerRecord = CType(AcTr.GetObject(DesignLayerId, OpenMode.ForRead), LayerTableRecord)

                    If (ThisLayerRecord.Name = LayerName) Then
                        bSunken = True
                        ' The record is opened for write only around the flag change, then
                        ' returned to read mode before the loop ends.
                        ThisLayerRecord.UpgradeOpen()
                        ThisLayerRecord.IsOff = Not IsVisible
                        ThisLayerRecord.DowngradeOpen()
                        Exit For
                    End If
                Next

                If bSunken = False Then
                    ' The table must be opened for write to add a record. The new record is
                    ' registered with the transaction before commit so it is saved with it.
                    ThisLayerTbl.UpgradeOpen()
                    ThisLayerRecord = New LayerTableRecord
                    ThisLayerRecord.Name = LayerName
                    ThisLayerRecord.Color = Autodesk.AutoCAD.Colors.Color.FromColor(System.Drawing.Color.Yellow)
                    ThisLayerRecord.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.LineWeight025
                    ThisLayerRecord.IsOff = Not IsVisible
                    ThisLayerTbl.Add(ThisLayerRecord)
                    AcTr.AddNewlyCreatedDBObject(ThisLayerRecord, True)
                    ThisLayerTbl.DowngradeOpen()
                End If
                AcTr.Commit()
            Catch ex As Exception
                AcTr.Abort()
            Finally
                AcTr.Dispose()
            End Try
        End Using
    End Sub
#Region "ENCRYPTION"
    ''' <summary>
    ''' Encodes a password as a string of binary digits: the text is wrapped in asterisks, and for
    ''' each character only the low eight bits of its Asc code are kept. For example, "*" (code 42)
    ''' becomes "00101010". A three-character input therefore gives 40 digits. Any exception returns
    ''' Nothing.
    ''' </summary>
    Private Function SavePassword(ByVal pws As String) As String
        Try
            Dim AllPwd As String
            AllPwd = "*" & pws & "*"
            Dim TempStr As String
            Dim strBinary As String
            Dim i As Int32
            For i = 0 To AllPwd.Length - 1
                TempStr = LongToBinary(Asc(AllPwd.Substring(i, 1)), True)
                ' LongToBinary returns the 64-bit form split into bytes. The last eight characters
                ' are the lowest byte, which is all one character needs.
                strBinary = strBinary & TempStr.Substring(TempStr.Length - 8)
            Next
            Return strBinary
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Decodes the digit string back into characters, then returns the text between the first two
    ''' asterisks. A password that itself contains an asterisk comes back cut off at that asterisk.
    ''' Any error returns Nothing.
    ''' </summary>
    Private Function ReadPassword(ByVal pws As String) As String
        Try
            Dim PwdArr() As String
            Dim TempStr As String
            TempStr = ConvertBinaryToHex(pws)
            PwdArr = TempStr.Split("*")
            Return PwdArr(1)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reads ProxySettings.dat, which SaveConnectionSettings writes as "auth;proxy;" followed by
    ''' binary-digit text. That text decodes to "host;port;user;password*". Non-zero numeric flags
    ''' mean True. Returns False on any failure, and some ByRef outputs may already have been set by
    ''' then.
    ''' </summary>
    Public Function ReadProxySettings(ByRef host As String, ByRef port As String, _
                                      ByRef username As String, ByRef password As String, _
                                      ByRef IsProxyConnection As Boolean, ByRef IsAuthRequired As Boolean) As Boolean
        Dim fileName As String
        fileName = LocalSettingsPath & "\ProxySettings.dat"
        Try
            Dim DatStreamR As System.IO.StreamReader
            DatStreamR = New System.IO.StreamReader(fileName)
            Dim strAllData As String = DatStreamR.ReadToEnd
            DatStreamR.Close()
            Dim AllData() As String = strAllData.Split(";")
            If CDbl(AllData(0)) = 0 Then
                IsAuthRequired = False
            Else
                IsAuthRequired = True
            End If
            If CDbl(AllData(1)) = 0 Then
                IsProxyConnection = False
            Else
                IsProxyConnection = True
            End If

            ' ConvertBinaryToHex trims the field first. The newline characters written after it
            ' are removed before the eight-digit groups are read.
            strAllData = ConvertBinaryToHex(AllData(2))

            AllData = strAllData.Split(";")
            host = AllData(0)
            port = AllData(1)
            username = AllData(2)
            ' The saved password ends with an asterisk. Splitting on it drops that terminator and
            ' any trailing characters.
            AllData = AllData(3).Split("*")
            password = AllData(0)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes "1;" or "0;" for each flag, then the encoded connection text. For example,
    ''' authentication on and proxy off gives a prefix of "1;0;". The file is overwritten. The
    ''' function returns False if writing throws and True otherwise.
    ''' </summary>
    Public Function SaveConnectionSettings(ByVal IsAuTh As Boolean, ByVal IsProxy As Boolean, ByVal Host As String, _
                                          ByVal Port As String, ByVal UserName As String, ByVal Password As String)
        Dim fileName As String
        Dim TempStr As String = String.Empty
        fileName = LocalSettingsPath & "\ProxySettings.dat"
        If IsAuTh Then
            TempStr = TempStr & 1 & ";"
        Else
            TempStr = TempStr & 0 & ";"
        End If
        If IsProxy Then
            TempStr = TempStr & 1 & ";"
        Else
            TempStr = TempStr & 0 & ";"
        End If

        ' The asterisk after the password marks where it ends for ReadProxySettings, which splits
        ' the decoded last field on it.
        Dim strAllData As String = Host & ";" & Port & ";" & UserName & ";" & Password & "*"
        Dim strBinary As String = String.Empty
        Dim TEMP As String
        Dim i As Int32
        ' Encoded the same way as SavePassword: eight binary digits per character, from the low
        ' byte of its Asc code.
        For i = 0 To strAllData.Length - 1
            TEMP = LongToBinary(Asc(strAllData.Substring(i, 1)), True)
            strBinary = strBinary & TEMP.Substring(TEMP.Length - 8)
        Next
        TempStr = TempStr & strBinary
        'Save The Setting
        Try
            Using DatStreamW As New System.IO.StreamWriter(fileName, False)
                ' WriteLine already ends the line, so the extra vbCrLf leaves a blank line. The
                ' reader trims this away before decoding.
                DatStreamW.WriteLine(TempStr & vbCrLf)
                DatStreamW.Close()
            End Using
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Despite its name, turns a string of binary digits into characters, eight digits per
    ''' character. An incomplete final group is skipped; for example, "0100000101" yields one
    ''' character, and its last two digits are dropped. On error, the characters decoded so far are
    ''' returned.
    ''' </summary>
    Private Function ConvertBinaryToHex(ByVal Str As String) As String
        Dim TempStr As String = String.Empty
        Str = Str.Trim

        Try
            Dim TempColor As String
            Dim dblVal As Long
            Dim i As Int32

            For i = 0 To Str.Length - 1 Step 8
                If Str.Length - i >= 8 Then
                    TempColor = ""
                    TempColor = Str.Substring(i, 8)
                    dblVal = BinaryToLong(TempColor)
                    TempStr = TempStr & Chr(dblVal)
                End If
            Next
            Return TempStr

        Catch ex As Exception
            Return TempStr
        End Try
    End Function
    ''' <summary>
    ''' Converts a Long to 64 binary digits by way of 16 hex digits. With separate_bytes True, the
    ''' digits come in eight space-separated groups, most significant first. For example, 65 gives
    ''' seven zero groups followed by "01000001".
    ''' </summary>
    Private Function LongToBinary(ByVal long_value As Long, _
    Optional ByVal separate_bytes As Boolean = True) As String

        Dim hex_digits As String
        Dim binary_digits As String
        Dim hex_str As String
        Dim i As Integer
        Dim dec_value As Integer
        Dim bit_value As Integer

        ' Convert to a hex string.
        hex_digits = long_value.ToString("X")

        ' Add leading zeros to make 16 digits.
        hex_digits = hex_digits.PadLeft(16, "0")

        ' Process each hex digit.
        binary_digits = ""
        ' Each hex digit becomes four bits, tested with the masks 8, 4, 2 and 1 so that the most
        ' significant bit comes first.
        For i = 0 To 15
            ' Convert the digit into a decimal value.
            dec_value = Integer.Parse(hex_digits.Substring(i, 1), _
                System.Globalization.NumberStyles.HexNumber)

            ' Append the bit values for this digit.
            bit_value = 8
            hex_str = ""
            For j As Integer = 0 To 3
                If (dec_value And bit_value) <> 0 Then
                    hex_str = hex_str & "1"
                Else
                    hex_str = hex_str & "0"
                End If
                bit_value \= 2
            Next j
            binary_digits = binary_digits & hex_str
        Next i

        ' Add separators as requested.
        If separate_bytes Then
            hex_str = ""
            ' Each eight-digit byte is followed by a space, and the final space is cut off by the
            ' Substring below.
            For i = 0 To binary_digits.Length - 8 Step 8
                hex_str = hex_str & binary_digits.Substring(i, 8) & " "
            Next i
            binary_digits = hex_str.Substring( _
                0, hex_str.Length - 1)
        End If

        Return binary_digits
    End Function

    ''' <summary>
    ''' Reverses LongToBinary. It removes any "&amp;B" prefix and spaces, pads to 64 digits,
    ''' rebuilds 16 hex digits and parses them. For example, "01000001" pads to end in hex "41" and
    ''' gives 65.
    ''' </summary>
    Private Function BinaryToLong(ByVal binary_value As String) As Long
        Dim bit_value As Integer
        Dim dec_value As Integer
        Dim hex_digit As Integer
        Dim hex_value As String

        ' Remove any leading &B, spaces, and convert to uppercase.
        binary_value = binary_value.Trim().ToUpperInvariant()
        If binary_value.StartsWith("&B") Then
            binary_value = binary_value.Substring(2)
        End If
        binary_value = binary_value.Replace(" ", "")

        ' Pad with leading 0s to 64 digits.
        binary_value = binary_value.PadLeft(64, "0")

        ' Build string of hexadecimal values.
        hex_value = ""
        For hex_digit = 0 To 15
            bit_value = 1
            dec_value = 0

            ' The four digits of a group are read from right to left with weights 1, 2, 4 and 8,
            ' so the leftmost digit is worth 8.
            For binary_digit As Integer = 3 To 0 Step -1
                If binary_value.Substring(hex_digit * 4 + binary_digit, 1).Equals("1") Then
                    dec_value += bit_value
                End If
                bit_value *= 2
            Next

            hex_value &= dec_value.ToString("X")
        Next hex_digit

        ' Convert the result into a number.
        Return Long.Parse(hex_value, System.Globalization.NumberStyles.HexNumber)
    End Function

#End Region
    ''' <summary>
    ''' Reads the settings XML text from the drawing. It writes that text to DocSettings.xml in the
    ''' settings folder and deserializes the file. An empty record, or XML that does not
    ''' deserialize, returns Nothing.
    ''' </summary>
    Private Shared Function GetDocSetting(ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document) As Settings
        Try
            Dim obj As Settings = Nothing
            Dim ReadSttingStr As String = String.Empty
            Dim objC As New CUtility
            Dim DocSettingsPath As String = objC.LocalSettingsPath & "\DocSettings.xml"
            objC = Nothing

            ReadSttingStr = ReadSettings(Doc, "HyDrawSettings")
            If Not ReadSttingStr.Trim Is String.Empty Then
                Dim writer As System.IO.StreamWriter
                Dim path As String
                Dim reader As System.IO.StreamReader
                Dim myXMLSerializer As System.Xml.Serialization.XmlSerializer
                path = DocSettingsPath
                ' The file acts only as a staging copy between the drawing text and the
                ' XmlSerializer. It is overwritten on every call.
                writer = New System.IO.StreamWriter(path)
                writer.Write(ReadSttingStr)
                writer.Close()
                writer = Nothing
                reader = New System.IO.StreamReader(path)
                myXMLSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Settings))

                Try
                    obj = CType(myXMLSerializer.Deserialize(reader), Settings)
                Catch ex As Exception
                End Try

                reader.Close()
                myXMLSerializer = Nothing
                reader = Nothing
            End If
            Return obj
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The record is looked up in the extension dictionary attached to the drawing's named-objects
    ''' dictionary. If that dictionary has no extension dictionary, or any step fails, an empty
    ''' string is returned.
    ''' </summary>
    Private Shared Function ReadSettings(ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal XRecordName As String) As String
        Dim RetVal As String
        Dim AcTr As Autodesk.AutoCAD.DatabaseServices.OpenCloseTransaction
        RetVal = String.Empty
        AcTr = Doc.Database.TransactionManager.StartOpenCloseTransaction()
        Try
            Dim namedObjDic As Autodesk.AutoCAD.DatabaseServices.DBDictionary = CType(AcTr.GetObject(Doc.Database.NamedObjectsDictionaryId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.DBDictionary)
            Dim extDicID As ObjectId = namedObjDic.ExtensionDictionary

            If Not extDicID.IsNull Then
                Dim extDic As Autodesk.AutoCAD.DatabaseServices.DBDictionary = CType(AcTr.GetObject(extDicID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.DBDictionary)
                RetVal = ReadDictionary(extDic, XRecordName)
            End If
            AcTr.Commit()
        Catch ex As System.Exception
            AcTr.Abort()
        Finally
            AcTr.Dispose()
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Runs its own open-close transaction on the dictionary's database. GetAt throws for a missing
    ''' entry, and the empty catch turns that into an empty result.
    ''' </summary>
    Public Shared Function ReadDictionary(ByVal DictionaryIn As Autodesk.AutoCAD.DatabaseServices.DBDictionary, ByVal XRecordName As String) As String
        Dim RetVal As String
        Dim AcTr As Autodesk.AutoCAD.DatabaseServices.OpenCloseTransaction
        RetVal = String.Empty
        AcTr = DictionaryIn.Database.TransactionManager.StartOpenCloseTransaction()
        Try
            Dim xrec As Autodesk.AutoCAD.DatabaseServices.Xrecord = CType(AcTr.GetObject(DictionaryIn.GetAt(XRecordName), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Xrecord)
            ' How the Xrecord data becomes text depends on the record name; GetStrFromBuffer
            ' applies the per-name rules.
            RetVal = GetStrFromBuffer(xrec.Data, XRecordName)
            AcTr.Commit()
        Catch ex As System.Exception
        Finally
            AcTr.Dispose()
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Works on the active document. If the uppercased linetype name is missing from the table, it
    ''' loads it from the add-in's own .lin file first and falls back to acad.lin if that throws.
    ''' Any other failure aborts the transaction. The lock is released before the transaction is
    ''' disposed.
    ''' </summary>
    Friend Shared Sub CheckNLoadLineType(ByVal LineType As String)
        Dim trans As Autodesk.AutoCAD.DatabaseServices.Transaction
        Dim lock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        trans = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
        lock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim LineTypeTable As LinetypeTable
            LineTypeTable = CType(trans.GetObject(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
            If Not LineTypeTable.Has(LineType.ToUpperInvariant) Then
                Try
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.LoadLineTypeFile(LineType.ToUpperInvariant, "HyDraw.lin")
                Catch
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.LoadLineTypeFile(LineType.ToUpperInvariant, "acad.lin")
                End Try
            End If
            trans.Commit()
        Catch ex As Exception
            trans.Abort()
        Finally
            lock.Dispose()
            trans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Stores settings in the drawing as a buffer with the settings file name as Text, then "{",
    ''' 127-byte binary chunks of the XML, then "}". For example, 300 bytes become chunks of 127,
    ''' 127 and 46. PushDbmod and PopDbmod save and restore the DBMOD system variable, so the write
    ''' does not mark the drawing as modified.
    ''' </summary>
    Private Shared Sub SaveDocSetting(ByVal obj As Settings, ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document)
        Doc.PushDbmod()
        Dim objC As New CUtility
        Dim DocSettingsPath As String = objC.SettingsFile
        objC = Nothing
        Dim fi As New System.IO.FileInfo(DocSettingsPath)
        Dim rb As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Text, fi.Name))
        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ControlString, "{"))
        Dim ms As New System.IO.MemoryStream
        Dim sw As New System.IO.StreamWriter(ms)
        Dim myXMLSerializer As New System.Xml.Serialization.XmlSerializer(GetType(Settings))
        myXMLSerializer.Serialize(sw, obj)
        ' Flushing and rewinding are both needed: without them, the BinaryReader would start at
        ' the end of the stream and read no bytes.
        sw.Flush()
        ms.Position = 0
        Dim br As New System.IO.BinaryReader(ms)
        Dim byDat As Byte() = br.ReadBytes(127)
        Do While byDat.Length > 0
            rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.BinaryChunk, byDat))
            byDat = br.ReadBytes(127)
        Loop
        br.Close()
        rb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ControlString, "}"))
        ' The document is locked around the dictionary write because the database is changed here.
        Dim lock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Doc.LockDocument
        AddToExtDictionary(Doc.Database.NamedObjectsDictionaryId, "HyDrawSettings", rb)
        lock.Dispose()
        Doc.PopDbmod()
    End Sub

    ''' <summary>
    ''' Opens the object for write and ensures it has an extension dictionary. Any exception from
    ''' creating it is discarded, so an existing dictionary is reused. The record is then stored
    ''' under EntryName, which replaces an entry of the same name. Any failure aborts the
    ''' transaction.
    ''' </summary>
    Public Shared Sub AddToExtDictionary(ByVal EntityID As ObjectId, ByVal EntryName As String, ByVal EntryData As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
        Dim AcTr As Autodesk.AutoCAD.DatabaseServices.OpenCloseTransaction = EntityID.Database.TransactionManager.StartOpenCloseTransaction
        Try

            Dim AcDbObj As Autodesk.AutoCAD.DatabaseServices.DBObject = AcTr.GetObject(EntityID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            Dim dictRecord As New Autodesk.AutoCAD.DatabaseServices.Xrecord
            dictRecord.Data = EntryData
            Try
                AcDbObj.CreateExtensionDictionary()
            Catch
            End Try
            Dim ExtDict As Autodesk.AutoCAD.DatabaseServices.DBDictionary = CType(AcTr.GetObject(AcDbObj.ExtensionDictionary, OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.DBDictionary)
            ExtDict.SetAt(EntryName, dictRecord)
            AcTr.AddNewlyCreatedDBObject(dictRecord, True)
            AcTr.Commit()
        Catch ex As System.Exception
            AcTr.Abort()
        Finally
            AcTr.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds a string from an Xrecord buffer according to the record name. ItemID, ISOPrefix and
    ''' HoseID return the first Text value. ISOItemIDString keeps the last Text value.
    ''' HyDrawSettings and ComponentCodeItemID join the binary chunks between "{" and "}" and decode
    ''' them as UTF-8. Other names return an empty string.
    ''' </summary>
    Private Shared Function GetStrFromBuffer( _
        ByVal myResBuffer As Autodesk.AutoCAD.DatabaseServices.ResultBuffer, _
        ByVal XRecordName As String) As String

        Dim data() As Byte
        Dim chunk() As Byte
        Dim have_start_flag As Boolean
        Dim total_length As Integer
        Dim start As Integer = 1
        Dim last_idx As Integer
        Dim chunk_length As Integer
        Dim RetVal As String = String.Empty
        For Each thisPair As Autodesk.AutoCAD.DatabaseServices.TypedValue In myResBuffer
            Select Case XRecordName

                Case "ItemID"
                    If thisPair.TypeCode = DxfCode.Text Then
                        RetVal = thisPair.Value.ToString
                        Exit For
                    End If

                Case "ISOPrefix"
                    If thisPair.TypeCode = DxfCode.Text Then
                        RetVal = thisPair.Value.ToString
                        Exit For
                    End If
                Case "HoseID"
                    If thisPair.TypeCode = DxfCode.Text Then
                        RetVal = thisPair.Value.ToString
                        Exit For
                    End If
                Case "HyDrawSettings"
                    ' Text entries placed before "{", such as the file name written by
                    ' SaveDocSetting, are ignored here. Chunks count only after the start marker,
                    ' and "}" ends the loop.
                    If thisPair.TypeCode = DxfCode.ControlString Then
                        Select Case thisPair.Value
                            Case "{" : have_start_flag = True
                            Case "}" : Exit For
                        End Select
                    End If
                    If have_start_flag And _
                        thisPair.TypeCode = _
                        DxfCode.BinaryChunk Then

                        chunk = thisPair.Value
                        ' The first chunk starts at index 0, and each later chunk is appended at
                        ' the current array length. For example, chunks of 127 and 46 bytes grow
                        ' the array to 127 and then 173.
                        If start = 1 Then
                            last_idx = 0
                            start = 2
                        Else
                            last_idx = data.Length
                            start += 1
                        End If

                        chunk_length = chunk.Length
                        ' ReDim takes the upper bound, not the length, hence the minus one.
                        total_length = last_idx + chunk_length - 1
                        ReDim Preserve data(total_length)
                        chunk.CopyTo(data, last_idx)
                    End If
                Case "ComponentCodeItemID"
                    If thisPair.TypeCode = DxfCode.ControlString Then
                        Select Case thisPair.Value
                            Case "{" : have_start_flag = True
                            Case "}" : Exit For
                        End Select
                    End If
                    If have_start_flag And _
                        thisPair.TypeCode = _
                        DxfCode.BinaryChunk Then

                        chunk = thisPair.Value
                        If start = 1 Then
                            last_idx = 0
                            start = 2
                        Else
                            last_idx = data.Length
                            start += 1
                        End If

                        chunk_length = chunk.Length
                        total_length = last_idx + chunk_length - 1
                        ReDim Preserve data(total_length)
                        chunk.CopyTo(data, last_idx)
                    End If

                Case "ISOItemIDString"
                    If thisPair.TypeCode = DxfCode.Text Then
                        RetVal = thisPair.Value.ToString
                    End If
            End Select
        Next

        ' Done processing the result buffer - Build.
        If Not IsNothing(data) Then RetVal = ByteArrayToStr(data)


        ' For the two XML records, a result that does not begin with an XML declaration but does
        ' begin with three question marks has those three characters removed before the text is
        ' returned.
        Try
            If XRecordName = "HyDrawSettings" Then
                If Not RetVal.StartsWith("<?") Then
                    If RetVal.StartsWith("???") Then
                        RetVal = RetVal.Remove(0, 3)
                    End If

                End If
            End If
            If XRecordName = "ComponentCodeItemID" Then
                If Not RetVal.StartsWith("<?") Then
                    If RetVal.StartsWith("???") Then
                        RetVal = RetVal.Remove(0, 3)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

        Return RetVal
    End Function

    Public Shared Sub Log(ByVal str As String)

    End Sub
    ''' <summary>
    ''' Decodes UTF-8 and removes any leading U+FEFF byte order mark characters, so the XML parses
    ''' from its first real character.
    ''' </summary>
    Public Shared Function ByteArrayToStr(ByVal dBytes() As Byte) As String
        Dim strText As New System.Text.UTF8Encoding

        Return strText.GetString(dBytes).TrimStart(ChrW(&HFEFF))
    End Function


    ''' <summary>
    ''' Stores the last item ID as a single Text entry named ItemID. The entry itself is written by
    ''' AddToExtDictionary's own open-close transaction; the outer transaction only brackets that
    ''' call.
    ''' </summary>
    Public Shared Sub SaveLastItemIDUsed(ByVal LastItemIDUsed As String, ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document)
        Dim AcTr As Autodesk.AutoCAD.DatabaseServices.Transaction
        Dim TypedBinArray As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        AcTr = Doc.Database.TransactionManager.StartTransaction
        Using AcTr
            Try
                TypedBinArray = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(New Autodesk.AutoCAD.DatabaseServices.TypedValue() {New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Text, LastItemIDUsed)})
                Dim lock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Doc.LockDocument
                AddToExtDictionary(Doc.Database.NamedObjectsDictionaryId, "ItemID", TypedBinArray)
                lock.Dispose()
                AcTr.Commit()
            Catch ex As Exception
                AcTr.Abort()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Besides storing the counter, writes the same value into the first attribute tagged ITEM# on
    ''' the given block reference. The transaction and lock are both released by the Using blocks,
    ''' and any failure aborts the transaction.
    ''' </summary>
    Public Shared Sub SaveLastItemIDUsed(ByVal oEntityId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal LastItemIDUsed As String, ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document)
        Dim transaction As Autodesk.AutoCAD.DatabaseServices.Transaction = oEntityId.Database.TransactionManager.StartTransaction()
        Dim lock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Doc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Using transaction
            Using lock
                Try
                    Dim TypedBinArray As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                    TypedBinArray = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(New Autodesk.AutoCAD.DatabaseServices.TypedValue() {New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Text, LastItemIDUsed)})
                    AddToExtDictionary(Doc.Database.NamedObjectsDictionaryId, "ItemID", TypedBinArray)
                    Dim bkRef As BlockReference = CType(transaction.GetObject(oEntityId, OpenMode.ForRead), BlockReference)
                    Dim obAttCol As AttributeCollection = bkRef.AttributeCollection
                    Dim oObjId As ObjectId
                    For Each oObjId In obAttCol
                        Dim oAttRef As AttributeReference = CType(transaction.GetObject(oObjId, OpenMode.ForWrite), AttributeReference)
                        ' The tag comparison is case-sensitive, and only the first matching
                        ' attribute is updated before the loop exits.
                        If oAttRef.Tag = "ITEM#" Then
                            oAttRef.TextString = LastItemIDUsed
                            oAttRef.Dispose()
                            Exit For
                        End If
                    Next
                    transaction.Commit()
                Catch ex As Exception
                    transaction.Abort()
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Reads the ISOItemIDString record and returns an empty string when the drawing has none.
    ''' </summary>
    Public Shared Function GetItemIDStringForISOStyle(ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal XRecordName As String) As String
        Dim RetVal As String = String.Empty
        RetVal = ReadSettings(Doc, "ISOItemIDString")
        Return RetVal
    End Function

    ''' <summary>
    ''' Stores the string as one Text entry. Any exception from building or writing the entry is
    ''' discarded.
    ''' </summary>
    Public Shared Sub SaveItemIDStringForISOStyle(ByVal ISOStr As String, ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document)
        Dim TypedBinArray As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Try
            TypedBinArray = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(New Autodesk.AutoCAD.DatabaseServices.TypedValue() {New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Text, ISOStr)})
            AddToExtDictionary(Doc.Database.NamedObjectsDictionaryId, "ISOItemIDString", TypedBinArray)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds an extended-data buffer: the application name first, then the UTF-8 bytes in chunks
    ''' of at most 127. For example, 300 bytes give 127, 127 and 46, and an empty string gives no
    ''' chunks. The loop may run one pass more than needed, and that pass adds nothing because
    ''' bytePointer is already past the end.
    ''' </summary>
    Public Shared Function GetBufferFromString(ByVal Str As String, ByVal AppName As String) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim TypedBinArray As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        TypedBinArray.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ExtendedDataRegAppName, AppName))
        Dim _utf8 As New System.Text.UTF8Encoding()
        Dim binArr() As Byte = New Byte(126) {}
        Dim bytePointer As Integer = 0
        Dim numOfCodes As Integer
        Dim DataInByte() As Byte = _utf8.GetBytes(Str)

        For i As Integer = 0 To CInt(((DataInByte.Length - 1) / 127))
            ' Only a full 127-byte copy is made while more than 127 bytes remain from bytePointer.
            ' The last piece is sized to what is left.
            If bytePointer < DataInByte.Length - 127 Then
                Array.Copy(DataInByte, bytePointer, binArr, 0, 127)
                TypedBinArray.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ExtendedDataBinaryChunk, binArr))
                bytePointer += 127
            Else
                If bytePointer < DataInByte.Length Then
                    numOfCodes = DataInByte.Length - bytePointer
                    ReDim binArr(numOfCodes - 1)
                    Array.Copy(DataInByte, bytePointer, binArr, 0, numOfCodes)
                    TypedBinArray.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ExtendedDataBinaryChunk, binArr))
                    bytePointer += 127
                End If
            End If
        Next
        Return TypedBinArray
    End Function

    ''' <summary>
    ''' Same as the entity overload of SaveLastItemIDUsed, but the record name has the medium code
    ''' appended; for example, code "X1" stores under ItemIDX1.
    ''' </summary>
    Public Shared Sub SaveLastItemIDUsedWithMediumCode(ByVal oEntityId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal LastItemIDUsed As String, ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal mediumCode As String)
        Dim transaction As Autodesk.AutoCAD.DatabaseServices.Transaction = oEntityId.Database.TransactionManager.StartTransaction()
        Dim lock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Doc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Using transaction
            Using lock
                Try
                    Dim TypedBinArray As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                    TypedBinArray = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(New Autodesk.AutoCAD.DatabaseServices.TypedValue() {New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Text, LastItemIDUsed)})
                    AddToExtDictionary(Doc.Database.NamedObjectsDictionaryId, "ItemID" & mediumCode, TypedBinArray)
                    Dim bkRef As BlockReference = CType(transaction.GetObject(oEntityId, OpenMode.ForRead), BlockReference)
                    Dim obAttCol As AttributeCollection = bkRef.AttributeCollection
                    Dim oObjId As ObjectId
                    For Each oObjId In obAttCol
                        Dim oAttRef As AttributeReference = CType(transaction.GetObject(oObjId, OpenMode.ForWrite), AttributeReference)
                        If oAttRef.Tag = "ITEM#" Then
                            oAttRef.TextString = LastItemIDUsed
                            oAttRef.Dispose()
                            Exit For
                        End If
                    Next
                    transaction.Commit()
                Catch ex As Exception
                    transaction.Abort()
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Stores the per-medium counter without touching any block attribute. The record name is
    ''' ItemID followed by the medium code.
    ''' </summary>
    Public Shared Sub SaveLastItemIDUsedWithMediumCode(ByVal LastItemIDUsed As String, ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal mediumCode As String)
        Dim AcTr As Autodesk.AutoCAD.DatabaseServices.Transaction
        Dim TypedBinArray As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        AcTr = Doc.Database.TransactionManager.StartTransaction
        Using AcTr
            Try
                TypedBinArray = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(New Autodesk.AutoCAD.DatabaseServices.TypedValue() {New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Text, LastItemIDUsed)})
                Dim lock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Doc.LockDocument
                AddToExtDictionary(Doc.Database.NamedObjectsDictionaryId, "ItemID" & mediumCode, TypedBinArray)
                lock.Dispose()
                AcTr.Commit()
            Catch ex As Exception
                AcTr.Abort()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Keeps one XML element per component type and code, recording the last ID used. Spaces are
    ''' removed from the type so it is a valid element name, and the code is XML-escaped. For
    ''' example, type "Check Valve", code "CV-10" and ID "3" give a CheckValve element with those
    ''' two attributes. A matching element is updated; otherwise one is appended under the root. Any
    ''' error is discarded without saving.
    ''' </summary>
    Public Shared Sub SaveLastComponentCodeItemIDUsed(ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal componentType As String, ByVal ComponentCode As String, ByVal itemID As String)
        Dim TempStr As String
        Dim ComponentCodeItemIDData As String
        Dim xmlDoc As System.Xml.XmlDocument
        Dim ComponentNodeFound As Boolean = False
        componentType = componentType.Replace(" ", "")
        TempStr = "<" & componentType
        TempStr = TempStr & " ComponentCode = " & Chr(34) & System.Security.SecurityElement.Escape(ComponentCode) & Chr(34)
        TempStr = TempStr & " LastUsedID = " & Chr(34) & itemID & Chr(34)
        TempStr = TempStr & ">" & "</"
        TempStr = TempStr & componentType & ">"
        ComponentCodeItemIDData = ReadSettings(Doc, "ComponentCodeItemID")

        xmlDoc = New System.Xml.XmlDocument()
        Try
            Dim WriteStr As String = String.Empty
            ' With no stored data, a new ComponentTypes root is created that holds only this
            ' element.
            If ComponentCodeItemIDData = String.Empty Then
                'add first element
                WriteStr = "<ComponentTypes>" + TempStr + "</ComponentTypes>"
                xmlDoc.LoadXml(WriteStr)
            Else
                xmlDoc.LoadXml(ComponentCodeItemIDData)
                If xmlDoc.ChildNodes.Count > 0 Then
                    Dim iIndex As Integer
                    For iIndex = 0 To xmlDoc.ChildNodes.Item(0).ChildNodes.Count - 1
                        If xmlDoc.ChildNodes.Item(0).ChildNodes.Item(iIndex).Name = componentType Then
                            ' A match needs both the element name and the ComponentCode attribute
                            ' to be equal. Only LastUsedID is changed, so the element order is
                            ' kept.
                            If xmlDoc.ChildNodes.Item(0).ChildNodes.Item(iIndex).Attributes.GetNamedItem("ComponentCode").InnerText = ComponentCode Then
                                xmlDoc.ChildNodes.Item(0).ChildNodes.Item(iIndex).Attributes.GetNamedItem("LastUsedID").InnerText = itemID
                                ComponentNodeFound = True
                                Exit For
                            End If
                        End If
                    Next
                End If
                If ComponentNodeFound = False Then
                    'add element after last element
                    Dim xmlFr As System.Xml.XmlDocumentFragment
                    ' A document fragment lets the pre-built element text be parsed and appended
                    ' as the last child of the root.
                    xmlFr = xmlDoc.CreateDocumentFragment
                    xmlFr.InnerXml = TempStr
                    xmlDoc.ChildNodes.Item(0).AppendChild(xmlFr)
                End If
            End If
            SaveComponentCodeItemID(Doc, xmlDoc.InnerXml)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stores the XML in the same layout GetStrFromBuffer reads back: a Text name entry, "{", UTF-8
    ''' chunks of at most 127 bytes, and "}". The DBMOD value is saved before the write and restored
    ''' after it, so the drawing is not marked as modified.
    ''' </summary>
    Public Shared Sub SaveComponentCodeItemID(ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal ComponentItemIDXML As String)
        Dim _utf8 As New System.Text.UTF8Encoding()
        Dim binArr() As Byte = New Byte(126) {}
        Dim bytePointer As Integer = 0
        Dim numOfCodes As Integer
        Dim TypedBinArray As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        TypedBinArray.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Text, "ComponentCodeItemID"))
        Dim DataInByte() As Byte = _utf8.GetBytes(ComponentItemIDXML)
        Try

            Doc.PushDbmod()
            TypedBinArray.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ControlString, "{"))
            For i As Integer = 0 To CInt(((DataInByte.Length - 1) / 127))
                If bytePointer < DataInByte.Length - 127 Then
                    Array.Copy(DataInByte, bytePointer, binArr, 0, 127)
                    TypedBinArray.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.BinaryChunk, binArr))
                    bytePointer += 127
                Else
                    If bytePointer < DataInByte.Length Then
                        numOfCodes = DataInByte.Length - bytePointer
                        ReDim binArr(numOfCodes - 1)
                        Array.Copy(DataInByte, bytePointer, binArr, 0, numOfCodes)
                        TypedBinArray.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.BinaryChunk, binArr))
                        bytePointer += 127
                    End If
                End If
            Next
            TypedBinArray.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ControlString, "}"))

            Dim lock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Doc.LockDocument
            AddToExtDictionary(Doc.Database.NamedObjectsDictionaryId, "ComponentCodeItemID", TypedBinArray)
            lock.Dispose()
            Doc.PopDbmod()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Finds the LastUsedID for a component type (spaces removed) and code under the root element.
    ''' Unparseable XML and no match both give an empty string.
    ''' </summary>
    Public Shared Function GetLastComponentCodeID(ByVal ComponentsItemIDXdata As String, ByVal componentType As String, ByVal ComponentCode As String)
        Dim xmlDoc As System.Xml.XmlDocument
        xmlDoc = New System.Xml.XmlDocument()
        componentType = componentType.Replace(" ", "")
        Try
            xmlDoc.LoadXml(ComponentsItemIDXdata)
        Catch ex As Exception
            Return String.Empty
        End Try
        If xmlDoc.ChildNodes.Count > 0 Then
            Dim iIndex As Integer
            For iIndex = 0 To xmlDoc.ChildNodes.Item(0).ChildNodes.Count - 1
                If xmlDoc.ChildNodes.Item(0).ChildNodes.Item(iIndex).Name = componentType Then
                    If xmlDoc.ChildNodes.Item(0).ChildNodes.Item(iIndex).Attributes.GetNamedItem("ComponentCode").InnerText = ComponentCode Then
                        Return xmlDoc.ChildNodes.Item(0).ChildNodes.Item(iIndex).Attributes.GetNamedItem("LastUsedID").InnerText
                    End If
                End If
            Next
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns 1 (as "1") when the drawing has no component data or no entry for this type and
    ''' code. Otherwise the stored ID is advanced by GetNewItemID.
    ''' </summary>
    Public Shared Function GetNewItemIDComponentCode(ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal componentType As String, ByVal ComponentCode As String) As String
        Dim RetVal As String = String.Empty
        Dim ComponentsItemIDXdata As String
        Dim LastItemIDUsed As String = String.Empty
        ComponentsItemIDXdata = ReadSettings(Doc, "ComponentCodeItemID")

        If ComponentsItemIDXdata.Trim = String.Empty Then
            Return 1
        End If

        LastItemIDUsed = GetLastComponentCodeID(ComponentsItemIDXdata, componentType, ComponentCode)
        If LastItemIDUsed.Trim = String.Empty Then
            Return 1
        Else
            Return GetNewItemID(LastItemIDUsed)
        End If

    End Function

    ''' <summary>
    ''' Reads the per-medium counter record and advances it. "1" is returned when nothing readable
    ''' is stored.
    ''' </summary>
    Public Shared Function GetNewItemIDMediumCode(ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal MediumCode As String) As String
        Dim RetVal As String = String.Empty
        Dim LastItemIDUsed As String = String.Empty
        LastItemIDUsed = ReadSettings(Doc, "ItemID" & MediumCode)
        If LastItemIDUsed.Trim = String.Empty Then
            Return 1
        Else
            Return GetNewItemID(LastItemIDUsed)
        End If

    End Function
    ''' <summary>
    ''' Reads the ItemID record and advances it. "1" is returned when the drawing has none.
    ''' </summary>
    Public Shared Function GetNewItemID(ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document) As String
        Dim RetVal As String = String.Empty
        Dim LastItemIDUsed As String = String.Empty
        LastItemIDUsed = ReadSettings(Doc, "ItemID")
        If LastItemIDUsed.Trim = String.Empty Then
            Return 1
        Else
            Return GetNewItemID(LastItemIDUsed)
        End If
    End Function

    ''' <summary>
    ''' Advances an ID. A whole integer gains one ("9" becomes "10"). Otherwise SplitText separates
    ''' a trailing number: a negative one moves further down ("A-5" becomes "A-6") and any other
    ''' gains one. With no trailing number, the last letter steps forward, and Z or z wraps to A or
    ''' a with a carry into the prefix; "AZ" becomes "BA" and "Z" becomes "AA".
    ''' </summary>
    Public Shared Function GetNewItemID(ByVal CurrentID As String) As String
        Dim temp As String = CurrentID
        Dim tempno As Integer = 0
        Dim FirstPartNum As Integer
        Dim FirstPart As String
        Dim Secondpart As String
        Dim TempNewFirstPart As String

        If temp.Trim = String.Empty Then
            Return 1
        End If

        Dim ISOBool As Boolean
        ISOBool = Integer.TryParse(temp, tempno)

        If (ISOBool) Then

            tempno = tempno + 1
            Return tempno.ToString
        Else
            Secondpart = String.Empty
            FirstPart = String.Empty
            If temp.Length > 1 Then
                SplitText(temp, FirstPart, Secondpart)
            Else
                ' A single non-numeric character is the whole suffix, with an empty prefix.
                Secondpart = temp
                FirstPart = String.Empty
            End If

            If Integer.TryParse(Secondpart, FirstPartNum) Then
                If FirstPartNum < 0 Then
                    FirstPartNum = FirstPartNum - 1
                    Return FirstPart & FirstPartNum.ToString
                Else
                    FirstPartNum = FirstPartNum + 1
                    Return FirstPart & FirstPartNum.ToString
                End If
            Else
                FirstPartNum = Convert.ToInt32(Convert.ToChar(Secondpart))
                ' Uppercasing with en-US makes both "Z" and "z" take the wrap branch.
                If Not (Char.ToUpper(CChar(Secondpart), New System.Globalization.CultureInfo("en-US")) = "Z") Then
                    FirstPartNum = FirstPartNum + 1
                    Return FirstPart & CChar(Convert.ToChar(FirstPartNum))

                Else
                    ' Subtracting 25 maps Z (90) to A (65) and z (122) to a (97), keeping the
                    ' original case.
                    FirstPartNum = FirstPartNum - 25

                    ' With no prefix, the wrap produces a doubled letter: "Z" gives "AA" and "z"
                    ' gives "aa".
                    If FirstPart = String.Empty Then
                        If FirstPartNum = 65 Then
                            FirstPart = "A"
                        ElseIf FirstPartNum = 97 Then
                            FirstPart = "a"
                        End If
                    Else
                        FirstPart = ChangeFirstPart(FirstPart)
                    End If
                    Return FirstPart & CChar(Convert.ToChar(FirstPartNum))
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Increments the last character of the prefix as a letter counter with carry. "AB" gives "AC",
    ''' "AZ" gives "B" plus "A", and a lone "Z" gives "AA". Lower case works the same way with "aa".
    ''' An empty prefix is returned unchanged.
    ''' </summary>
    Private Shared Function ChangeFirstPart(ByVal FPart As String) As String
        If Not FPart.Trim = String.Empty Then
            Dim TempStr As String
            Dim TempCharCode As Int32
            TempStr = FPart.Substring(FPart.Length - 1)
            FPart = FPart.Remove(FPart.Length - 1)
            TempCharCode = Convert.ToInt32(Convert.ToChar(TempStr))
            If (TempCharCode > 64 And TempCharCode < 90) Then
                Return FPart & CChar(Convert.ToChar(TempCharCode + 1))
            ElseIf TempCharCode = 90 Then
                If FPart = String.Empty Then
                    Return "AA"
                Else
                    Return ChangeFirstPart(FPart) & "A"
                End If
            ElseIf (TempCharCode > 96 And TempCharCode < 122) Then
                Return FPart & CChar(Convert.ToChar(TempCharCode + 1))
            ElseIf TempCharCode = 122 Then
                If FPart = String.Empty Then
                    Return "aa"
                Else
                    Return ChangeFirstPart(FPart) & "a"
                End If
            End If
        End If
        Return FPart

    End Function

    ''' <summary>
    ''' Grows the suffix one character at a time from the right while it still parses as an integer,
    ''' then steps back one at the first failure. For example, "PV12" gives "PV" and "12". When the
    ''' last character is not a digit, the suffix is that one character.
    ''' </summary>
    Public Shared Sub SplitText(ByVal TextToSplit As String, ByRef FisrtPart As String, ByRef Secondpart As String)
        Dim strlen As Integer = TextToSplit.Length
        Dim iStr As Integer
        Dim TestNum As Integer

        For iStr = 1 To strlen
            Secondpart = TextToSplit.Substring(strlen - iStr)
            FisrtPart = TextToSplit.Substring(0, strlen - iStr)
            If Not (Integer.TryParse(Secondpart, TestNum)) Then
                If iStr > 1 Then
                    Secondpart = TextToSplit.Substring(strlen - (iStr - 1))
                    FisrtPart = TextToSplit.Substring(0, strlen - (iStr - 1))
                End If
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Stores the given value as a single Text entry under ISOPrefix, in the same way as the item
    ''' counter.
    ''' </summary>
    Public Shared Sub SaveISOPrefix(ByVal LastItemIDUsed As String, ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document)
        Dim AcTr As Autodesk.AutoCAD.DatabaseServices.Transaction
        Dim TypedBinArray As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        AcTr = Doc.Database.TransactionManager.StartTransaction
        Using AcTr
            Try
                TypedBinArray = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(New Autodesk.AutoCAD.DatabaseServices.TypedValue() {New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Text, LastItemIDUsed)})
                Dim lock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Doc.LockDocument
                AddToExtDictionary(Doc.Database.NamedObjectsDictionaryId, "ISOPrefix", TypedBinArray)
                lock.Dispose()
                AcTr.Commit()
            Catch ex As Exception
                AcTr.Abort()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Stores the hose counter under HoseID. This is separate from ItemID, so hose and item
    ''' numbering advance independently.
    ''' </summary>
    Public Shared Sub SaveLastHoseIDUsed(ByVal LastItemIDUsed As String, ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document)
        Dim AcTr As Autodesk.AutoCAD.DatabaseServices.Transaction
        Dim TypedBinArray As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        AcTr = Doc.Database.TransactionManager.StartTransaction
        Using AcTr
            Try
                TypedBinArray = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(New Autodesk.AutoCAD.DatabaseServices.TypedValue() {New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Text, LastItemIDUsed)})
                Dim lock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Doc.LockDocument
                AddToExtDictionary(Doc.Database.NamedObjectsDictionaryId, "HoseID", TypedBinArray)
                lock.Dispose()
                AcTr.Commit()
            Catch ex As Exception
                AcTr.Abort()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Like the item version, this also writes the hose ID into the first ITEM# attribute of the
    ''' given block reference in the same transaction.
    ''' </summary>
    Public Shared Sub SaveLastHoseIDUsed(ByVal oEntityId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal LastItemIDUsed As String, ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document)
        Dim transaction As Autodesk.AutoCAD.DatabaseServices.Transaction = oEntityId.Database.TransactionManager.StartTransaction()
        Dim lock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Doc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Using transaction
            Using lock
                Try
                    Dim TypedBinArray As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                    TypedBinArray = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(New Autodesk.AutoCAD.DatabaseServices.TypedValue() {New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Text, LastItemIDUsed)})
                    AddToExtDictionary(Doc.Database.NamedObjectsDictionaryId, "HoseID", TypedBinArray)
                    Dim bkRef As BlockReference = CType(transaction.GetObject(oEntityId, OpenMode.ForRead), BlockReference)
                    Dim obAttCol As AttributeCollection = bkRef.AttributeCollection
                    Dim oObjId As ObjectId
                    For Each oObjId In obAttCol
                        Dim oAttRef As AttributeReference = CType(transaction.GetObject(oObjId, OpenMode.ForWrite), AttributeReference)
                        If oAttRef.Tag = "ITEM#" Then
                            oAttRef.TextString = LastItemIDUsed
                            oAttRef.Dispose()
                            Exit For
                        End If
                    Next
                    transaction.Commit()
                Catch ex As Exception
                    transaction.Abort()
                End Try
            End Using
        End Using
    End Sub


    ''' <summary>
    ''' Reads HoseID and advances it with the same rules as item IDs. Returns "1" when nothing is
    ''' stored.
    ''' </summary>
    Public Shared Function GetNewHoseID(ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document) As String
        Dim RetVal As String = String.Empty
        Dim LastItemIDUsed As String = String.Empty
        LastItemIDUsed = ReadSettings(Doc, "HoseID")
        If LastItemIDUsed.Trim = String.Empty Then
            Return 1
        Else
            Return GetNewItemID(LastItemIDUsed)
        End If
    End Function

    ''' <summary>
    ''' Returns the stored ISOPrefix text, or an empty string when the drawing has none.
    ''' </summary>
    Public Shared Function GetISOPrefix(ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document) As String
        Dim RetVal As String = String.Empty
        RetVal = ReadSettings(Doc, "ISOPrefix")
        Return RetVal
    End Function
#End Region

    ''' <summary>
    ''' Compares the input with localized display names from ResManager, so the input must be in the
    ''' current UI language. Cases are tried in order, and unmatched text returns kNone.
    ''' </summary>
    Public Shared Function GetBalloonTypeIndex(ByVal BalloonTypeString As String) As Settings.EnumBalloonType
        Dim LocRes As New ResManager
        Select Case BalloonTypeString
            Case LocRes.GetString("None") : Return Settings.EnumBalloonType.kNone
            Case LocRes.GetString("Circle") : Return Settings.EnumBalloonType.kCircle
            Case LocRes.GetString("Oval") : Return Settings.EnumBalloonType.kOval
            Case LocRes.GetString("Rectangle") : Return Settings.EnumBalloonType.kRectangle
            Case LocRes.GetString("RoundedRectangle") : Return Settings.EnumBalloonType.kRoundedRectangle
            Case LocRes.GetString("Hexagon") : Return Settings.EnumBalloonType.kHexagon
            Case Else : Return Settings.EnumBalloonType.kNone
        End Select
    End Function
#Region "INI File"

        ''' <summary>
        ''' PathConfiguration is assigned defaults before anything can fail, so a missing or
        ''' unreadable config file leaves the defaults in place. A failure to open the file is
        ''' discarded by the outer catch; a failure to deserialize closes the reader and resets to
        ''' defaults.
        ''' </summary>
        Private Sub ReadConfig(Optional ByVal UserSpecifiedPath As String = "")
        Try

            PathConfiguration = New PathConfig
            Dim myXMLSerializer As System.Xml.Serialization.XmlSerializer
            Dim MystreamR As System.IO.StreamReader
            myXMLSerializer = New System.Xml.Serialization.XmlSerializer(GetType(PathConfig))
            If UserSpecifiedPath <> String.Empty And IsFileExist(UserSpecifiedPath) Then
                MystreamR = New System.IO.StreamReader(UserSpecifiedPath)
            Else
                ' Evaluating ConfigFile goes through LocalSettingsPath, so this step can create
                ' and seed the per-user folder.
                MystreamR = New System.IO.StreamReader(ConfigFile.Trim)
            End If

            Try
                PathConfiguration = CType(myXMLSerializer.Deserialize(MystreamR), PathConfig)
                MystreamR.Close()
            Catch ex As Exception
                MystreamR.Close()
                PathConfiguration = New PathConfig
            End Try
            myXMLSerializer = Nothing
            MystreamR = Nothing
        Catch ex As Exception

        End Try
        End Sub

        ''' <summary>
        ''' Loads the configuration shipped as an embedded resource, replacing whatever was read
        ''' from disk. ReadDefaultData relies on this to apply default values. Failures leave a new
        ''' PathConfig.
        ''' </summary>
        Public Sub ReadDefaultConfig()
        Try

            PathConfiguration = New PathConfig
            Dim myXMLSerializer As System.Xml.Serialization.XmlSerializer
            Dim MystreamR As System.IO.Stream
            myXMLSerializer = New System.Xml.Serialization.XmlSerializer(GetType(PathConfig))
            MystreamR = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("HyDrawCAD2021_Utility.Config.xml")

            Try
                PathConfiguration = CType(myXMLSerializer.Deserialize(MystreamR), PathConfig)
                MystreamR.Close()
            Catch ex As Exception
                PathConfiguration = New PathConfig
            End Try
            myXMLSerializer = Nothing
            MystreamR = Nothing
        Catch ex As Exception

        End Try
        End Sub

        ''' <summary>
        ''' Every non-imperial unit type gets the metric suffix. Each suffix starts with a space so
        ''' it can be appended directly after a number.
        ''' </summary>
        Public Shared Function GetFlowUnit(ByVal DrawingUnit As Settings.EnumUnitType) As String
            If DrawingUnit = Settings.EnumUnitType.kImperial Then
                Return " gpm"
            Else
                Return " lpm"
            End If
        End Function


        Public Shared Function GetVelocityUnit(ByVal DrawingUnit As Settings.EnumUnitType) As String
            If DrawingUnit = Settings.EnumUnitType.kImperial Then
                Return " ft/s"
            Else
                Return " m/s"
            End If
        End Function

        Public Shared Function GetPressureUnit(ByVal DrawingUnit As Settings.EnumUnitType) As String
            If DrawingUnit = Settings.EnumUnitType.kImperial Then
                Return " psi"
            Else
                Return " bar"
            End If
        End Function
        Public Shared Function GetLengthUnit(ByVal DrawingUnit As Settings.EnumUnitType) As String
            If DrawingUnit = Settings.EnumUnitType.kImperial Then
                Return " in"
            Else
                Return " mm"

            End If
        End Function

    ''' <summary>
    ''' A plain XML-serializable holder for every persisted setting. XmlSerializer builds it with
    ''' the parameterless constructor and then sets only the elements present in the file, so the
    ''' constructor values act as defaults for missing elements.
    ''' </summary>
    Public Class PathConfig

        Public Sub New()
            mvarLockComputerName = String.Empty
            ' Key defaults: standalone mode (1), port 8085, a trial serial string, the "Circle"
            ' port symbol, SQL library modification enabled and a newly-installed flag. File-based
            ' library paths start empty.
            mvrIsStandAlone = 1
            mvrLockServerPort = 8085

            mvrProductSerialNumber = "CAD 2021-Trial"
            mvrSolenoidNamingStyle = String.Empty

            mvarDataLibraryPath = String.Empty
            mvrSymbolLibraryPath = String.Empty
            mvrsubSystemDataPath = String.Empty

            mvarLocalDataLibraryPath = String.Empty
            mvrLocalSymbolLibraryPath = String.Empty
            mvrLocalsubSystemDataPath = String.Empty

            mvarCorporateDataLibraryPath = String.Empty
            mvrCorporateSymbolLibraryPath = String.Empty
            mvrCorporatesubSystemDataPath = String.Empty

            mvrLockAppId = String.Empty
            mvrIsLocalDataPermission = False
            mvrIscorporateDataPermission = False
            mvrIsLocalData = False
            mvrMDToolsLibraryPath = String.Empty
            bolUseMDToolsData = False
            strQMPassword = String.Empty
            strQMUserName = String.Empty
            bolSettingsMigrated = False
            mvrPortSymbol = "Circle"

            mvarIsNewlyInstalled = True
            mvarERPPath = String.Empty
            mvarERPOnlinePath = String.Empty

            mvarERPIsOnline = False
            mvarERPSearchUsingModelCode = True
            mvarERPColumnName = String.Empty
            mvarUseMDToolsSQLLibrary = False
            mvarUseSQLLibrary = False

            mvarSQLEnableLibModification = True
            mvarSQLUserConfigurable = False
            mvarComponentData = "HyDrawData"
            mvarGeometryData = "HyDrawData"
            mvarHyDrawData = "HyDrawData"
            mvarInchMDToolsDatabase = "InchMDToolsLibrary"
            mvarMMMDToolsDatabase = "MMMDToolsLibrary"
            mvarCommonMDToolsDatabase = "InchMDToolsLibrary"


        End Sub
        Private mvarLockComputerName As String
        Private mvrIsStandAlone As Integer
        Private mvrLockServerPort As Integer
        Private mvrProductSerialNumber As String
        Private mvrSolenoidNamingStyle As String

        Private mvarDataLibraryPath As String
        Private mvrSymbolLibraryPath As String
        Private mvrsubSystemDataPath As String


        Private mvarLocalDataLibraryPath As String
        Private mvrLocalSymbolLibraryPath As String
        Private mvrLocalsubSystemDataPath As String

        Private mvarCorporateDataLibraryPath As String
        Private mvrCorporateSymbolLibraryPath As String
        Private mvrCorporatesubSystemDataPath As String
        Private mvrLockAppId As String
        Private mvrIsLocalDataPermission As Boolean
        Private mvrIscorporateDataPermission As Boolean
        Private mvrIsLocalData As Boolean
        Private mvrMDToolsLibraryPath As String
        Private bolUseMDToolsData As Boolean
        Private strQMPassword As String
        Private strQMUserName As String
        Private bolSettingsMigrated As Boolean
        Private mvrPortSymbol As String

        Private mvarIsNewlyInstalled As Boolean
        Private mvarERPPath As String
        Private mvarERPOnlinePath As String
        Private mvarERPIsOnline As Boolean
        Private mvarERPSearchUsingModelCode As Boolean
        Private mvarERPColumnName As String

        Private mvarUseMDToolsSQLLibrary As Boolean
        Private mvarUseSQLLibrary As Boolean

        ''' <summary>
        ''' The SQL server, user, password and the two SQL library paths get no constructor value,
        ''' so they remain Nothing until a config file supplies them.
        ''' </summary>
        Private mvarSQLServerName As String
        Private mvarSQLUserName As String
        Private mvarSQLPwd As String
        Private mvarSQLSymbolLibraryPath As String
        Private mvarSQLSubSystemDataPath As String
        Private mvarSQLEnableLibModification As Boolean
        Private mvarSQLUserConfigurable As Boolean
        Private mvarComponentData As String
        Private mvarGeometryData As String
        Private mvarHyDrawData As String
        Private mvarInchMDToolsDatabase As String
        Private mvarMMMDToolsDatabase As String
        Private mvarCommonMDToolsDatabase As String

        Public Property QMUserName() As String
            Get
                Return strQMUserName
            End Get
            Set(ByVal value As String)
                strQMUserName = value
            End Set
        End Property
        Public Property IsSettingsMigrated() As Boolean
            Get
                Return bolSettingsMigrated
            End Get
            Set(ByVal value As Boolean)
                bolSettingsMigrated = value
            End Set
        End Property
        Public Property QMPassword() As String
            Get
                Return strQMPassword
            End Get
            Set(ByVal value As String)
                strQMPassword = value
            End Set
        End Property

        Public Property UseMDToolsData() As Boolean
            Get
                Return bolUseMDToolsData
            End Get
            Set(ByVal value As Boolean)
                bolUseMDToolsData = value
            End Set
        End Property

        Public Property MDToolsLibraryPath() As String
            Get
                Return mvrMDToolsLibraryPath
            End Get
            Set(ByVal value As String)
                mvrMDToolsLibraryPath = value
            End Set
        End Property


        Public Property LockComputerName() As String
            Get
                Return mvarLockComputerName
            End Get
            Set(ByVal value As String)
                mvarLockComputerName = value
            End Set
        End Property
        ''' <summary>
        ''' Stored as an Integer, while the CUtility wrapper presents it as Boolean and converts "1"
        ''' and "0".
        ''' </summary>
        Public Property LockIsStandAlone() As Integer
            Get
                Return mvrIsStandAlone
            End Get
            Set(ByVal value As Integer)
                mvrIsStandAlone = value
            End Set
        End Property

        Public Property IsLocalData() As Boolean
            Get
                Return mvrIsLocalData
            End Get
            Set(ByVal value As Boolean)
                mvrIsLocalData = value
            End Set
        End Property

        Public Property IsLocalDataPermission() As Boolean
            Get
                Return mvrIsLocalDataPermission
            End Get
            Set(ByVal value As Boolean)
                mvrIsLocalDataPermission = value
            End Set
        End Property
        Public Property IsCorporateDataPermission() As Boolean
            Get
                Return mvrIscorporateDataPermission
            End Get
            Set(ByVal value As Boolean)
                mvrIscorporateDataPermission = value
            End Set
        End Property


        Public Property LockServerPort() As Integer
            Get
                Return mvrLockServerPort
            End Get
            Set(ByVal value As Integer)
                mvrLockServerPort = value
            End Set
        End Property

        Public Property ProductSerialNumber() As String
            Get
                Return mvrProductSerialNumber
            End Get
            Set(ByVal value As String)
                mvrProductSerialNumber = value
            End Set
        End Property
        Public Property SolenoidNamingStyle() As String
            Get
                Return mvrSolenoidNamingStyle
            End Get
            Set(ByVal value As String)
                mvrSolenoidNamingStyle = value
            End Set
        End Property
        Public Property DataLibraryPath() As String
            Get
                Return mvarDataLibraryPath
            End Get
            Set(ByVal value As String)
                mvarDataLibraryPath = value
            End Set
        End Property
        Public Property SymbolLibraryPath() As String
            Get
                Return mvrSymbolLibraryPath
            End Get
            Set(ByVal value As String)
                mvrSymbolLibraryPath = value
            End Set
        End Property
        Public Property SubSystemDataPath() As String
            Get
                Return mvrsubSystemDataPath
            End Get
            Set(ByVal value As String)
                mvrsubSystemDataPath = value
            End Set
        End Property
        Public Property LocalDataLibraryPath() As String
            Get
                Return mvarLocalDataLibraryPath
            End Get
            Set(ByVal value As String)
                mvarLocalDataLibraryPath = value
            End Set
        End Property
        Public Property LocalSymbolLibraryPath() As String
            Get
                Return mvrLocalSymbolLibraryPath
            End Get
            Set(ByVal value As String)
                mvrLocalSymbolLibraryPath = value
            End Set
        End Property
        Public Property LocalSubSystemDataPath() As String
            Get
                Return mvrLocalsubSystemDataPath
            End Get
            Set(ByVal value As String)
                mvrLocalsubSystemDataPath = value
            End Set
        End Property
        Public Property CorporateDataLibraryPath() As String
            Get
                Return mvarCorporateDataLibraryPath
            End Get
            Set(ByVal value As String)
                mvarCorporateDataLibraryPath = value
            End Set
        End Property
        Public Property CorporateSymbolLibraryPath() As String
            Get
                Return mvrCorporateSymbolLibraryPath
            End Get
            Set(ByVal value As String)
                mvrCorporateSymbolLibraryPath = value
            End Set
        End Property
        Public Property CorporateSubSystemDataPath() As String
            Get
                Return mvrCorporatesubSystemDataPath
            End Get
            Set(ByVal value As String)
                mvrCorporatesubSystemDataPath = value
            End Set
        End Property
        Public Property LockAppId() As String
            Get
                Return mvrLockAppId
            End Get
            Set(ByVal value As String)
                mvrLockAppId = value
            End Set
        End Property
        ''' <summary>
        ''' The String type wraps a Boolean field, so values convert through "True" and "False"
        ''' text. Other text throws in the setter.
        ''' </summary>
        Public Property ERPIsOnline() As String
            Get
                Return mvarERPIsOnline
            End Get
            Set(ByVal value As String)
                mvarERPIsOnline = value
            End Set
        End Property
        Public Property ERPPath() As String
            Get
                Return mvarERPPath
            End Get
            Set(ByVal value As String)
                mvarERPPath = value
            End Set
        End Property
        Public Property ERPOnlinePath() As String
            Get
                Return mvarERPOnlinePath
            End Get
            Set(ByVal value As String)
                mvarERPOnlinePath = value
            End Set
        End Property
        Public Property PortSymbol() As String
            Get
                Return mvrPortSymbol
            End Get
            Set(ByVal value As String)
                mvrPortSymbol = value
            End Set
        End Property

        Public Property ERPSearchUsingModelCode() As Boolean
            Get
                Return mvarERPSearchUsingModelCode
            End Get
            Set(ByVal value As Boolean)
                mvarERPSearchUsingModelCode = value
            End Set
        End Property
        Public Property ERPColumnName() As String
            Get
                Return mvarERPColumnName
            End Get
            Set(ByVal value As String)
                mvarERPColumnName = value
            End Set
        End Property

        Public Property UseMDToolsSQLLibrary() As Boolean
            Get
                Return mvarUseMDToolsSQLLibrary
            End Get
            Set(ByVal value As Boolean)
                mvarUseMDToolsSQLLibrary = value
            End Set
        End Property

        Public Property UseSQLLibrary() As Boolean
            Get
                Return mvarUseSQLLibrary
            End Get
            Set(ByVal value As Boolean)
                mvarUseSQLLibrary = value
            End Set
        End Property

        Public Property IsNewlyInstalled() As Boolean
            Get
                Return mvarIsNewlyInstalled
            End Get
            Set(ByVal value As Boolean)
                mvarIsNewlyInstalled = value
            End Set
        End Property

        Public Property SQLServerName() As String
            Get
                Return mvarSQLServerName
            End Get
            Set(ByVal value As String)
                mvarSQLServerName = value
            End Set
        End Property

        Public Property SQLUserName() As String
            Get
                Return mvarSQLUserName
            End Get
            Set(ByVal value As String)
                mvarSQLUserName = value
            End Set
        End Property

        Public Property SQLPassword() As String
            Get
                Return mvarSQLPwd
            End Get
            Set(ByVal value As String)
                mvarSQLPwd = value
            End Set
        End Property

        Public Property SQLSymbolLibrary() As String
            Get
                Return mvarSQLSymbolLibraryPath
            End Get
            Set(ByVal value As String)
                mvarSQLSymbolLibraryPath = value
            End Set
        End Property

        Public Property SQLSubSystemLibrary() As String
            Get
                Return mvarSQLSubSystemDataPath
            End Get
            Set(ByVal value As String)
                mvarSQLSubSystemDataPath = value
            End Set
        End Property

        Public Property SQLEnableLibraryModification() As Boolean
            Get
                Return mvarSQLEnableLibModification
            End Get
            Set(ByVal value As Boolean)
                mvarSQLEnableLibModification = value
            End Set
        End Property

        Public Property SQLUserConfigurable() As Boolean
            Get
                Return mvarSQLUserConfigurable
            End Get
            Set(ByVal value As Boolean)
                mvarSQLUserConfigurable = value
            End Set
        End Property

        Public Property SQLComponentData() As String
            Get
                Return mvarComponentData
            End Get
            Set(ByVal value As String)
                mvarComponentData = value
            End Set
        End Property

        Public Property SQLGeometryData() As String
            Get
                Return mvarGeometryData
            End Get
            Set(ByVal value As String)
                mvarGeometryData = value
            End Set
        End Property

        Public Property SQLHyDrawData() As String
            Get
                Return mvarHyDrawData
            End Get
            Set(ByVal value As String)
                mvarHyDrawData = value
            End Set
        End Property
        Public Property SQLInchMDToolsDataBase() As String
            Get
                Return mvarInchMDToolsDatabase
            End Get
            Set(ByVal value As String)
                mvarInchMDToolsDatabase = value
            End Set
        End Property

        Public Property SQLMMMDToolsDataBase() As String
            Get
                Return mvarMMMDToolsDatabase
            End Get
            Set(ByVal value As String)
                mvarMMMDToolsDatabase = value
            End Set
        End Property
        Public Property SQLCommonMDToolsDataBase() As String
            Get
                Return mvarCommonMDToolsDatabase
            End Get
            Set(ByVal value As String)
                mvarCommonMDToolsDatabase = value
            End Set
        End Property
    End Class

    
#End Region

    ''' <summary>
    ''' Serializes the whole PathConfiguration. A non-empty UserSpecifiedPath is used only when its
    ''' parent folder exists; otherwise no writer is created, serializing throws, and the catch
    ''' leaves the file unwritten. With no path, ConfigFile is used, which runs the
    ''' LocalSettingsPath probe. All failures are silent.
    ''' </summary>
    Public Sub SaveConfigFile(Optional ByVal UserSpecifiedPath As String = "")
        Dim LocAllRes As New ResManager
        Try
            Dim myFileStreamW As System.IO.StreamWriter
            If UserSpecifiedPath <> String.Empty Then
                If IsFolderExist(System.IO.Directory.GetParent(UserSpecifiedPath).FullName) Then
                    myFileStreamW = New System.IO.StreamWriter(UserSpecifiedPath)
                End If
            Else

                myFileStreamW = New System.IO.StreamWriter(ConfigFile)
            End If

            Dim myXMLSerializer As System.Xml.Serialization.XmlSerializer
            myXMLSerializer = New System.Xml.Serialization.XmlSerializer(GetType(PathConfig))
            myXMLSerializer.Serialize(myFileStreamW, PathConfiguration)
            myFileStreamW.Close()
            myXMLSerializer = Nothing
            myFileStreamW = Nothing
        Catch ex As Exception

        End Try
        LocAllRes = Nothing
    End Sub

    ''' <summary>
    ''' Rescales the form's images, then acts only when exactly one screen is attached. If the form
    ''' starts off the left edge or runs past the right edge, it is centred. For example, a
    ''' 600-pixel form at X 1500 on a 1920-pixel screen is moved to X 660.
    ''' </summary>
    Public Shared Sub GetFormLocationAsPerScreen(ByVal OForm As Form)
        Try
            SetImageScaling(OForm)
        Catch ex As Exception
        End Try

        Dim StartPoint As Drawing.Point = OForm.Location
        If Screen.AllScreens.Length = 1 Then
            If StartPoint.X > Screen.PrimaryScreen.Bounds.Width Or StartPoint.X < 0 Or StartPoint.X + OForm.Width > Screen.PrimaryScreen.Bounds.Width Then
                Dim xStart As Integer
                Dim yStart As Integer
                ' The divisions produce Doubles, and assigning them to Integer rounds half to
                ' even; 659.5 becomes 660.
                xStart = (Screen.PrimaryScreen.Bounds.Width / 2) - (OForm.Width / 2)
                yStart = (Screen.PrimaryScreen.Bounds.Height / 2) - (OForm.Height / 2)
                OForm.StartPosition = FormStartPosition.Manual
                OForm.Left = xStart
                OForm.Top = yStart

            End If
        End If
    End Sub

    ''' <summary>
    ''' These SQL wrappers, unlike most properties here, do not save the config file; their changes
    ''' reach disk at the next SaveConfigFile call. The three MDTools database properties at the end
    ''' do save immediately.
    ''' </summary>
    Public Property UseMDToolsSQLLibrary() As Boolean
        Get
            Return PathConfiguration.UseMDToolsSQLLibrary
        End Get
        Set(ByVal value As Boolean)
            PathConfiguration.UseMDToolsSQLLibrary = value
        End Set
    End Property

    Public Property UseSQLLibrary() As Boolean
        Get
            Return PathConfiguration.UseSQLLibrary
        End Get
        Set(ByVal value As Boolean)
            PathConfiguration.UseSQLLibrary = value
        End Set
    End Property

    Public Property SQLServerName() As String
        Get
            Return PathConfiguration.SQLServerName
        End Get
        Set(ByVal value As String)
            PathConfiguration.SQLServerName = value
        End Set
    End Property

    Public Property SQLUserName() As String
        Get
            Return PathConfiguration.SQLUserName
        End Get
        Set(ByVal value As String)
            PathConfiguration.SQLUserName = value
        End Set
    End Property

    Public Property SQLPassword() As String
        Get
            Return PathConfiguration.SQLPassword
        End Get
        Set(ByVal value As String)
            PathConfiguration.SQLPassword = value
        End Set
    End Property

    Public Property SQLSymbolLibrary() As String
        Get
            Return PathConfiguration.SQLSymbolLibrary
        End Get
        Set(ByVal value As String)
            PathConfiguration.SQLSymbolLibrary = value
        End Set
    End Property

    Public Property SQLSubSystemLibrary() As String
        Get
            Return PathConfiguration.SQLSubSystemLibrary
        End Get
        Set(ByVal value As String)
            PathConfiguration.SQLSubSystemLibrary = value
        End Set
    End Property

    Public Property SQLEnableLibraryModification() As Boolean
        Get
            Return PathConfiguration.SQLEnableLibraryModification
        End Get
        Set(ByVal value As Boolean)
            PathConfiguration.SQLEnableLibraryModification = value
        End Set
    End Property

    Public Property SQLUserConfigurable() As Boolean
        Get
            Return PathConfiguration.SQLUserConfigurable
        End Get
        Set(ByVal value As Boolean)
            PathConfiguration.SQLUserConfigurable = value
        End Set
    End Property

    Public Property SQLComponentData() As String
        Get
            Return PathConfiguration.SQLComponentData
        End Get
        Set(ByVal value As String)
            PathConfiguration.SQLComponentData = value
        End Set
    End Property

    Public Property SQLGeometryData() As String
        Get
            Return PathConfiguration.SQLGeometryData
        End Get
        Set(ByVal value As String)
            PathConfiguration.SQLGeometryData = value
        End Set
    End Property

    Public Property SQLHyDrawData() As String
        Get
            Return PathConfiguration.SQLHyDrawData
        End Get
        Set(ByVal value As String)
            PathConfiguration.SQLHyDrawData = value
        End Set
    End Property

    ''' <summary>
    ''' This setter and the next two persist at once, so any unsaved SQL changes made earlier are
    ''' written with them.
    ''' </summary>
    Public Property SQLInchMDToolDatabase() As String
        Get
            Return PathConfiguration.SQLInchMDToolsDataBase
        End Get
        Set(ByVal value As String)
            PathConfiguration.SQLInchMDToolsDataBase = value
            SaveConfigFile()
        End Set
    End Property

    Public Property SQLMMMDToolDatabase() As String
        Get
            Return PathConfiguration.SQLMMMDToolsDataBase
        End Get
        Set(ByVal value As String)
            PathConfiguration.SQLMMMDToolsDataBase = value
            SaveConfigFile()
        End Set
    End Property
    Public Property SQLCommonMDToolDatabase() As String
        Get
            Return PathConfiguration.SQLCommonMDToolsDataBase
        End Get
        Set(ByVal value As String)
            PathConfiguration.SQLCommonMDToolsDataBase = value
            SaveConfigFile()
        End Set
    End Property
End Class
