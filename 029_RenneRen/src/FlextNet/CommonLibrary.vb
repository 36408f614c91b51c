' Wraps native borrow calls of the activation library so a client can take a time-limited license
' from a server, give it back, and find a borrow it already holds. DoBorrow builds the entitlement
' and fulfillment IDs from fixed prefixes plus the trimmed license version, and it raises
' ActivationBorrowException on any nonzero result. ReturnBorrow reports failure through its return
' value and a message instead of throwing. GetBorrowedProductDetails opens a view over the local
' borrow records and scans them for this product's ID, and the object shares the handle of the
' CommonLibrary it is built from.
Imports System.Runtime.InteropServices

Namespace FlextNet

    Public Class ActivationBorrow : Inherits FlexObject

        <DllImport("lmgract.dll", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl, CharSet:=CharSet.Unicode)>
        Private Shared Function flxActBorrowActivate(pszEntitlementId As IntPtr, pszProductId As IntPtr, pszExpiration As IntPtr, pszServer As IntPtr, pszFulfillmentId As IntPtr, length As Integer, ByRef pError As FlexNet.ActivationError) As Integer
        End Function

        <DllImport("lmgract.dll", SetLastError:=True, CallingConvention:=CallingConvention.Cdecl, CharSet:=CharSet.Unicode)>
        Private Shared Function flxActBorrowReturn(pszFulfillmentId As IntPtr, pszServer As IntPtr, ByRef pError As FlexNet.ActivationError) As Integer
        End Function

        Sub New(ByVal appLibrary As FlexNet.CommonLibrary)
            MyBase.New(appLibrary, Nothing)
            ' Copies the handle of the passed library, so both objects use the same native handle.
            Me.Handle = appLibrary.Handle
        End Sub

        Public Sub DoBorrow(ByVal g_pszExpiration As String, ByVal licenseVersion As String, ByVal g_pszCommServer As String)
            Dim errorInfo As FlexNet.ActivationError
            ' For a licenseVersion of " 3 ", the fulfillment ID becomes its prefix plus "3"; the
            ' entitlement ID below is built the same way with its own prefix.
            Dim g_pszFulfillmentId As String = "FULL_HyDrawCAD_SVR_" + licenseVersion.Trim()

            Try
                ' A zero result means success, and 255 is passed as the length argument. Each
                ' string is copied into unmanaged ANSI memory; the Unicode setting on the import
                ' has no effect here because every parameter is a raw pointer.
                If 0 <> flxActBorrowActivate(Marshal.StringToHGlobalAnsi("ENTL_HyDrawCAD_SVR_" + licenseVersion.Trim()), Marshal.StringToHGlobalAnsi(My.Resources.ProductID), Marshal.StringToHGlobalAnsi(g_pszExpiration),
                        Marshal.StringToHGlobalAnsi(g_pszCommServer), Marshal.StringToHGlobalAnsi(g_pszFulfillmentId), 255, errorInfo) Then
                    Throw New ActivationBorrowException(FlexNet.CommonLibrary.GetDescriptionForEnum(errorInfo.majorError))
                End If
            Catch
                Throw New ActivationBorrowException(FlexNet.CommonLibrary.GetDescriptionForEnum(errorInfo.majorError))
            End Try
        End Sub

        Public Function ReturnBorrow(ByVal g_pszFRId As String, ByVal g_pszCommServer As String, ByRef Errormsg As String) As Boolean
            Dim errorInfo As FlexNet.ActivationError
            Try
                If 0 <> flxActBorrowReturn(Marshal.StringToHGlobalAnsi(g_pszFRId),
                        Marshal.StringToHGlobalAnsi(g_pszCommServer), errorInfo) Then
                    Throw New ActivationBorrowException(FlexNet.CommonLibrary.GetDescriptionForEnum(errorInfo.majorError))
                End If
            Catch ex As Exception
                Errormsg = ex.Message
                Return False
            End Try
            Return True
        End Function

        <DllImport("lmgract.dll", SetLastError:=True, CallingConvention:=CallingConvention.Winapi, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
        Private Shared Function flxActBorrowTSViewCreate(ByRef pContext As IntPtr, ByRef pFulfillmentCount As Int32) As Int32

        End Function

        <DllImport("lmgract.dll", SetLastError:=True, CallingConvention:=CallingConvention.Winapi, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
        Private Shared Function flxActBorrowTSViewFRAttributeGet(ByVal pContext As IntPtr, ByVal index As Integer, ByVal attribute As FlxActBorrowStatusAttribute, ByRef pszBuffer As IntPtr, ByRef plen As Integer) As Integer

        End Function

        <DllImport("lmgract.dll", SetLastError:=True, CallingConvention:=CallingConvention.Winapi, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
        Private Shared Function flxActBorrowTSViewDelete(ByVal pContext As IntPtr) As Integer

        End Function

        <DllImport("lmgract.dll", SetLastError:=True, CallingConvention:=CallingConvention.Winapi, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
        Private Shared Function GetBorrowedDetails(ByVal ProductID As IntPtr) As IntPtr

        End Function

        <DllImport("lmgract.dll", SetLastError:=True, CallingConvention:=CallingConvention.Winapi, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
        Private Shared Function BorrowFRAttributeGet(ByVal pContext As IntPtr, ByVal index As Integer, ByVal attribute As FlxActBorrowStatusAttribute, ByRef plen As Integer) As IntPtr

        End Function

        Public Function GetBorrowedProductDetails(ByRef psz_fullfillmentID As String, ByRef expirationDate As String, ByRef ProductID As String) As Boolean
            Dim psz_id As IntPtr
            Dim ctx As IntPtr
            Dim list_count As Integer = 0
            Dim plen As Integer = 1024
            Dim psz_productID As String
            Dim errorInfo As FlexNet.ActivationError
            ' A nonzero result ends the method with False; otherwise list_count holds the number
            ' of borrow records to scan.
            If (flxActBorrowTSViewCreate(ctx, list_count) <> 0) Then
                errorInfo = AppLibrary.GetLastError()
                Return False
            End If

            For i As Integer = 0 To list_count - 1
                psz_id = BorrowFRAttributeGet(ctx, i, FlxActBorrowStatusAttribute.kActBorrowStatusAttributeProductId, plen)
                psz_productID = Marshal.PtrToStringAnsi(psz_id)
                ' Records are checked in order. The first record whose product ID differs, or
                ' whose read returns a length of zero, ends the scan with False instead of being
                ' skipped.
                If (Not plen = 0) And (psz_productID = My.Resources.ProductID) Then
                    psz_id = BorrowFRAttributeGet(ctx, i, FlxActBorrowStatusAttribute.kActBorrowStatusAttributeFulfillmentId, plen)
                    psz_fullfillmentID = Marshal.PtrToStringAnsi(psz_id)
                    psz_id = BorrowFRAttributeGet(ctx, i, FlxActBorrowStatusAttribute.kActBorrowStatusAttributeExpiration, plen)
                    expirationDate = Marshal.PtrToStringAnsi(psz_id)
                    ' An expired match is cleared and the scan moves on to the next record; an
                    ' expiration date of yesterday, for example, leaves both outputs empty. CDate
                    ' parses using the current culture and throws on a string it cannot read as a
                    ' date.
                    If CDate(expirationDate) > Today Then
                        Return True
                    Else
                        psz_fullfillmentID = String.Empty
                        expirationDate = String.Empty
                    End If

                Else
                    errorInfo = AppLibrary.GetLastError()
                    Return False
                End If
            Next
            ' Reached when no record holds an unexpired borrow for this product, which includes
            ' the case where the view is empty.
            Return False

        End Function

    End Class


    Public Class ActivationBorrowException
        Inherits Exception
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
