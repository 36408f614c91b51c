' Exposes the project's settings to Visual Basic code as My.Settings, returning the shared
' MySettings.Default instance so that every caller reads and writes the same object.
Option Strict On
Option Explicit On


Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.TelvoVel.My.MySettings
            Get
                Return Global.TelvoVel.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
