Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("HyDrawCAD2021_Utility.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property Config() As String
            Get
                Return ResourceManager.GetString("Config", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConnectionLineProperty() As String
            Get
                Return ResourceManager.GetString("ConnectionLineProperty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConnectionLineProperty_IT() As String
            Get
                Return ResourceManager.GetString("ConnectionLineProperty_IT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplaySettings() As String
            Get
                Return ResourceManager.GetString("DisplaySettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisplaySettings_IT() As String
            Get
                Return ResourceManager.GetString("DisplaySettings_IT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DocSettings() As String
            Get
                Return ResourceManager.GetString("DocSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HyDrawUnits() As String
            Get
                Return ResourceManager.GetString("HyDrawUnits", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HyDrawUnits_IT() As String
            Get
                Return ResourceManager.GetString("HyDrawUnits_IT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ListsSettings() As String
            Get
                Return ResourceManager.GetString("ListsSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ListsSettings_IT() As String
            Get
                Return ResourceManager.GetString("ListsSettings_IT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OnlineDataAccessSettings() As String
            Get
                Return ResourceManager.GetString("OnlineDataAccessSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProxySettings() As String
            Get
                Return ResourceManager.GetString("ProxySettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchCriteriaSettings() As String
            Get
                Return ResourceManager.GetString("SearchCriteriaSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchCriteriaSettings_IT() As String
            Get
                Return ResourceManager.GetString("SearchCriteriaSettings_IT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Settings() As String
            Get
                Return ResourceManager.GetString("Settings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Settings_IT() As String
            Get
                Return ResourceManager.GetString("Settings_IT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnitCategories() As String
            Get
                Return ResourceManager.GetString("UnitCategories", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnitCategories_IT() As String
            Get
                Return ResourceManager.GetString("UnitCategories_IT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnitConversion() As String
            Get
                Return ResourceManager.GetString("UnitConversion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnitConversion_IT() As String
            Get
                Return ResourceManager.GetString("UnitConversion_IT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Units() As String
            Get
                Return ResourceManager.GetString("Units", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Units_IT() As String
            Get
                Return ResourceManager.GetString("Units_IT", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
