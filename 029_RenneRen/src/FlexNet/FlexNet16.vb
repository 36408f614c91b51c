' Declares the enumerations and the error structure used for license activation: trust levels,
' initialisation results, activation and communication modes, callback replies, request status,
' error codes and fulfillment record kinds. None of these types holds logic. What matters is each
' member's integer value, because callers cast raw numbers to and from these types, as
' MStatusCallback does when it turns a UInt32 into Status. Many members take an implicit value one
' above the member before them. Inserting, removing or reordering a member therefore shifts every
' number after it until the next explicit assignment.
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Namespace FlexNet

    ''' <summary>
    ''' Flag for if this activation server is trusted (or not).
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum TrustFlags As UInteger
        ''' <summary>
        ''' Each trust kind owns one bit, so kinds can be combined with Or and a single kind is
        ''' tested with And; zero means no bit is set.
        ''' </summary>
        untrusted = 0
        trustRestore = &H1
        trustHost = &H2
        trustTime = &H4
        ''' <summary>
        ''' &amp;H7 is 1 Or 2 Or 4, so fullyTrusted equals trustRestore Or trustHost Or trustTime,
        ''' and masking a value with it gives back &amp;H7 only when all three bits are set.
        ''' </summary>
        fullyTrusted = &H7
    End Enum

    ''' <summary>
    ''' General initialisation return values.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum InitReturnValues As Integer
        ''' <summary>
        ''' Members without an explicit value count up from zero, so success is 0 and alreadyLoaded
        ''' is 7.
        ''' </summary>
        success
        notFound
        notLoaded
        platformNotSupported
        initFailed
        allocationFailed
        preptoolNotUsed
        alreadyLoaded
        ''' <summary>
        ''' The numbering jumps here, so serviceNotInstalled is 20 and insufficientRights follows as
        ''' 21; values 8 to 19 have no member.
        ''' </summary>
        serviceNotInstalled = 20
        insufficientRights
    End Enum

    ''' <summary>
    ''' Activation types.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ActivationModes As Integer
        ''' <summary>
        ''' application is 0 and server is 1.
        ''' </summary>
        application
        server
    End Enum

    ''' <summary>
    ''' Communications type.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum CommunicationTypes As Integer
        ''' <summary>
        ''' none is 0 and licenseServer is 1, while operationsServer is set to 4, leaving 2 and 3
        ''' unnamed.
        ''' </summary>
        none
        licenseServer
        operationsServer = 4
    End Enum

    ''' <summary>
    ''' Callback return.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum CallbackReturn As Integer
        ''' <summary>
        ''' continueRequest is 0 and cancelRequest is 1.
        ''' </summary>
        continueRequest
        cancelRequest
    End Enum

    ''' <summary>
    ''' Status.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum Status As Integer
        ''' <summary>
        ''' Values run from EError at 0 to done at 11 in declaration order; MStatusCallback casts a
        ''' raw UInt32 to this type, so reordering members changes which name a given number maps
        ''' to.
        ''' </summary>
        EError
        success
        notSet
        cancelledByCaller
        creatingRequest
        requestCreated
        contextCreated
        connected
        requestSent
        polling
        waiting
        done
    End Enum

#Region "Exported structures"

    ''' <summary>
    ''' ActErr error type.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ActivationErrors As UInt32
        ''' <summary>
        ''' baseError fixes the start at 50000 and each following member without an explicit number
        ''' adds one, so badParameter is 50001 and repairRequestFailed is 50008.
        ''' </summary>
        <Description("")> baseError = 50000
        <Description("Error caused by an invalid parameter in the function.")> _
        badParameter
        <Description("Insufficient memory.")> _
        cantMalloc
        <Description("This is an internal error.")> _
        openError
        <Description("This is an internal error.")> _
        closeError
        <Description("Initialization of API failed.")> _
        initFailed
        <Description("Generate activation request failed.")> _
        activationRequestFailed
        <Description("Generate return request failed.")> _
        returnRequestFailed
        <Description("Generate repair request failed.")> _
        repairRequestFailed
        <Description("Error when deleting a fulfillment record.")> _
        deleteFailed = 50010
        <Description("No matching fulfillment record.")> _
        cantFind
        <Description("Corrupt or incomplete trusted storage or ASR.")> _
        internalError
        <Description("Invalid index parameter in API function that requires an index value.")> _
        invalidIndex = 50014
        <Description("Specified ASR not found.")> _
        noAsrFound = 50016
        <Description("Failed to add Trail License to trusted storage.")> _
        addAsrFailed
        <Description("Failed to send request or receive a response for an unspecified reason.")> _
        sendReceiveFailed = 50018
        <Description("Failed to process response for an unspecified reason.")> _
        processResponseFailed
        <Description("Response corrupted.")> _
        unknownResponse
        <Description("This ASR has been activated. It can only be activated once so this request has been refused.")> _
        asrAlreadyActivated
        <Description("Cannot perform requested action because there is an outstanding short code transaction. Only one short code transaction for a given alias can be in progress at any one time.")> _
        shortCodePending = 50023
        <Description("Create a short code activation failure.")> _
        shortCodeActivationFailed
        <Description("Create a short code repair failure.")> _
        shortCodeRepairFailed
        <Description("Create a short code return failure.")> _
        shortCodeReturnFailed
        <Description("Cancel a short code transaction failure.")> _
        shortCodeCancelFailed
        <Description("Error while processing a short code response.")> _
        shortCodeResponseFailed
        <Description("ASR specified in short code function does not support short codes.\r\nor\r\nShort code ASR specified for use in embedded activation.")> _
        shortCodeUnsupported
        <Description("Failed to load trusted storage or specified ASR.")> _
        loadFailed
        <Description("Failed to disable fulfillment record in trusted storage.")> _
        disableFailed
        <Description("The connection to the license server or Operations server timed out.")> _
        timedOut = 50032
        <Description("The license server or Operations server did not have enough licenses to satisfy the activation request. Note that the license server will only provide licenses that can be served from a single fulfillment record. ")> _
        insufficientLIcenses
        <Description("Server does not support this request type. Normally this occurs when the request is corrupted.")> _
        invalidRequestType
        <Description("The license server does not have permanent license!  The program does not support trial license borrowing.")> _
        noMatchingFulfillment
        <Description("The request is invalid.")> _
        invalidRequest
        <Description("A return request has been sent to a license server that is not the one that served this fulfillment record.")> _
        returnOutOfChain
        <Description("Return request rejected because maximum count will be exceeded. The maximum count records the original number of licenses in a fulfillment record on a license server.")> _
        maximumCountExceeded
        <Description("Repair request rejected because the specified number of repairs have already been completed for this fulfillment record.")> _
        insufficientRepairCount
        <Description("Error returned by the Operations server.")> _
        operationsError
        <Description("Failed to connect to the license server or Operations server.")> _
        connectionFailed
        <Description("Error with SSL certificate provided.")> _
        sslError
        <Description("Return not allowed because it would orphan fulfillment records created from the fulfillment to be returned.")> _
        returnIncomplete
        <Description("Error occurred during call to flxActCommonRepairLocalTrustedStorage.")> _
        localRepair
        <Description("A FlexEnabled application has requested activation from a license server that uses an earlier version of fulfillment records. ")> _
        unsupportedRequestVersion
        <Description("A FlexEnabled application has received a response from a license server that contains a fulfillment record that it cannot process.")> _
        unsupportedResponse
        <Description("Configuration Error")> _
        configurationError
    End Enum

    ''' <summary>
    ''' Error object which returns both the minor and system error numbers.
    ''' in a full implementation of the FlexNet publisher FlexEnabled Cpp API.
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure ActivationError
        ''' <summary>
        ''' The error ID for the major error reported by function call.
        ''' </summary>
        Public majorError As ActivationErrors
        ''' <summary>
        ''' The error ID for the minor error reported by function call.
        ''' </summary>
        Public minorErrorNo As UInt32
        ''' <summary>
        ''' System error number.
        ''' </summary>
        Public systemErrorNo As UInt32
    End Structure

#End Region

    ''' <summary>
    ''' Fulfillment record type.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum FulfillmentTypes As UInteger 'Actually a uint8 value in C++
        ''' <summary>
        ''' Values run from unknown at 0 to publisherOverdraftActivation at 7, all within a single
        ''' byte.
        ''' </summary>
        unknown
        trial
        shortCode
        emergency
        servedActivation
        servedOverdraftActivation
        publisherActivation
        publisherOverdraftActivation
    End Enum
End Namespace

Namespace FlextNet

    ''' <summary>
    ''' Declared Friend inside the separately spelled FlextNet namespace, so only this assembly can
    ''' use it and references must qualify it with that namespace; values count from 0 for unknown
    ''' to 4 for expiration.
    ''' </summary>
    Friend Enum FlxActBorrowStatusAttribute As Integer
        kActBorrowStatusAttributeUnknown = 0
        kActBorrowStatusAttributeEntitlementId
        kActBorrowStatusAttributeProductId
        kActBorrowStatusAttributeFulfillmentId
        kActBorrowStatusAttributeExpiration
    End Enum

End Namespace
