Namespace My

    ''' <summary>
    ''' The item ID and balloon dialogs' user settings: the last start value, whether hoses, the current
    ''' balloon shapes and sub-systems' children were chosen.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")>
        Public Property ItemIDStartWith() As String
            Get
                Return CType(Me("ItemIDStartWith"), String)
            End Get
            Set
                Me("ItemIDStartWith") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property HoseChecked() As Boolean
            Get
                Return CType(Me("HoseChecked"), Boolean)
            End Get
            Set
                Me("HoseChecked") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseCurrentBalloon() As Boolean
            Get
                Return CType(Me("UseCurrentBalloon"), Boolean)
            End Get
            Set
                Me("UseCurrentBalloon") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property IncludeChildItems() As Boolean
            Get
                Return CType(Me("IncludeChildItems"), Boolean)
            End Get
            Set
                Me("IncludeChildItems") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UseUpdateCurrentBalloon() As Boolean
            Get
                Return CType(Me("UseUpdateCurrentBalloon"), Boolean)
            End Get
            Set
                Me("UseUpdateCurrentBalloon") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property IncludeUpdateChildItems() As Boolean
            Get
                Return CType(Me("IncludeUpdateChildItems"), Boolean)
            End Get
            Set
                Me("IncludeUpdateChildItems") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module
End Namespace
