Namespace My

    ''' <summary>
    ''' The user's settings of the schematic check: what it checks (components, connections, ports,
    ''' envelopes, all at first) and whether picking an item in the report zooms to it.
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
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property Zoom() As Boolean
            Get
                Return CType(Me("Zoom"), Boolean)
            End Get
            Set
                Me("Zoom") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property Components() As Boolean
            Get
                Return CType(Me("Components"), Boolean)
            End Get
            Set
                Me("Components") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property Connection() As Boolean
            Get
                Return CType(Me("Connection"), Boolean)
            End Get
            Set
                Me("Connection") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property Ports() As Boolean
            Get
                Return CType(Me("Ports"), Boolean)
            End Get
            Set
                Me("Ports") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property Envelopes() As Boolean
            Get
                Return CType(Me("Envelopes"), Boolean)
            End Get
            Set
                Me("Envelopes") = Value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.WelveRex.My.MySettings
            Get
                Return Global.WelveRex.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
