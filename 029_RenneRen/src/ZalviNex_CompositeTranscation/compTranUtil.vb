Imports System.Runtime.InteropServices
Imports RenneRen.FlexNet

Namespace Global.ZalviNex_CompositeTranscation

    ''' <summary>
    ''' The kind of request a composite transaction builds.
    ''' </summary>
    Public Enum Action
        Activate
        [Return]
        Repair
    End Enum

    ''' <summary>
    ''' Builds activation, return and repair requests for the back office, with the user's vendor
    ''' dictionary, and processes its responses into trusted storage. It works on the activation
    ''' handle of the CommonLibrary and through a transaction of the licensing library.
    ''' </summary>
    Public Class compTranUtil

        <DllImport("lmgract.dll", EntryPoint:="flxActTransactionVendorDictionaryAdd", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActTransactionVendorDictionaryAdd(ByVal hTransaction As UInt32, ByVal key As String, ByVal value As String) As UInt32
        End Function

        <DllImport("lmgract.dll", EntryPoint:="flxActTransactionRequestCreate", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActTransactionRequestCreate(ByVal hTransaction As UInt32, ByVal oAction As Action, ByVal fulfillmentId As String, ByVal entitlementId As String, ByVal productId As String, ByVal isServed As Boolean, ByRef request As IntPtr, ByRef pErr As ActivationError) As UInt32
        End Function

        <DllImport("lmgract.dll", EntryPoint:="flxActTransactionResponseProcess", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActTransactionResponseProcess(ByVal hTransaction As UInt32, ByVal response As IntPtr, ByRef pErr As ActivationError) As UInt32
        End Function

        Private mvarHandle As IntPtr
        Private mvarVendorDict As Dictionary(Of String, String)
        Private mvarIsServed As Boolean

        Public Sub New(ByVal oVendorDict As Dictionary(Of String, String), ByVal activationHandle As IntPtr, ByVal IsServed As Boolean)
            mvarVendorDict = oVendorDict
            mvarHandle = activationHandle
            mvarIsServed = IsServed
        End Sub

        Public Sub New(ByVal activationHandle As IntPtr, ByVal IsServed As Boolean)
            Me.New(New Dictionary(Of String, String), activationHandle, IsServed)
        End Sub

        ''' <summary>
        ''' Returns the request text (XML) to send to the back office. A failure raises
        ''' CommonLibraryException with the library's description.
        ''' </summary>
        Public Function GenerateRequest(ByVal oAction As Action, ByVal FulfillmentId As String, ByVal EntitlementId As String, ByVal ProductId As String) As String
            Dim hTransaction As UInt32 = CreateTransaction()
            Try
                Dim eerror As ActivationError = New ActivationError()
                For Each item As KeyValuePair(Of String, String) In mvarVendorDict
                    flxActTransactionVendorDictionaryAdd(hTransaction, item.Key, item.Value)
                Next
                Dim request As IntPtr = IntPtr.Zero
                If flxActTransactionRequestCreate(hTransaction, oAction, FulfillmentId, EntitlementId, ProductId, mvarIsServed, request, eerror) = CommonLibrary.FlexFalse Then
                    Throw New CommonLibraryException(CommonLibrary.GetDescriptionForEnum(eerror.majorError))
                End If
                Return Marshal.PtrToStringAnsi(request)
            Finally
                CommonLibrary.flxActTransactionDestroy(hTransaction)
            End Try
        End Function

        ''' <summary>
        ''' Processes the back office's response, given as unmanaged ANSI text, which is freed here.
        ''' On refusal ErrMsg gets the library's description and False is returned.
        ''' </summary>
        Public Function ProcessResponse(ByVal response As IntPtr, ByRef ErrMsg As String) As Boolean
            Try
                Dim hTransaction As UInt32 = CreateTransaction()
                Try
                    Dim eerror As ActivationError = New ActivationError()
                    If flxActTransactionResponseProcess(hTransaction, response, eerror) = CommonLibrary.FlexFalse Then
                        ErrMsg = CommonLibrary.GetDescriptionForEnum(eerror.majorError)
                        Return False
                    End If
                Finally
                    CommonLibrary.flxActTransactionDestroy(hTransaction)
                End Try
            Finally
                Marshal.FreeHGlobal(response)
            End Try
            Return True
        End Function

        Private Function CreateTransaction() As UInt32
            Dim hTransaction As UInt32 = 0
            Dim eerror As ActivationError = New ActivationError()
            If CommonLibrary.flxActTransactionCreate(mvarHandle, hTransaction, eerror) = CommonLibrary.FlexFalse Then
                Throw New CommonLibraryException(CommonLibrary.GetDescriptionForEnum(eerror.majorError))
            End If
            Return hTransaction
        End Function

    End Class

End Namespace
