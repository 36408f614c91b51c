Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("RenneRen.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to HyDraw.asr.
        '''</summary>
        Friend ReadOnly Property ASRFileName() As String
            Get
                Return ResourceManager.GetString("ASRFileName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property HyDraw() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDraw", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property HyDraw_Imperial() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDraw_Imperial", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property HyDraw_Imperial_IT() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDraw_Imperial_IT", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property HyDraw_Metric() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDraw_Metric", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property HyDraw_Metric_IT() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDraw_Metric_IT", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property HyDraw_Title_Block_A_Size() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDraw_Title_Block_A_Size", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property HyDraw_Title_Block_A0_Size() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDraw_Title_Block_A0_Size", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property HyDraw_Title_Block_A1_Size() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDraw_Title_Block_A1_Size", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property HyDraw_Title_Block_A2_Size() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDraw_Title_Block_A2_Size", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property HyDraw_Title_Block_A3_Size() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDraw_Title_Block_A3_Size", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property HyDraw_Title_Block_A4_Size() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDraw_Title_Block_A4_Size", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property HyDraw_Title_Block_B_Size() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDraw_Title_Block_B_Size", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property HyDraw_Title_Block_C_Size() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDraw_Title_Block_C_Size", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property HyDraw_Title_Block_D_Size() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDraw_Title_Block_D_Size", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property HyDraw_Title_Block_E_Size() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDraw_Title_Block_E_Size", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property HyDraw_Title_Block_F_Size() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDraw_Title_Block_F_Size", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property HyDrawiso() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDrawiso", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to AddressLine1.
        '''</summary>
        Friend ReadOnly Property Key_AddressLine1() As String
            Get
                Return ResourceManager.GetString("Key_AddressLine1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to AddressLine2.
        '''</summary>
        Friend ReadOnly Property Key_AddressLine2() As String
            Get
                Return ResourceManager.GetString("Key_AddressLine2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to CompanyName.
        '''</summary>
        Friend ReadOnly Property Key_CompanyName() As String
            Get
                Return ResourceManager.GetString("Key_CompanyName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Country.
        '''</summary>
        Friend ReadOnly Property Key_Country() As String
            Get
                Return ResourceManager.GetString("Key_Country", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to EmailAddress.
        '''</summary>
        Friend ReadOnly Property Key_EmailAddress() As String
            Get
                Return ResourceManager.GetString("Key_EmailAddress", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to PhoneNumber.
        '''</summary>
        Friend ReadOnly Property Key_PhoneNumber() As String
            Get
                Return ResourceManager.GetString("Key_PhoneNumber", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to UserName.
        '''</summary>
        Friend ReadOnly Property Key_UserName() As String
            Get
                Return ResourceManager.GetString("Key_UserName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to RenneRen.
        '''</summary>
        Friend ReadOnly Property LicenseCheckName() As String
            Get
                Return ResourceManager.GetString("LicenseCheckName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property LicenseManagerSplash_STA_CAD2020() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LicenseManagerSplash_STA_CAD2020", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to HYDRAWCAD.
        '''</summary>
        Friend ReadOnly Property ProductID() As String
            Get
                Return ResourceManager.GetString("ProductID", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to 1.0.
        '''</summary>
        Friend ReadOnly Property ProductLicenseVersion() As String
            Get
                Return ResourceManager.GetString("ProductLicenseVersion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to sollalia.
        '''</summary>
        Friend ReadOnly Property VendorKey() As String
            Get
                Return ResourceManager.GetString("VendorKey", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
