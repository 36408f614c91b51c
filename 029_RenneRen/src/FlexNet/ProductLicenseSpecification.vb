' Reads the fields of one native product license specification through the licensing library's C
' functions, each called with the handle the constructor stores. Text fields come back as ANSI
' string pointers, which GetText turns into managed strings, reading a null pointer as empty. The
' expiry getters build on the raw seconds value and the vendor getters on the dictionary walk.
' ToString combines trust flags, expiry, product fields and vendor data into a six-line summary.
Imports System.Runtime.InteropServices
Imports System.Text

Namespace FlexNet

    ''' <summary>
    ''' One product fulfillment held in trusted storage, as LicenseSpecification.GetProduct hands it
    ''' out. The native handle belongs to the LicenseSpecification, so no cleanup delegate is passed.
    ''' </summary>
    Public Class ProductLicenseSpecification
        Inherits RenneRen.FlextNet.FlexObject

        Public Sub New(appLibrary As CommonLibrary, productHandle As IntPtr)
            MyBase.New(appLibrary, Nothing)
            ' Handle is set after the base constructor runs, and every method below passes it to
            ' the native calls.
            Handle = productHandle
        End Sub

#Region "imports"

        ''' <summary>
        ''' Each string getter returns a pointer to an ANSI string rather than a managed string. The
        ''' result is therefore read through GetText instead of being declared As String.
        ''' </summary>
        <DllImport("lmgract.dll", EntryPoint:="flxActCommonProdLicSpcProductIdGet", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonProdLicSpcProductIdGet(prodLicenseSpecHandle As IntPtr) As IntPtr
        End Function

        <DllImport("lmgract.dll", EntryPoint:="flxActCommonProdLicSpcProductVersionGet", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonProdLicSpcProductVersionGet(prodLicenseSpecHandle As IntPtr) As IntPtr
        End Function

        <DllImport("lmgract.dll", EntryPoint:="flxActCommonProdLicSpcFulfillmentIdGet", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonProdLicSpcFulfillmentIdGet(prodLicenseSpecHandle As IntPtr) As IntPtr
        End Function

        <DllImport("lmgract.dll", EntryPoint:="flxActCommonProdLicSpcEntitlementIdGet", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonProdLicSpcEntitlementIdGet(prodLicenseSpecHandle As IntPtr) As IntPtr
        End Function

        <DllImport("lmgract.dll", EntryPoint:="flxActCommonProdLicSpcFeatureLinesGet", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonProdLicSpcFeatureLinesGet(prodLicenseSpecHandle As IntPtr) As IntPtr
        End Function

        ''' <summary>
        ''' The native integer result is marshalled directly as the enum, so a value without a named
        ''' member still comes through as a number.
        ''' </summary>
        <DllImport("lmgract.dll", EntryPoint:="flxActCommonProdLicSpcFulfillmentTypeGet", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonProdLicSpcFulfillmentTypeGet(prodLicenseSpecHandle As IntPtr) As FulfillmentTypes
        End Function

        <DllImport("lmgract.dll", EntryPoint:="flxActCommonProdLicSpcTrustFlagsGet", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonProdLicSpcTrustFlagsGet(prodLicenseSpecHandle As IntPtr) As TrustFlags
        End Function

        ''' <summary>
        ''' Seconds since 1 Jan 1970 (UTC); 0 means the fulfillment never expires.
        ''' </summary>
        <DllImport("lmgract.dll", EntryPoint:="flxActCommonProdLicSpcExpirationGet", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonProdLicSpcExpirationGet(prodLicenseSpecHandle As IntPtr) As Long
        End Function

        <DllImport("lmgract.dll", EntryPoint:="flxActCommonProdLicSpcVendorDictionaryCountGet", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonProdLicSpcVendorDictionaryCountGet(prodLicenseSpecHandle As IntPtr) As UInteger
        End Function

        ''' <summary>
        ''' Fills key and value by reference with ANSI string pointers for the entry at index. The
        ''' returned flag is compared with CommonLibrary.FlexFalse to detect failure.
        ''' </summary>
        <DllImport("lmgract.dll", EntryPoint:="flxActCommonProdLicSpcVendorDictionaryItemGet", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonProdLicSpcVendorDictionaryItemGet(prodLicenseSpecHandle As IntPtr, index As Integer, ByRef key As IntPtr, ByRef value As IntPtr) As UInteger
        End Function

#End Region

#Region "Methods"

        ''' <summary>
        ''' No getter caches its value, so each call goes to the native side again and ToString
        ''' makes several native calls in turn.
        ''' </summary>
        Public Function GetProductId() As String
            Return GetText(flxActCommonProdLicSpcProductIdGet(Handle))
        End Function

        Public Function GetProductVersionNo() As String
            Return GetText(flxActCommonProdLicSpcProductVersionGet(Handle))
        End Function

        Public Function GetFulfillmentId() As String
            Return GetText(flxActCommonProdLicSpcFulfillmentIdGet(Handle))
        End Function

        Public Function GetEntitlementId() As String
            Return GetText(flxActCommonProdLicSpcEntitlementIdGet(Handle))
        End Function

        Public Function GetFeatureLines() As String
            Return GetText(flxActCommonProdLicSpcFeatureLinesGet(Handle))
        End Function

        Public Function GetFulfillmentType() As FulfillmentTypes
            Return flxActCommonProdLicSpcFulfillmentTypeGet(Handle)
        End Function

        Public Function GetTrustFlags() As TrustFlags
            Return flxActCommonProdLicSpcTrustFlagsGet(Handle)
        End Function

        ''' <summary>
        ''' The local expiration date, or Nothing for a fulfillment that never expires.
        ''' </summary>
        Public Function GetExpirationDate() As Date?
            ' For example, 86400 seconds gives one day after the Unix epoch at midnight UTC, and
            ' ToLocalTime then moves it into the machine's time zone.
            Dim seconds As Long = flxActCommonProdLicSpcExpirationGet(Handle)
            If seconds = 0 Then
                Return Nothing
            End If
            Return New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddSeconds(seconds).ToLocalTime()
        End Function

        ''' <summary>
        ''' A fulfillment without an expiration date never expires.
        ''' </summary>
        Public Function IsProductLicenseExpired() As Boolean
            Dim expiration As Date? = GetExpirationDate()
            ' Now is local time, matching the local date from GetExpirationDate, so the comparison
            ' is not skewed by the zone offset.
            Return expiration.HasValue AndAlso expiration.Value < Now
        End Function

        ''' <summary>
        ''' Adds every vendor dictionary entry to oVendorDict; an existing key takes the new value.
        ''' </summary>
        Public Sub GetVendorDataByIndex(ByRef oVendorDict As Dictionary(Of String, String))
            Dim count As UInteger = flxActCommonProdLicSpcVendorDictionaryCountGet(Handle)
            For i As Integer = 0 To count - 1
                Dim key As IntPtr = IntPtr.Zero
                Dim value As IntPtr = IntPtr.Zero
                ' A failed item read throws with the library's last error text. Entries read
                ' before it are already in the dictionary.
                If flxActCommonProdLicSpcVendorDictionaryItemGet(Handle, i, key, value) = CommonLibrary.FlexFalse Then
                    Throw New CommonLibraryException(AppLibrary.GetLastErrorDescription())
                End If
                ' The indexer overwrites an existing key instead of throwing as Add would, so a
                ' caller's dictionary can be filled more than once.
                oVendorDict(GetText(key)) = GetText(value)
            Next
        End Sub

        ''' <summary>
        ''' The vendor data stored under the vendor key (the licence serial number), or empty.
        ''' </summary>
        Public Function GetVendorData() As String
            Dim oVendorDict As New Dictionary(Of String, String)
            GetVendorDataByIndex(oVendorDict)
            ' The lookup key comes from the project resources. A missing key gives an empty
            ' string, which ToString prints as None.
            If oVendorDict.ContainsKey(My.Resources.VendorKey) Then
                Return oVendorDict(My.Resources.VendorKey)
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' One field a line: type, status, product, version, expiry date and licence key, with
        ''' "None" for no expiry date or no key.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim status As String = "Active"
            ' Trust is checked before expiry, so a license that is both not fully trusted and past
            ' its date shows Re-Activate, not Expired.
            If GetTrustFlags() <> TrustFlags.fullyTrusted Then
                status = "Re-Activate"
            ElseIf IsProductLicenseExpired() Then
                status = "Expired"
            End If
            Dim expiration As Date? = GetExpirationDate()
            Dim licenseKey As String = GetVendorData()
            Dim sb As New StringBuilder
            sb.AppendLine(GetFulfillmentType().ToString())
            sb.AppendLine(status)
            sb.AppendLine(GetProductId())
            sb.AppendLine(GetProductVersionNo())
            ' The "d" format gives the short date pattern of the current culture.
            sb.AppendLine(If(expiration.HasValue, expiration.Value.ToString("d"), "None"))
            ' Append is used rather than AppendLine, so the last field carries no trailing line
            ' break.
            sb.Append(If(licenseKey = String.Empty, "None", licenseKey))
            Return sb.ToString()
        End Function

        Private Shared Function GetText(ByVal text As IntPtr) As String
            If text = IntPtr.Zero Then
                Return String.Empty
            End If
            ' PtrToStringAnsi reads up to the first null byte and decodes with the system ANSI
            ' code page.
            Return Marshal.PtrToStringAnsi(text)
        End Function

#End Region

    End Class

End Namespace
