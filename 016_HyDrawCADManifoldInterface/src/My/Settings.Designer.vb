Namespace My

    ''' <summary>
    ''' The user's settings of the manifold export: the folder of the last file written.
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

        Friend ReadOnly Property Settings() As Global.HyDrawCAD_ManifoldInterface.My.MySettings
            Get
                Return Global.HyDrawCAD_ManifoldInterface.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
