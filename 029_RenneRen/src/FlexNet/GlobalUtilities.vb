Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Text

Namespace FlexNet

    ''' <summary>
    ''' Definition of API to Perform Basic Operations on Flexnet Licensing 
    ''' </summary>
    Public Class Feature
        Public Const DefaultQuantity As Integer = 1
        ''' <summary>
        ''' Uses the product license version from resources, so callers choose only the feature and
        ''' the count.
        ''' </summary>
        Friend Shared Function CheckOut(ojob As Object, feature As String, quantity As Integer, ByRef oServerData As IntPtr) As ReturnValues
            Return CheckOut(ojob, feature, My.Resources.ProductLicenseVersion, quantity, oServerData)
        End Function

#Region "DLL Imports"

        ''' <summary>
        ''' Feature checkout operation. Gets a license from the server.
        ''' 
        ''' Definitions of return values are provided in <see cref="ReturnValues"/>
        ''' </summary>
        ''' <remarks>
        ''' Normally called with NumberOfLicenses = 1. 
        ''' This routine will try to obtain the desired number of licenses from all FeatureName 
        ''' license sources located using the settings in the Job object.If some licenses are available, then 
        ''' that number will be checked out. If no licenses are available, then checkout fails.
        ''' </remarks>
        <DllImport("lmgract.dll", EntryPoint:="FNP_checkout", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
        Private Shared Function FNP_checkout(oJob As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef FeatureName As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef FeatureVersion As String, NumberOfLicenses As Integer, ByRef ServerVendorData As IntPtr) As ReturnValues
        End Function

        ''' <summary>
        ''' Feature checkin operation. Returns licenses to the server.
        ''' 
        ''' Definitions of return values are provided in <see cref="ReturnValues"/>
        ''' </summary>
        ''' <remarks>
        ''' Usually, this is called when an application exits because all licenses for that FeatureName should be returned when an 
        ''' application exits. However, the number of licenses to be returned need not be known by the cleanup routine, 
        ''' since this API will return all licenses for a given FeatureName. 
        ''' </remarks>
        <DllImport("lmgract.dll", EntryPoint:="FNP_checkin", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
        Private Shared Function FNP_checkin(oJob As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef FeatureName As String) As ReturnValues
        End Function

        <DllImport("lmgract.dll", EntryPoint:="FNP_heartbeat", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
        Private Shared Function FNP_heartbeat(oJob As IntPtr) As ReturnValues
        End Function

        <DllImport("lmgract.dll", EntryPoint:="FNP_errstring", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
        Private Shared Function FNP_errstring(oJob As IntPtr) As IntPtr
        End Function

        <DllImport("lmgract.dll", EntryPoint:="FNP_perror", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
        Private Shared Function FNP_perror(oJob As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef szErrStr As String) As ReturnValues
        End Function

        <DllImport("lmgract.dll", EntryPoint:="FNP_SetAttr", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
        Private Shared Function FNP_SetAttr(oJob As IntPtr, LicPath As IntPtr) As ReturnValues
        End Function
        ''' <summary>
        ''' Switches input based on <paramref name="IsNetwork"/> 
        ''' For <paramref name="IsNetwork"/> = true: Searching for network(floating) licenses.
        ''' For <paramref name="IsNetwork"/> = false: Searching for only node-locked licenses.
        ''' </summary>
        ''' <param name="oJob">This handle needs to be freed using <see cref="Feature.FreeJob"/></param>
        ''' <param name="IsNetwork"></param>        
        <DllImport("lmgract.dll", EntryPoint:="SetAttrForLicenseSearch", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
        Private Shared Function SetAttrForLicenseSearch(oJob As IntPtr, IsNetwork As Boolean) As ReturnValues
        End Function

        ''' <summary>
        ''' Initial Api to be called before performing any lmgr api call
        ''' </summary>
        <DllImport("lmgract.dll", EntryPoint:="FNP_InitHandle", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
        Private Shared Function FNP_InitHandle(ByRef initHandle As IntPtr) As ReturnValues
        End Function

        ''' <summary>
        ''' This API needs to be called at the end to avoid leak
        ''' </summary>
        <DllImport("lmgract.dll", EntryPoint:="FNP_CleanupHandle", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
        Private Shared Function FNP_CleanupHandle(initHandle As IntPtr) As ReturnValues
        End Function

        ''' <summary>
        ''' This API instantiates new FNP_JOB_OBJ object and returns it to the calling function
        ''' </summary>
        ''' <remark>Free this object using the API 'FNP_FreeJob' upon completion of its use</remark>
        <DllImport("lmgract.dll", EntryPoint:="FNP_CreateJob", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
        Private Shared Function FNP_CreateJob(ByRef oJob As IntPtr) As ReturnValues
        End Function

        <DllImport("lmgract.dll", EntryPoint:="FNP_FreeJob", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
        Private Shared Function FNP_FreeJob(oJob As IntPtr) As ReturnValues
        End Function

        <DllImport("lmgract.dll", EntryPoint:="FNP_GetVersion", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
        Private Shared Function FNP_GetVersion() As ReturnValues
        End Function

        <DllImport("lmgract.dll", EntryPoint:="GetLicenseDetailsOfVersion", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
        Private Shared Function GetLicenseDetailsOfVersion(oJob As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef oFeatureName As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef oVersion As String, ByRef LicenseUsed As Integer, ByRef TotalLicense As Integer) As Boolean
        End Function

        <DllImport("lmgract.dll", EntryPoint:="GetLicenseDetails", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
        Private Shared Function GetLicenseDetails(oJob As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef oFeatureName As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef oversion As String, ByRef LicenseUsed As Integer, ByRef TotalLicense As Integer, ByRef strArry As IntPtr) As Boolean
        End Function


        <DllImport("lmgract.dll", EntryPoint:="GetUserList", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
        Private Shared Function GetUserList(oJob As IntPtr, oFeatureName As IntPtr) As IntPtr
        End Function

        ''' <summary>
        ''' Zero is the only success code. The wrappers below throw APIError with the enum
        ''' description for any other value.
        ''' </summary>
        Public Enum ReturnValues
            ''' <summary>
            ''' No error occurred 
            ''' </summary>
            success = 0
            ''' <summary>
            ''' If any error was not defined properly
            ''' </summary>
            [failed] = 1
            ''' <summary>
            ''' Passed job handle is null
            ''' </summary>
            jobhandleNull = 2
            ''' <summary>
            ''' Failed to Initialize FNP_JOB_OBJ object
            ''' </summary>
            pointerNull = 3

        End Enum
#End Region


        ''' <summary>
        ''' When a network search is asked for, a borrowed product is on record and the caller
        ''' allows borrowed licenses, the search is switched to node-locked. This lets the borrowed
        ''' license held on this machine be found instead of one from the server.
        ''' </summary>
        Friend Shared Function SetAttrForLicenseType(ojob As IntPtr, IsNetwork As Boolean, UseBorrowedLicense As Boolean, ActivationUtilityInst As ActivationUtility) As Object
            Dim returnValue As ReturnValues

            If IsNetwork Then
                ' Filled by GetBorrowedProduct but not used by this method.
                Dim CustomerNumber As String = String.Empty
                Dim SerialNumber As String = String.Empty
                Dim ChkBorrowLic As Boolean = ActivationUtilityInst.GetBorrowedProduct(CustomerNumber, SerialNumber, String.Empty)
                ' Plain And evaluates both operands. GetBorrowedProduct has already run at this
                ' point in any case.
                If ChkBorrowLic And UseBorrowedLicense Then
                    IsNetwork = False
                End If
            End If

            ' A missing licensing library is ignored like a failed call: the checkout then fails.
            Try
                returnValue = SetAttrForLicenseSearch(ojob, IsNetwork)
            Catch ex As DllNotFoundException
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Method calls checkout API of the FLEXNet for one license of the product license version
        ''' </summary>
        ''' <param name="ojob">Feature Job Object whose reference is obtained using <see cref="Feature.CreateJob"/></param>
        ''' <param name="feature">Name of Feature</param>
        ''' <returns>"0" if successful; greater than 0 if error occurred</returns>
        Friend Shared Function CheckOut(ojob As Object, feature As String, ByRef oServerData As IntPtr) As ReturnValues
            ' Checks out DefaultQuantity (one) license of the resource version. Return codes come
            ' back unchanged, and nothing is thrown here.
            Return CheckOut(ojob, feature, My.Resources.ProductLicenseVersion, DefaultQuantity, oServerData)
        End Function

        ''' <summary>
        ''' Method Initializes Handle
        ''' </summary>
        Friend Shared Sub InitializeHandle(ByRef intHandle As IntPtr)

            ' This must succeed before any other lmgr call, and the handle must later be passed to
            ' CleanupHandle.
            Dim returnValue As ReturnValues
            returnValue = FNP_InitHandle(intHandle)

            If returnValue <> ReturnValues.success Then
                Throw New APIError(CommonLibrary.GetDescriptionForEnum(returnValue))
            End If
        End Sub

        Friend Shared Sub CreateJob(ByRef ojob As IntPtr)
            Dim returnValue As ReturnValues
            ' The job returned in ojob is what CheckOut, CheckIn and the fetch methods work on. It
            ' must be released with FreeJob.
            returnValue = FNP_CreateJob(ojob)

            If returnValue <> ReturnValues.success Then
                Throw New APIError(CommonLibrary.GetDescriptionForEnum(returnValue))
            End If
        End Sub

        Friend Shared Sub SetAttribute(ojob As IntPtr, serverAddress As String)
            Dim returnValue As ReturnValues
            ' The address is copied to unmanaged ANSI memory, because the native side receives a
            ' raw pointer rather than a marshalled string.
            returnValue = FNP_SetAttr(ojob, Marshal.StringToHGlobalAnsi(serverAddress))

            If returnValue <> ReturnValues.success Then
                Throw New APIError(CommonLibrary.GetDescriptionForEnum(returnValue))
            End If
        End Sub
        Friend Shared Sub SetAttribute(ojob As IntPtr, IsNetwork As Boolean)
            Dim returnValue As ReturnValues
            ' Uses the same native entry point as the address overload. The flag travels in the
            ' pointer-sized argument instead of a string pointer.
            returnValue = FNP_SetAttr(ojob, CType(IsNetwork, IntPtr))

            If returnValue <> ReturnValues.success Then
                Throw New APIError(CommonLibrary.GetDescriptionForEnum(returnValue))
            End If
        End Sub

        ''' <summary>
        ''' Returns True only when the native call succeeds and reports at least one license in
        ''' total. For example, 0 used of 0 total gives False even if the call itself worked.
        ''' </summary>
        Friend Shared Function FetchLicenseInfo(ojob As IntPtr, oFeature As String, oversion As String, ByRef LicenseUsed As Integer, ByRef TotalLicense As Integer, ByRef VersionDetails As String) As Boolean
            Dim ResourceManager As New RenneRo.ResManager
            Try
                ' Cleared first so a failed call never leaves earlier text in VersionDetails.
                VersionDetails = String.Empty
                Dim LicDetails As Boolean
                Dim ArrayStr As IntPtr = IntPtr.Zero
                LicDetails = GetLicenseDetails(ojob, oFeature, oversion, LicenseUsed, TotalLicense, ArrayStr)

                If (LicDetails And TotalLicense > 0) Then
                    ' A null text pointer still counts as success and leaves VersionDetails empty.
                    If ArrayStr <> IntPtr.Zero Then
                        VersionDetails = Marshal.PtrToStringAnsi(ArrayStr)
                    End If

                    Return True
                End If
            Catch ex As Exception
                ' Errors are shown to the user rather than thrown. The counts are zeroed so
                ' callers do not act on partial native output.
                MsgBox(ResourceManager.GetString("ErrorOccurredWhileFetchingTheLicenseDetails") & Environment.NewLine & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, MLicenseCheck.LicenseAdminMsgboxCaption) 'Added `Critical` as an input to give the user some clarity of what the messagebox means.
                LicenseUsed = 0
                TotalLicense = 0
            End Try
            Return False
        End Function
        ''' <summary>
        ''' Same rule as FetchLicenseInfo: True only on native success with TotalLicense above zero.
        ''' This variant returns no version text.
        ''' </summary>
        Friend Shared Function FetchLicenseInfoOfVersion(ojob As IntPtr, oFeature As String, oversion As String, ByRef LicenseUsed As Integer, ByRef TotalLicense As Integer) As Boolean
            Dim ResourceManager As New RenneRo.ResManager
            Try
                Dim LicDetails As Boolean
                Dim ArrayStr As IntPtr = IntPtr.Zero
                LicDetails = GetLicenseDetailsOfVersion(ojob, oFeature, oversion, LicenseUsed, TotalLicense)

                If (LicDetails And TotalLicense > 0) Then
                    Return True
                End If
            Catch ex As Exception
                ' On an exception the counts are zeroed. On a plain False they keep whatever the
                ' native call wrote.
                MsgBox(ResourceManager.GetString("ErrorOccurredWhileFetchingTheLicenseDetails") & Environment.NewLine & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, MLicenseCheck.LicenseAdminMsgboxCaption) 'Added `Critical` as an input to give the user some clarity of what the messagebox means.
                LicenseUsed = 0
                TotalLicense = 0
            End Try
            Return False
        End Function
        

        ''' <summary>
        ''' Returns String.Empty if an exception occurs. A null pointer from GetUserList yields
        ''' Nothing from PtrToStringAnsi, so callers should check for both.
        ''' </summary>
        Friend Shared Function FetchUserList(ojob As IntPtr, feature As String) As String
            Try
                Dim value As String

                Dim ArrayStr As IntPtr
                ArrayStr = GetUserList(ojob, Marshal.StringToHGlobalAnsi(feature))
                value = Marshal.PtrToStringAnsi(ArrayStr)  'If this value is empty then we are unable to fetch information
                Return value
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function
        Friend Shared Function GetVersion() As String
            'returns version of FLEXnet
            Dim ArrayStr As IntPtr
            ' The native result is converted to a pointer and read as an ANSI string.
            ArrayStr = CType(FNP_GetVersion(), IntPtr)
            Return Marshal.PtrToStringAnsi(ArrayStr)
        End Function

        Friend Shared Sub FreeJob(ojob As IntPtr)
            ' The native result is not checked, so this never raises APIError.
            FNP_FreeJob(ojob)
        End Sub

        Friend Shared Sub CleanupHandle(initHandle As IntPtr)
            ' Like FreeJob, this never throws for a native failure. It must come after every job
            ' made from the handle is done.
            FNP_CleanupHandle(initHandle)
        End Sub

        ''' <summary>
        ''' Gets a License from the server
        ''' </summary>
        ''' <param name="ojob">This handle is used to decide the location of the servers. The handle needs to be initialized using <see cref="Feature.CreateJob"/>
        ''' once the work is done it needs to be released using <see cref="Feature.FreeJob"/></param>
        ''' <param name="feature">Name of the feature whose license is needed</param>
        ''' <param name="version">Version of the feature whose license is needed</param>
        ''' <param name="quantity">The number of the feature for which the license is needed from the server</param>        
        ''' <returns>All the codes are documented in <see cref="ReturnValues"/></returns>
        Friend Shared Function CheckOut(ojob As Object, feature As String, version As String, quantity As Integer, ByRef oServerVendorData As IntPtr) As ReturnValues
            ' ojob must hold a boxed IntPtr, or the cast throws. Feature and version go ByRef to
            ' native code, but any text it writes back stays in this method's local copies.
            Return FNP_checkout(CType(ojob, IntPtr), feature, version, quantity, oServerVendorData)
        End Function

        ''' <summary>
        ''' Frees a License in the server
        ''' </summary>
        ''' <param name="ojob">This handle is used to decide the location of the servers. The handle needs to be initialized using <see cref="Feature.CreateJob"/>
        ''' once the work is done it needs to be released using <see cref="Feature.FreeJob"/></param>
        ''' <param name="feature">Name of the feature whose license is needed</param>        
        Friend Shared Sub CheckIn(oJob As IntPtr, feature As String)
            Dim returnValue As ReturnValues
            ' Returns every license of the feature at once, whatever quantity was checked out. Any
            ' code other than success becomes an APIError.
            returnValue = FNP_checkin(oJob, feature)

            If returnValue <> ReturnValues.success Then
                Throw New APIError(CommonLibrary.GetDescriptionForEnum(returnValue))
            End If

        End Sub

        Friend Shared Function GetErrorString(oJob As IntPtr) As String
            'Returns the error description for the last error
            Try

                ' A null pointer is reported as "Invalid Handle". A marshalling failure yields an
                ' empty string, so this method never throws.
                Dim errorMessage As IntPtr = FNP_errstring(oJob)

                If errorMessage = IntPtr.Zero Then
                    Return "Invalid Handle"
                Else
                    Return Marshal.PtrToStringAnsi(errorMessage)
                End If
            Catch
                Return String.Empty
            End Try

        End Function
    End Class

    ''' <summary>
    ''' Raised by the Feature wrappers with the description of the failing ReturnValues code.
    ''' </summary>
    Public Class APIError
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

    End Class

End Namespace
