Imports System.Runtime.InteropServices
Imports System.Xml.XPath
Imports System.Reflection
Imports System.Linq

Namespace FlexNet


    ''' <summary>
    ''' Represents the license specification held in trusted storage and the product fulfillments in it.
    ''' </summary>
    Friend Class LicenseSpecification
        Inherits RenneRen.FlextNet.FlexObject

        Private appHandle As IntPtr

#Region "Constructor"

        ''' <summary>
        ''' Constructs a LicenseSpecification instance.
        ''' </summary>
        ''' <param name="appLibrary">The global app Library object instance</param>
        Public Sub New(appLibrary As CommonLibrary)
            ' No cleanup delegate is passed, so the base Dispose makes no native call for this
            ' handle.
            MyBase.New(appLibrary, Nothing)

            ' The native create fills Handle through the ByRef argument. A zero result means
            ' failure, and the reason is read from the library's last error.
            Dim returnValue As UInteger = flxActCommonLicSpcCreate(appLibrary.Handle, Handle)

            If returnValue = 0 Then
                Throw New CreateLicenseSpecException(appLibrary.GetLastErrorDescription())
            End If

        End Sub

#End Region
#Region "imports"

        <DllImport("lmgract.dll", EntryPoint:="flxActCommonLicSpcCreate", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonLicSpcCreate(handle As IntPtr, ByRef licenseSpecHandle As IntPtr) As UInteger
        End Function

        <DllImport("lmgract.dll", EntryPoint:="flxActCommonLicSpcDelete", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Sub flxActCommonLicSpcDelete(licenseSpecHandle As IntPtr)
        End Sub


        <DllImport("lmgract.dll", EntryPoint:="flxActCommonLicSpcPopulateFromTS", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonLicSpcPopulateFromTS(licenseSpecHandle As IntPtr) As UInteger
        End Function

        <DllImport("lmgract.dll", EntryPoint:="flxActCommonLicSpcPopulateAllFromTS", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonLicSpcPopulateAllFromTS(licenseSpecHandle As IntPtr) As UInteger
        End Function

        ''' <summary>
        ''' Gets the number of ProductLicenseSpecification objects in this object.
        ''' </summary>
        ''' <returns>Returns the number of ProductLicenseSpecification objects in this instance</returns>
        <DllImport("lmgract.dll", EntryPoint:="flxActCommonLicSpcGetNumberProducts", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonLicSpcGetNumberProducts(licenseSpecHandle As IntPtr) As UInteger
        End Function

        ''' <summary>
        ''' Given a numeric index, returns the corresponding ProductLicenseSpecification object.
        ''' </summary>
        ''' <param name="index">Numeric index of the ProductLicenseSpecification object</param>
        ''' <returns>Returns a handle pointer into a unmanaged memory location</returns>
        <DllImport("lmgract.dll", EntryPoint:="flxActCommonLicSpcGet", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonLicSpcGet(licenseSpecHandle As IntPtr, index As Integer) As IntPtr
        End Function

        <DllImport("lmgract.dll", EntryPoint:="flxActCommonLicSpcProductDelete", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonLicSpcProductDelete(prodLicenseSpecHandle As IntPtr, prodLicenseSpec As IntPtr) As Boolean
        End Function

        <DllImport("lmgract.dll", EntryPoint:="flxActCommonLicSpcPopulateFromServerTS", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonLicSpcPopulateFromServerTS(licenseSpecHandle As IntPtr, ByRef pszEntitlementID As IntPtr, ByRef pszProductID As IntPtr, ByRef pszServer As String) As UInteger
        End Function

        <DllImport("lmgract.dll", EntryPoint:="flxActCommonLicSpcPopulateAllFromServerTS", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonLicSpcPopulateAllFromServerTS(licenseSpecHandle As IntPtr, ByRef pszEntitlementID As String, ByRef pszProductID As String, ByRef pszServer As String) As UInteger
        End Function

#End Region

#Region "Methods"

        ''' <summary>
        ''' Populates the LicenseSpecification settings from information in the trusted storage
        ''' </summary>                
        ''' <remarks>Availability: After LicenseSpecification Creation</remarks>
        Public Sub PopulateFromTrustedStorage()
            Dim returnValue As UInteger
            Try
                ' A zero result means the call failed.
                returnValue = flxActCommonLicSpcPopulateFromTS(Handle)
                If returnValue = 0 Then
                    Throw New LicenseSpecPopulateFromTSException(AppLibrary.GetLastErrorDescription())
                End If
            Catch
            End Try

        End Sub
        ''' <summary>
        ''' Populates the LicenseSpecification settings from information in the trusted storage
        ''' for all the products present in trusted storage
        ''' </summary>                
        ''' <remarks>Availability: After LicenseSpecification Creation</remarks>        
        Public Sub PopulateAllFromTrustedStorage()
            Dim returnValue As UInteger
            ' A zero result means failure and raises LicenseSpecPopulateAllFromTSException with
            ' the library's last error.
            returnValue = flxActCommonLicSpcPopulateAllFromTS(Handle)

            If (returnValue = 0) Then
                Throw New LicenseSpecPopulateAllFromTSException(AppLibrary.GetLastErrorDescription())
            End If
        End Sub

        ''' <summary>
        ''' Populates the LicenseSpecification settings from information in the trusted storage
        ''' </summary>
        ''' <param name="pszEntitlementID">The entitlement ID provided by the vendor to identify the fulfillment</param>
        ''' <param name="pszProductID">The Vendor's identification string for the product</param>
        ''' <param name="pszServer">Server from which the entitlement_id is fulfilled.Pass NULL if the current Server is the fulfillment server</param>                
        ''' <remarks>Availability: After LicenseSpecification Creation</remarks>
        Public Sub PopulateFromServerTrustedStorage(ByRef pszEntitlementID As IntPtr, ByRef pszProductID As IntPtr, ByRef pszServer As String)
            Dim returnValue As UInteger
            ' Entitlement and product IDs travel as raw pointers that the native call may change.
            ' Zero means failure, which raises the same exception type as the local population.
            returnValue = flxActCommonLicSpcPopulateFromServerTS(Handle, pszEntitlementID, pszProductID, pszServer)

            If returnValue = 0 Then
                Throw New LicenseSpecPopulateFromTSException(AppLibrary.GetLastErrorDescription())
            End If
        End Sub

        ''' <summary>
        ''' Populates the LicenseSpecification settings from information in the trusted storage
        ''' </summary>
        ''' <param name="pszEntitlementID">The entitlement ID provided by the vendor to identify the fulfillment</param>
        ''' <param name="pszProductID">The Vendor's identification string for the product</param>
        ''' <param name="pszServer">Server from which the entitlement_id is fulfilled.Pass NULL if the current Server is the fulfillment server</param>                
        ''' <remarks>Availability: After LicenseSpecification Creation</remarks>
        Public Sub PopulateAllFromServerTrustedStorage(ByRef pszEntitlementID As String, ByRef pszProductID As String, pszServer As String)
            Dim returnValue As UInteger
            ' Failure raises the same exception type as PopulateAllFromTrustedStorage, so the type
            ' alone does not show whether the server or local storage failed.
            returnValue = flxActCommonLicSpcPopulateAllFromServerTS(Handle, pszEntitlementID, pszProductID, pszServer)

            If returnValue = 0 Then
                Throw New LicenseSpecPopulateAllFromTSException(AppLibrary.GetLastErrorDescription())
            End If
        End Sub

        ''' <summary>
        ''' Returns the number of ProductLicenseSpecification items in this collection
        ''' </summary>
        ''' <returns>Returns the number of ProductLicenseSpecification items in this collection</returns>
        Public Function GetNumberProducts() As UInteger
            ' Reflects only what the last Populate call loaded, so it is meaningful only after a
            ' population step.
            Dim returnValue As UInteger = flxActCommonLicSpcGetNumberProducts(Handle)
            Return returnValue
        End Function

        ''' <summary>
        ''' Gets a ProductLicenseSpecification item from the collection.
        ''' Given a numeric index, returns the corresponding item.
        ''' </summary>
        ''' <param name="index">The index number of the item to get</param>
        ''' <returns>Returns a ProductLicenseSpecification item from the collection</returns>
        Public Function GetProduct(index As Integer) As ProductLicenseSpecification
            ' A null pointer means no item at that index, or a failed lookup. Either case throws
            ' LicenseSpecGetException.
            Dim retPtr As IntPtr = flxActCommonLicSpcGet(Handle, index)
            If (retPtr = IntPtr.Zero) Then
                Throw New LicenseSpecGetException(AppLibrary.GetLastErrorDescription())
            End If
            ' The wrapper shares AppLibrary so its errors are read from the same library state.
            Dim product As New ProductLicenseSpecification(AppLibrary, retPtr)

            Return product
        End Function
        ''' <summary>
        ''' Deletes the indicated fulfillment from the trusted storage. 
        ''' </summary>
        ''' <param name="prodLicenseSpec">The Product Fulfillment to be deleted from the trusted storage</param>
        ''' <remarks>Availability: Before any commit or decommitment is attempted</remarks>
        Public Sub DeleteFulfillmentRecord(prodLicenseSpec As ProductLicenseSpecification)
            ' The record to delete is identified by the product's native handle. A false result
            ' raises LicenseSpecDeleteException.
            If (flxActCommonLicSpcProductDelete(Handle, prodLicenseSpec.GetHandle()) = 0) Then
                Throw New LicenseSpecDeleteException(AppLibrary.GetLastErrorDescription())
            End If
        End Sub

#End Region

    End Class


#Region "Exception Classes"

    ''' <summary>
    ''' This exception is thrown when the methods in LicenseSpecification
    ''' fail.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CreateLicenseSpecException
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

    End Class

    ''' <summary>
    ''' This exception is thrown when the methods in LicenseSpecification
    ''' fail.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class LicenseSpecPopulateFromTSException
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

    End Class

    ''' <summary>
    ''' This exception is thrown when the methods in LicenseSpecification
    ''' fail.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class LicenseSpecPopulateAllFromTSException
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

    End Class

    ''' <summary>
    ''' This exception is thrown when the methods in LicenseSpecification
    ''' fail.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class LicenseSpecGetException
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

    End Class

    ''' <summary>
    ''' This exception is thrown when the methods in LicenseSpecification
    ''' fail.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class LicenseSpecDeleteException
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

    End Class

#End Region

End Namespace
