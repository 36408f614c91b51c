Namespace My

    ''' <summary>
    ''' The palette's user settings: what was last chosen for a connection line (pressure line,
    ''' material) and a port fetched from the library (size, type).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property LastUsedPressureLine() As Boolean
            Get
                Return CType(Me("LastUsedPressureLine"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("LastUsedPressureLine") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property LastUsedMaterial() As String
            Get
                Return CType(Me("LastUsedMaterial"), String)
            End Get
            Set(ByVal value As String)
                Me("LastUsedMaterial") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property LastUsedPortSize() As String
            Get
                Return CType(Me("LastUsedPortSize"), String)
            End Get
            Set(ByVal value As String)
                Me("LastUsedPortSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property LastUsedPortType() As String
            Get
                Return CType(Me("LastUsedPortType"), String)
            End Get
            Set(ByVal value As String)
                Me("LastUsedPortType") = value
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
