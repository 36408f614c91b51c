Namespace My

    ''' <summary>
    ''' The user's settings of the export to the manifold design program: the design's defaults last saved
    ''' (title block, mounting face, projection, libraries, wall thickness and clearance by unit,
    ''' slenderness ratio) and the folder of the last file written.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property TitleCheckedBy() As String
            Get
                Return CType(Me("TitleCheckedBy"), String)
            End Get
            Set
                Me("TitleCheckedBy") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property TitleApprovedBy() As String
            Get
                Return CType(Me("TitleApprovedBy"), String)
            End Get
            Set
                Me("TitleApprovedBy") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property TitleDrawnBy() As String
            Get
                Return CType(Me("TitleDrawnBy"), String)
            End Get
            Set
                Me("TitleDrawnBy") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property MountingFace() As String
            Get
                Return CType(Me("MountingFace"), String)
            End Get
            Set
                Me("MountingFace") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property IsFirstAngle() As Integer
            Get
                Return CType(Me("IsFirstAngle"), Integer)
            End Get
            Set
                Me("IsFirstAngle") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property XDrillLibraryName() As String
            Get
                Return CType(Me("XDrillLibraryName"), String)
            End Get
            Set
                Me("XDrillLibraryName") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property MaterialXSectionListName() As String
            Get
                Return CType(Me("MaterialXSectionListName"), String)
            End Get
            Set
                Me("MaterialXSectionListName") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property WallThicknessInch() As Double
            Get
                Return CType(Me("WallThicknessInch"), Double)
            End Get
            Set
                Me("WallThicknessInch") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property ComponentClearanceInch() As Double
            Get
                Return CType(Me("ComponentClearanceInch"), Double)
            End Get
            Set
                Me("ComponentClearanceInch") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property WallThicknessMetric() As Double
            Get
                Return CType(Me("WallThicknessMetric"), Double)
            End Get
            Set
                Me("WallThicknessMetric") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property ComponentClearanceMetric() As Double
            Get
                Return CType(Me("ComponentClearanceMetric"), Double)
            End Get
            Set
                Me("ComponentClearanceMetric") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property SlendernessRatio() As Double
            Get
                Return CType(Me("SlendernessRatio"), Double)
            End Get
            Set
                Me("SlendernessRatio") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property InitialDirectoryPath() As String
            Get
                Return CType(Me("InitialDirectoryPath"), String)
            End Get
            Set
                Me("InitialDirectoryPath") = Value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.HyDrawCAD_ExportToMDTools.My.MySettings
            Get
                Return Global.HyDrawCAD_ExportToMDTools.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
